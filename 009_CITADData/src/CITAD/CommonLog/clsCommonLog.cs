/*
 * Static helpers that write text to disk and append timestamped error lines to a daily log file in
 * a Logs folder under the application base directory. fcnGetAppPath builds and creates that
 * folder, and fcnWriteLogFile uses it to choose the day's file. fcnSaveTextToFile logs its own
 * failures through fcnWriteLogFile and then rethrows them, so the caller still sees the error.
 */
using System;
using System.Text;
using System.IO;
using System.Data;

namespace CITAD.CommonLog
{
    public class clsCommonLog
    {
        #region save text to file

        public static bool fcnSaveTextToFile(string sText, string sFilePath, bool bAppend)
        {
            try
            {
                // Encoding.Unicode writes UTF-16 text, whereas the log file below is written as
                // UTF-8; a false bAppend replaces any existing file.
                StreamWriter objWriter = new StreamWriter(sFilePath, bAppend, System.Text.Encoding.Unicode);
                objWriter.WriteLine(sText);
                objWriter.Close();
                return true;
            }
            catch (Exception ex)
            {
                // If this logging call fails, its exception escapes instead of the rethrow below.
                clsCommonLog.fcnWriteLogFile("clsCommon.fcnSaveTextToFile", ex.Message);
                throw new Exception(ex.Message);
            }
        }

        #endregion save text to file

        #region  Get File Path

        public static string fcnGetAppPath()
        {
            string sFilePath;

            try
            {
                sFilePath = (AppDomain.CurrentDomain.BaseDirectory.Trim()) + "\\Logs";

                if (!(System.IO.Directory.Exists(sFilePath)))
                    System.IO.Directory.CreateDirectory(sFilePath);

                // The path ends in Logs at this point, so a backslash is always added, which lets
                // callers append a bare file name.
                if (sFilePath.Substring(sFilePath.Length - 1, 1) != "\\")
                {
                    sFilePath = sFilePath + "\\";
                }
                return sFilePath;
            }
            catch (Exception ex)
            {
                System.Diagnostics.Trace.WriteLine("[clsCommon.fcnGetAppPath]" + ex.Message);
                throw new Exception(ex.Message);
            }
        }

        #endregion  File Path

        #region  Save File Log Exceptions (Write and Save Log File)

        public static void fcnWriteLogFile(string sDesc, string i_strLog)
        {
            string strFilePath, strFileName;
            System.IO.FileStream fsLog;
            string strLog;
            // This call sits outside the try, so a failure to build or create the folder surfaces
            // directly from fcnGetAppPath.
            strFilePath = fcnGetAppPath();
            System.IO.DirectoryInfo objDirInfo = new System.IO.DirectoryInfo(strFilePath);

            try
            {
                if (!(objDirInfo.Exists))
                {
                    objDirInfo.Create();
                    objDirInfo = null;
                }
                // One file per local calendar day, named yyyyMMdd.log, so every call on the same
                // day appends to the same file.
                strFileName = System.DateTime.Now.ToString("yyyyMMdd") + ".log";
                // FileMode.Append creates the file when it is missing and writes at its end;
                // FileShare.ReadWrite lets other handles open it at the same time.
                fsLog = new System.IO.FileStream(strFilePath + strFileName, System.IO.FileMode.Append, System.IO.FileAccess.Write, System.IO.FileShare.ReadWrite);
                // Each entry is [yyyy-MM-dd HH:mm:ss] [sDesc] followed directly by the message and
                // CRLF; a null sDesc throws here.
                strLog = "[" + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "] [" + sDesc.ToString() + "]" + i_strLog + "\r\n";
                fsLog.Write(Encoding.UTF8.GetBytes(strLog), 0, Encoding.UTF8.GetByteCount(strLog));
                fsLog.Close();
                fsLog.Dispose();
                fsLog = null;
            }

            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                GC.Collect();
            }
        }

        #endregion  Log File
    }
}
