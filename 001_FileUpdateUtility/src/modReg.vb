' Reads one registry value as a string from the hive chosen by Hive. It returns "" when the key or
' value is missing and puts the reason in ErrInfo.
Imports Microsoft.Win32

Module modReg

    Function RegValue( _
            ByVal Hive As RegistryHive, _
            ByVal Key As String, ByVal ValueName As String, _
            Optional ByRef ErrInfo As String = "") As String

        Dim HiveKey As RegistryKey, SubKey As RegistryKey
        Dim ReturnValue As String = ""

        'assign the hive
        HiveKey = Registry.CurrentUser
        Select Case Hive
            Case RegistryHive.ClassesRoot
                HiveKey = Registry.ClassesRoot
            Case RegistryHive.CurrentConfig
                HiveKey = Registry.CurrentConfig
            Case RegistryHive.CurrentUser
                HiveKey = Registry.CurrentUser
            Case RegistryHive.DynData
                HiveKey = Registry.DynData
            Case RegistryHive.LocalMachine
                HiveKey = Registry.LocalMachine
            Case RegistryHive.PerformanceData
                HiveKey = Registry.PerformanceData
            Case RegistryHive.Users
                HiveKey = Registry.Users
        End Select

        'read value
        Try
            SubKey = HiveKey.OpenSubKey(Key)
            If SubKey IsNot Nothing Then
                ' CStr turns a missing value (Nothing) into "".
                ReturnValue = CStr(SubKey.GetValue(ValueName))
                SubKey.Close()
            End If
        Catch ex As Exception
            ErrInfo = ex.Message
        Finally
            ' This message is set only when ErrInfo is still empty, so an exception message is
            ' kept. An existing value that is an empty string also sets it.
            If ErrInfo = "" And ReturnValue = "" Then ErrInfo = "No value found for requested registry key"
        End Try

        Return ReturnValue
    End Function

End Module
