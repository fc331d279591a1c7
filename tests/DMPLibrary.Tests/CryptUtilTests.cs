using System.Text;
using DMPLibrary.Tools;
using Xunit;

public class CryptUtilTests {
    static string Decrypt(byte[] crypted, string passphrase) =>
        Encoding.UTF8.GetString(CryptUtil.DecryptDataFromPassword_Aes(ref crypted, passphrase) ?? new byte[0]).Split('\0')[0];

    [Fact]
    public void PassphraseEncryptionRoundTripsAndNeedsTheSamePassphrase() {
        byte[] data = Encoding.UTF8.GetBytes("feuille de soins 0001");
        byte[] crypted = CryptUtil.EncryptDataFromPassword_Aes(ref data, "secret");
        Assert.Equal("Salted__", Encoding.ASCII.GetString(crypted, 0, 8));
        Assert.Equal("feuille de soins 0001", Decrypt(crypted, "secret"));
        Assert.NotEqual("feuille de soins 0001", Decrypt(crypted, "autre"));
    }
}
