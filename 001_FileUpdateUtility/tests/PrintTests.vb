Imports System.Drawing.Printing
Imports System.IO

''' <summary>
''' File > PrintForm on the printer stand-in (stubs/printer/setup.sh), which must be the default
''' printer before the tests start.
''' </summary>
Public Class PrintTests

    ' The file that the default CUPS queue writes to, from "device for NAME: [file:]///path".
    Private Shared Function PrinterOutput() As String
        Dim lpstat As New ProcessStartInfo("lpstat", "-v " & New PrinterSettings().PrinterName) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(lpstat)
            Dim device As String = p.StandardOutput.ReadToEnd()
            Return "/" & device.Substring(device.IndexOf(": ") + 2).Replace("file:", "").Trim().TrimStart("/"c)
        End Using
    End Function

    <Fact>
    Public Sub PrintFormSendsAPageToTheDefaultPrinter()
        Dim output As String = PrinterOutput()
        File.Delete(output)

        Using form As New frmMain()
            form.Show()
            Application.DoEvents()
            form.ToolStripMenuItem1.PerformClick()
        End Using

        Dim content As String = ""
        Dim deadline As Date = Now.AddSeconds(60)
        Do Until content.Contains("%%EOF") OrElse Now > deadline
            Threading.Thread.Sleep(500)
            If File.Exists(output) Then content = File.ReadAllText(output, Text.Encoding.GetEncoding(28591))
        Loop
        Assert.Contains("%PDF", content)
        Assert.Matches("/Type\s*/Page[^s]", content)
    End Sub
End Class
