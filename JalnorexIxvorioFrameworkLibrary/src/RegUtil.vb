Imports Microsoft.Win32

Public Class RegUtil
    ''' <summary>
    ''' The string value of name under HKEY_CURRENT_USER\Software\JalnorexSoftware\ePAP\section,
    ''' or an empty string where the key or the value is not there.
    ''' </summary>
    Public Shared Function GetSettingString(ByVal name As String, ByVal section As String) As String
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\JalnorexSoftware\ePAP\" & section)
            If key Is Nothing Then
                Return ""
            End If
            Return CStr(key.GetValue(name, ""))
        End Using
    End Function
End Class
