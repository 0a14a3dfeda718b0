Friend Module Encryption

    ''' <summary>Utility function for generating a random salt value</summary>
    ''' <param name="isize">Length of salt value</param>
    ''' <returns>Generated salt</returns>
    Function CreateSalt(ByVal isize As Integer) As String
        Dim rng = New Security.Cryptography.RNGCryptoServiceProvider()
        Dim buff = New Byte(isize) {}
        rng.GetBytes(buff)
        Return Convert.ToBase64String(buff)
    End Function

    ''' <summary>Generates a hashed digest value using a password and salt</summary>
    ''' <param name="strSalt">Salt value</param>
    ''' <param name="strPassword">Password text</param>
    ''' <returns>The hash value</returns>
    Function GenerateHashDigest(ByVal strSalt As String, ByVal strPassword As String) As String
        Dim strPlainText As String
        strPlainText = strPassword & strSalt
        Dim plainTextBytes As Byte() =
                New System.Text.UnicodeEncoding().GetBytes(strPlainText)
        Dim sha1 As New Security.Cryptography.SHA1CryptoServiceProvider
        Dim hashBytes As Byte() = sha1.ComputeHash(plainTextBytes)
        'And return a base64 encode string of the hashBytes
        Return Convert.ToBase64String(hashBytes)
    End Function

End Module
