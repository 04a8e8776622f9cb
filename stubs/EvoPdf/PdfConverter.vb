' Stand-in for the EvoPdf HTML to PDF library, which no package registry serves. It holds only
' the members that HTMtoPDF calls and hands the rendering to Debian's wkhtmltopdf, passing the
' page size, orientation, margins and title. It holds LicenseKey but takes no key as valid, so
' every PDF it writes is marked as an evaluation copy.
Imports System.IO

Namespace HtmlToPdf

    Public Enum PdfPageSize
        Letter
        Legal
        A4
    End Enum

    Public Enum PdfPageOrientation
        Portrait
        Landscape
    End Enum

    Public Enum PdfCompressionLevel
        NoCompression
        Normal
    End Enum

    Public Class PdfDocumentOptions
        Public Property PdfPageSize As PdfPageSize
        Public Property PdfPageOrientation As PdfPageOrientation
        Public Property PdfCompressionLevel As PdfCompressionLevel
        Public Property ShowHeader As Boolean
        Public Property ShowFooter As Boolean
        ' Margins are in points.
        Public Property LeftMargin As Single
        Public Property RightMargin As Single
        Public Property TopMargin As Single
        Public Property BottomMargin As Single
        Public Property EmbedFonts As Boolean
        Public Property FitHeight As Boolean
        Public Property FitWidth As Boolean
        Public Property AutoSizePdfPage As Boolean
        Public Property StretchToFit As Boolean
    End Class

    Public Class PdfDocumentInfo
        Public Property AuthorName As String
        Public Property Subject As String
        Public Property Title As String
    End Class

    Public Class PdfConverter
        Public Property LicenseKey As String
        Public ReadOnly Property PdfDocumentOptions As New PdfDocumentOptions
        Public ReadOnly Property PdfDocumentInfo As New PdfDocumentInfo

        ' The viewport size is not passed on: Debian's wkhtmltopdf has no viewport option.
        Public Sub New(ByVal width As Integer, ByVal height As Integer)
        End Sub

        Public Sub SavePdfFromUrlToFile(ByVal url As String, ByVal outFile As String)
            ' No licence key is accepted: a style sheet puts the evaluation mark on every page.
            Dim markCss As String = Path.GetTempFileName()
            File.WriteAllText(markCss, "body::before { content: ""Evaluation copy - unlicensed HTML to PDF converter""; display: block; color: red; }")

            Dim o As PdfDocumentOptions = PdfDocumentOptions
            ' wkhtmltopdf takes the margins in millimetres.
            Dim args As String = String.Format(Globalization.CultureInfo.InvariantCulture, "--quiet -s {0} -O {1} -T {2}mm -B {3}mm -L {4}mm -R {5}mm", o.PdfPageSize, o.PdfPageOrientation, o.TopMargin * 25.4 / 72, o.BottomMargin * 25.4 / 72, o.LeftMargin * 25.4 / 72, o.RightMargin * 25.4 / 72)
            If o.PdfCompressionLevel = PdfCompressionLevel.NoCompression Then args &= " --no-pdf-compression"
            If PdfDocumentInfo.Title <> "" Then args &= " --title """ & PdfDocumentInfo.Title & """"
            args &= " --user-style-sheet """ & markCss & """ """ & url & """ """ & outFile & """"

            Dim info As New ProcessStartInfo("wkhtmltopdf", args)
            info.UseShellExecute = False
            info.RedirectStandardError = True
            Dim errors As String
            Using p As Process = Process.Start(info)
                errors = p.StandardError.ReadToEnd()
                p.WaitForExit()
                File.Delete(markCss)
                If p.ExitCode <> 0 Then Throw New Exception("wkhtmltopdf: " & errors.Trim())
            End Using
        End Sub
    End Class
End Namespace
