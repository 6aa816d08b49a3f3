' Wraps one Oracle connection for running SQL text, reading results into DataTable and DataSet
' objects, and binding stored-procedure parameters. Callers set UserName, Password and
' DatabaseName, call Connect, run the Exec methods, and finish with Disconnect. Each write method
' can open a transaction, run its statements, and commit, rolling back when a statement throws.
' The write methods report failure by returning False or -1, some of them also writing a log
' entry. The read and connection methods instead rethrow any error as a plain Exception holding
' only the original message.
Imports System.Data.OracleClient
Imports Common.CommonUsing

''' <summary>
''' Every method shares one connection and one command, so CommandText and Transaction left by one
''' call carry into the next; each query method first sets the command back to plain text with no
''' parameters. Connect must run before any query.
''' </summary>
Public Class Oracle
    Private WithEvents oConnection As New OracleConnection
    ''' <summary>
    ''' The query methods each declare a local adapter of this name, which hides this field inside
    ''' them.
    ''' </summary>
    Dim oAdapter As New OracleDataAdapter
    ''' <summary>
    ''' The one command every method reuses; Connect binds it to oConnection, and StartTransaction
    ''' attaches the transaction it runs under.
    ''' </summary>
    Dim oCommand As New OracleCommand

#Region "Property"
    Private _UserName As String
    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal Value As String)
            _UserName = Value
        End Set
    End Property

    Private _Password As String
    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property

    Private _DatabaseName As String
    Public Property DatabaseName() As String
        Get
            Return _DatabaseName
        End Get
        Set(ByVal Value As String)
            _DatabaseName = Value
        End Set
    End Property

    ''' <summary>
    ''' Set to True by StartTransaction; CommitTransaction and RollbackTransaction leave it
    ''' unchanged.
    ''' </summary>
    Private _StartTransaction As Boolean

    ''' <summary>
    ''' True only after a successful Connect, until Disconnect or disposal of the connection clears
    ''' it.
    ''' </summary>
    Private _isConnected As Boolean = False
    Public ReadOnly Property isConnected() As Boolean
        Get
            Return _isConnected
        End Get
    End Property
#End Region

    ''' <summary>
    ''' WithEvents on oConnection routes its Disposed event here, so a disposed connection no longer
    ''' reports itself as connected.
    ''' </summary>
    Private Sub oConnection_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles oConnection.Disposed
        Try
            _isConnected = False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Builds the string from DatabaseName as the data source plus the user name and password, so
    ''' those properties must be set before Connect. Integrated security is off, so the server
    ''' checks these credentials.
    ''' </summary>
    Public Function GetDBConnectionString() As String
        Try
            Return "Data Source =" & _DatabaseName & ";Integrated Security=False;Password=" & Password & ";Persist Security Info=True;Unicode=True;User ID=" & UserName
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the statement changed at least one row; for example an UPDATE
    ''' matching no rows still commits but returns False. With isUseCommit False the statement runs
    ''' under whatever transaction the command already holds, so a caller can group several calls
    ''' between its own StartTransaction and CommitTransaction.
    ''' </summary>
    Public Function ExecNonQuery(ByVal sSQL As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        Dim bIsResult As Boolean = False
        Dim i_RecordsEffect As Integer = -1

        Try
            ' Resets the command type and parameters an earlier stored-procedure call may have
            ' left on the shared command.
            oCommand.CommandType = CommandType.Text
            oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    StartTransaction()

                    oCommand.CommandText = sSQL
                    i_RecordsEffect = oCommand.ExecuteNonQuery

                    CommitTransaction()
                    bIsResult = i_RecordsEffect > 0
                Catch ex As Exception
                    ' A failure in the statement or the commit is logged and rolled back; if the
                    ' rollback throws too, the outer handler logs again and still returns False.
                    subWriteLog("DBTools.ORACLE.ExecNonQuery", sSQL, ex.Message)
                    RollbackTransaction()
                    bIsResult = False
                End Try
            Else
                oCommand.CommandText = sSQL
                i_RecordsEffect = oCommand.ExecuteNonQuery
                bIsResult = i_RecordsEffect > 0
            End If
        Catch ex As Exception
            subWriteLog("DBTools.ORACLE.ExecNonQuery", sSQL, ex.Message)
            bIsResult = False
        End Try

        ExecNonQuery = bIsResult
    End Function

    ''' <summary>
    ''' Same flow as ExecNonQuery but returns the affected-row count, e.g. 4 for an UPDATE touching
    ''' four rows, and -1 after any failure. The inner handler rolls back without logging; only
    ''' errors reaching the outer handler are logged.
    ''' </summary>
    Public Function ExecNonQueryRecord(ByVal sSQL As String, Optional ByVal isUseCommit As Boolean = True) As Integer
        Dim i_RecordsEffect As Integer = -1

        Try
            oCommand.CommandType = CommandType.Text
            oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    StartTransaction()

                    oCommand.CommandText = sSQL
                    i_RecordsEffect = oCommand.ExecuteNonQuery

                    CommitTransaction()
                Catch ex As Exception
                    RollbackTransaction()
                    i_RecordsEffect = -1
                End Try
            Else
                oCommand.CommandText = sSQL
                i_RecordsEffect = oCommand.ExecuteNonQuery
            End If
        Catch ex As Exception
            i_RecordsEffect = -1
            subWriteLog("DBTools.ORACLE.ExecNonQueryRecord", sSQL, ex.Message)
        End Try

        ExecNonQueryRecord = i_RecordsEffect
    End Function

    ''' <summary>
    ''' With isUseCommit True all statements share one transaction, so an error in the third of five
    ''' statements stops the loop and the rollback covers the first two as well.
    ''' </summary>
    Public Function ExecNonQueries(ByVal sSQL() As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        Dim i As Integer
        Dim bIsResult As Boolean = False
        Dim i_RecordsEffect As Integer = -1

        Try

            oCommand.CommandType = CommandType.Text
            oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    StartTransaction()
                    i_RecordsEffect = 0
                    For i = 0 To UBound(sSQL)
                        oCommand.CommandText = sSQL(i)
                        ' The counts of all statements are added up, so counts 3 then 0 give
                        ' True. An empty array skips the loop and yields False.
                        i_RecordsEffect = i_RecordsEffect + oCommand.ExecuteNonQuery
                    Next
                    CommitTransaction()
                    bIsResult = i_RecordsEffect > 0
                Catch ex As Exception
                    bIsResult = False
                    subWriteLog("DBTools.ORACLE.ExecNonQueries", ex.Message)
                    RollbackTransaction()
                End Try
            Else
                ' This loop runs under whatever transaction the command already holds; a failure
                ' midway stops it and returns False without rolling back.
                i_RecordsEffect = 0
                For i = 0 To UBound(sSQL)
                    oCommand.CommandText = sSQL(i)
                    i_RecordsEffect = i_RecordsEffect + oCommand.ExecuteNonQuery
                Next
                bIsResult = i_RecordsEffect > 0
            End If

        Catch ex As Exception
            bIsResult = False
            subWriteLog("DBTools.ORACLE.ExecNonQueries", ex.Message)
        End Try

        ExecNonQueries = bIsResult
    End Function

    ''' <summary>
    ''' Returns the summed count, e.g. 2 + 0 + 5 = 7; an empty array gives 0 and any failure gives
    ''' -1. No error on this method's paths is logged.
    ''' </summary>
    Public Function ExecNonQueriesRecords(ByVal sSQL() As String, Optional ByVal isUseCommit As Boolean = True) As Integer
        Dim i As Integer
        Dim i_RecordsEffect As Integer = -1

        Try
            oCommand.CommandType = CommandType.Text
            oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    StartTransaction()
                    i_RecordsEffect = 0
                    For i = 0 To UBound(sSQL)
                        oCommand.CommandText = sSQL(i)
                        i_RecordsEffect = i_RecordsEffect + oCommand.ExecuteNonQuery
                    Next
                    CommitTransaction()
                Catch ex As Exception
                    i_RecordsEffect = -1
                    RollbackTransaction()
                End Try
            Else
                i_RecordsEffect = 0
                For i = 0 To UBound(sSQL)
                    oCommand.CommandText = sSQL(i)
                    i_RecordsEffect = i_RecordsEffect + oCommand.ExecuteNonQuery
                Next
            End If

        Catch ex As Exception
            i_RecordsEffect = -1
        End Try

        ExecNonQueriesRecords = i_RecordsEffect
    End Function

    ''' <summary>
    ''' Runs one SELECT and returns its rows in a new table renamed to sTableName. Any error,
    ''' including a bad statement, reaches the caller as a new Exception carrying only the message.
    ''' </summary>
    Public Function ExecQuery(ByVal sSQL As String, Optional ByVal sTableName As String = "tbl") As DataTable
        Try
            Dim oAdapter As New OracleDataAdapter
            Dim oTable As New DataTable

            oCommand.CommandType = CommandType.Text
            oCommand.Parameters.Clear()
            oCommand.CommandText = sSQL
            oAdapter.SelectCommand = oCommand
            oAdapter.Fill(oTable)
            oTable.TableName = sTableName

            ExecQuery = oTable
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Runs the queries in order and names table i from sTableName(i), so the names array must be
    ''' at least as long as the statement array or the call throws. Each result is copied into the
    ''' DataSet and the filled table disposed. A failure midway throws, and the tables filled so far
    ''' are not returned.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String, ByVal sTableName() As String) As DataSet
        Try
            Dim oAdapter As New OracleDataAdapter
            Dim oDataSet As New DataSet
            Dim i As Integer

            oCommand.CommandType = CommandType.Text
            oCommand.Parameters.Clear()
            For i = 0 To (UBound(sSQL))
                Dim oTable As New DataTable

                oCommand.CommandText = sSQL(i)
                oAdapter.SelectCommand = oCommand
                oAdapter.Fill(oTable)

                oDataSet.Tables.Add(oTable.Copy)
                oDataSet.Tables(i).TableName = sTableName(i)
                oTable.Dispose()
            Next

            Return oDataSet
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same as the named overload, except the tables keep the names the DataSet gives them and are
    ''' reached by index in statement order.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String) As DataSet
        Try
            Dim oAdapter As New OracleDataAdapter
            Dim oDataSet As New DataSet
            Dim i As Integer

            Dim oTable As DataTable
            oCommand.CommandType = CommandType.Text
            oCommand.Parameters.Clear()
            For i = 0 To (UBound(sSQL))
                oTable = New DataTable

                oCommand.CommandText = sSQL(i)
                oAdapter.SelectCommand = oCommand
                oAdapter.Fill(oTable)

                oDataSet.Tables.Add(oTable.Copy)
                oTable.Dispose()
            Next

            Return oDataSet
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets up the shared command for a stored procedure from three pipe-separated lists of names,
    ''' types and values, and returns True once every parameter is added. New parameters are
    ''' appended without clearing any already on the command.
    ''' </summary>
    Public Function ExecStoredProcedure(ByVal sStoredProcedureName As String, ByVal sParametter As String, ByVal sVariableStyle As String, ByVal sValue As String) As Boolean
        Try
            Dim oAdapter As New OracleDataAdapter
            Dim oDataSet As New DataSet()
            Dim i As Integer

            Dim sSplitParametter() As String = Split(sParametter, "|")
            Dim sSplitVar() As String = Split(sVariableStyle, "|")
            Dim sSplitValue() As String = Split(sValue, "|")

            oCommand.CommandText = sStoredProcedureName
            ' The procedure is not run here. The StoredProcedure command type and the added
            ' parameters stay on the shared command until the next query method clears them.
            oCommand.CommandType = CommandType.StoredProcedure

            For i = 0 To UBound(sSplitParametter)
                ' The three lists are matched by position. The type is the numeric OracleType
                ' value, and each value string gives the parameter its value and, by its length,
                ' its size. For example, "A|B", "x|y", "5|12" gives A with size 1 and value "5".
                ' Lists shorter than the names list throw.
                oCommand.Parameters.Add(New OracleParameter(sSplitParametter(i), CType(CInt(Val(sSplitVar(i))), OracleType), Len(sSplitValue(i)))).Value = sSplitValue(i)
            Next
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Needs an open connection, so Connect must run first. The new transaction is stored on the
    ''' shared command, so every later statement on that command runs with it attached.
    ''' </summary>
    Public Sub StartTransaction()
        Try
            _StartTransaction = True
            oCommand.Transaction = oConnection.BeginTransaction
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Commits the transaction StartTransaction put on the command; with no transaction there,
    ''' reading Transaction throws and a plain Exception reaches the caller.
    ''' </summary>
    Public Sub CommitTransaction()
        Try
            oCommand.Transaction.Commit()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Undoes the work done since StartTransaction; the Exec methods call it from their handlers,
    ''' where a second failure passes on to their outer handler.
    ''' </summary>
    Public Sub RollbackTransaction()
        Try
            oCommand.Transaction.Rollback()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Binds the shared command to the connection before opening it, and sets isConnected only
    ''' after Open succeeds, so a failed open leaves the flag unchanged.
    ''' </summary>
    Public Sub Connect()
        Try
            oConnection.ConnectionString = GetDBConnectionString()
            oCommand.Connection = oConnection
            oCommand.Connection.Open()
            _isConnected = True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the connection but keeps the command bound to it, so a later Connect can reopen it
    ''' with a freshly built connection string.
    ''' </summary>
    Public Sub Disconnect()
        Try
            oConnection.Close()
            _isConnected = False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
End Class
