Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window, opened as the program opens it, with SystemDrive set to a folder of the
''' test's own.
''' </summary>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own random temp folder to
    ''' use as SystemDrive.
    ''' </summary>
    Private ReadOnly drive As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly form As frmMain
    ''' <summary>
    ''' The dialog closer starts before the form exists, so windows opened during construction are
    ''' cancelled too.
    ''' </summary>
    Private ReadOnly closer As Timer = CancelDialogs()

    Public Sub New()
        ' SystemDrive is set for the whole process before the form is built, because the default
        ' path on btn5110def is expected to start with it.
        Environment.SetEnvironmentVariable("SystemDrive", drive)
        form = New frmMain()
        form.Show()
        ' DoEvents lets the events queued by Show run before any test reads the form.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        closer.Dispose()
    End Sub

    <Fact>
    Public Sub WindowOpensWithItsTexts()
        Dim version As Version = GetType(frmMain).Assembly.GetName().Version
        Assert.Equal("SytatoDocs", form.Text)
        ' The group title ends in r followed by the major and minor version of the assembly
        ' holding frmMain.
        Assert.Equal("5.1.9 to 5.1.10 File Update r" & version.Major & "." & version.Minor, form.grpbox519.Text)
        Assert.Equal(Today.ToLongDateString, form.lblDate.Text)
        Assert.Equal("Waiting...", form.lblStatus.Text)
        Assert.Equal("Default Target Path:   " & Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\SytatoDocsV\SDServer\Data\Files", form.btn519def.Text)
        Assert.Equal("Default Target Path:   " & drive & "\SytatoDocsV\SDServer\Data\Files", form.btn5110def.Text)
    End Sub

    <Fact>
    Public Sub EnteringOneGroupDisablesTheOtherAndResetRestoresBoth()
        ' Focus only queues the Enter event; DoEvents runs it so the other group is disabled
        ' before the checks.
        form.txt519.Focus()
        Application.DoEvents()
        Assert.False(form.grpbox5110.Enabled)
        Assert.True(form.grpbox519.Enabled)

        form.ResetToolStripMenuItem.PerformClick()
        Assert.True(form.grpbox5110.Enabled)
        Assert.True(form.grpbox519.Enabled)

        form.txt5110.Focus()
        Application.DoEvents()
        Assert.False(form.grpbox519.Enabled)
    End Sub

    <Fact>
    Public Sub DefaultChoicesSetTheWorkingFolder()
        form.btn5110def.PerformClick()
        Assert.Equal(drive & "\SytatoDocsV\SDServer\Data\Files", form.txtFolder.Text)
        Assert.Equal(form.txtFolder.Text, form.txt5110.Text)

        form.ResetToolStripMenuItem.PerformClick()
        form.btn519def.PerformClick()
        Assert.Equal(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) & "\SytatoDocsV\SDServer\Data\Files", form.txtFolder.Text)
        Assert.Equal(form.txtFolder.Text, form.txt519.Text)
    End Sub

    <Fact>
    Public Sub ExitClosesTheWindow()
        form.cmdExit.PerformClick()
        Assert.True(form.IsDisposed)

        ' Exit disposed the first form, so a second one is needed to try the menu's Exit item.
        Dim other As New frmMain()
        other.Show()
        other.ExitToolStripMenuItem.PerformClick()
        Assert.True(other.IsDisposed)
    End Sub
End Class
