''' <summary>
''' Shared string helpers for case-insensitive searching and splitting, word casing, character
''' filtering for identifiers and file names, XML escaping, and light numeric parsing. No function
''' keeps state, so they can be called in any order; PCase2 only normalises separators before
''' handing off to PCase. Contains and the SubStr functions match without regard to case through
''' vbTextCompare, while StartsWith and EndsWith use the = operator and so follow the project's
''' Option Compare setting. When the search text is missing, the After variants return an empty
''' string but the Before variants return the whole input.
''' </summary>
Module modStrings

#Region "Strings"

#Region "Contains/StartsWith/EndsWith"

    ''' <summary>
    ''' An empty strSearch makes Left return "", so the result is True.
    ''' </summary>
    Function StartsWith(ByVal strInput As String, ByVal strSearch As String) As Boolean
        StartsWith = (Left(strInput, Len(strSearch)) = strSearch)
    End Function

    Function EndsWith(ByVal strInput As String, ByVal strSearch As String) As Boolean
        EndsWith = (Right(strInput, Len(strSearch)) = strSearch)
    End Function

    ''' <summary>
    ''' An empty strSearch makes InStr return the start position 1, so the result is True.
    ''' </summary>
    Function Contains(ByVal strInput As String, ByVal strSearch As String) As Boolean
        Contains = (InStr(1, strInput, strSearch, vbTextCompare) <> 0)
    End Function

#End Region

#Region "SubStr..."

    ''' <summary>
    ''' For example, ("Key=Value", "=") finds position 4, and Mid from 5 returns "Value".
    ''' </summary>
    Function SubStrAfter(ByVal strInput As String, ByVal strSearch As String) As String
        Dim lngPosn As Integer
        lngPosn = InStr(1, strInput, strSearch, vbTextCompare)
        If (lngPosn > 0) Then
            SubStrAfter = Mid(strInput, lngPosn + Len(strSearch))
        Else
            SubStrAfter = ""
        End If
    End Function

    ''' <summary>
    ''' For example, ("Key=Value", "=") returns "Key".
    ''' </summary>
    Function SubStrBefore(ByVal strInput As String, ByVal strSearch As String) As String
        Dim lngPosn As Integer
        lngPosn = InStr(1, strInput, strSearch, vbTextCompare)
        If (lngPosn > 0) Then
            SubStrBefore = Left(strInput, lngPosn - 1)
        Else
            SubStrBefore = strInput ' not found, copy entire string
        End If
    End Function

    ''' <summary>
    ''' Searching from the end: ("a\b\c.txt", "\") finds position 4 and returns "c.txt", while
    ''' SubStrBeforeLast returns "a\b".
    ''' </summary>
    Function SubStrAfterLast(ByVal strInput As String, ByVal strSearch As String) As String
        Dim lngPosn As Integer
        lngPosn = InStrRev(strInput, strSearch, , vbTextCompare)
        If (lngPosn > 0) Then
            SubStrAfterLast = Mid(strInput, lngPosn + Len(strSearch))
        Else
            SubStrAfterLast = ""
        End If
    End Function

    Function SubStrBeforeLast(ByVal strInput As String, ByVal strSearch As String) As String
        Dim lngPosn As Integer
        lngPosn = InStrRev(strInput, strSearch, , vbTextCompare)
        If (lngPosn > 0) Then
            SubStrBeforeLast = Left(strInput, lngPosn - 1)
        Else
            SubStrBeforeLast = strInput ' not found, copy entire string
        End If
    End Function

#End Region

    Function XmlEncode(ByVal s As String)
        ' & must be replaced first; doing it later would turn the & of &lt; into &amp;lt;.
        XmlEncode = Replace(Replace(Replace(Replace(Replace(s, "&", "&amp;"), "<", "&lt;"), ">", "&gt;"), "'", "&apos;"), """", "&quot;")
    End Function

    Function IsAlpha(ByVal str As String, Optional ByVal Ignore As Boolean = True) As Boolean
        Dim bAlpha As Boolean
        Dim i As Integer
        i = 1
        bAlpha = True
        ' The loop stops at the first failing character, and an empty string returns True. With
        ' Ignore at its default True, digits are accepted, so "abc123" passes but fails when
        ' Ignore is False.
        While i <= Len(str) And bAlpha = True
            If (Asc(UCase(Mid(str, i, 1))) < 65 Or Asc(UCase(Mid(str, i, 1))) > 90) Then
                ' ====  if the character isn't a-z then it's not alpha
                If (Ignore And IsNumeric(Mid(str, i, 1))) Then
                Else
                    bAlpha = False
                End If
            End If
            i = i + 1
        End While
        IsAlpha = bAlpha
    End Function

    ''' <summary>
    ''' For example, "file_update-utility" becomes "File Update Utility".
    ''' </summary>
    Function PCase2(ByVal strInput As String) As String
        strInput = Replace(strInput, "-", " ")
        strInput = Replace(strInput, "_", " ")
        PCase2 = PCase(strInput)
    End Function
    Function PCase(ByVal strInput) As String
        Dim lngStrtPosn As Object
        Dim lngSpacePosn As Object
        Dim strTemp As String
        lngStrtPosn = 1
        strTemp = ""

        ' A nonzero InStr position counts as True. Each pass uppercases the word's first character
        ' and lowercases the rest up to and including the space: for "hELLO wORLD" the space is at
        ' 6, so "H" and "ello " are emitted and scanning resumes at 7. Runs of spaces are kept.
        While InStr(lngStrtPosn, strInput, " ", vbTextCompare) ' are there any spaces?
            lngSpacePosn = InStr(lngStrtPosn, strInput, " ", vbTextCompare)
            strTemp = strTemp & UCase(Mid(strInput, lngStrtPosn, 1)) ' the first letter
            strTemp = strTemp & LCase(Mid(strInput, lngStrtPosn + 1, lngSpacePosn - lngStrtPosn)) ' the rest of the word
            lngStrtPosn = lngSpacePosn + 1
        End While

        ' Handles the text after the last space, or the whole string when there is no space.
        strTemp = strTemp & UCase(Mid(strInput, lngStrtPosn, 1)) ' the first letter
        strTemp = strTemp & LCase(Mid(strInput, lngStrtPosn + 1)) ' the rest
        PCase = strTemp
    End Function

    Function MakeAlphaOnly(ByVal strInput As String) As String
        Dim i As Integer
        Dim c As Integer
        Dim sTemp As String
        Dim strInput2 As String
        sTemp = ""

        ' Spaces become underscores first so that they survive the filter, which keeps only A–Z in
        ' either case and "_": "My File 2.txt" gives "My_File_txt".
        strInput2 = Replace(strInput, " ", "_")
        For i = 1 To Len(strInput2)
            c = Asc(UCase(Mid(strInput2, i, 1)))
            If ((c >= 65 And c <= 90) Or c = 95) Then
                sTemp = sTemp & Mid(strInput2, i, 1)
            End If
        Next
        MakeAlphaOnly = sTemp
    End Function

    Function EncodeFileName(ByVal strInput As String) As String
        Dim strReserved As String
        Dim i As Integer
        Dim strTemp As String
        strTemp = ""

        ' InStr treats this as a plain list of characters, not a pattern, so the brackets are
        ' removed too: "Report: Q1/Q2 [final].txt" gives "Report_Q1Q2_final.txt".
        strReserved = "[\/:*?""<>|]"
        For i = 1 To Len(strInput)
            If (InStr(strReserved, Mid(strInput, i, 1)) = 0) Then
                strTemp = strTemp & Mid(strInput, i, 1)
            End If
        Next i

        EncodeFileName = Replace(strTemp, " ", "_")
    End Function
#End Region

#Region "Data Formating"

    Function ParseDbl(ByVal vIn) As Double
        ' Input that IsNumeric rejects becomes 0, so CDbl does not raise an error.
        If (IsNumeric(vIn) = False) Then vIn = 0
        ParseDbl = CDbl(vIn)
    End Function

    Function UnFormatString(ByVal vStr As String)
        If (vStr = "") Then
            UnFormatString = ""
        Else
            ' Strips phone and currency punctuation: "(555) 123-4567" gives "5551234567". Minus
            ' signs are removed as well, so "-5" becomes "5".
            vStr = Replace(vStr, "-", "")
            vStr = Replace(vStr, " ", "")
            vStr = Replace(vStr, ")", "")
            vStr = Replace(vStr, "(", "")
            vStr = Replace(vStr, "$", "")
            vStr = Replace(vStr, ",", "")
            UnFormatString = vStr
        End If
    End Function

#End Region

End Module
