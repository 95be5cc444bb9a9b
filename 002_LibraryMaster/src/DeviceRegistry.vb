''' <summary>
''' Reads the device registry, where the install wizard leaves the activation values.
''' </summary>
Public Class DeviceRegistry

    Public Const HKEY_CURRENT_USER As Integer = &H80000001

    ''' <summary>
    ''' Gives the value's text, or "" when the key or the value is missing.
    ''' </summary>
    Public Shared Function GetRegistryKey(ByVal hKey As Integer, ByVal strSubKey As String, ByVal strValueName As String) As String
        Using objKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(CType(hKey, Microsoft.Win32.RegistryHive), Microsoft.Win32.RegistryView.Default).OpenSubKey(strSubKey)
            If objKey Is Nothing Then Return ""
            Return CStr(objKey.GetValue(strValueName, ""))
        End Using
    End Function

End Class
