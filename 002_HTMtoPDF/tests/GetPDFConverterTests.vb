Imports System.IO
Imports System.Text.RegularExpressions
Imports EvoPdf.HtmlToPdf

''' <summary>
''' GetPDFConverter reads HTM.ini from the program's folder, so each test edits the HTM.ini that
''' the build copied there and puts the shipped one back afterwards.
''' </summary>
Public Class GetPDFConverterTests
    Implements IDisposable

    ''' <summary>
    ''' HTM.ini is looked for beside the assembly that contains modConvert, the folder
    ''' GetPDFConverter reads it from.
    ''' </summary>
    Private ReadOnly iniFile As String = Path.Combine(Path.GetDirectoryName(GetType(modConvert).Assembly.Location), "HTM.ini")
    ''' <summary>
    ''' The shipped text is read once per test instance, and xUnit builds one instance per test, so
    ''' every test starts from it.
    ''' </summary>
    Private ReadOnly shipped As String = File.ReadAllText(iniFile)

    ''' <summary>
    ''' Pairs come as key then value. Each replaces the whole "key=" line, with Multiline making ^
    ''' and $ match at line ends; a key not in the file leaves the text unchanged.
    ''' </summary>
    Private Sub SetKeys(ParamArray pairs As String())
        Dim text As String = shipped
        For i As Integer = 0 To pairs.Length - 1 Step 2
            text = Regex.Replace(text, "^" & pairs(i) & "=.*$", pairs(i) & "=" & pairs(i + 1), RegexOptions.Multiline)
        Next
        File.WriteAllText(iniFile, text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Puts the shipped file back after every test, whatever the test changed.
        File.WriteAllText(iniFile, shipped)
    End Sub

    <Fact>
    Public Sub ReadsHtmIniIntoTheConverter()
        SetKeys("Lic", "KEY-1", "pageSize", "Legal", "pageOrientation", "Landscape", "leftMargin", "18", "showHeader", "True", "title", "Contract")
        Dim converter As PdfConverter = modConvert.GetPDFConverter()
        Assert.Equal("KEY-1", converter.LicenseKey)
        Assert.Equal(PdfPageSize.Legal, converter.PdfDocumentOptions.PdfPageSize)
        Assert.Equal(PdfPageOrientation.Landscape, converter.PdfDocumentOptions.PdfPageOrientation)
        Assert.Equal(18.0F, converter.PdfDocumentOptions.LeftMargin)
        Assert.True(converter.PdfDocumentOptions.ShowHeader)
        Assert.Equal("Contract", converter.PdfDocumentInfo.Title)
    End Sub

    <Fact>
    Public Sub ConversionWritesAPdfWhosePageSizeFollowsHtmIni()
        SetKeys("pageSize", "A4", "pageOrientation", "Portrait")
        Dim htm As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".htm")
        Dim pdf As String = Path.ChangeExtension(htm, ".pdf")
        File.WriteAllText(htm, "<html><body><h1>Definition of a contract</h1></body></html>")

        modConvert.GetPDFConverter().SavePdfFromUrlToFile(htm, pdf)

        ' Code page 28591 maps each byte to one character, so the binary parts of the PDF read
        ' without loss.
        Dim content As String = File.ReadAllText(pdf, Text.Encoding.GetEncoding(28591))
        Assert.StartsWith("%PDF", content)
        ' 595 by 842 points is A4 portrait, matched with or without a decimal part.
        Assert.Matches("/MediaBox \[0 0 595(\.0+)? 842(\.0+)?\]", content)
    End Sub

    <Fact>
    Public Sub PageSizeThatIsNotAMemberNameThrows()
        ' The lowercase spelling is expected to make GetPDFConverter throw ArgumentException.
        SetKeys("pageSize", "letter")
        Assert.Throws(Of ArgumentException)(Function() modConvert.GetPDFConverter())
    End Sub
End Class
