' Stand-in for the maker's framework (FenbeNix.Net): registry services over HKCU.
Imports Microsoft.Win32

Namespace FenbeNix.Net

    ''' <summary>Every value is kept as text under HKCU\key.</summary>
    Public Module ssRegistryServices

        Public Sub ssCreateKeyInHKCU(strKey As String)
            Registry.CurrentUser.CreateSubKey(strKey).Close()
        End Sub

        ''' <summary>Returns the stored value, or the default when the key or value is absent;
        ''' with blnWriteDefault the default is stored when absent.</summary>
        Public Function ssReadKeyInHKCU(strKey As String, strValueName As String, objDefault As Object, blnWriteDefault As Boolean) As String
            Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey(strKey)
                Dim objValue As Object = If(rk Is Nothing, Nothing, rk.GetValue(strValueName))
                If objValue IsNot Nothing Then Return CStr(objValue)
            End Using
            If blnWriteDefault Then ssWriteKeyInHKCU(strKey, strValueName, objDefault)
            Return CStr(objDefault)
        End Function

        Public Sub ssWriteKeyInHKCU(strKey As String, strValueName As String, objValue As Object)
            Using rk As RegistryKey = Registry.CurrentUser.CreateSubKey(strKey)
                rk.SetValue(strValueName, If(objValue Is Nothing, "", CStr(objValue)))
                rk.Flush()
            End Using
        End Sub

    End Module

End Namespace
