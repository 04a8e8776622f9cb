Module modConvert

    ''' <summary>
    ''' Every call reads HTM.ini again from the program's folder. A missing key falls back to the
    ''' default passed in, but that default reaches ReadINI as text, e.g. 0 as "0" and False as
    ''' "False", and is converted back on assignment.
    ''' </summary>
    Public Function GetPDFConverter() As EvoPdf.HtmlToPdf.PdfConverter
        'Gets PDF page sixe, margins, page order and the EVO license from HTM.ini
        Dim OPpath As String = Reflection.Assembly.GetExecutingAssembly().Location
        OPpath = SubStrBeforeLast(OPpath, IO.Path.DirectorySeparatorChar)
        Dim PDFini As String = OPpath & "\HTM.ini"

        Dim sPDFLic As String
        Dim sPDFo As String
        Dim H As Integer, w As Integer
        Dim sPDFs As String
        Dim sPDFc As String

        Dim oPDFc As EvoPdf.HtmlToPdf.PdfConverter
        sPDFLic = modINI.ReadINI(PDFini, "App", "Lic", "")
        ' A key that is present with an empty value comes back as an empty string, and converting
        ' that to Integer throws.
        w = modINI.ReadINI(PDFini, "Page", "vWidth", 0)  'viewport width 1024 / 1280? "Viewport Width is the width of the created PDF. The viewport width will be rendered to this PDF page width.
        H = modINI.ReadINI(PDFini, "Page", "vHeight", 0) ' and scaled if necessary in order to fit. By using the default value of viewport width, which is 1024 pixels, the created PDF will in most cases provide the best visual results.

        oPDFc = New EvoPdf.HtmlToPdf.PdfConverter(w, H)    'Try using your license string in the following code line or just assign it to .LicenseKey property of the PdfConverter class instance.
        oPDFc.LicenseKey = sPDFLic

        sPDFs = modINI.ReadINI(PDFini, "Page", "pageSize", "")
        ' Enum.Parse needs a member name, matched case-sensitively, or a number. A missing key
        ' gives an empty string, which throws, so pageSize, pageOrientation and compressionLevel
        ' must all be set.
        oPDFc.PdfDocumentOptions.PdfPageSize = CType(System.Enum.Parse(GetType(EvoPdf.HtmlToPdf.PdfPageSize), sPDFs), EvoPdf.HtmlToPdf.PdfPageSize)

        sPDFo = modINI.ReadINI(PDFini, "Page", "pageOrientation", "")
        oPDFc.PdfDocumentOptions.PdfPageOrientation = CType(System.Enum.Parse(GetType(EvoPdf.HtmlToPdf.PdfPageOrientation), sPDFo), EvoPdf.HtmlToPdf.PdfPageOrientation)



        sPDFc = modINI.ReadINI(PDFini, "Page", "compressionLevel", "")
        oPDFc.PdfDocumentOptions.PdfCompressionLevel = CType(System.Enum.Parse(GetType(EvoPdf.HtmlToPdf.PdfCompressionLevel), sPDFc), EvoPdf.HtmlToPdf.PdfCompressionLevel)


        ' Boolean keys accept any text VB can convert, such as "True", "False" or a number. Other
        ' text throws.
        oPDFc.PdfDocumentOptions.ShowHeader = modINI.ReadINI(PDFini, "Page", "showHeader", False)
        oPDFc.PdfDocumentOptions.ShowFooter = modINI.ReadINI(PDFini, "Page", "showFooter", False)

        oPDFc.PdfDocumentOptions.LeftMargin = modINI.ReadINI(PDFini, "Page", "leftMargin", 0)
        oPDFc.PdfDocumentOptions.RightMargin = modINI.ReadINI(PDFini, "Page", "rightMargin", 0)
        oPDFc.PdfDocumentOptions.TopMargin = modINI.ReadINI(PDFini, "Page", "topMargin", 0)
        oPDFc.PdfDocumentOptions.BottomMargin = modINI.ReadINI(PDFini, "Page", "bottomMargin", 0)

        oPDFc.PdfDocumentOptions.EmbedFonts = modINI.ReadINI(PDFini, "Page", "embedFonts", True) 'eliminated garbage at top of page
        oPDFc.PdfDocumentOptions.FitHeight = modINI.ReadINI(PDFini, "Page", "fitHeight", False) 'fit multipage, string all on 1 page, false for paginated
        oPDFc.PdfDocumentOptions.FitWidth = modINI.ReadINI(PDFini, "Page", "fitWidth", False) 'fit multipage, string all on 1 page, false for paginated
        oPDFc.PdfDocumentOptions.AutoSizePdfPage = modINI.ReadINI(PDFini, "Page", "autoSizePDFPage", False) 'sort of negates .pdfdocumentoptions.pageorientation setting
        oPDFc.PdfDocumentOptions.StretchToFit = modINI.ReadINI(PDFini, "Page", "stretchToFit", False)

        ' Missing document details leave empty strings rather than no value.
        oPDFc.PdfDocumentInfo.AuthorName = modINI.ReadINI(PDFini, "Page", "authorName", "")
        oPDFc.PdfDocumentInfo.Subject = modINI.ReadINI(PDFini, "Page", "subject", "")
        oPDFc.PdfDocumentInfo.Title = modINI.ReadINI(PDFini, "Page", "title", "")

        Return oPDFc
    End Function
End Module
