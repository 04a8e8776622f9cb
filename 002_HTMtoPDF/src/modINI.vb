Imports System.Text
Module modINI
    'used to read (and save)  the program's settings to an ini file

    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32" _
    Alias "WritePrivateProfileStringW" _
    (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, _
    ByVal lpFileName As String) As Integer

    Private Declare Function GetPrivateProfileString Lib "kernel32.dll" _
    Alias "GetPrivateProfileStringA" _
    (ByVal lpApplicationName As String, _
    ByVal lpKeyName As String, ByVal lpDefault As String, _
    ByVal lpReturnedString As StringBuilder, _
    ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' When the key or the file is missing, the API copies sDefault into the buffer, so the caller
    ''' gets its own default back as the result.
    ''' </summary>
    Function ReadINI(ByVal INIFile As String, ByVal Section As String, ByVal Key As String, ByVal sDefault As String) As String
        'read an INI file such as HTM.ini

        'A System.Text.StringBuilder object to store what is returned to us.
        'And values to be stored must be done so with a System.Text.StringBuilder
        Dim sb As New StringBuilder(256)

        ' The 256-character buffer holds at most 255 characters of value. Longer values come back
        ' cut short.
        Dim length As Integer = GetPrivateProfileString(Section, Key, _
                                            sDefault, sb, sb.Capacity, INIFile)

        ' A length of 0 means an empty value or an empty default, and both give String.Empty.
        If length > 0 Then
            Return sb.ToString.Substring(0, length)
        End If

        Return String.Empty
    End Function
    Public Sub writeIni(ByVal iniFileName As String, ByVal Section As String, ByVal ParamName As String, ByVal ParamVal As String)

        Dim lRtn As Integer
        'iniFileName = filename of the ini file to write variables to
        lRtn = WritePrivateProfileString(Section, ParamName, ParamVal, iniFileName)

    End Sub
End Module
