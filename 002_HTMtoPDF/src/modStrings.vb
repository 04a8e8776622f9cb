Module modStrings

    ''' <summary>
    ''' Returns the text after the last strSearch, compared without regard to case, or "" if
    ''' strSearch is absent. E.g. "C:\a\b.ini" with "\" finds position 5 and returns "b.ini".
    ''' </summary>
    Public Function SubStrAfterLast(ByVal strInput As String, ByVal strSearch As String) As String

        Dim intLoc As Integer

        'search the string for the given input "strSearch".  InStrRev will return the location
        'of the last (or right) occurance of the input string within strInput.  The "Rev" in
        'InStrRev stands for "reverse", meaning that the search begins at the end of the string
        'and works backwards.

        intLoc = InStrRev(strInput, strSearch, , CompareMethod.Text)

        If intLoc > 0 Then

            'Once we find the last occurence of the string specified in "strSearch" we
            'know that the result will start after this point (we don't need to worry about the
            'length of "strSearch" because we use Len(strSearch) below).  The use of the Mid$
            'command is to get everything to the right of this point.
            SubStrAfterLast = Mid$(strInput, intLoc + Len(strSearch))

        Else

            'If strSearch was not fond inside strInput then return a Zero-Length string
            SubStrAfterLast = ""

        End If

    End Function
    ''' <summary>
    ''' Returns the text before the last strSearch, or the whole input if strSearch is absent. E.g.
    ''' "C:\a\b.ini" with "\" returns "C:\a". A path with no backslash comes back whole, and the
    ''' caller's "\HTM.ini" is appended to it.
    ''' </summary>
    Public Function SubStrBeforeLast(ByVal strInput As String, ByVal strSearch As String) As String

        Dim intLoc As Integer

        'search the string for the given input "strSearch".  InStrRev will return the location
        'of the last (or right) occurance of the input string within strInput.  The "Rev" in
        'InStrRev stands for "reverse", meaning that the search begins at the end of the string
        'and works backwards.

        intLoc = InStrRev(strInput, strSearch, , CompareMethod.Text)

        If intLoc > 0 Then

            'Once we find the last occurence of the string specified in "strSearch" we
            'know that the result will be all of the characters to the left but not including
            'this occurence.  The use of the Left$ command is to get everything to the left of
            'this point.
            SubStrBeforeLast = Left$(strInput, intLoc - 1)

        Else

            'If strSearch was not fond inside strInput then assume the whole of
            'strInput is wanted
            SubStrBeforeLast = strInput

        End If

    End Function

End Module
