/*
 * Each test hands a static step to Run, which starts the database with scripts/db.sh, writes a
 * config file that points 009 at it and runs the step in a new application domain set up with that
 * file. The step passes its answer back as the domain's "result" data, which the test compares
 * with a string built from parts joined by "|" or ":".
 */
using System;
using System.Data;
using System.Diagnostics;
using System.IO;
using CITAD.Core.Domain;
using CITAD.Data;
using Xunit;

namespace CITAD.Tests
{
    /// <summary>
    /// The data layer of 009 against the database stand-in (scripts/db.sh): NHibernate through the
    /// mappings of 008 and the Oracle.DataAccess stand-in. 009 reads its settings from the program's
    /// config file, so each test runs in an application domain of its own with such a file.
    /// </summary>
    public class DatabaseTests
    {
        [Fact]
        public void ModuleSavesGetsListsAndDeletesARow()
        {
            // Each step appends its part only when it succeeds, so the string shows how far save,
            // get, list and delete went.
            Assert.Equal("saved|got:U|listed|deleted", Run(SaveGetListDelete));
        }

        [Fact]
        public void CommitWithoutTransactionReportsAFailedWrite()
        {
            // The failure shows only at Commit, when the duplicate insert is flushed.
            Assert.Equal("thrown", Run(CommitDuplicateRow));
        }

        [Fact]
        public void ExecQueryReturnsTheRows()
        {
            // One row, the id read back as text through To_Char, and the code as stored.
            Assert.Equal("1:1202001:01202001", Run(ExecQuery));
        }

        [Fact]
        public void RowOfAClassThatRedeclaresIDKeepsItsKey()
        {
            // The ID the class redeclares and the base DomainObject<string> ID both hold the key,
            // and a row built with the same key is equal to the one read.
            Assert.Equal("VND|VND|True", Run(GetCurrency));
        }

        private static void SaveGetListDelete()
        {
            TBLUSER_GROUPModule module = new TBLUSER_GROUPModule();
            TBLUSER_GROUP.DomainObjectID key = new TBLUSER_GROUP.DomainObjectID("dbtest", 99);
            TBLUSER_GROUP row = new TBLUSER_GROUP(key);
            row.USED = "U";
            string result;
            module.BeginTransaction();
            module.Save(row);
            module.Commit();
            result = "saved";
            // Clearing the session makes the next GetById read from the database, not from the
            // object just saved.
            module.Clear();
            TBLUSER_GROUP got = module.GetById(key);
            result += "|got:" + got.USED;
            if (module.GetByQueryString("FROM TBLUSER_GROUP WHERE USER_ID='dbtest'").Count == 1) result += "|listed";
            module.BeginTransaction();
            module.Delete(key);
            module.Commit();
            module.Clear();
            // After the delete and a clear, GetById gives null for the key.
            if (module.GetById(key) == null) result += "|deleted";
            AppDomain.CurrentDomain.SetData("result", result);
        }

        private static void CommitDuplicateRow()
        {
            // admin is already in group 1 (seed), so the insert that Commit flushes fails.
            TBLUSER_GROUPModule module = new TBLUSER_GROUPModule();
            TBLUSER_GROUP row = new TBLUSER_GROUP(new TBLUSER_GROUP.DomainObjectID("admin", 1));
            row.USED = "1";
            // No BeginTransaction here; Save is followed directly by Commit.
            module.Save(row);
            string result = "not thrown";
            try { module.Commit(); }
            catch (Exception) { result = "thrown"; }
            AppDomain.CurrentDomain.SetData("result", result);
        }

        private static void ExecQuery()
        {
            DataSet ds = new clsDAL().fcnExecQuery("SELECT To_Char(CI_ID) AS ID, CI_CODE FROM TBLCI_LIST WHERE CI_CODE = '01202001'");
            DataTable dt = ds.Tables[0];
            AppDomain.CurrentDomain.SetData("result", dt.Rows.Count + ":" + dt.Rows[0]["ID"] + ":" + dt.Rows[0]["CI_CODE"]);
        }

        private static void GetCurrency()
        {
            TBLCURRENCYModule module = new TBLCURRENCYModule();
            TBLCURRENCY a = module.GetById("VND");
            TBLCURRENCY b = new TBLCURRENCY("VND");
            // The cast reads the base class's ID, which the redeclared member hides.
            AppDomain.CurrentDomain.SetData("result", a.ID + "|" + ((DomainObject<string>)a).ID + "|" + a.Equals(b));
        }

        /// <summary>Starts the database and runs the step with a config file that points 009 at it.</summary>
        internal static string Run(CrossAppDomainDelegate step)
        {
            string dir = Path.GetDirectoryName(typeof(DatabaseTests).Assembly.Location);
            string root = dir;
            while (!File.Exists(Path.Combine(root, "scripts", "db.sh"))) root = Path.GetDirectoryName(root);
            // Runs db.sh from that folder; a non-zero exit fails the test before any step runs.
            ProcessStartInfo psi = new ProcessStartInfo("bash", "scripts/db.sh start") { WorkingDirectory = root, UseShellExecute = false };
            using (Process p = Process.Start(psi))
            {
                p.WaitForExit();
                Assert.Equal(0, p.ExitCode);
            }
            string config = Path.Combine(dir, "DatabaseTests.config");
            // The settings 009 reads: Oracle dialect, catalog as host:port/schema, and the
            // password encrypted with clsMaHoa as 009 expects it in its config.
            File.WriteAllText(config, "<configuration><appSettings>"
                + "<add key='dialect' value='ORACLE'/><add key='server' value=''/>"
                + "<add key='initial_catalog' value='127.0.0.1:3307/CITAD'/><add key='user_id' value='citad'/>"
                + "<add key='password' value='" + MaHoa.clsMaHoa.Encrypt("citad", true) + "'/>"
                + "<add key='isolation' value='ReadCommitted'/><add key='default_schema' value='CITAD'/>"
                + "</appSettings></configuration>");
            // A new domain whose ApplicationBase is the test folder and whose configuration file
            // is the one just written, so the settings read inside it come from that file.
            AppDomain domain = AppDomain.CreateDomain("DatabaseTests", null, new AppDomainSetup { ApplicationBase = dir, ConfigurationFile = config });
            try
            {
                // The step runs inside the new domain; the tests pass static methods.
                domain.DoCallBack(step);
                // The step's answer comes back through the domain's data; a step that never sets
                // "result" gives null.
                return (string)domain.GetData("result");
            }
            finally
            {
                // Unloading drops the domain, so the next call starts with a new one.
                AppDomain.Unload(domain);
            }
        }
    }
}
