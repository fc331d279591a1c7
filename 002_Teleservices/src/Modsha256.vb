Option Compare Text

''' <summary>
''' Empreinte SHA-256 d'un texte (ses octets ASCII), en hexadécimal minuscule.
''' </summary>
Public Module Modsha256
    Public Function SHA256(ByVal texte As String) As String
        Using algo = System.Security.Cryptography.SHA256.Create()
            Dim empreinte As Byte() = algo.ComputeHash(System.Text.Encoding.ASCII.GetBytes(texte))
            Return String.Concat(empreinte.Select(Function(b) b.ToString("x2")))
        End Using
    End Function
End Module
