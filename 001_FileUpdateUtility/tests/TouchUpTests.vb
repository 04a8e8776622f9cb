Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Process with the 5.1.10 group chosen: the touch-up through the window, the data folder from
''' the registry and its INI file, then the rules of the steps it runs.
''' </summary>
Public Class TouchUpTests

    ''' <summary>
    ''' An already converted file: line1 is a node the touch-up removes, and line1102's payee is one
    ''' it clears.
    ''' </summary>
    Private Const Converted As String =
        "<hud><H settlement-agent=""Acme Title"" /><L><line1 /><line812 description=""Courier"" payee="""" buyer-amount="""" seller-amount="""" poc-amount="""" POCBy="""" />" &
        "<line1101 PrintDetail=""No"" /><line1102 payee=""Closer LLC"" /></L><O /></hud>"

    Private Shared Sub WriteFiles(files As String)
        WriteFile(Directory.CreateDirectory(Path.Combine(files, "Active")).FullName, "a.xml", Converted)
        WriteFile(Directory.CreateDirectory(Path.Combine(files, "Archived")).FullName, "b.xml", Converted)
    End Sub

    <Fact>
    Public Sub ProcessTouchesUpTheFilesInPlaceAfterABackupCopy()
        ' SystemDrive points at a fresh temp folder, so the default 5.1.10 path resolves to the
        ' Files folder written here.
        Dim drive As String = NewFolder()
        Environment.SetEnvironmentVariable("SystemDrive", drive)
        Dim files As String = Path.Combine(drive, "SytatoDocsV", "SDServer", "Data", "Files")
        WriteFiles(files)

        Using form As New frmMain(), closer As Timer = CancelDialogs()
            form.Show()
            form.btn5110def.PerformClick()
            Application.DoEvents()
            ' Choosing the default path selects the 5.1.10 group, which disables the 5.1.9 one.
            Assert.False(form.grpbox519.Enabled)
            form.cmdProcess.PerformClick()

            Assert.Equal("Number of Archived files Processed: 1", form.lblArchive.Text)
            Assert.Equal("No Deleted files were Processed by design.", form.lblDeleted.Text)
        End Using

        Dim edited As XmlDocument = Load(Path.Combine(files, "Active", "a.xml"))
        Assert.Equal("", Attr(edited, "//hud/L/line1102", "payee"))
        Assert.Null(edited.SelectSingleNode("//hud/L/line1"))
        ' Single fails unless exactly one backup folder exists under "z - Installers and Backups"
        ' after the first run.
        Dim backup As String = Directory.GetDirectories(Path.Combine(drive, "SytatoDocsV", "z - Installers and Backups")).Single()
        Assert.StartsWith("SDVBackup", Path.GetFileName(backup))
        ' The backup holds the file's text from before the touch-up changed it in place.
        Assert.Equal(Converted, File.ReadAllText(Path.Combine(backup, "Active", "a.xml")))

        ' A second run a moment later makes a backup of its own and keeps the first.
        Threading.Thread.Sleep(1100)
        Using form As New frmMain(), closer As Timer = CancelDialogs()
            form.Show()
            form.btn5110def.PerformClick()
            form.cmdProcess.PerformClick()
        End Using
        ' The second run adds its own backup folder rather than reusing the first.
        Assert.Equal(2, Directory.GetDirectories(Path.Combine(drive, "SytatoDocsV", "z - Installers and Backups")).Length)
        ' The first backup still holds the original text, so the second run did not write into it.
        Assert.Equal(Converted, File.ReadAllText(Path.Combine(backup, "Active", "a.xml")))
    End Sub

    <Fact>
    Public Sub WithNoPathChosenTheDataFolderComesFromTheRegistryAndItsIniFile()
        ' A fresh SystemDrive leaves the default path empty, so the files can only be found
        ' through the registry.
        Environment.SetEnvironmentVariable("SystemDrive", NewFolder())
        Dim location As String = NewFolder("SDServer")
        WriteFiles(Path.Combine(location, "Data", "Files"))
        ' The INI's DataLocation names the SDServer folder, and the run then looks under its
        ' Data\Files.
        Dim ini As String = WriteFile(NewFolder(), "SDV.ini", "[Settings]" & vbCrLf & "DataLocation=" & location & vbCrLf)
        Const keyName As String = "SOFTWARE\Sytato Title Guaranty Company\SytatoDocsV"
        ' The HKLM value INIFilePath points at the INI. The key is removed in Finally even when an
        ' assertion fails.
        Registry.LocalMachine.CreateSubKey(keyName).SetValue("INIFilePath", ini)
        Try
            Using form As New frmMain(), closer As Timer = CancelDialogs()
                form.Show()
                ' Focusing txt5110 selects the 5.1.10 group with no path typed in.
                form.txt5110.Focus()
                Application.DoEvents()
                form.cmdProcess.PerformClick()

                ' After the run, txtFolder shows the folder found through the registry and the
                ' INI.
                Assert.Equal(location & "\Data\Files", form.txtFolder.Text)
            End Using
        Finally
            Registry.LocalMachine.DeleteSubKeyTree(keyName)
        End Try
        Assert.Equal("", Attr(Load(Path.Combine(location, "Data", "Files", "Active", "a.xml")), "//hud/L/line1102", "payee"))
    End Sub

    <Fact>
    Public Sub Review1100bMovesThePayeeOf1102ToTheSettlementAgentOn1101()
        UseDataFile("<hud><H settlement-agent=""Acme Title"" /><L><line1101 /><line1102 payee=""Closer LLC"" /></L></hud>")

        Review1100b()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal("", Attr(doc, "//hud/L/line1102", "payee"))
        ' 1101's settlement-fee-payee comes from H's settlement-agent, and 1102's payee is
        ' emptied.
        Assert.Equal("Acme Title", Attr(doc, "//hud/L/line1101", "settlement-fee-payee"))
    End Sub

    <Fact>
    Public Sub Review1100cFlagsMarkedLinesAndStripsTheMarker()
        ' Only 1110's description starts with the two-asterisk marker.
        UseDataFile("<hud><L><line1101 PrintDetail=""Yes"" /><line1110 description=""**Title binder"" /><line1111 description=""Recording"" /></L></hud>")

        Review1100c()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal("Title binder", Attr(doc, "//hud/L/line1110", "description"))
        Assert.Equal("1", Attr(doc, "//hud/L/line1110", "progfill"))
        Assert.Null(doc.SelectSingleNode("//hud/L/line1111/@progfill"))
    End Sub

    <Fact>
    Public Sub ReviewPayoffsFillsOnlyEmptyFieldsAndPrefersThePayoffOneSpelling()
        ' Z's fields holds several spellings side by side. There is an underscored payoff_one
        ' mortgagor name beside a plain one, a county filled in both spellings, and a book filled
        ' only in the lower-case one.
        UseDataFile("<hud><Z><documents><fields mortgagors_of_record_payoff_one=""Alice"" mortgagors_of_record=""Bob"" Mortgagors-of-record-Payoff-One="""" " &
                    "payoff-one-county=""Dade"" Payoff-One-County=""Broward"" payoff-one-book=""12"" Payoff-One-Book="""" /></documents></Z></hud>")

        ReviewPayoffs()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        ' The empty name takes Alice from the payoff_one spelling rather than Bob. The filled
        ' county keeps Broward, and the empty book takes 12.
        Assert.Equal("Alice", Attr(doc, "//hud/Z/documents/fields", "Mortgagors-of-record-Payoff-One"))
        Assert.Equal("Broward", Attr(doc, "//hud/Z/documents/fields", "Payoff-One-County"))
        Assert.Equal("12", Attr(doc, "//hud/Z/documents/fields", "Payoff-One-Book"))

        ' A name missing from Z's fields comes from hud/documents/fields.
        UseDataFile("<hud><documents><fields payoff-one-county=""Dade"" /></documents><Z><documents><fields Payoff-One-County="""" /></documents></Z></hud>")
        ReviewPayoffs()
        Assert.Equal("Dade", Attr(Load(NEWSDV_FILE), "//hud/Z/documents/fields", "Payoff-One-County"))
    End Sub

    <Fact>
    Public Sub ReviewGFEKeepsTheFirstOSectionAndAddsGFE21302To21311()
        ' Two O sections, each with a GFE808 of a different value.
        UseDataFile("<hud><O><GFE808 amountHUD=""1"" /></O><O><GFE808 amountHUD=""2"" /></O></hud>")

        ReviewGFE()

        Dim doc As XmlDocument = Load(NEWSDV_FILE)
        Assert.Equal(1, doc.SelectNodes("//hud/O").Count)
        ' The surviving O is the first one, holding amountHUD 1.
        Assert.Equal("1", Attr(doc, "//hud/O/GFE808", "amountHUD"))
        ' Ten nodes, GFE21302 through GFE21311, are each expected under the kept O.
        For number As Integer = 21302 To 21311
            Assert.NotNull(doc.SelectSingleNode("//hud/O/GFE" & number))
        Next
    End Sub
End Class
