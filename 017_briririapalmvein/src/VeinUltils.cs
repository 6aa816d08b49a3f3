/*
 * Matches a palm-vein template against templates stored in Oracle and reports each outcome as a
 * numeric code rather than an exception. Some SQL text is not written in the code: readXml looks
 * it up by id in an encrypted XML map and decrypts it with CryptorEngine, which uses Triple DES
 * with a Base64 text form. CheckVein loads the candidate rows and converts each row's right-hand
 * and left-hand text templates to binary through native code. It packs them two per row into one
 * buffer for the native PS_IdentifyMatch, then maps the returned template index back to a row.
 * Match outcomes are written to TBL_LOG through writeLog, and ConnectionString must be set before
 * any database method is called.
 */
using System; 
using System.Linq; 
using System.Text; 
using System.Data.OracleClient; 
using System.Data; 
using System.Data.Sql; 
using System.Net; 
using System.Web; 
using System.Security.Cryptography; 
using System.Data.SqlClient; 
using System.Xml.Serialization; 
using System.Runtime.InteropServices;

namespace bririria.palmvein
{ 
    /// <summary>
    /// Failures come back as codes: -1 when the connection cannot be opened, -2 when the query
    /// fails, and other negative values for specific cases. CheckVein returns the same codes as
    /// strings.
    /// </summary>
    public class VeinUltils 
    {

        /// <summary>
        /// CheckVein passes PALM_VEIN_DATA_V30_LENGTH as iLength, with an output buffer of exactly
        /// that size.
        /// </summary>
        [DllImport("AES.dll", EntryPoint = "ConvertCharToBinary")]
        private static extern void ConvertCharToBinary(byte[] veinInput, byte[] veinOutput, int iLength);

        /// <summary>
        /// veindatalist holds number templates back to back, each PALM_VEIN_DATA_V30_LENGTH bytes.
        /// CheckVein treats a non-negative result as the index of the matching template, -4 as no
        /// match, -5 as a candidate error and -9 as several candidates.
        /// </summary>
        [DllImport("identify.dll", EntryPoint = "PS_IdentifyMatch")]
        private static extern int PS_IdentifyMatch(byte[] veindatalist, byte[] veindata, int number);

        /// <summary>
        /// CheckVein expects backslash-separated template indices ended by '$', and uses the
        /// returned count to decide which id gets no trailing comma.
        /// </summary>
        [DllImport("identify.dll", EntryPoint = "GetAllCandidate")]
        private static extern int GetAllCandidate(byte[] listcandidate);

        /// <summary>
        /// Comma-separated user_id_sw values of the candidate rows; CheckVein appends to it only
        /// when matching returns -9.
        /// </summary>
        private string list_user_id = "";
        public string get_list_user_id
        {
            get
            {
                return list_user_id;
            }
        }

        /// <summary>
        /// Each database method opens its own connection with this string and returns its -1 code
        /// if the open fails; writeLog just returns.
        /// </summary>
        public string ConnectionString;

        /// <summary>
        /// Returns the decrypted cmdText_text of the first row whose id equals the argument. It
        /// returns "" when no row matches and "-1" when reading or decrypting throws, and callers
        /// map these to -3 and -4.
        /// </summary>
        private string readXml(string id)
        {
            try
            {
                DataSet dsSqlMap = new DataSet();
                // Outside a web request HttpContext.Current is null, and the resulting exception
                // makes the method return "-1".
                dsSqlMap.ReadXml(HttpContext.Current.Server.MapPath("~") + "/bin/sqlMapEncrypt.xml");

                for (int i = 0; i < dsSqlMap.Tables[0].Rows.Count; i++)
                {
                    if (dsSqlMap.Tables[0].Rows[i]["id"].ToString() == id)
                        return CryptorEngine.Decrypt(dsSqlMap.Tables[0].Rows[i]["cmdText_text"].ToString(), true);
                }
                
                return "";
            }
            catch
            {
                return "-1";
            }
        }

        /// <summary>
        /// Builds sqlMapEncrypt.xml from the plain sqlMap.xml by trimming and encrypting each
        /// cmdText_text with the same hashed-key setting that readXml decrypts with.
        /// </summary>
        private void writeXml()
        {
            DataSet dsSqlMap = new DataSet();
            dsSqlMap.ReadXml(HttpContext.Current.Server.MapPath("~") + "/bin/sqlMap.xml");
            for (int i = 0; i < dsSqlMap.Tables[0].Rows.Count; i++)
            {
                dsSqlMap.Tables[0].Rows[i]["cmdText_text"] = CryptorEngine.Encrypt(dsSqlMap.Tables[0].Rows[i]["cmdText_text"].ToString().Trim(), true);
            }
            dsSqlMap.WriteXml(HttpContext.Current.Server.MapPath("~") + "/bin/sqlMapEncrypt.xml");
        }

        /// <summary>
        /// Runs the mapped query and reads the first two columns of its first row. It returns -3 or
        /// -4 for a missing or unreadable query, and -6 when no rows come back.
        /// </summary>
        public int CheckBranchAndSofwareUsingPalmVein()
        {
            OracleConnection connection;
            try
            {
                connection = new OracleConnection(ConnectionString);
                connection.Open();
            }
            catch
            {
                return -1; //Error in ConnectionString.
            }

            string sql = readXml("CheckBranchAndSofwareUsingPalmVein");
            
            if (sql == "")
                return -3;
            if (sql == "-1")
                return -4;
            try
            {
                DataSet dataSet = new DataSet();

                OracleDataAdapter dataAdapter = new OracleDataAdapter(sql, connection);
                dataAdapter.Fill(dataSet);

                if (dataSet.Tables[0].Rows.Count == 0)
                    return -6;

                // Column 0 is tested first: a row ("0","0") gives 1, ("1","0") gives 2, and
                // ("1","1") falls through to 0 once the finally block has closed the connection.
                if (dataSet.Tables[0].Rows[0][0].ToString() == "0")
                    return 1;
                if (dataSet.Tables[0].Rows[0][1].ToString() == "0")
                    return 2;                
            }
            catch (Exception ex)
            {
                // ORA-00942 is Oracle's "table or view does not exist" error, reported as -5;
                // every other failure gives -2.
                if (ex.Message.IndexOf("ORA-00942") >= 0)
                    return -5;
                return -2;                
            }

            finally
            {
                connection.Close();
            }
            return 0;
        }



        /// <summary>
        /// Returns the status of the user's non-deleted SW01 row as an integer, or -5 when there is
        /// no such row. A null or non-numeric status makes int.Parse throw, which gives -2.
        /// </summary>
        public int CheckUserStatus(string user_id_sw)
        {
            OracleConnection connection;
            try
            {
                connection = new OracleConnection(ConnectionString);
                connection.Open();
            }
            catch
            {
                return -1; //Error in ConnectionString.
            }

            string sql = "select status from tbl_pv_user_software where user_id_sw = :user_id_sw and software_cd = 'SW01' and isdeleted = 0 ";
            try
            {
                OracleCommand command = new OracleCommand(sql, connection);
                command.Parameters.Add(new OracleParameter("user_id_sw", user_id_sw));

                OracleDataAdapter dataAdapter = new OracleDataAdapter(command);
                DataSet dataSet = new DataSet();

                dataAdapter.Fill(dataSet);
                if (dataSet.Tables[0].Rows.Count == 0)
                {
                    return -5;
                }
                return int.Parse(dataSet.Tables[0].Rows[0][0].ToString());
            }
            catch
            {
                return -2;                
            }
            finally
            {
                connection.Close();
            }
        }

        /// <summary>
        /// Inserts an event '2' row for software SW01 with the database time, and takes its id from
        /// SEQ_TBL_LOG. Every failure is swallowed, so logging never changes the caller's result.
        /// </summary>
        private void writeLog(string user_id, int result, string description)
        {
            OracleConnection connection;
            try
            {
                connection = new OracleConnection(ConnectionString);
                connection.Open();
            }
            catch
            {
                return;
            }
            try
            {
                string sql = "INSERT INTO TBL_LOG (ID_AUTONUMBER, EVENT_ID, USER_ID, DATETIME, RESULT, IP, SOFTWARE_CD, DESCRIPTION)";
                sql += " VALUES (SEQ_TBL_LOG.nextval, '2', :user_id, sysdate, :result, :ip,'SW01', :description)";

                OracleCommand command = new OracleCommand(sql, connection);
                command.Parameters.Add(new OracleParameter("user_id", user_id));
                command.Parameters.Add(new OracleParameter("result", result));
                // The address logged is the first one resolved for this server's own host name,
                // not the client's.
                command.Parameters.Add(new OracleParameter("ip", Dns.GetHostAddresses(Dns.GetHostName())[0].ToString()));
                command.Parameters.Add(new OracleParameter("description", description));
                try
                {
                    command.ExecuteNonQuery();
                }
                catch (Exception ex)
                {

                    // ORA-02289 means the sequence does not exist. The method then creates it just
                    // past the largest existing id and retries the insert once; other errors are
                    // dropped.
                    if (ex.Message.IndexOf("ORA-02289") >= 0)
                    {
                        sql = "select max(id_autonumber) + 1 from tbl_log";
                        command.CommandText = sql;
                        command.Parameters.Clear();


                        // Stays 1 on an empty table: max() yields NULL, its text is empty, and
                        // int.Parse throws into the empty catch. With a largest id of 41 the query
                        // returns 42 instead.
                        int id = 1;
                        try
                        {
                            id = int.Parse(command.ExecuteScalar().ToString());
                        }
                        catch { }

                        // Oracle DDL takes no bind variables, so the start value is built into the
                        // statement text.
                        sql = "CREATE SEQUENCE SEQ_TBL_LOG START WITH " + id + " INCREMENT BY 1 NOCACHE NOCYCLE";
                        command.CommandText = sql;
                        command.ExecuteNonQuery();

                        sql = "INSERT INTO TBL_LOG (ID_AUTONUMBER, EVENT_ID, USER_ID, DATETIME, RESULT, IP, SOFTWARE_CD, DESCRIPTION)";
                        sql += " VALUES (SEQ_TBL_LOG.nextval, '2', :user_id, sysdate, :result, :ip,'SW01', :description)";

                        command.CommandText = sql;
                        // The list was emptied for the max() query, so all four binds must be
                        // added again.
                        command.Parameters.Clear();
                        command.Parameters.Add(new OracleParameter("user_id", user_id));
                        command.Parameters.Add(new OracleParameter("result", result));
                        command.Parameters.Add(new OracleParameter("ip", Dns.GetHostAddresses(Dns.GetHostName())[0].ToString()));
                        command.Parameters.Add(new OracleParameter("description", description));

                        command.ExecuteNonQuery();
                    }
                }
            }
            catch
            {
                return;
            }
            finally
            {
                connection.Close();
            }
        }

        /// <summary>
        /// Matches one captured template against the right-hand and left-hand templates of every
        /// row the mapped CheckVein query returns. On success it returns the matched row's
        /// user_id_sw. For several candidates it returns "-9" with list_user_id filled, and
        /// otherwise a negative code string.
        /// </summary>
        public string CheckVein(string user_id_sw, string veinDataInput)
        {
            OracleConnection connection;
            try
            {
                connection = new OracleConnection(ConnectionString);
                connection.Open();
            }
            catch {
                return "-1"; //Error in ConnectionString.
            }

            string sqlQuery = readXml("CheckVein");
            if (sqlQuery == "")
                return "-3";
            if (sqlQuery == "-1")
                return "-4";
            
            DataTable dataTable = new DataTable();
            
            try
            {
                OracleCommand command = new OracleCommand(sqlQuery, connection);
                // A null user_id_sw is bound as DBNull.
                command.Parameters.Add(new OracleParameter("user_id_sw", (object)user_id_sw ?? DBNull.Value));

                OracleDataAdapter dataAdapter = new OracleDataAdapter(command);
                dataAdapter.Fill(dataTable);                
            }
            catch
            {
                return "-2";       
            }
            finally
            {
                connection.Close();
            }

            // The connection is already closed here; the rest works only on the filled table.
            if (dataTable.Rows.Count == 0)
                return "-5"; //No Vein was registered in Database.

            VeinData.VEIN_DATA_PACKAGE veinDataPackage = new VeinData.VEIN_DATA_PACKAGE();
            
            Bririria.Utils.Vein.Utils utils = new Bririria.Utils.Vein.Utils();

            byte[] veinDataFinger = new byte[VeinData.PALM_VEIN_DATA_V30_LENGTH];

            veinDataFinger = utils.ConvertStringToByteLength(veinDataInput, VeinData.PALM_VEIN_DATA_V30_LENGTH);
            veinDataPackage.VeinLeft = new byte[VeinData.PALM_VEIN_DATA_V30_LENGTH];
            veinDataPackage.VeinRight = new byte[VeinData.PALM_VEIN_DATA_V30_LENGTH];

            byte[] vein_1_data1_str = new byte[VeinData.PALM_VEIN_DATA_V30_LENGTH * 2];
            byte[] vein_1_data2_str = new byte[VeinData.PALM_VEIN_DATA_V30_LENGTH * 2];

            byte[] vein_data1_hex = new byte[VeinData.PALM_VEIN_DATA_V30_LENGTH];
            byte[] vein_data2_hex = new byte[VeinData.PALM_VEIN_DATA_V30_LENGTH];

            int num_row = dataTable.Rows.Count;
            // Two templates per row: 3 rows give 6 slots of 3072 bytes, 18432 bytes in all.
            byte[] veindatalist = new byte[num_row * VeinData.PALM_VEIN_DATA_V30_LENGTH * 2];

            int vein_count = 0;

            int min_index = 0;
            // min_index is 0, so i visits every row and vein_count is row i's first slot: row 2
            // uses slot 4 for the right hand and slot 5 for the left.
            for (int i = min_index; i < num_row + min_index; i++)
            {
                vein_count = (i - min_index) * 2;
                
                // Each hand's text template is split over two columns and joined before
                // conversion.
                vein_1_data1_str = Encoding.UTF8.GetBytes(dataTable.Rows[i]["righthand_data1"].ToString() + dataTable.Rows[i]["righthand_data2"].ToString());
                vein_1_data2_str = Encoding.UTF8.GetBytes(dataTable.Rows[i]["lefthand_data1"].ToString() + dataTable.Rows[i]["lefthand_data2"].ToString());

                ConvertCharToBinary(vein_1_data1_str, vein_data1_hex, VeinData.PALM_VEIN_DATA_V30_LENGTH);
                ConvertCharToBinary(vein_1_data2_str, vein_data2_hex, VeinData.PALM_VEIN_DATA_V30_LENGTH);

                // Slot s starts at byte s * PALM_VEIN_DATA_V30_LENGTH, so row 1 writes its right
                // hand at 6144 and its left hand at 9216.
                System.Buffer.BlockCopy(vein_data1_hex, 0, veindatalist, vein_count * VeinData.PALM_VEIN_DATA_V30_LENGTH, VeinData.PALM_VEIN_DATA_V30_LENGTH);
                System.Buffer.BlockCopy(vein_data2_hex, 0, veindatalist, (vein_count + 1) * VeinData.PALM_VEIN_DATA_V30_LENGTH, VeinData.PALM_VEIN_DATA_V30_LENGTH);                
            }

            
            // The last argument is the template count, twice the row count.
            int iResult = PS_IdentifyMatch(veindatalist, veinDataFinger, num_row * 2);
            // This keeps non-negative indices and codes below -3; -1, -2 and -3 all become "-6".
            if (!(iResult > -1 || iResult < -3))
                return "-6";
            if (iResult == -4)
            {
                writeLog("", 1, "Xac thuc khong thanh cong");
                return "-7"; //VeinData Match Error.
            }
            if (iResult == -5)
                return "-8"; //VeinData Candidate Error.

            if (iResult == -9)
            {
                // The buffer holds every template index (two per row), each with its separator,
                // plus the terminator.
                byte[] listcandidate = new byte[num_row * 2 * ((num_row * 2).ToString().Length + 1) + 1];
                // With 3 rows the buffer is 6 * (1 + 1) + 1 = 13 bytes, room for "0\1\2\3\4\5$".
                int candidate_size = GetAllCandidate(listcandidate);
                string result_list_candidate = Encoding.UTF8.GetString(listcandidate);                
                // The candidate text ends at the first '$'; IndexOf returns -1 and Substring
                // throws if no '$' falls within the buffer.
                result_list_candidate = result_list_candidate.Substring(0, result_list_candidate.IndexOf('$'));
                string[] values_candidate = result_list_candidate.Split('\\');
                for (int i = 0; i < values_candidate.Length; i++)
                {
                    // Even index k and k + 1 both belong to row k / 2, so index 5 is row 2's
                    // left-hand template. A comma follows each id unless i equals candidate_size -
                    // 1.
                    int candidate_no = int.Parse(values_candidate[i]);
                    list_user_id += (candidate_no % 2 == 0 ? dataTable.Rows[candidate_no / 2]["user_id_sw"].ToString() : dataTable.Rows[(candidate_no -1 ) / 2]["user_id_sw"].ToString()) + (i == candidate_size - 1 ? "" : ",");
                }
                
                return "-9";
            }            
            else
            {
                // The log records the row's user_id column, while the caller gets its user_id_sw
                // column; iResult 3 selects row 1 in both.
                writeLog(iResult % 2 == 0 ? dataTable.Rows[iResult / 2]["user_id"].ToString() : dataTable.Rows[(iResult - 1) / 2]["user_id"].ToString(), 0, "Xac thuc thanh cong");
                return iResult % 2 == 0 ? dataTable.Rows[iResult / 2]["user_id_sw"].ToString() : dataTable.Rows[(iResult - 1) / 2]["user_id_sw"].ToString();
            }        
        }        
    }

    /// <summary>
    /// Triple DES in ECB mode with PKCS7 padding, UTF-8 plain text and Base64 cipher text. Decrypt
    /// reverses Encrypt only when both are called with the same useHashing value.
    /// </summary>
    public class CryptorEngine
    {
        public static string Encrypt(string toEncrypt, bool useHashing)
        {
            byte[] keyArray;
            byte[] toEncryptArray = System.Text.Encoding.UTF8.GetBytes(toEncrypt);

            string key = "ENCRYPTION_KEY_PLACEHOLDER";

            // With hashing, the key is the 16-byte MD5 digest of the key text, which Triple DES
            // accepts as a two-part key. Without it, the raw UTF-8 bytes must be 16 or 24 long or
            // setting Key throws.
            if (useHashing)
            {
                MD5CryptoServiceProvider hashmd5 = new MD5CryptoServiceProvider();
                keyArray = hashmd5.ComputeHash(UTF8Encoding.UTF8.GetBytes(key));
                hashmd5.Clear();
            }
            else
                keyArray = UTF8Encoding.UTF8.GetBytes(key);

            TripleDESCryptoServiceProvider tdes = new TripleDESCryptoServiceProvider();

            tdes.Key = keyArray;
            tdes.Mode = CipherMode.ECB;
            tdes.Padding = PaddingMode.PKCS7;

            ICryptoTransform cTransform = tdes.CreateEncryptor();

            byte[] resultArray =
              cTransform.TransformFinalBlock(toEncryptArray, 0,
              toEncryptArray.Length);

            tdes.Clear();

            // Cipher text is padded to a multiple of 8 bytes: a 10-byte input becomes 16 bytes, or
            // 24 Base64 characters.
            return Convert.ToBase64String(resultArray, 0, resultArray.Length);
        }

        public static string Decrypt(string cipherString, bool useHashing)
        {
            byte[] keyArray;
            // Non-Base64 input throws a FormatException here, which readXml turns into "-1".
            byte[] toEncryptArray = Convert.FromBase64String(cipherString);

            string key = "ENCRYPTION_KEY_PLACEHOLDER";

            if (useHashing)
            {
                MD5CryptoServiceProvider hashmd5 = new MD5CryptoServiceProvider();
                keyArray = hashmd5.ComputeHash(UTF8Encoding.UTF8.GetBytes(key));
                hashmd5.Clear();
            }
            else
                keyArray = UTF8Encoding.UTF8.GetBytes(key);

            TripleDESCryptoServiceProvider tdes = new TripleDESCryptoServiceProvider();

            tdes.Key = keyArray;
            tdes.Mode = CipherMode.ECB;
            tdes.Padding = PaddingMode.PKCS7;

            ICryptoTransform cTransform = tdes.CreateDecryptor();

            byte[] resultArray =
              cTransform.TransformFinalBlock(toEncryptArray, 0,

              toEncryptArray.Length);

            tdes.Clear();


            return UTF8Encoding.UTF8.GetString(resultArray);
        } 
    }

    public class VeinData
    {
        public VeinData()
        {

        }
        public static int PALM_VEIN_DATA_LENGTH = 2468;
        /// <summary>
        /// Size in bytes of one binary template; CheckVein sizes its template, text and list
        /// buffers from it.
        /// </summary>
        public static int PALM_VEIN_DATA_V30_LENGTH = 3072;

        /// <summary>
        /// Pairs one left-hand and one right-hand template; CheckVein allocates both arrays at
        /// PALM_VEIN_DATA_V30_LENGTH.
        /// </summary>
        public struct VEIN_DATA_PACKAGE
        {
            public byte[] VeinLeft;
            public byte[] VeinRight;
        }
    }
}
