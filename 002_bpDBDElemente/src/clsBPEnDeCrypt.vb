Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Encrypts the DBD-BIM login data that AldeTra.INI keeps, for the current user of this machine
''' (the operating system's data protection), and decrypts it again. The stored form is Base64.
''' </summary>
Public Class clsBPEnDeCrypt

    Public Function EncryptData(ByVal parText As String) As String
        If String.IsNullOrEmpty(parText) Then Return ""
        Return Convert.ToBase64String(ProtectedData.Protect(Encoding.UTF8.GetBytes(parText), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' An empty entry gives "". Text that was not encrypted for this user throws.
    ''' </summary>
    Public Function DecryptData(ByVal parText As String) As String
        If String.IsNullOrEmpty(parText) Then Return ""
        Return Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(parText), Nothing, DataProtectionScope.CurrentUser))
    End Function

End Class
