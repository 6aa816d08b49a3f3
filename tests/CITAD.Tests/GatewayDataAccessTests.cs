/*
 * Checks that the gateway data access class writes and reads the gateway table through a
 * connection named only by a config file. Run starts the database with scripts/db.sh, writes that
 * config beside the test assembly and runs a callback in a new application domain that uses it.
 * UpdateAndRead runs there: it inserts, updates, reads and deletes one row, then leaves the
 * outcome as a string in the domain's data. Run hands that string back and unloads the domain.
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// CIGATEWAY.clsDataAccess of the site against the gateway schema of the database stand-in
    /// (scripts/db.sh), named by the *_gtw keys of the config file as the site's web.config does.
    /// </summary>
    public class GatewayDataAccessTests
    {
        [Fact]
        public void ExportUpdateIsReadBackFromTheGatewayDatabase()
        {
            // Expected: one row inserted, CHECK_CODE read back as 05 after the update, and one row
            // deleted.
            Assert.Equal("1|05|1", Run(UpdateAndRead));
        }

        private static void UpdateAndRead()
        {
            CIGATEWAY.clsDataAccess db = new CIGATEWAY.clsDataAccess();
            // One shared filter, so every statement below touches the same single row.
            const string where = " WHERE TRX_DATE = '20260101' AND O_CI_CODE = '01202001' AND RELATION_NO = 'GWTEST01'";
            // Clears a row left by an earlier run, so the insert that follows counts exactly one.
            db.ExcuteNonQuery("DELETE FROM TBLTRANSACTIONMSG_GTW" + where);
            int inserted = db.ExcuteNonQuery("INSERT INTO TBLTRANSACTIONMSG_GTW (TRX_DATE, O_CI_CODE, RELATION_NO, CHECK_CODE) VALUES ('20260101', '01202001', 'GWTEST01', '00')");
            db.ExcuteNonQuery("UPDATE TBLTRANSACTIONMSG_GTW SET CHECK_CODE = '05', CREATE_FILE_RESULT_FLAG = '0'" + where);
            DataSet ds = db.ExecuteDataSet("SELECT CHECK_CODE FROM TBLTRANSACTIONMSG_GTW" + where);
            int deleted = db.ExcuteNonQuery("DELETE FROM TBLTRANSACTIONMSG_GTW" + where);
            // The callback runs in the other domain, so its result crosses back as a plain string
            // stored under "result".
            AppDomain.CurrentDomain.SetData("result", inserted + "|" + ds.Tables[0].Rows[0]["CHECK_CODE"] + "|" + deleted);
        }

        private static string Run(CrossAppDomainDelegate step)
        {
            string dir = Path.GetDirectoryName(typeof(GatewayDataAccessTests).Assembly.Location);
            // Walks up from the assembly folder to the folder holding scripts/db.sh. If none does,
            // GetDirectoryName eventually yields null and Path.Combine throws.
            string root = dir;
            while (!File.Exists(Path.Combine(root, "scripts", "db.sh"))) root = Path.GetDirectoryName(root);
            using (Process p = Process.Start(new ProcessStartInfo("bash", "scripts/db.sh start") { WorkingDirectory = root, UseShellExecute = false }))
            {
                p.WaitForExit();
                // Stops before any database call if the start script fails.
                Assert.Equal(0, p.ExitCode);
            }
            string config = Path.Combine(dir, "GatewayDataAccessTests.config");
            File.WriteAllText(config, "<configuration><appSettings><add key='dialect' value='ORACLE'/>"
                + "<add key='server_gtw' value=''/><add key='initial_catalog_gtw' value='127.0.0.1:3307/CITADGW'/>"
                + "<add key='user_id_gtw' value='citad'/><add key='password_gtw' value='" + MaHoa.clsMaHoa.Encrypt("citad", true) + "'/>"
                + "</appSettings></configuration>");
            // The domain's configuration file is the one just written, so code running in it reads
            // these appSettings rather than the test assembly's.
            AppDomain domain = AppDomain.CreateDomain("GatewayDataAccessTests", null, new AppDomainSetup { ApplicationBase = dir, ConfigurationFile = config });
            try
            {
                domain.DoCallBack(step);
                return (string)domain.GetData("result");
            }
            finally
            {
                // Runs also when the callback throws, so no domain is left loaded.
                AppDomain.Unload(domain);
            }
        }
    }
}
