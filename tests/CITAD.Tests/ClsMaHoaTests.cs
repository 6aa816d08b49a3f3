/*
 * Checks that a password encrypted by clsMaHoa for the config file is not left as plain text and
 * decrypts both with clsMaHoa and with CryptorEngine.
 */
using bririria.palmvein;
using CITAD.MaHoa;
using Xunit;

namespace CITAD.Tests
{
    public class ClsMaHoaTests
    {
        [Fact]
        public void PasswordEncryptedForWebConfigDecryptsWithThePalmVeinCipher()
        {
            string cipher = clsMaHoa.Encrypt("citad@123", true);
            Assert.NotEqual("citad@123", cipher);
            Assert.Equal("citad@123", clsMaHoa.Decrypt(cipher, true));
            Assert.Equal("citad@123", CryptorEngine.Decrypt(cipher, true));
        }
    }
}
