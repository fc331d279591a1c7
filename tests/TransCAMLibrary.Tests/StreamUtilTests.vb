Imports TransCAM_Library
Imports Xunit

Public Class StreamUtilTests
    <Fact>
    Public Sub DeflateRoundTripsAndRejectsGarbage()
        Dim data = System.Text.Encoding.ASCII.GetBytes(New String("A"c, 1000) & "FSE")
        Dim comprime = StreamUtil.CompressDeflate(data)
        Assert.True(comprime.Length < data.Length)
        Assert.Equal(data, StreamUtil.DeCompressDeflate(comprime))
        Assert.Null(StreamUtil.DeCompressDeflate({255, 255, 255, 255}))
    End Sub
End Class
