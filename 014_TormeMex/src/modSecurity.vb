''' <summary>
''' Hashes text plus salt with SHA-1 and makes random salts, both returned as lowercase hex.
''' </summary>
Public Module modSecurity
    Public Function HashAndSalt(str As String, salt As String) As String
        Dim SHA As New Security.Cryptography.SHA1CryptoServiceProvider()
        Dim bytes = System.Text.Encoding.ASCII.GetBytes(str & salt)
        bytes = SHA.ComputeHash(bytes)
        Return ByteArrayToString(bytes)
    End Function

    Public Function GetFreshSalt() As String
        Dim rng As New Security.Cryptography.RNGCryptoServiceProvider()
        ' Bounds 0 to 41 give 42 bytes, so the salt is 84 hex characters.
        Dim bytes(41) As Byte
        rng.GetBytes(bytes)
        Return ByteArrayToString(bytes)
    End Function

    Public Function ByteArrayToString(b As Byte()) As String
        ' Two hex digits per byte: {10, 255} gives "0aff".
        Return b.Aggregate(Of String)("", Function(current, cb) current & cb.ToString("x2"))
    End Function
End Module
