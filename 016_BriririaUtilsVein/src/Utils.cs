/*
 * Converts palm-vein templates from text to bytes and builds encrypted, checksummed packages from
 * them. Text is turned into ASCII bytes by StringToByte and handed to native AES.dll routines that
 * convert, and in one method decrypt, it into a binary template. CreatePackge writes a header and
 * one or two templates into a zeroed buffer laid out by the widths in Data, stores an MD5 of that
 * buffer at the start of the reserve area and encrypts it natively; CheckData repeats the checksum
 * step on a plaintext package.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Security.Principal;

namespace Bririria.Utils.Vein
{
    public class Utils
    {
        [DllImport("AES.dll")]
        public static extern void ConvertCharToBinary(byte[] veinInput, byte[] veinOutput, int iLength);
        [DllImport("AES.dll")]
        public static extern void DecryptVeinData(byte[] veinHandIN, byte[] veinHandOUT);
        [DllImport("AES.dll")]
        public static extern void EncryptData(byte[] dataIn, byte[] dataOut, int iLength);

        #region convert
        /// <summary>
        /// Each hand gets its own MD5, and BitConverter.ToString renders each 16-byte hash as 47
        /// characters such as "0A-FF-…", so the result is 94 characters with nothing between the
        /// right and left parts.
        /// </summary>
        public string EncodeVein(byte[] veinRight, byte[] veinLeft)
        {
            byte[] fptr_right;
            byte[] fptr_left;

            MD5 md5right = new MD5CryptoServiceProvider();
            MD5 md5left = new MD5CryptoServiceProvider();
           
            fptr_right = md5right.ComputeHash(veinRight);
            fptr_left = md5left.ComputeHash(veinLeft);

            return BitConverter.ToString(fptr_right) + BitConverter.ToString(fptr_left);
        }

        public byte[] ConvertStringToByte(string strVeinData)
        {
            // Converts and decrypts 2496 bytes (PALMVEIN_LENGTH plus 28) natively, then returns
            // only the first 2468, dropping the last 28.
            int iLength = Data.PALMVEIN_LENGTH + 28;
            int iLength2 = Data.PALMVEIN_LENGTH;
            byte[] bytetmp = new byte[iLength2];
            byte[] byteDecrypt = new byte[iLength];
            byte[] byte2 = new byte[iLength];
            byte[] Byte1 = new byte[iLength * 2];
            // Byte1 becomes the ASCII bytes of the string itself, so its length follows the input
            // rather than the size allocated above; non-ASCII characters become '?'.
            Byte1 = StringToByte(strVeinData);

            ConvertCharToBinary(Byte1, byte2, iLength);
            DecryptVeinData(byte2, byteDecrypt);

            for (int i = 0; i < Data.PALMVEIN_LENGTH; i++)
            {
                bytetmp[i] = byteDecrypt[i];
            }
            return bytetmp;
        }

        /// <summary>
        /// Same as ConvertStringToByte without DecryptVeinData: the first 2468 of the 2496
        /// converted bytes are returned as ConvertCharToBinary produced them.
        /// </summary>
        public byte[] ConvertStringToByte1(string strVeinData)
        {
            int iLength = Data.PALMVEIN_LENGTH + 28;
            int iLength2 = Data.PALMVEIN_LENGTH;
            byte[] bytetmp = new byte[iLength2];
            byte[] byteDecrypt = new byte[iLength];
            byte[] byte2 = new byte[iLength];
            byte[] Byte1 = new byte[iLength * 2];
            Byte1 = StringToByte(strVeinData);

            ConvertCharToBinary(Byte1, byte2, iLength);

            for (int i = 0; i < Data.PALMVEIN_LENGTH; i++)
            {
                bytetmp[i] = byte2[i];
            }
            return bytetmp;
        }

        /// <summary>
        /// Converts exactly iLength bytes, with no decryption, and returns a copy of them.
        /// </summary>
        public byte[] ConvertStringToByteLength(string strVeinData, int iLength)
        {
            int iLength1 = iLength;
            int iLength2 = iLength;
            byte[] bytetmp = new byte[iLength];
            byte[] byteDecrypt = new byte[iLength];
            byte[] byte2 = new byte[iLength];
            byte[] Byte1 = new byte[iLength * 2];
            Byte1 = StringToByte(strVeinData);

            ConvertCharToBinary(Byte1, byte2, iLength1);

            for (int i = 0; i < iLength; i++)
            {
                bytetmp[i] = byte2[i];
            }
            return bytetmp;
        }

        /// <summary>
        /// Converts PALMVEIN_LENGTH bytes and returns the native output array itself, with no extra
        /// 28 bytes and no decryption.
        /// </summary>
        public byte[] VeinStringToByte(string strVeinData)
        {
            int iLength = Data.PALMVEIN_LENGTH;
            byte[] byte2 = new byte[iLength];
            byte[] Byte1 = new byte[iLength * 2];
            Byte1 = StringToByte(strVeinData);

            ConvertCharToBinary(Byte1, byte2, iLength);
            return byte2;
        }

        /// <summary>
        /// Returns the current Windows identity's account name, not a machine name.
        /// </summary>
        public string GetNameComputer()
        {
            WindowsIdentity thisIdentity = WindowsIdentity.GetCurrent();
            return thisIdentity.Name.ToString();
        }

        #endregion

        #region Check
        /// <summary>
        /// Returns the 16-byte MD5 of the whole array; both the package checksum and its check go
        /// through here.
        /// </summary>
        public static byte[] EncodeData(byte[] data)
        {
            byte[] mye;
            // Using MD5 to hash
            MD5 md5 = new MD5CryptoServiceProvider();
            mye = md5.ComputeHash(data);
            return mye;
        }

        /// <summary>
        /// The checksum sits in the 16 bytes at offset 84 (1 + 10 + 73); they are zeroed in a
        /// clone, the clone is hashed and the hash is compared with the stored bytes. Returns 0 on
        /// a match, 1 at the first difference; the caller's array is unchanged.
        /// </summary>
        public int CheckData(byte[] data)
        {
            byte[] code = new byte[16];
            int offset = Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + Data.USERNAME_LENGTH;
            byte[] copy = (byte[])data.Clone();
            for (int i = 0; i < 16; i++)
                copy[offset + i] = 0;
            code = EncodeData(copy);

            for (int i = 0; i < 16; i++)
                if (code[i] != data[offset + i])
                    return (1);
            return (0);
        }
        #endregion


        #region veinpackage
        /* Convert từ string sang byte */
        public static byte[] StringToByte(string data)
        {
            ASCIIEncoding asciiEnc = new ASCIIEncoding();
            return asciiEnc.GetBytes(data);
        }

        /* Tạo gói dữ liệu theo format quy định */
        public byte[] CreatePackge(string UserID, byte[] veinRight,byte[] veinLeft)
        {
            // Tinh toan cac vi tri
            Data.VEIN_DATA_PACKAGE package = new Data.VEIN_DATA_PACKAGE();
            package.Service_Code = 2; //2 là verify;1 là enroll
            package.Software_Code = "SW03";

            package.Username = UserID;

            package.VeinRight = new byte[Data.PALMVEIN_LENGTH];
            package.VeinLeft = new byte[Data.PALMVEIN_LENGTH];
            package.VeinRight = veinRight;
            package.VeinLeft = veinLeft;

            // The fresh buffer is all zero, so the reserve area, the tail after 5120 and any
            // unwritten field bytes stay zero and are hashed as zeros.
            byte[] des = new byte[Data.VEIN_DATA_PACKAGE_LENGTH];
            byte[] src = new byte[Data.VEIN_DATA_PACKAGE_LENGTH];
            des[0] = 1;
           
            byte[] strtString;
            /* Packet software code to package */
            strtString = new byte[Data.SOFTWARE_CODE_LENGTH];
            // Only the 4 bytes of "SW03" are copied from offset 1; the rest of the 10-byte field
            // stays zero.
            strtString = StringToByte(package.Software_Code);
            for (int i = 0; i < strtString.Length; i++)
            {
                des[Data.SERVICE_CODE_LENGTH + i] = strtString[i];
            }

            strtString = new byte[Data.USERNAME_LENGTH];
            // The username's ASCII bytes start at offset 11; a null UserID makes GetBytes throw
            // ArgumentNullException.
            strtString = StringToByte(package.Username);
            for (int i = 0; i < strtString.Length; i++)
            {
                des[Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + i] = strtString[i];
            }

            // Right template goes to 184 and left to 2652; each input needs at least 2468 bytes or
            // the indexer throws IndexOutOfRangeException.
            for (int i = 0; i < Data.PALMVEIN_LENGTH; i++)
            {
                des[Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + Data.USERNAME_LENGTH + Data.RESERVE_LENGTH + i] = package.VeinRight[i];
                des[Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + Data.USERNAME_LENGTH + Data.RESERVE_LENGTH + Data.PALMVEIN_LENGTH + i] = package.VeinLeft[i];
            }

            // Tinh toan ma kiem tra tren phan du lieu ma ket the tren package
            byte[] mye = new byte[16];
            // Hashed while the checksum slot is still zero, then written at offset 84, which is
            // why CheckData can recompute it by zeroing the same 16 bytes.
            mye = EncodeData(des);
            for (int i = 0; i < 16; i++)
                des[Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + Data.USERNAME_LENGTH + i] = mye[i];

            // Mã hoá
            EncryptData(des, src, Data.VEIN_DATA_PACKAGE_LENGTH);
            // Returns the natively encrypted 5184 bytes, not the plaintext in des.
            return (src);
        }

        /// <summary>
        /// Single-template overload: same header and checksum steps, but only VeinData is written
        /// at 184, so the left-template area stays zero.
        /// </summary>
        public byte[] CreatePackge(string UserID, byte[] veinData)
        {
            // Tinh toan cac vi tri
            Data.VEIN_DATA_PACKAGE package = new Data.VEIN_DATA_PACKAGE();
            package.Service_Code = 2; //2 là verify;1 là enroll
            package.Software_Code = "SW03";

            package.Username = UserID;

            package.VeinData = new byte[Data.PALMVEIN_LENGTH];
            package.VeinData = veinData;

            byte[] des = new byte[Data.VEIN_DATA_PACKAGE_LENGTH];
            byte[] src = new byte[Data.VEIN_DATA_PACKAGE_LENGTH];
            des[0] = 1;

            byte[] strtString;
            /* Packet software code to package */
            strtString = new byte[Data.SOFTWARE_CODE_LENGTH];
            strtString = StringToByte(package.Software_Code);
            for (int i = 0; i < strtString.Length; i++)
            {
                des[Data.SERVICE_CODE_LENGTH + i] = strtString[i];
            }

            strtString = new byte[Data.USERNAME_LENGTH];
            strtString = StringToByte(package.Username);
            for (int i = 0; i < strtString.Length; i++)
            {
                des[Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + i] = strtString[i];
            }

            for (int i = 0; i < Data.PALMVEIN_LENGTH; i++)
            {
                des[Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + Data.USERNAME_LENGTH + Data.RESERVE_LENGTH + i] = package.VeinData[i];
            }

            // Tinh toan ma kiem tra tren phan du lieu ma ket the tren package
            byte[] mye = new byte[16];
            mye = EncodeData(des);
            for (int i = 0; i < 16; i++)
                des[Data.SERVICE_CODE_LENGTH + Data.SOFTWARE_CODE_LENGTH + Data.USERNAME_LENGTH + i] = mye[i];

            // Mã hoá
            EncryptData(des, src, Data.VEIN_DATA_PACKAGE_LENGTH);
            return (src);
        }
        #endregion
    }
}
