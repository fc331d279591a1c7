Imports TransCAM_Library
Imports Xunit

Public Class StreamUtilTests
    <Fact>
    Public Sub DeflateRoundTripsAndRejectsGarbage()
        Dim data = System.Text.Encoding.ASCII.GetBytes(New String("A"c, 1000) & "FSE")
        Dim comprime = TransCAM_Library.StreamUtil.CompressDeflate(data)
        Assert.True(comprime.Length < data.Length)
        Assert.Equal(data, TransCAM_Library.StreamUtil.DeCompressDeflate(comprime))
        Assert.Null(TransCAM_Library.StreamUtil.DeCompressDeflate({255, 255, 255, 255}))
    End Sub
End Class
