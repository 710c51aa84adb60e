''' <summary>
''' Keyed reversible cipher for the passwords kept in the options and the database: the UTF-8 text
''' is XORed with a SHA-256 keystream made from the key, and the result is written as Base64, so it
''' fits an XML attribute and a TEXT column. Decrypting with the key that encrypted gives the text
''' back.
''' </summary>
Public Class Encoder

    Private ReadOnly _Kljuc As Byte()

    Public Sub New(ByVal kljuc As String)
        _Kljuc = Text.Encoding.UTF8.GetBytes(kljuc)
    End Sub

    Public Function EnigmaEncrypt(ByVal tekst As String) As String
        Return Convert.ToBase64String(Mijesaj(Text.Encoding.UTF8.GetBytes(tekst)))
    End Function

    Public Function EnigmaDecrypt(ByVal sifra As String) As String
        Return Text.Encoding.UTF8.GetString(Mijesaj(Convert.FromBase64String(sifra)))
    End Function

    Private Function Mijesaj(ByVal podatci As Byte()) As Byte()
        Dim rezultat(podatci.Length - 1) As Byte
        Using sha As Security.Cryptography.SHA256 = Security.Cryptography.SHA256.Create()
            Dim blok As Byte() = Nothing
            For i As Integer = 0 To podatci.Length - 1
                If i Mod 32 = 0 Then
                    Dim ulaz As Byte() = _Kljuc.Concat(BitConverter.GetBytes(i \ 32)).ToArray()
                    blok = sha.ComputeHash(ulaz)
                End If
                rezultat(i) = podatci(i) Xor blok(i Mod 32)
            Next
        End Using
        Return rezultat
    End Function

End Class
