using System;
using bririria.palmvein;

namespace CITAD.MaHoa
{
    /// <summary>
    /// Encrypts and decrypts the passwords kept in web.config ("password", "password_gtw").
    /// The cipher is the one the palm-vein library already holds (CryptorEngine).
    /// </summary>
    public class clsMaHoa
    {
        public static string Encrypt(string toEncrypt, bool useHashing)
        {
            return CryptorEngine.Encrypt(toEncrypt, useHashing);
        }

        public static string Decrypt(string cipherString, bool useHashing)
        {
            return CryptorEngine.Decrypt(cipherString, useHashing);
        }
    }
}
