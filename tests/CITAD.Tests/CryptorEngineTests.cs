/*
 * Sends Vietnamese text through CryptorEngine and back with the flag true, and checks that the
 * cipher differs from the text.
 */
using bririria.palmvein;
using Xunit;

namespace CITAD.Tests
{
    public class CryptorEngineTests
    {
        [Fact]
        public void EncryptThenDecryptGivesTheText()
        {
            string cipher = CryptorEngine.Encrypt("Mật khẩu 123", true);
            Assert.NotEqual("Mật khẩu 123", cipher);
            Assert.Equal("Mật khẩu 123", CryptorEngine.Decrypt(cipher, true));
        }
    }
}
