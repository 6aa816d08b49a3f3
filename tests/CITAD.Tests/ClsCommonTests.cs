/*
 * Checks clsCommon's helpers: amount formatting, the MAC string, byte-based field layout and
 * length checks, date conversions, order status text, queueing, letter lookup and the message
 * catalogue. The helpers that read the database run through DatabaseTests.Run in an application
 * domain of their own, each as a static step that seeds rows, calls clsCommon, passes its answer
 * back with AppDomain.SetData("result") and removes its rows in a finally block.
 */
using System;
using System.Data;
using System.IO;
using System.Resources;
using CITAD.Common;
using CITAD.Core.Domain;
using CITAD.Data;
using Xunit;

namespace CITAD.Tests
{
    public class ClsCommonTests
    {
        [Fact]
        public void AmountIsShownWithThousandsSeparatorsAndReadsBack()
        {
            // A string amount gets comma thousands separators; removing the separators gives back
            // the digits typed.
            string shown = clsCommon.fcnFomatAmount("1234567");
            Assert.Equal("1,234,567", shown);
            Assert.Equal("1234567", shown.Replace(",", "").Replace(".", ""));
            // Decimals and negative values are formatted too, and DBNull gives an empty string.
            Assert.Equal("-500,000", clsCommon.fcnFomatAmount(-500000m));
            Assert.Equal("", clsCommon.fcnFomatAmount(DBNull.Value));
            // The gateway form keeps the decimal part: 1500.5 is shown as "1,500.5".
            Assert.Equal("1,500.5", clsCommon.fcnFormatAmountGTW("1500.5"));
        }

        [Fact]
        public void MacCoversMessageStatusProcessAndApproverInThatOrder()
        {
            // Base64(SHA-1(UTF-16LE text)), the gateway's MAC.
            Assert.Equal("Ph5CugtKqjLVDeMjGTtDmammof4=", clsCommon.fcnCreateMAC("MSG0001S3U12024031510"));
            // The five-part overload gives the MAC of the parts joined in order: message, status,
            // process, approver, date.
            Assert.Equal(clsCommon.fcnCreateMAC("MSG0001S3U12024031510"), clsCommon.fcnCreateMAC("MSG0001", "S", 3, "U1", "2024031510"));
            // Null approver and date add nothing to the joined text.
            Assert.Equal(clsCommon.fcnCreateMAC("MSG0001S3"), clsCommon.fcnCreateMAC("MSG0001", "S", 3, null, null));
            // The process number is part of the MAC: 3 and 4 give different values.
            Assert.NotEqual(clsCommon.fcnCreateMAC("MSG0001S3"), clsCommon.fcnCreateMAC("MSG0001", "S", 4));
        }

        [Fact]
        public void MessageFieldsAreLaidOutInUtf8Bytes()
        {
            // "Hà" is 3 bytes in UTF-8, so a 5-byte field gets 2 spaces.
            Assert.Equal("Hà  ", clsCommon.fcnInsertSpace(" Hà ", 5));
            // Pads on the left with zeros up to the width, so "42" in 5 becomes "00042".
            Assert.Equal("00042", clsCommon.fcnInsertZero("42", 5));
            // Lengths are counted in UTF-8 bytes: "Hà" is 3 bytes and fits 3, while "Hàà" is 5
            // bytes and does not fit 4.
            Assert.True(clsCommon.fcnCheckLength("Hà", 3));
            Assert.False(clsCommon.fcnCheckLength("Hàà", 4));
            // A limit of 0 accepts any length.
            Assert.True(clsCommon.fcnCheckLength("anything", 0));
            // The result's length is the UTF-8 byte count, 3, not the 2 characters.
            Assert.Equal(3, clsCommon.fcnUTF8ToANSI("Hà").Length);
            // The line break becomes one space, the tab goes and the outer blanks are dropped,
            // leaving "a bc".
            Assert.Equal("a bc", clsCommon.fcnFomatContent(" a\r\nb\tc\n"));
        }

        [Fact]
        public void DatesAreReadAndWrittenInTheStoredForms()
        {
            // Stored dates are yyyyMMdd and stored times yyyyMMddHHmmss.
            Assert.Equal(new DateTime(2024, 3, 15), clsCommon.fcnShortDateExact("20240315"));
            Assert.Equal(new DateTime(2024, 3, 15, 9, 30, 5), clsCommon.fcnDateExact("20240315093005"));
            // The exact readers take only the stored form, so the shown form dd/MM/yyyy throws
            // FormatException.
            Assert.Throws<FormatException>(() => clsCommon.fcnShortDateExact("15/03/2024"));
            Assert.Equal("20240315", clsCommon.fcnDateToShortDateString(new DateTime(2024, 3, 15)));
            // fcnValidDate checks shown dates: a day that does not exist in the month and an empty
            // string both fail.
            Assert.True(clsCommon.fcnValidDate("15/03/2024"));
            Assert.False(clsCommon.fcnValidDate("31/02/2024"));
            Assert.False(clsCommon.fcnValidDate(""));
            // These two convert between the shown form and the stored one.
            Assert.Equal("20240315", clsCommon.subDateToString("15/03/2024"));
            Assert.Equal("15/03/2024", clsCommon.subStringToDate("20240315"));
        }

        [Fact]
        public void StatusOfAReturnedDebitOrderCarriesTheReason()
        {
            // The status text is followed by the row's MSG_REASON in parentheses.
            Assert.Equal("Bi tra lai(SAI SO TIEN)", DatabaseTests.Run(GetReturnedStatus));
        }

        /// <summary>A debit order returned (PROCESS 6) after it was sent (TRX_STATUS index 5 is 1).</summary>
        private static void GetReturnedStatus()
        {
            const string C_strKey = "PAO4STATUS0001";
            // Clears any row left by a run that stopped before its cleanup, so the insert does not
            // hit the same key.
            SiteClient.Exec(SiteClient.CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", C_strKey);
            SiteClient.Exec(SiteClient.CitadDb, "INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, SERIAL_NO, TRX_DATE, PROCESS, TRX_STATUS, MSG_REASON)"
                + " VALUES (@k, 'ST000001', '20260101', 6, '000001000000000', 'SAI SO TIEN')", "@k", C_strKey);
            try
            {
                AppDomain.CurrentDomain.SetData("result", clsCommon.fcnGetStatus_R_Trx(C_strKey, "TBLTRANSACTIONMSG_ORG"));
            }
            finally
            {
                SiteClient.Exec(SiteClient.CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = @k", "@k", C_strKey);
            }
        }

        [Fact]
        public void TransferAlreadyQueuedIsQueuedAgainForBudgetRouting()
        {
            // The MLNS put must report true and leave a 501001 row whose MSG_CONTENT is "MLNS".
            Assert.Equal("True|MLNS", DatabaseTests.Run(QueueForRouting));
        }

        /// <summary>A transfer in the queue under its own type, then queued as 501001.</summary>
        private static void QueueForRouting()
        {
            const string C_strKey = "LFO4QUEUE00001";
            SiteClient.Exec(SiteClient.CitadDb, "DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = @k", "@k", C_strKey);
            try
            {
                TBLTRANSACTIONMSG_ORG objTrx = new TBLTRANSACTIONMSG_ORG(C_strKey);
                objTrx.TRX_TYPE = "101001"; objTrx.SERIAL_NO = "QU000001"; objTrx.TRX_DATE = "20260101";
                objTrx.TRX_STATUS = "000100000000000"; objTrx.R_CI_ID = 1101014;
                TBLMESSAGE_QUEUEModule objQueue = new TBLMESSAGE_QUEUEModule();
                // Each put runs between BeginTransaction and Commit on a queue module; the first
                // is committed so the transfer is already queued under 101001 when the MLNS put
                // runs.
                objQueue.BeginTransaction();
                clsCommon.fcnPutMessageToQueue(objTrx, "ORG");
                objQueue.Commit();
                objQueue.BeginTransaction();
                bool blnQueued = clsCommon.fcnPutMessageToQueueMLNS(objTrx, "MLNS");
                objQueue.Commit();
                AppDomain.CurrentDomain.SetData("result", blnQueued + "|" + SiteClient.Scalar(SiteClient.CitadDb,
                    "SELECT MSG_CONTENT FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = @k AND TRX_TYPE = '501001'", "@k", C_strKey));
            }
            finally
            {
                SiteClient.Exec(SiteClient.CitadDb, "DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY = @k", "@k", C_strKey);
            }
        }

        [Fact]
        public void LetterOfATransferReadsTheTransfersBanksByTheirOwnCodes()
        {
            // The codes come from TBLCI_LIST through the ids, e.g. 1202001 has CI_CODE 01202001,
            // as ExecQueryReturnsTheRows also shows.
            Assert.Equal("01202001/01101014", DatabaseTests.Run(ReadLetter));
        }

        /// <summary>A letter on a transfer from 1202001 to 1101014, read back by its key.</summary>
        private static void ReadLetter()
        {
            const string C_strKey = "LMO6LETTER0001";
            // The transfer the letter points to: its type, date, serial and sender match the
            // letter's _ORG columns.
            SiteClient.Exec(SiteClient.CitadDb, "INSERT INTO TBLTRANSACTIONMSG_ORG (MSG_KEY, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID) VALUES ('LFO4LETTER0001', '101001', '20260101', 'LE000001', 1202001, 1101014)");
            SiteClient.Exec(SiteClient.CitadDb, "INSERT INTO TBLLETTER_MSG (MSG_KEY, TRX_TYPE, TRX_DATE, SERIAL_NO, O_CI_ID, R_CI_ID, TRX_TYPE_ORG, TRX_DATE_ORG, SERIAL_NO_ORG, O_CI_ID_ORG) " +
                "VALUES (@k, '106001', '20260101', 'LE000001', 1202001, 1101014, '101001', '20260101', 'LE000001', 1202001)", "@k", C_strKey);
            try
            {
                DataRow dr = clsCommon.fcnGetDataTrx(C_strKey);
                AppDomain.CurrentDomain.SetData("result", dr["O_CI_CODE_ORG"] + "/" + dr["R_CI_CODE_ORG"]);
            }
            finally
            {
                // The letter is removed before the transfer it refers to.
                SiteClient.Exec(SiteClient.CitadDb, "DELETE FROM TBLLETTER_MSG WHERE MSG_KEY = @k", "@k", C_strKey);
                SiteClient.Exec(SiteClient.CitadDb, "DELETE FROM TBLTRANSACTIONMSG_ORG WHERE MSG_KEY = 'LFO4LETTER0001'");
            }
        }

        [Fact]
        public void MessageCatalogueIsReadByKeyInEitherCaseAndUnknownKeysGiveNull()
        {
            // If the build has no vi.resources, the test writes one with a single entry and
            // removes it, and the folder if it made it, afterwards.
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
                    // Takes the first entry whose value is a string, so any catalogue that is
                    // present can be used.
                    while (key == null && item.MoveNext())
                    {
                        if (item.Value is string) { key = (string)item.Key; text = (string)item.Value; }
                    }
                }
                // Looking the key up in lower and in upper case gives the same text.
                Assert.Equal(text, clsCommon.fcnGetMessage(key.ToLowerInvariant(), "vi-VN"));
                Assert.Equal(text, clsCommon.fcnGetMessage(key.ToUpperInvariant(), "vi-VN"));
                // A key made unique with a new GUID is not in the catalogue, and the lookup gives
                // null.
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
