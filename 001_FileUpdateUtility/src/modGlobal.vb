Imports System.IO
Imports System.IO.Path
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Permissions

Module modGlobal

    Public TEMPSCRUB_FOLDER As String
    ''' <summary>
    ''' The template and both report files are read from the application's base directory.
    ''' </summary>
    Public ROOT_PATH = System.AppDomain.CurrentDomain.BaseDirectory
    Public SCRUBBER_FILE As String = ROOT_PATH & "hud.xml"
    Public SCRUBBED_FILE As String = ""
    Public SDV_FILE As String = ""
    Public NEWSDV_FILE As String = ""
    Public REPORT_FILE As String = ROOT_PATH & "SDVElementsAttributes.txt"

    Public REPORT_FILE2 As String = ROOT_PATH & "OuterInner.txt"
    Public BACKUP_FOLDER As String

    ''' <summary>
    ''' interval is in milliseconds. Pending window messages are processed while waiting, so the
    ''' form stays responsive.
    ''' </summary>
    Sub wait(ByVal interval As Integer)
        Dim sw As New Stopwatch
        sw.Start()
        Do While sw.ElapsedMilliseconds < interval
            Application.DoEvents()
        Loop
        sw.Stop()
    End Sub

    Sub CopyDirectory(ByVal sOriginal As String, ByVal sDestination As String)

        Dim fileToMove As IO.FileInfo
        Dim dirToMove As IO.DirectoryInfo
        Dim directory As New IO.DirectoryInfo(sOriginal)
        Dim files As IO.FileInfo()
        ' If the files cannot be listed, the destination folder is still created but left empty.
        IO.Directory.CreateDirectory(sDestination)

        Try
            files = directory.GetFiles()
        Catch ex As UnauthorizedAccessException
            Exit Sub
        End Try

        For Each fileToMove In files
            'if you want to override the destination file, include True as
            'the 3rd parameter
            System.IO.File.Copy(fileToMove.FullName, sDestination & "\" & fileToMove.FullName.Substring(sOriginal.Length))
        Next

        'loops through all directories under the current sub-directory and 
        'calls the function recursively to copy each, and create its directory
        Try
            ' An error in a subfolder goes on to the caller, which then knows the copy is partial.
            For Each dirToMove In directory.GetDirectories()
                CopyDirectory(dirToMove.FullName, sDestination & "\" & dirToMove.FullName.Substring(sOriginal.Length))
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Module
