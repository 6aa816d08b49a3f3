Imports System.Diagnostics
Imports System.IO
Imports Xunit

''' <summary>
''' DBTools.DAL in its Oracle mode ("ORA") against the database stand-in that scripts/db.sh starts,
''' through the System.Data.OracleClient stand-in.
''' </summary>
Public Class DBToolsDALTests

    ''' <summary>
    ''' Walks up from the assembly folder to the first folder holding scripts/db.sh. From there it
    ''' runs "bash scripts/db.sh start" and waits. A non-zero exit fails the test before any
    ''' connection, and every test runs the script again.
    ''' </summary>
    Private Shared Function NewDAL() As DBTools.DAL
        Dim root As String = Path.GetDirectoryName(GetType(DBToolsDALTests).Assembly.Location)
        Do Until File.Exists(Path.Combine(root, "scripts", "db.sh"))
            root = Path.GetDirectoryName(root)
        Loop
        Dim psi As New ProcessStartInfo("bash", "scripts/db.sh start") With {.WorkingDirectory = root, .UseShellExecute = False}
        Using p As Process = Process.Start(psi)
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
        ' In "ORA" mode the test puts host:port/service into DatabaseName and leaves ServerName
        ' unset.
        Dim dal As New DBTools.DAL("ORA")
        dal.DatabaseName = "127.0.0.1:3307/CITAD"
        dal.UserName = "citad"
        dal.Password = "citad"
        Return dal
    End Function

    <Fact>
    Public Sub ExecQueryReadsTheRows()
        Dim dal As DBTools.DAL = NewDAL()
        ' The second argument becomes the TableName of the returned table. CI_CODE comes back as
        ' text with its leading zero kept.
        Dim dt As DataTable = dal.ExecQuery("SELECT CI_CODE FROM TBLCI_LIST WHERE CI_ID = 1202001", "CI")
        Assert.Equal("CI", dt.TableName)
        Assert.Equal("01202001", dt.Rows(0)("CI_CODE").ToString())
        dal.Disconnect()
    End Sub

    <Fact>
    Public Sub ExecNonQueryWritesAndTellsWhetherARowChanged()
        Dim dal As DBTools.DAL = NewDAL()
        ' Rows left by earlier runs are cleared first, and the result is ignored, so the insert
        ' starts from a known state.
        dal.ExecNonQuery("DELETE FROM TBLENV_CONTROL WHERE TYPE = 'DAL_TEST'")
        Assert.True(dal.ExecNonQuery("INSERT INTO TBLENV_CONTROL (TYPE, VALUE) VALUES ('DAL_TEST', '1')"))
        Assert.Equal("1", dal.ExecQuery("SELECT VALUE FROM TBLENV_CONTROL WHERE TYPE = 'DAL_TEST'").Rows(0)(0).ToString())
        ' ExecNonQuery tells whether a row changed. The first delete removes the row and gives
        ' True; the repeat finds nothing and gives False.
        Assert.True(dal.ExecNonQuery("DELETE FROM TBLENV_CONTROL WHERE TYPE = 'DAL_TEST'"))
        Assert.False(dal.ExecNonQuery("DELETE FROM TBLENV_CONTROL WHERE TYPE = 'DAL_TEST'"))
        dal.Disconnect()
    End Sub

    <Fact>
    Public Sub RolledBackTransactionLeavesNoRow()
        Dim dal As DBTools.DAL = NewDAL()
        ' Connect and StartTransaction come first, so the insert is seen by the select inside the
        ' transaction and is gone after the rollback.
        dal.Connect()
        dal.StartTransaction()
        Assert.True(dal.ExecNonQuery("INSERT INTO TBLENV_CONTROL (TYPE, VALUE) VALUES ('DAL_ROLLBACK', '1')", False))
        Assert.Equal(1, dal.ExecQuery("SELECT TYPE FROM TBLENV_CONTROL WHERE TYPE = 'DAL_ROLLBACK'").Rows.Count)
        dal.RollbackTransaction()
        Assert.Equal(0, dal.ExecQuery("SELECT TYPE FROM TBLENV_CONTROL WHERE TYPE = 'DAL_ROLLBACK'").Rows.Count)
        dal.Disconnect()
    End Sub

    <Fact>
    Public Sub OracleTextQueryRunsAfterStoredProcedureSetUp()
        Dim dal As DBTools.DAL = NewDAL()
        ' The Oracle class is used directly, with the DAL's connection settings copied over.
        Dim ora As New DBTools.Oracle With {.DatabaseName = dal.DatabaseName, .UserName = dal.UserName, .Password = dal.Password}
        ora.Connect()
        ' A stored-procedure call runs first on the same connection, and the plain query after it
        ' must still return the row.
        ora.ExecStoredProcedure("P_ANY", "P1", "1", "1")
        Assert.Equal("01202001", ora.ExecQuery("SELECT CI_CODE FROM TBLCI_LIST WHERE CI_ID = 1202001").Rows(0)(0).ToString())
        ora.Disconnect()
    End Sub

    <Fact>
    Public Sub OracleStoredProcedureTakesATextValue()
        ' A new Oracle object with no settings and no Connect is given a text value instead of a
        ' number, and must still return True.
        Assert.True(New DBTools.Oracle().ExecStoredProcedure("P_ANY", "P1", "1", "ABC"))
    End Sub

    <Fact>
    Public Sub SqlTypeInLowerCaseGetsTheSqlServerConnectionString()
        ' The type is given in lower case, and the SQL Server string must still begin with Data
        ' Source and Initial Catalog taken from ServerName and DatabaseName.
        Dim dal As New DBTools.DAL("sql")
        dal.ServerName = "DBSRV"
        dal.DatabaseName = "CITAD"
        Assert.StartsWith("Data Source=DBSRV;Initial Catalog=CITAD;", dal.GetDBConnectionString())
    End Sub
End Class
