using System.Text;
using DMPLibrary.Tools;
using Xunit;

public class StreamUtilTests {
    [Fact]
    public void DeflateRoundTripsAndRejectsGarbage() {
        byte[] data = Encoding.ASCII.GetBytes(new string('A', 1000) + "FSE");
        byte[] comprime = StreamUtil.CompressDeflate(data);
        Assert.True(comprime.Length < data.Length);
        Assert.Equal(data, StreamUtil.DeCompressDeflate(comprime));
        Assert.Null(StreamUtil.DeCompressDeflate(new byte[] { 255, 255, 255, 255 }));
    }
}
