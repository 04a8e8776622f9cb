Imports System.IO
Module HTMtoPDF

    Sub Main()
        'At the command line only, use arg 1 [ space ] arg 2.
        'arg 1 is the just the name of the htm file w/o extension , used for temp file naming
        'arg 2 is the full path of the html file to convert to PDF
        'e.g. commandline example  ... HTMtoPDF.exe "Definition of a contract" "C:\windows\temp\List_297620_2014_448.htm" "C:\windows\temp\List_297620_2014_448.pdf"
        Dim OPpath As String = Reflection.Assembly.GetExecutingAssembly().Location
        OPpath = SubStrBeforeLast(OPpath, "\")
        Dim PDFini As String = OPpath & "\HTM.ini"

        Dim s() As String
        s = System.Environment.GetCommandLineArgs()
        Dim i As Short
        Dim objPDFConverter As EvoPdf.HtmlToPdf.PdfConverter


        Dim winTitle As String
        winTitle = ""
        Dim docs As String
        Dim inFile As String
        Dim outFile As String
        docs = ""
        inFile = ""
        outFile = ""

        ' Index 0 is the program's own path, so it is scanned too. Arguments are matched by their
        ' text, not by position: the last one containing ".htm" or ".pdf" wins, and ".htm" also
        ' matches ".html".
        For i = 0 To UBound(s)
            docs = docs & " " & s(i)
            If InStr(s(i), ".htm") > 0 Then
                inFile = (s(i))
            End If
            If InStr(s(i), ".pdf") > 0 Then
                outFile = (s(i))
            End If

            If winTitle = "" Then
                If InStr(s(i), "SDVDOCS") > 0 Then
                    winTitle = Replace(s(i), " ", " ")
                End If
            End If
        Next


        Try          'Input file URL and output file nameusage see above for syntex for both (can use both as command line parameters)
            ' HTM.ini is read inside the Try, so a missing or bad setting shows in the message box.
            objPDFConverter = modConvert.GetPDFConverter
            'SavePdfFromUrlToFile(string urlToConvert, string outPdfFile)
            objPDFConverter.SavePdfFromUrlToFile(inFile, outFile)
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Leaving here skips the open and the delete, so a failed conversion keeps the source
            ' HTML file.
            Exit Sub
        End Try

        'finally, launch the new PDF with the default sys editor (kinda)...
        Process.Start(outFile)

        'delete the work file htm after PDF is done
        Kill((inFile))

    End Sub

End Module
