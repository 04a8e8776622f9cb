Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ReadINITests

    ''' <summary>
    ''' Each test instance gets its own random temp path, so tests never read one another's file.
    ''' </summary>
    Private ReadOnly iniFile As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ini")

    Public Sub New()
        ' vWidth appears under [Other] first, so reading 1280 proves the section is honoured, and
        ' the padded upper-case key and value prove trimming and case-blind matching.
        File.WriteAllText(iniFile, "[Other]" & vbCrLf & "vWidth=1" & vbCrLf & "[Page]" & vbCrLf & "  VWIDTH =  1280  " & vbCrLf & "title=" & vbCrLf)
    End Sub

    <Fact>
    Public Sub PresentKeyIsReadFromItsOwnSectionWithoutRegardToCase()
        Assert.Equal("1280", modINI.ReadINI(iniFile, "page", "vWidth", "0"))
    End Sub

    <Fact>
    Public Sub MissingKeyOrFileGivesTheDefault()
        Assert.Equal("Letter", modINI.ReadINI(iniFile, "Page", "pageSize", "Letter"))
        Assert.Equal("Letter", modINI.ReadINI(iniFile, "Nowhere", "vWidth", "Letter"))
        ' The missing file, like a missing section or key, yields the default.
        Assert.Equal("0", modINI.ReadINI(iniFile & ".missing", "Page", "vWidth", "0"))
    End Sub

    <Fact>
    Public Sub PresentKeyWithAnEmptyValueGivesEmpty()
        ' A key that is present but empty returns empty, not the default.
        Assert.Equal("", modINI.ReadINI(iniFile, "Page", "title", "default"))
    End Sub
End Class
