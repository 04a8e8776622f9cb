' A Windows Forms window that lets the user pick one of two upgrade paths and a Files folder, then
' calls a chain of cleanup and Review routines on every file in that folder's subfolders. The
' routines get the current file and its folders through module-level variables such as
' NEWSDV_FILE, SCRUBBED_FILE, BACKUP_FOLDER and TEMPSCRUB_FOLDER, so those must be set before each
' call. For the 5.1.9 path, processfolder works on Active, Archived and Deleted. It moves each
' original into a dated Backup or Bad folder, then swaps a fresh TmpSDV folder into each
' subfolder's place. For the 5.1.10 path, rebuildfolder first copies Active and Archived to a
' timestamped backup on the system drive, then runs a shorter set of routines on each file where
' it lies. A menu item prints a bitmap snapshot of the window.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Xml

Public Class frmMain

    ''' <summary>
    ''' GetFormImage uses this to copy the window's pixels from the screen device context into the
    ''' formImage bitmap.
    ''' </summary>
    Private Declare Function BitBlt Lib "gdi32.dll" (ByVal hdcDest As IntPtr, ByVal nXDest As Integer, ByVal nYDest As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal hdcSrc As IntPtr, ByVal nXSrc As Integer, ByVal nYSrc As Integer, ByVal dwRop As Integer) As Long

    ''' <summary>
    ''' Declared WithEvents so that pd_PrintPage handles its PrintPage event.
    ''' </summary>
    Private WithEvents pd As System.Drawing.Printing.PrintDocument
    ''' <summary>
    ''' Holds the latest window snapshot. GetFormImage disposes the previous bitmap before replacing
    ''' it, and pd_PrintPage draws it.
    ''' </summary>
    Dim formImage As Bitmap

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Taken from the running assembly. A version of 2.3 gives a caption ending in "File Update
        ' r2.3".
        Dim Version As Version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version

        grpbox519.Text = "5.1.9 to 5.1.10 File Update r" & Version.Major & "." & Version.Minor

        ' Put form in the middle of the screen
        StartPosition = FormStartPosition.CenterScreen

        lblDate.Text = Today.ToLongDateString

        ' ==== GUI Items 
        lblStatus.Text = "Waiting..."
        txtFolder.Text = Nothing
        cmdChooseFolder.Text = "Select Folder"
        pd = New PrintDocument

        ' The rebuild button is hidden and disabled, so cmdProcess starts both paths.
        cmdRebuild.Enabled = False
        cmdRebuild.Visible = False

        ' default the target directory
        Dim sFolder As String
        ' On a 64-bit Windows install "Program Files (x86)" exists and becomes the 5.1.9 base
        ' folder; otherwise the ProgramFiles special folder is used. getFolder, get519default and
        ' ResetScreen repeat this same test, so a change here has to be made in all four places.
        If My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)") Then
            sFolder = Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)"
        Else
            sFolder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End If

        btn519def.Text = "Default Target Path:   " & sFolder & "\SytatoDocsV\SDServer\Data\Files"
        ' The 5.1.10 default sits at the root of the system drive, not under Program Files.
        btn5110def.Text = "Default Target Path:   " & Environment.GetEnvironmentVariable("SystemDrive") & "\SytatoDocsV\SDServer\Data\Files"

    End Sub

    ''' <summary>
    ''' Shows the folder browser and writes the chosen path only into txtFolder. Callers then copy
    ''' txtFolder wherever they need it.
    ''' </summary>
    Private Sub getFolder()
        Dim sFolder As String
        If My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)") Then
            sFolder = Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)"
        Else
            sFolder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End If

        With FolderBrowserDialog1
            .Description = "Select the SytatoDocs Folder of Files to be Updated"
            .ShowNewFolderButton = False

            ' The dialog starts at the install root plus the data subpath. On Cancel, txtFolder keeps
            ' its old value, which may be empty.
            .SelectedPath = sFolder & "\SytatoDocsV\SDServer\Data\Files"

            If .ShowDialog = Windows.Forms.DialogResult.OK Then txtFolder.Text = .SelectedPath

        End With
    End Sub

    ''' <summary>
    ''' Entering either group box disables the other one, so the group that stays enabled tells
    ''' which path the user chose. When both are still enabled, the user has touched neither and
    ''' nothing runs.
    ''' </summary>
    Private Sub cmdProcess_Click(sender As Object, e As EventArgs) Handles cmdProcess.Click

        lblStatus.Text = "Scrubbing..."

        If grpbox5110.Enabled And grpbox519.Enabled Then
            MsgBox("Please choose an option to process data")
            Exit Sub
        ElseIf grpbox5110.Enabled And Not grpbox519.Enabled Then
            lblStatus.Text = "Rebuilding..."
            ' VB's Or evaluates both sides. If either box is empty, getDataLocation replaces
            ' txtFolder with the INI-based location, even when txtFolder already held a path.
            If txtFolder.Text = Nothing Or txt5110.Text = Nothing Then
                getDataLocation()
            End If
            rebuildfolder()
        ElseIf Not grpbox5110.Enabled And grpbox519.Enabled Then
            processfolder()
        End If

    End Sub

    ''' <summary>
    ''' Converts each file in the Active, Archived and Deleted subfolders of the folder in
    ''' txtFolder. A file that gets through every routine moves to Backup&lt;sub&gt;&lt;date&gt;,
    ''' and one that throws moves to Bad&lt;sub&gt;&lt;date&gt;. Each subfolder is then renamed to
    ''' old&lt;sub&gt;, and the fresh TmpSDV folder takes its name. Afterwards, any of these side
    ''' folders left empty is deleted and Explorer opens on the Files folder.
    ''' </summary>
    Private Sub processfolder()

        Dim sROOTPATH As String
        Dim sVERSION As String
        Dim iProcessed As Integer
        Dim iFilesFound As Integer
        Dim sTEMPNEWSDV_File As String
        Dim iLengthEnd As Integer
        Dim sShortFileName As String
        Dim testdate As Date
        Dim sDate As String
        Dim sROOTPATHBKUP As String
        Dim sROOTPATHOLD As String
        Dim sROOTPATHBAD As String
        ' The order of this array is the order of processing. Deleted is included here but not in
        ' rebuildfolder.
        Dim sSubFolders() As String = {"Active", "Archived", "Deleted"}
        Dim sDirectory As String
        Dim iCount As Integer
        Dim iTries As Integer
        Dim bRenameOldPending As Boolean
        Dim bRenameTmpPending As Boolean
        Dim test As Boolean
        Dim xmldoc As Xml.XmlDocument

        Dim sSubFolder As String
        Dim iSpacer As Int16

        lblLabel.Visible = True
        lblActive.Visible = False
        lblArchive.Visible = False
        lblDeleted.Visible = False
        ' The button is disabled for the whole run. It is re-enabled on each exit path: the normal
        ' end, either rename giving up, and the missing-folder branch.
        cmdProcess.Enabled = False

        ' If the user cancels the browser, txtFolder stays empty. The Exists check below then
        ' looks for "\Active" at the root of the current drive.
        If txtFolder.Text = Nothing Then
            getFolder()
        End If

        testdate = Date.Today
        ' The pattern joins the day and month abbreviations, the day without a leading zero and
        ' the four-digit year, with no separators. Folder names therefore change only by day, and
        ' a rerun on the same day reuses the same Backup and Bad folders.
        sDate = testdate.ToString("dddMMMdyyyy")

        ' when the files directory
        If Directory.Exists(txtFolder.Text & "\Active") Then
            For Each sDirectory In sSubFolders
                ' set backup directories
                sROOTPATHBKUP = txtFolder.Text & "\Backup" & sDirectory & sDate
                sROOTPATHBAD = txtFolder.Text & "\Bad" & sDirectory & sDate

                ' BACKUP_FOLDER is module-level state that the routines called below can read. It
                ' is reset for each subfolder.
                BACKUP_FOLDER = sROOTPATHBKUP

                With My.Computer.FileSystem
                    .CurrentDirectory = .GetParentPath(txtFolder.Text)
                    If Not .DirectoryExists(BACKUP_FOLDER) Then
                        .CreateDirectory(BACKUP_FOLDER)
                    End If
                    If Not .DirectoryExists(sROOTPATHBAD) Then
                        .CreateDirectory(sROOTPATHBAD)
                    End If
                    sROOTPATH = txtFolder.Text   'Files
                    sVERSION = .GetParentPath(txtFolder.Text)    'SDServer
                    ' TmpSDV must start empty on each subfolder pass. Normally the previous pass
                    ' renamed it away, so the Else branch only runs when one is left over.
                    TEMPSCRUB_FOLDER = txtFolder.Text & "\TmpSDV"

                    ' Create temp storage for scrubbing operations
                    .CurrentDirectory = sVERSION
                    If Not .DirectoryExists(TEMPSCRUB_FOLDER) Then
                        .CreateDirectory(TEMPSCRUB_FOLDER)
                    Else
                        .DeleteDirectory(TEMPSCRUB_FOLDER, FileIO.DeleteDirectoryOption.DeleteAllContents)
                        .CreateDirectory(TEMPSCRUB_FOLDER)
                    End If

                    iProcessed = 0
                    ' GetFiles lists only the top level of the subfolder. With zero files, the
                    ' inner loop is skipped and the renames below still run.
                    iFilesFound = .GetFiles(sROOTPATH & "\" & sDirectory).Count
                    ProgressBar1.Maximum = iFilesFound

                    '' get the file update files available to use after update
                    For Each sTEMPNEWSDV_File In .GetFiles(sROOTPATH & "\" & sDirectory)
                        ProgressBar1.Style = ProgressBarStyle.Continuous
                        ' iProcessed counts only files that passed every routine. A failed file
                        ' therefore does not move the bar forward.
                        ProgressBar1.Value = iProcessed
                        ProgressBar1.Visible = True

                        ' This is the length after the last path separator. For example,
                        ' "C:\x\Active\a.xml" gives 17 - 12 = 5, which yields "a.xml".
                        iLengthEnd = Len(sTEMPNEWSDV_File) - InStrRev(sTEMPNEWSDV_File, Path.DirectorySeparatorChar)
                        sShortFileName = Strings.Right(sTEMPNEWSDV_File, iLengthEnd)
                        test = InStr(.GetName(sTEMPNEWSDV_File), ".xml")

                        ' SCRUBBED_FILE and NEWSDV_FILE both hold the original file's full path.
                        ' These module-level values are how the routines below receive the current
                        ' file.
                        SCRUBBED_FILE = sTEMPNEWSDV_File
                        lblFileStatus.Text = .GetName(sTEMPNEWSDV_File)

                        ' Copy file to be current file version
                        NEWSDV_FILE = sTEMPNEWSDV_File
                        ' This shows text such as "3 of 10 a.xml". Because the first figure counts
                        ' only successes, it repeats after a failed file.
                        lblStatus.Text = iProcessed + 1 & " of " & iFilesFound & " " & sShortFileName

                        '==== Make sure the re-tooled SDV Source
                        xmldoc = New XmlDocument
                        ' Any exception from the load, a step or the backup move sends the
                        ' original to the Bad folder and skips that file's remaining steps. A file
                        ' of the same name that an earlier run the same day left in Bad is
                        ' replaced.
                        Try
                            ' A missing or malformed file makes Load throw. The file then goes to
                            ' Bad before any routine runs.
                            xmldoc.Load(NEWSDV_FILE)           '' open the file to be updated
                            clean519file()
                            SDVBuildFile()                   '' SDVBuildFile() fix ordering and noted nodes as bad
                            CompareSDVFile()
                            CleanExistingNodes()
                            chkAllText()
                            RemoveOrphanNodes()
                            ReviewZ()
                            ReviewJ()
                            Review800()
                            Review800b()
                            Review900()
                            Review1100()
                            Review1100b()
                            Review1100c()
                            Review1200()
                            Review1300()
                            ReviewGFE()
                            ReviewPayoffs()
                            lblFileStatus.Text = ""
                            iProcessed += 1
                            iLengthEnd = Len(sTEMPNEWSDV_File) - InStrRev(sTEMPNEWSDV_File, Path.DirectorySeparatorChar)
                            sShortFileName = Strings.Right(sTEMPNEWSDV_File, iLengthEnd)
                            ' File.Move does not overwrite. If a file of that name is already in
                            ' today's Backup folder, the move throws and the catch sends the
                            ' original to Bad instead.
                            File.Move(sTEMPNEWSDV_File, BACKUP_FOLDER & "\" & sShortFileName)
                        Catch ex As Exception
                            ' This move passes overwrite True. If it also fails, the exception is
                            ' not caught here and leaves processfolder.
                            .MoveFile(sTEMPNEWSDV_File, sROOTPATHBAD & "\" & sShortFileName, True)
                        End Try

                        xmldoc = Nothing
                    Next

                    ' Each subfolder writes its own summary label. iProcessed is reset per
                    ' subfolder, so the counts are not cumulative.
                    Select Case sDirectory
                        Case "Active"
                            lblActive.Text = "Number of Active files Processed: " & iProcessed
                        Case "Archived"
                            lblArchive.Text = "Number of Archived files Processed: " & iProcessed
                        Case "Deleted"
                            lblDeleted.Text = "Number of Deleted files Processed: " & iProcessed
                    End Select

                    lblStatus.Text = "Move unprocessed files to " & sDate
                    ' The original subfolder has to be renamed away before TmpSDV can take its
                    ' name. Each rename is retried after wait(25) for about a second. If it
                    ' still fails, as when old<folder> already exists from an earlier run, the
                    ' error is shown and the run stops, with the converted files left in TmpSDV.
                    iTries = 0
                    bRenameOldPending = True
                    While bRenameOldPending
                        Try
                            ' RenameDirectory takes only the new name, so Files\Active becomes
                            ' Files\oldActive in the same parent.
                            .RenameDirectory(sROOTPATH & "\" & sDirectory, "old" & sDirectory)
                            bRenameOldPending = False
                        Catch ex As Exception
                            iTries += 1
                            If iTries = 40 Then
                                MsgBox(ex.Message, MsgBoxStyle.OkOnly)
                                cmdProcess.Enabled = True
                                Exit Sub
                            End If
                            wait(25)
                            bRenameOldPending = True
                        End Try
                    End While

                    iTries = 0
                    bRenameTmpPending = True
                    While bRenameTmpPending
                        Try
                            ' Files\TmpSDV now becomes Files\Active, or the current subfolder
                            ' name.
                            .RenameDirectory(TEMPSCRUB_FOLDER, sDirectory)
                            bRenameTmpPending = False
                        Catch ex As Exception
                            iTries += 1
                            If iTries = 40 Then
                                MsgBox(ex.Message, MsgBoxStyle.OkOnly)
                                cmdProcess.Enabled = True
                                Exit Sub
                            End If
                            wait(25)
                            bRenameTmpPending = True
                        End Try
                    End While

                End With
            Next

            ProgressBar1.Visible = False

            iSpacer = 5

            ' Report on processed scrub results
            lblLabel.Visible = False
            lblActive.Visible = True
            ' The summary labels stack below grpbox5110 with 5-pixel gaps. Each label's top is the
            ' previous one's bottom plus iSpacer.
            lblActive.Left = grpbox5110.Location.X
            lblActive.Top = grpbox5110.Location.Y + grpbox5110.Height + iSpacer

            lblArchive.Visible = True
            lblArchive.Left = grpbox5110.Location.X
            lblArchive.Top = lblActive.Top + lblActive.Height + iSpacer

            lblDeleted.Visible = True
            lblDeleted.Left = grpbox5110.Location.X
            lblDeleted.Top = lblArchive.Top + lblArchive.Height + iSpacer

            chkRebuild.Visible = False

            ' set focus to exit button
            cmdExit.Focus()
            lblStatus.Text = "Finished Processing Folder..."

            ' cleanup excess directories
            For Each sSubFolder In sSubFolders
                ' The same date-based names are rebuilt here. Directory.Delete without the
                ' recursive flag only removes an empty folder, so each delete is guarded by a
                ' count of its files.
                sROOTPATHBKUP = txtFolder.Text & "\Backup" & sSubFolder & sDate
                BACKUP_FOLDER = sROOTPATHBKUP
                sROOTPATHBAD = txtFolder.Text & "\Bad" & sSubFolder & sDate
                sROOTPATHOLD = txtFolder.Text & "\old" & sSubFolder

                iCount = Directory.GetFiles(sROOTPATHBKUP).Length
                If iCount = 0 Then Directory.Delete(sROOTPATHBKUP)

                iCount = Directory.GetFiles(sROOTPATHBAD).Length
                If iCount = 0 Then Directory.Delete(sROOTPATHBAD)

                ' old<sub> is empty when every original moved to Backup or Bad. Directory.GetFiles
                ' throws if the folder is not there.
                iCount = Directory.GetFiles(sROOTPATHOLD).Length
                If iCount = 0 Then Directory.Delete(sROOTPATHOLD)
            Next

            '===== open the backup folder to verify the files
            System.Diagnostics.Process.Start("explorer.exe", txtFolder.Text)

        Else
            ' Reached when the chosen folder has no Active subfolder. The screen is reset so that
            ' the user can choose a path again.
            MsgBox("No SytatoDocs Data folders " & vbCrLf & "Please choose a folder." _
                    , MsgBoxStyle.OkOnly)
            cmdProcess.Enabled = True
            ResetScreen()
            cmdExit.Focus()

        End If

        cmdProcess.Enabled = True

    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        Me.Close()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        ' The snapshot must be taken before Print, because PrintPage only draws the bitmap that
        ' already exists.
        GetFormImage()
        pd.Print()
    End Sub

    ''' <summary>
    ''' Copies the whole window, title bar and borders included, into formImage. w and h are the
    ''' total non-client width and height. left is one side border, and top is the caption plus top
    ''' border. For a window of 816x489 with an 800x450 client area: w=16, h=39, left=8, top=31.
    ''' BitBlt then reads from (-8,-31) relative to the client origin, so the copy starts at the
    ''' outer corner of the window.
    ''' </summary>
    Private Sub GetFormImage()
        Dim g As Graphics = Me.CreateGraphics()
        If formImage IsNot Nothing Then formImage.Dispose()
        formImage = New Bitmap(Me.Size.Width, Me.Size.Height, g)
        Dim mg As Graphics = Graphics.FromImage(formImage)
        Dim dc1 As IntPtr = g.GetHdc()
        Dim dc2 As IntPtr = mg.GetHdc()
        Dim w As Integer = Me.Width - Me.ClientRectangle.Width
        Dim h As Integer = Me.Height - Me.ClientRectangle.Height
        Dim left As Integer = w \ 2
        Dim top As Integer = h - left
        Dim b As Long

        b = BitBlt(dc2, 0, 0, (Me.ClientRectangle.Width + w), (Me.ClientRectangle.Height + h), dc1, (0 - left), (0 - top), CopyPixelOperation.SourceCopy)
        ' Each device context must be released before its Graphics object is disposed. Otherwise
        ' Dispose fails while the HDC is still held.
        g.ReleaseHdc(dc1)
        mg.ReleaseHdc(dc2)
        g.Dispose()
        mg.Dispose()
    End Sub

    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles pd.PrintPage
        Dim x As Integer = 100
        Dim y As Integer = 100
        ' Only one page is printed, because HasMorePages is never set. The offset is in the
        ' printer's default units of hundredths of an inch, which gives roughly a one-inch margin.
        e.Graphics.DrawImage(formImage, x, y)
    End Sub

    ''' <summary>
    ''' Does the same as the 5.1.10 branch of cmdProcess_Click: it fills the folder from the INI if
    ''' needed, then calls rebuildfolder.
    ''' </summary>
    Private Sub rebuild()
        lblStatus.Text = "Rebuilding..."
        If txtFolder.Text = Nothing Or txt5110.Text = Nothing Then
            getDataLocation()
        End If
        rebuildfolder()
    End Sub

    ''' <summary>
    ''' The value that modReg.RegValue returns for INIFilePath, under an HKEY_LOCAL_MACHINE key, is
    ''' passed to modINI.ReadINI as the INI file. ReadINI is asked for DataLocation in the Settings
    ''' section, with "" as the default. For a DataLocation of D:\SDServer, txtFolder becomes
    ''' D:\SDServer\Data\Files. ROOT_PATH keeps the value for other code.
    ''' </summary>
    Private Sub getDataLocation()
        Dim sLookupKey As String
        Dim sValue As String = ""

        sLookupKey = modReg.RegValue(Microsoft.Win32.RegistryHive.LocalMachine, "SOFTWARE\Sytato Title Guaranty Company\SytatoDocsV", "INIFilePath", sValue)
        ROOT_PATH = modINI.ReadINI(sLookupKey, "Settings", "DataLocation", "")
        txtFolder.Text = ROOT_PATH & "\Data\Files"

    End Sub

    ''' <summary>
    ''' Backs up the Active and Archived subfolders, then calls a subset of the Review routines for
    ''' each file, without moving any file.
    ''' </summary>
    Private Sub rebuildfolder()
        Dim sSubFolders() As String = {"Active", "Archived"}
        Dim testdate As Date
        Dim sDate As String
        Dim sROOTPATHBKUP As String
        Dim sROOTPATH As String
        Dim TEMPFOLDER As String
        Dim sDirectory As String
        Dim sTEMPNEWSDV_File As String
        Dim iProcessed As Integer
        Dim sfilename As String
        Dim FILESC As MyServices.FileSystemProxy
        Dim iSpacer As Int16

        lblLabel.Visible = True
        lblActive.Visible = False
        lblArchive.Visible = False
        lblDeleted.Visible = False

        ' get date
        testdate = DateTime.Now
        ' HH is the 24-hour clock and the seconds are included, so two runs on one day share a
        ' name only when they start within the same second.
        sDate = Format(testdate, "dddMMMdyyyyHHmmss")
        sDate = "FilesBAK" & sDate

        ' set directory
        sROOTPATH = txtFolder.Text
        ' The backup folder name carries the same timestamp to the second, under the system
        ' drive's "z - Installers and Backups" folder.
        sROOTPATHBKUP = Environment.GetEnvironmentVariable("SystemDrive") & "\SytatoDocsV\z - Installers and Backups\SDVBackup" & Format(testdate, "dddMMMdyyyyHHmmss")

        ' Check for Backup folder and create if needed
        With My.Computer.FileSystem

            If Not .DirectoryExists(sROOTPATHBKUP) Then
                .CreateDirectory(sROOTPATHBKUP)
            Else
                ' An existing folder is only possible when a run in the same second made it. It is
                ' emptied so the copy starts clean.
                .DeleteDirectory(sROOTPATHBKUP, FileIO.DeleteDirectoryOption.DeleteAllContents)
                .CreateDirectory(sROOTPATHBKUP)
            End If
        End With

        ' fall back to the default data location
        If Not My.Computer.FileSystem.DirectoryExists(sROOTPATH) Then
            ' If the chosen folder does not exist, both ROOT_PATH and the working path fall back
            ' to the default SDServer location on the system drive.
            ROOT_PATH = Environment.GetEnvironmentVariable("SystemDrive") & "\SytatoDocsV\SDServer"
            sROOTPATH = ROOT_PATH & "\Data\Files\"
        End If

        ' build temp directory
        sfilename = txtFolder.Text & "\Data\" & sDate

        TEMPFOLDER = txtFolder.Text & "\Data\Tmp\" & Format(testdate, "dddMMMdyyyyHHmmss")

        ' when you find the files directory
        If My.Computer.FileSystem.DirectoryExists(sROOTPATH & "\Active") Then
            For Each sDirectory In sSubFolders
                ' Copy the files to a backup folder
                CopyDirectory(sROOTPATH & "\" & sDirectory, sROOTPATHBKUP & "\" & sDirectory)

                FILESC = My.Computer.FileSystem
                iProcessed = 0

                ' get the file update files available to use after update
                For Each sTEMPNEWSDV_File In FILESC.GetFiles(sROOTPATH & "\" & sDirectory)
                    ' Make changes to the existing file
                    lblFileStatus.Text = FILESC.GetName(sTEMPNEWSDV_File)
                    ' No Try surrounds these calls. An exception from any routine leaves
                    ' rebuildfolder, so later files and the summary labels are skipped. The
                    ' current subfolder's backup copy has already been made by then.
                    NEWSDV_FILE = sTEMPNEWSDV_File
                    lblStatus.Text = sTEMPNEWSDV_File
                    ' ==== Do the file updates
                    ' =====
                    ReviewJ()
                    Review800b()
                    Review1100()
                    Review1100b()
                    Review1100c()
                    ReviewGFE()
                    ReviewPayoffs()
                    iProcessed += 1
                Next

                Select Case sDirectory
                    Case "Active"
                        lblActive.Text = "Number of Active files Processed: " & iProcessed
                    Case "Archived"
                        lblArchive.Text = "Number of Archived files Processed: " & iProcessed
                End Select

                FILESC = Nothing

            Next

            iSpacer = 5

            ' Report on processed scrub results
            lblLabel.Visible = False
            lblActive.Visible = True
            lblActive.Left = grpbox5110.Location.X
            lblActive.Top = grpbox5110.Location.Y + grpbox5110.Height + iSpacer

            lblArchive.Visible = True
            lblArchive.Left = grpbox5110.Location.X
            lblArchive.Top = lblActive.Top + lblActive.Height + iSpacer

            lblDeleted.Visible = True
            lblDeleted.Left = grpbox5110.Location.X
            lblDeleted.Top = lblArchive.Top + lblArchive.Height + iSpacer
            ' The Deleted label is still shown, so the three-line summary keeps the same layout as
            ' in processfolder.
            lblDeleted.Text = "No Deleted files were Processed by design."

            chkRebuild.Visible = False

            ' set focus to exit button
            cmdExit.Focus()
            lblStatus.Text = "Finished Processing Folder..."

            '===== open the backup folder to verify the files
            System.Diagnostics.Process.Start("explorer.exe", txtFolder.Text)

        Else
            MsgBox("No SytatoDocs Data folders " & vbCrLf & "Please choose a folder." _
                    , MsgBoxStyle.OkOnly)
            cmdProcess.Enabled = True
            ResetScreen()
            cmdExit.Focus()
        End If

    End Sub

    Private Sub btn519def_CheckedChanged(sender As Object, e As EventArgs) Handles btn519def.CheckedChanged
        ' Only the change to checked acts. Unchecking, as ResetScreen does, raises the event but
        ' does nothing.
        If btn519def.Checked = True Then get519default()
    End Sub

    ''' <summary>
    ''' Setting txt519 raises txt519_TextChanged, which copies it into txtFolder and calls
    ''' btn519user.Select. The next line then sets txtFolder to the same value again.
    ''' </summary>
    Private Sub get519default()
        Dim sFolder As String
        If My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)") Then
            sFolder = Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)"
        Else
            sFolder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End If
        txtFolder.Text = sFolder
        txt519.Text = txtFolder.Text & "\SytatoDocsV\SDServer\Data\Files"
        txtFolder.Text = txt519.Text
        FolderBrowserDialog1.SelectedPath = txtFolder.Text
    End Sub

    Private Sub btn519user_CheckedChanged(sender As Object, e As EventArgs) Handles btn519user.CheckedChanged
        If btn519user.Checked = True Then
            ' The browser opens only when no folder has been chosen yet. Otherwise the current
            ' txtFolder is reused.
            If txtFolder.Text = Nothing Then getFolder()
            txt519.Text = txtFolder.Text
        End If
    End Sub

    Private Sub btn5110def_CheckedChanged(sender As Object, e As EventArgs) Handles btn5110def.CheckedChanged
        If btn5110def.Checked = True Then get5110default()
    End Sub

    Private Sub get5110default()
        ' Like get519default, this goes through txt5110_TextChanged before setting txtFolder
        ' itself.
        txtFolder.Text = Environment.GetEnvironmentVariable("SystemDrive")
        txt5110.Text = txtFolder.Text & "\SytatoDocsV\SDServer\Data\Files"
        txtFolder.Text = txt5110.Text
        FolderBrowserDialog1.SelectedPath = txtFolder.Text
    End Sub

    Private Sub btn5110user_CheckedChanged(sender As Object, e As EventArgs) Handles btn5110user.CheckedChanged
        If btn5110user.Checked = True Then
            ' Unlike btn519user, this always opens the browser. Cancelling leaves the previous
            ' txtFolder value.
            getFolder()
            txt5110.Text = txtFolder.Text
        End If
    End Sub

    Private Sub grpbox519_Enter(sender As Object, e As EventArgs) Handles grpbox519.Enter
        ' Entering a group disables the other one until ResetScreen. cmdProcess_Click relies on
        ' this state to pick the path.
        grpbox5110.Enabled = False
    End Sub

    Private Sub grpbox5110_Enter(sender As Object, e As EventArgs) Handles grpbox5110.Enter
        grpbox519.Enabled = False
    End Sub

    Private Sub ResetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResetToolStripMenuItem.Click
        ResetScreen()
    End Sub

    ''' <summary>
    ''' Re-enables both groups, unchecks all four options and clears the two path boxes. Clearing a
    ''' box that held text raises its TextChanged handler, which empties txtFolder. If both boxes
    ''' were already empty, txtFolder keeps its value.
    ''' </summary>
    Private Sub ResetScreen()
        Dim sFolder As String
        If My.Computer.FileSystem.DirectoryExists(Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)") Then
            sFolder = Environment.GetEnvironmentVariable("SystemDrive") + "\Program Files (x86)"
        Else
            sFolder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        End If

        grpbox5110.Enabled = True
        grpbox519.Enabled = True
        btn5110def.Checked = False
        btn5110user.Checked = False
        btn519def.Checked = False
        btn519user.Checked = False
        btn519def.Text = "Default Target Path:   " & sFolder & "\SytatoDocsV\SDServer\Data\Files"
        btn5110def.Text = "Default Target Path:   " & Environment.GetEnvironmentVariable("SystemDrive") & "\SytatoDocsV\SDServer\Data\Files"

        txt5110.Text = ""
        txt519.Text = ""
        lblActive.Visible = False
        lblArchive.Visible = False
        lblDeleted.Visible = False
    End Sub

    Private Sub txt519_TextChanged(sender As Object, e As EventArgs) Handles txt519.TextChanged
        ' txtFolder is the only path that processfolder and rebuildfolder read, so each edit here
        ' replaces it.
        txtFolder.Text = txt519.Text
        btn519user.Select()
    End Sub

    Private Sub txt5110_TextChanged(sender As Object, e As EventArgs) Handles txt5110.TextChanged
        txtFolder.Text = txt5110.Text
        btn5110user.Select()
    End Sub

End Class
