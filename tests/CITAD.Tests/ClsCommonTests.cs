using System;
using System.IO;
using System.Resources;
using CITAD.Common;
using Xunit;

namespace CITAD.Tests
{
    public class ClsCommonTests
    {
        [Fact]
        public void AmountIsShownWithThousandsSeparatorsAndReadsBack()
        {
            string shown = clsCommon.fcnFomatAmount("1234567");
            Assert.Equal("1,234,567", shown);
            Assert.Equal("1234567", shown.Replace(",", "").Replace(".", ""));
            Assert.Equal("-500,000", clsCommon.fcnFomatAmount(-500000m));
            Assert.Equal("", clsCommon.fcnFomatAmount(DBNull.Value));
            Assert.Equal("1,500.5", clsCommon.fcnFormatAmountGTW("1500.5"));
        }

        [Fact]
        public void MacCoversMessageStatusProcessAndApproverInThatOrder()
        {
            // Base64(SHA-1(UTF-16LE text)), the gateway's MAC.
            Assert.Equal("Ph5CugtKqjLVDeMjGTtDmammof4=", clsCommon.fcnCreateMAC("MSG0001S3U12024031510"));
            Assert.Equal(clsCommon.fcnCreateMAC("MSG0001S3U12024031510"), clsCommon.fcnCreateMAC("MSG0001", "S", 3, "U1", "2024031510"));
            Assert.Equal(clsCommon.fcnCreateMAC("MSG0001S3"), clsCommon.fcnCreateMAC("MSG0001", "S", 3, null, null));
            Assert.NotEqual(clsCommon.fcnCreateMAC("MSG0001S3"), clsCommon.fcnCreateMAC("MSG0001", "S", 4));
        }

        [Fact]
        public void MessageFieldsAreLaidOutInUtf8Bytes()
        {
            // "Hà" is 3 bytes in UTF-8, so a 5-byte field gets 2 spaces.
            Assert.Equal("Hà  ", clsCommon.fcnInsertSpace(" Hà ", 5));
            Assert.Equal("00042", clsCommon.fcnInsertZero("42", 5));
            Assert.True(clsCommon.fcnCheckLength("Hà", 3));
            Assert.False(clsCommon.fcnCheckLength("Hàà", 4));
            Assert.True(clsCommon.fcnCheckLength("anything", 0));
            Assert.Equal(3, clsCommon.fcnUTF8ToANSI("Hà").Length);
            Assert.Equal("a bc", clsCommon.fcnFomatContent(" a\r\nb\tc\n"));
        }

        [Fact]
        public void DatesAreReadAndWrittenInTheStoredForms()
        {
            Assert.Equal(new DateTime(2024, 3, 15), clsCommon.fcnShortDateExact("20240315"));
            Assert.Equal(new DateTime(2024, 3, 15, 9, 30, 5), clsCommon.fcnDateExact("20240315093005"));
            Assert.Throws<FormatException>(() => clsCommon.fcnShortDateExact("15/03/2024"));
            Assert.Equal("20240315", clsCommon.fcnDateToShortDateString(new DateTime(2024, 3, 15)));
            Assert.True(clsCommon.fcnValidDate("15/03/2024"));
            Assert.False(clsCommon.fcnValidDate("31/02/2024"));
            Assert.False(clsCommon.fcnValidDate(""));
            Assert.Equal("20240315", clsCommon.subDateToString("15/03/2024"));
            Assert.Equal("15/03/2024", clsCommon.subStringToDate("20240315"));
        }

        [Fact]
        public void MessageCatalogueIsReadByKeyInEitherCaseAndUnknownKeysGiveNull()
        {
            string folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources");
            string file = Path.Combine(folder, "vi.resources");
            bool written = !File.Exists(file), made = !Directory.Exists(folder);
            if (written)
            {
                Directory.CreateDirectory(folder);
                using (ResourceWriter writer = new ResourceWriter(file))
                {
                    writer.AddResource("VMSG20", "Ngày không hợp lệ");
                }
            }
            try
            {
                string key = null, text = null;
                using (ResourceReader reader = new ResourceReader(file))
                {
                    var item = reader.GetEnumerator();
                    while (key == null && item.MoveNext())
                    {
                        if (item.Value is string) { key = (string)item.Key; text = (string)item.Value; }
                    }
                }
                Assert.Equal(text, clsCommon.fcnGetMessage(key.ToLowerInvariant(), "vi-VN"));
                Assert.Equal(text, clsCommon.fcnGetMessage(key.ToUpperInvariant(), "vi-VN"));
                Assert.Null(clsCommon.fcnGetMessage("NO_SUCH_KEY_" + Guid.NewGuid().ToString("N"), "vi-VN"));
            }
            finally
            {
                if (written) File.Delete(file);
                if (made) Directory.Delete(folder);
            }
        }
    }
}
