'Summary: Stand-in for PasswordDeriveBytes.CryptDeriveKey, which calls the Windows CryptoAPI;
'         under Mono that member throws NotSupportedException, so the encrypted wrappers call
'         this one. It derives the key as CryptDeriveKey does for ("RC2", "SHA1", keySize): the
'         SHA-1 hash of the password's UTF-8 bytes, cut to the key's length.
Friend Module CryptoApi

    Public Function CryptDeriveKey(ByVal password As String, ByVal keySize As Integer) As Byte()
        Dim sha As New System.Security.Cryptography.SHA1Managed()
        Dim hash As Byte() = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(password))
        Dim key(keySize \ 8 - 1) As Byte
        System.Array.Copy(hash, key, key.Length)
        Return key
    End Function
End Module
