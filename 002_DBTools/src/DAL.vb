' Wraps one SQL Server or Oracle connection, chosen by DBType, behind a single set of query and
' command methods. Callers set the server, database and credentials, then call any Exec method;
' each connects on demand through Connect, which builds the connection string from those
' properties and opens one connection plus one reusable command. Every Exec method writes its SQL
' into that shared command, and the non-query ones can wrap it in a transaction begun by
' StartTransaction and ended by CommitTransaction or RollbackTransaction, so calls on one instance
' must run one at a time. Failures reaching a method's outer handler are passed to subWriteLog and
' end with Disconnect, after which the next call reconnects; queries then rethrow, while
' non-queries return False or -1.
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports System.Data
Imports System
Imports Common.CommonUsing
Public Class DAL
    ''' <summary>
    ''' Declared WithEvents so its Disposed event reaches the handler below, which clears the
    ''' connected flag.
    ''' </summary>
    Dim WithEvents oConnectionORA As OracleConnection
    ''' <summary>
    ''' The one Oracle command reused by every call; Connect replaces it and each Exec method
    ''' overwrites its CommandText.
    ''' </summary>
    Dim oCommandORA As OracleCommand

    ''' <summary>
    ''' Declared WithEvents so its Disposed event reaches the handler below, which clears the
    ''' connected flag.
    ''' </summary>
    Dim WithEvents oConnectionSQL As SqlConnection
    ''' <summary>
    ''' The one SQL Server command reused by every call; Connect replaces it and each Exec method
    ''' overwrites its CommandText and, through StartTransaction, its Transaction.
    ''' </summary>
    Dim oCommandSQL As SqlCommand

    ''' <summary>
    ''' Only "SQL" and "ORA", compared after ToUpper, select a branch in the Exec and transaction
    ''' methods; any other value makes them run nothing and return their initial values.
    ''' </summary>
    Dim _DBType As String
    Dim _ServerName As String
    Dim _UserName As String
    Dim _Password As String
    Dim _DatabaseName As String
    Dim _StartTransaction As Boolean
    ''' <summary>
    ''' Set True only after Open succeeds in Connect, and False by Disconnect, a failed Connect and
    ''' either Disposed handler; the Exec methods call Connect only while it is False.
    ''' </summary>
    Public _isConnected As Boolean
    ''' <summary>
    ''' Disposing the connection, as Dispose does, clears the flag so the next Exec call builds and
    ''' opens a new connection instead of using the disposed one.
    ''' </summary>
    Private Sub oConnectionSQL_Disposed(sender As Object, e As EventArgs) Handles oConnectionSQL.Disposed
        Try

            _isConnected = False

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub oConnectionORA_Disposed(sender As Object, e As EventArgs) Handles oConnectionORA.Disposed
        Try

            _isConnected = False

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The type defaults to "SQL"; its case does not matter, since every branch compares it
    ''' case-insensitively.
    ''' </summary>
    Public Sub New(Optional ByVal sDbType As String = "SQL")
        Me._isConnected = False
        _DBType = sDbType
    End Sub
    ''' <summary>
    ''' Connect is skipped while _isConnected is True, so after DBType changes on a connected
    ''' instance the methods use the other type's command, which exists only if Connect ran under
    ''' that type.
    ''' </summary>
    Public Property DBType() As String
        Set(ByVal value As String)
            _DBType = value
        End Set
        Get
            DBType = _DBType
        End Get
    End Property
    ''' <summary>
    ''' This and the other connection properties are read only by GetDBConnectionString when Connect
    ''' runs, so changing them on a connected instance has no effect until the next Connect.
    ''' </summary>
    Public Property UserName() As String
        Set(ByVal value As String)
            _UserName = value
        End Set
        Get
            UserName = _UserName
        End Get
    End Property
    Public Property Password() As String
        Set(ByVal value As String)
            _Password = value
        End Set
        Get
            Password = _Password
        End Get
    End Property
    Public Property DatabaseName() As String
        Set(ByVal value As String)
            _DatabaseName = value
        End Set
        Get
            DatabaseName = _DatabaseName
        End Get
    End Property
    Public Property ServerName() As String
        Set(ByVal value As String)
            _ServerName = value
        End Set
        Get
            ServerName = _ServerName
        End Get
    End Property
    ''' <summary>
    ''' Reports the flag, not the live connection state; a connection dropped by the server stays
    ''' reported as connected until Disconnect or a failure resets it.
    ''' </summary>
    Public ReadOnly Property isConnected() As Boolean
        Get
            isConnected = _isConnected
        End Get
    End Property
    ''' <summary>
    ''' Called by Connect each time it builds a connection, so the string reflects the property
    ''' values at that moment.
    ''' </summary>
    Public Function GetDBConnectionString() As String
        Try
            ' Only the value "SQL", in any case, selects this form. Any other value, including "ORA", gets
            ' the Oracle form, where DatabaseName is the data source and ServerName is not used.
            If String.Equals(_DBType, "SQL", StringComparison.OrdinalIgnoreCase) Then
                ' Example: ServerName "srv" and DatabaseName "db" give "Data Source=srv;Initial
                ' Catalog=db;..." with the user name and password appended exactly as given.
                Return "Data Source=" & _ServerName & ";Initial Catalog=" & _DatabaseName & ";Persist Security Info=True; MultipleActiveResultSets=True;User Id=" & _UserName & ";Password=" & _Password
            Else
                Return "Data Source =" & _DatabaseName & ";Integrated Security=False;Password=" & _Password & ";Persist Security Info=True;Unicode=True;User ID=" & _UserName
            End If
        Catch ex As Exception
            subWriteLog("DAL.GetDBConnectionString", ex.Message)
            Throw New Exception(ex.Message)

        End Try

    End Function
    ''' <summary>
    ''' Returns True only when the statement reports more than zero affected rows. With isUseCommit
    ''' the transaction is committed whatever the count, so an UPDATE matching no rows is committed
    ''' yet returns False; a statement reporting -1, which ExecuteNonQuery returns for statements
    ''' other than INSERT, UPDATE and DELETE, also returns False. Errors are logged and return False
    ''' rather than throwing.
    ''' </summary>
    Public Function ExecNonQuery(ByVal sSQL As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        Dim ExecNonQueryCls As Boolean = False
        Dim retVal As Integer = -1
        Try
            ' Connect throws on failure; that lands in the outer catch, which logs, disconnects
            ' and returns False.
            If _isConnected = False Then Connect()
            Select Case _DBType.ToUpper
                Case "SQL"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            oCommandSQL.CommandText = sSQL
                            retVal = oCommandSQL.ExecuteNonQuery()
                            CommitTransaction()
                            ' Example: an UPDATE touching 3 rows gives retVal 3 and True; one
                            ' touching none gives 0 and False.
                            ExecNonQueryCls = retVal > 0
                        Catch ex As Exception
                            subWriteLog("DBTools.DAL.ExecNonQuery", sSQL, ex.Message)
                            ' If the rollback itself throws, the outer catch takes over: the
                            ' result stays False and the connection is closed.
                            RollbackTransaction("T1")
                            ExecNonQueryCls = False
                        End Try
                    Else
                        ' No transaction is begun on this path, so the statement runs under
                        ' whatever transaction is attached to the shared command, if any.
                        Try
                            oCommandSQL.CommandText = sSQL
                            retVal = oCommandSQL.ExecuteNonQuery()
                            ExecNonQueryCls = retVal > 0
                        Catch ex As Exception
                            subWriteLog("DBTools.DAL.ExecNonQuery", sSQL, ex.Message)

                            ExecNonQueryCls = False
                        End Try
                    End If
                ' Mirrors the SQL Server branch on the shared Oracle command.
                Case "ORA"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            oCommandORA.CommandText = sSQL
                            retVal = oCommandORA.ExecuteNonQuery()
                            CommitTransaction()
                            ExecNonQueryCls = retVal > 0
                        Catch ex As Exception
                            subWriteLog("DBTools.DAL.ExecNonQuery", sSQL, ex.Message)
                            RollbackTransaction("T1")
                            ExecNonQueryCls = False
                        End Try
                    Else
                        Try
                            oCommandORA.CommandText = sSQL
                            retVal = oCommandORA.ExecuteNonQuery()
                            ExecNonQueryCls = retVal > 0
                        Catch ex As Exception
                            subWriteLog("DBTools.DAL.ExecNonQuery", sSQL, ex.Message)

                            ExecNonQueryCls = False
                        End Try
                    End If
            End Select
        Catch ex As Exception
            subWriteLog("DBTools.DAL.ExecNonQuery", sSQL, ex.Message)
            ' Disconnect logs but never rethrows its own errors, so the method still reaches its
            ' return with False.
            Disconnect()
            ExecNonQueryCls = False
        End Try
        Return ExecNonQueryCls
    End Function
    ''' <summary>
    ''' Returns the affected-row count as reported by ExecuteNonQuery, or -1 when anything fails; a
    ''' -1 from a statement that reports no count looks the same as a failure.
    ''' </summary>
    Public Function ExecNonQueryRecord(ByVal sSQL As String, Optional ByVal isUseCommit As Boolean = True) As Integer
        Dim ExecNonQueryRecordCls As Integer = -1
        Try
            If _isConnected = False Then Connect()
            Select Case _DBType.ToUpper
                Case "SQL"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            oCommandSQL.CommandText = sSQL
                            ExecNonQueryRecordCls = oCommandSQL.ExecuteNonQuery()
                            CommitTransaction()
                        Catch ex As Exception
                            RollbackTransaction("T1")
                            ExecNonQueryRecordCls = -1
                            subWriteLog("DBTools.DAL.ExecNonQueryRecord", ex.Message)
                            subWriteLog("DBTools.DAL.ExecNonQueryRecord", sSQL)
                        End Try
                    Else
                        ' No inner handler on this path: an error goes to the outer catch, which
                        ' returns -1 and also closes the connection.
                        oCommandSQL.CommandText = sSQL
                        ExecNonQueryRecordCls = oCommandSQL.ExecuteNonQuery()
                    End If
                Case "ORA"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            oCommandORA.CommandText = sSQL
                            ExecNonQueryRecordCls = oCommandORA.ExecuteNonQuery()
                            CommitTransaction()
                        Catch ex As Exception
                            RollbackTransaction("T1")
                            ExecNonQueryRecordCls = -1
                            subWriteLog("DBTools.DAL.ExecNonQueryRecord", ex.Message)
                        End Try
                    Else
                        oCommandORA.CommandText = sSQL
                        ExecNonQueryRecordCls = oCommandORA.ExecuteNonQuery()
                    End If
            End Select
        Catch ex As Exception
            ExecNonQueryRecordCls = -1
            subWriteLog("DBTools.DAL.ExecNonQueryRecord", sSQL, ex.Message)
            Disconnect()
        End Try
        Return ExecNonQueryRecordCls
    End Function
    ''' <summary>
    ''' Runs the statements in order and succeeds only if none reports zero affected rows. Each
    ''' count is kept in ScalarRow; a count other than 1 is logged, but only 0 causes failure, so 2
    ''' or -1 pass. Example: counts 1, 2, 1 give True and, with isUseCommit, a commit; counts 1, 0,
    ''' 1 give False and a rollback of all three. An empty array runs nothing, leaves ScalarRow
    ''' empty and so returns True.
    ''' </summary>
    Public Function ExecNonQueries(ByVal sSQL() As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        ' Declared outside the loops so the catch blocks can log the statement that threw.
        Dim row As Integer
        Dim ScalarRow As New ArrayList

        Dim ExecNonQueriesCls As Boolean = False
        Dim retVal As Integer = -1
        Try
            If _isConnected = False Then Connect()
            Select Case _DBType.ToUpper
                Case "SQL"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            For row = 0 To UBound(sSQL)
                                retVal = 0
                                oCommandSQL.CommandText = sSQL(row)
                                retVal = oCommandSQL.ExecuteNonQuery()
                                ScalarRow.Add(retVal)
                                If retVal <> 1 Then
                                    subWriteLog("DAL.ExecNonQueries err", sSQL(row))
                                End If
                            Next
                            ExecNonQueriesCls = Not ScalarRow.Contains(0)
                            If ExecNonQueriesCls = True Then
                                CommitTransaction()
                            Else
                                RollbackTransaction("T1")
                            End If
                        Catch ex As Exception
                            ExecNonQueriesCls = False
                            subWriteLog("DBTools.DAL.ExecNonQueries", sSQL(row), ex.Message)
                            RollbackTransaction("T1")
                        End Try
                    Else
                        ' Nothing on this path undoes earlier statements when a later one reports
                        ' 0 or throws; an exception here goes to the outer catch.
                        For row = 0 To UBound(sSQL)
                            retVal = 0
                            oCommandSQL.CommandText = sSQL(row)
                            retVal = oCommandSQL.ExecuteNonQuery()
                            ScalarRow.Add(retVal)
                            If retVal <> 1 Then
                                subWriteLog("DAL.ExecNonQueries err", sSQL(row))
                            End If
                        Next
                        ExecNonQueriesCls = Not ScalarRow.Contains(0)
                    End If
                Case "ORA"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            For row = 0 To UBound(sSQL)
                                retVal = 0
                                oCommandORA.CommandText = sSQL(row)
                                retVal = oCommandORA.ExecuteNonQuery()
                                ScalarRow.Add(retVal)
                                If retVal <> 1 Then
                                    subWriteLog("DAL.ExecNonQueries err", sSQL(row))
                                End If
                            Next
                            ExecNonQueriesCls = Not ScalarRow.Contains(0)
                            If ExecNonQueriesCls = True Then
                                CommitTransaction()
                            Else
                                RollbackTransaction("T1")
                            End If
                        Catch ex As Exception
                            ExecNonQueriesCls = False
                            subWriteLog("DBTools.DAL.ExecNonQueries", sSQL(row), ex.Message)
                            RollbackTransaction("T1")
                        End Try
                    Else
                        For row = 0 To UBound(sSQL)
                            retVal = 0
                            oCommandORA.CommandText = sSQL(row)
                            retVal = oCommandORA.ExecuteNonQuery()
                            ScalarRow.Add(retVal)
                            If retVal <> 1 Then
                                subWriteLog("DAL.ExecNonQueries err", sSQL(row))
                            End If
                        Next
                        ExecNonQueriesCls = Not ScalarRow.Contains(0)
                    End If
            End Select
            ScalarRow.Clear()
        Catch ex As Exception
            ExecNonQueriesCls = False
            subWriteLog("DBTools.DAL.ExecNonQueries", ex.Message)
            Disconnect()
        Finally
            ' Runs on every exit, success or failure.
            GC.Collect()
        End Try
        Return ExecNonQueriesCls
    End Function
    ''' <summary>
    ''' Returns the sum of the counts reported by the statements, or -1 when anything throws.
    ''' Example: counts 2, 0 and 3 return 5; a -1 from a statement that reports no count is added
    ''' too, so 3 and -1 return 2. With isUseCommit all statements share one transaction, so an
    ''' exception rolls back the whole batch; zero counts do not.
    ''' </summary>
    Public Function ExecNonQueriesRecords(ByVal sSQL() As String, Optional ByVal isUseCommit As Boolean = True) As Integer
        Dim RowsAffectedCls As Integer = -1
        Try
            If _isConnected = False Then Connect()
            Select Case _DBType.ToUpper
                Case "SQL"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            RowsAffectedCls = 0
                            For row As Integer = 0 To UBound(sSQL)
                                oCommandSQL.CommandText = sSQL(row)
                                RowsAffectedCls = RowsAffectedCls + oCommandSQL.ExecuteNonQuery
                            Next
                            CommitTransaction()
                        Catch ex As Exception
                            RowsAffectedCls = -1
                            RollbackTransaction("T1")
                            subWriteLog("DBTools.DAL.ExecNonQueriesRecords", ex.Message)
                        End Try
                    Else
                        ' Here earlier statements are not undone when a later one throws; the
                        ' outer catch returns -1 and closes the connection.
                        RowsAffectedCls = 0
                        For row As Integer = 0 To UBound(sSQL)
                            oCommandSQL.CommandText = sSQL(row)
                            RowsAffectedCls = RowsAffectedCls + oCommandSQL.ExecuteNonQuery
                        Next
                    End If
                Case "ORA"
                    If isUseCommit Then
                        Try
                            StartTransaction("T1")
                            RowsAffectedCls = 0
                            For row As Integer = 0 To UBound(sSQL)
                                oCommandORA.CommandText = sSQL(row)
                                RowsAffectedCls = RowsAffectedCls + oCommandORA.ExecuteNonQuery
                            Next
                            CommitTransaction()
                        Catch ex As Exception
                            RowsAffectedCls = -1
                            RollbackTransaction("T1")
                            subWriteLog("DBTools.DAL.ExecNonQueriesRecords", ex.Message)
                        End Try
                    Else
                        RowsAffectedCls = 0
                        For row As Integer = 0 To UBound(sSQL)
                            oCommandORA.CommandText = sSQL(row)
                            RowsAffectedCls = RowsAffectedCls + oCommandORA.ExecuteNonQuery
                        Next
                    End If
            End Select
        Catch ex As Exception
            RowsAffectedCls = -1
            subWriteLog("DBTools.DAL.ExecNonQueriesRecords", ex.Message)
            Disconnect()
        End Try
        Return RowsAffectedCls
    End Function
    ''' <summary>
    ''' Fills a new DataTable named sTableName from one query and returns it. Unlike the non-query
    ''' methods it throws on error, after logging and closing the connection, with a new Exception
    ''' carrying only the original message. If DBType is neither "SQL" nor "ORA", the empty table is
    ''' returned without running anything.
    ''' </summary>
    Public Function ExecQuery(ByVal sSQL As String, Optional ByVal sTableName As String = "tbl") As DataTable
        Try
            ' Assigning to the function name sets the return value before any branch runs.
            ExecQuery = New DataTable
            If _isConnected = False Then Connect()
            Select Case _DBType.ToUpper
                Case "SQL"
                    Dim oAdapterSQL As New SqlDataAdapter
                    oCommandSQL.CommandText = sSQL

                    ' The adapter reuses the shared command, so its connection and any transaction
                    ' attached to it apply to the query too.
                    oAdapterSQL.SelectCommand = oCommandSQL

                    If ExecQuery Is Nothing Then ExecQuery = New DataTable

                    oAdapterSQL.Fill(ExecQuery)
                    ExecQuery.TableName = sTableName
                Case "ORA"
                    Dim oAdapterORA As New OracleDataAdapter
                    oCommandORA.CommandText = sSQL

                    oAdapterORA.SelectCommand = oCommandORA
                    oAdapterORA.Fill(ExecQuery)
                    ExecQuery.TableName = sTableName
            End Select
        Catch ex As Exception
            subWriteLog("DAL.ExecQuery", ex.Message)
            Disconnect()
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Runs each query into a scratch DataTable, adds a copy to the result DataSet and names it
    ''' from sTableName at the same index, which lines up because the DataSet starts empty and
    ''' tables are added in order. sTableName needs at least as many entries as sSQL, and two equal
    ''' names make the rename throw; either error is rethrown after the connection is closed.
    ''' Example: queries q0 and q1 with names "A" and "B" give Tables("A") from q0 and Tables("B")
    ''' from q1.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String, ByVal sTableName() As String) As DataSet
        Try
            ExecQueries = New DataSet
            If _isConnected = False Then Connect()
            Select Case _DBType.ToUpper
                Case "SQL"
                    Dim oAdapterSQL As New SqlDataAdapter
                    For row As Integer = 0 To UBound(sSQL)
                        ' A fresh table per query keeps each result's columns apart; the copy goes
                        ' into the DataSet and the scratch table is disposed.
                        Dim DT As New DataTable
                        oCommandSQL.CommandText = sSQL(row)
                        oAdapterSQL.SelectCommand = oCommandSQL
                        oAdapterSQL.Fill(DT)
                        ExecQueries.Tables.Add(DT.Copy)
                        ExecQueries.Tables(row).TableName = sTableName(row)
                        DT.Dispose()
                    Next

                Case "ORA"
                    Dim oAdapterORA As New OracleDataAdapter
                    For row As Integer = 0 To UBound(sSQL)
                        Dim DT As New DataTable
                        oCommandORA.CommandText = sSQL(row)
                        oAdapterORA.SelectCommand = oCommandORA
                        oAdapterORA.Fill(DT)
                        ExecQueries.Tables.Add(DT.Copy)
                        ExecQueries.Tables(row).TableName = sTableName(row)
                        DT.Dispose()
                    Next
            End Select
        Catch ex As Exception
            subWriteLog("DAL.ExecQueries1", ex.Message)
            Disconnect()
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Same as the overload above but sets no table names, so callers reach results by position:
    ''' Tables(0) holds the first query's rows.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String) As DataSet
        Try
            ExecQueries = New DataSet
            If _isConnected = False Then Connect()
            Select Case _DBType.ToUpper
                Case "SQL"
                    Dim oAdapterSQL As New SqlDataAdapter
                    For row As Integer = 0 To UBound(sSQL)
                        Dim DT As New DataTable
                        oCommandSQL.CommandText = sSQL(row)
                        oAdapterSQL.SelectCommand = oCommandSQL
                        oAdapterSQL.Fill(DT)
                        ExecQueries.Tables.Add(DT.Copy)
                        DT.Dispose()
                    Next

                Case "ORA"
                    Dim oAdapterORA As New OracleDataAdapter
                    For row As Integer = 0 To UBound(sSQL)
                        Dim DT As New DataTable
                        oCommandORA.CommandText = sSQL(row)
                        oAdapterORA.SelectCommand = oCommandORA
                        oAdapterORA.Fill(DT)
                        ExecQueries.Tables.Add(DT.Copy)
                        DT.Dispose()
                    Next

            End Select
        Catch ex As Exception
            subWriteLog("DAL.ExecQueries2", ex.Message)
            Disconnect()
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Needs an open connection from Connect; without one the connection field is Nothing and the
    ''' error is logged and rethrown. The transaction is attached to the shared command, so every
    ''' later statement on this instance joins it until CommitTransaction or RollbackTransaction
    ''' ends it. Only the SQL Server transaction takes the name; the Oracle one is unnamed.
    ''' </summary>
    Public Sub StartTransaction(Optional ByVal transname As String = "T1")
        Try
            _StartTransaction = True
            Select Case _DBType.ToUpper
                Case "SQL"
                    oCommandSQL.Transaction = oConnectionSQL.BeginTransaction(transname)
                Case "ORA"
                    oCommandORA.Transaction = oConnectionORA.BeginTransaction()
            End Select
        Catch ex As Exception
            subWriteLog("DAL.StartTransaction", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Commits the transaction attached by StartTransaction; if none was attached, Transaction is
    ''' Nothing and the resulting error is logged and rethrown.
    ''' </summary>
    Public Sub CommitTransaction()
        Try
            Select Case _DBType.ToUpper
                Case "SQL"
                    oCommandSQL.Transaction.Commit()
                Case "ORA"
                    oCommandORA.Transaction.Commit()
            End Select
        Catch ex As Exception
            subWriteLog("DAL.CommitTransaction", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' On SQL Server transname is passed to Rollback and has to match the name given to
    ''' StartTransaction; the Oracle branch ignores it. The Exec methods use "T1" for both.
    ''' </summary>
    Public Sub RollbackTransaction(Optional ByVal transname As String = "T1")
        Try
            Select Case _DBType.ToUpper
                Case "SQL"
                    oCommandSQL.Transaction.Rollback(transname)
                Case "ORA"
                    oCommandORA.Transaction.Rollback()
            End Select
        Catch ex As Exception
            subWriteLog("DAL.RollbackTransaction", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a new connection and command for the current type on every call, replacing the
    ''' fields, and opens the connection; the flag is set only after Open succeeds. On failure the
    ''' flag is cleared and the error logged and rethrown, so Exec callers see it in their outer
    ''' catch. With a type other than "SQL" or "ORA" nothing is opened, yet the flag becomes True.
    ''' </summary>
    Public Sub Connect()
        Try
            Select Case _DBType.ToUpper
                Case "SQL"
                    oConnectionSQL = New SqlConnection
                    oConnectionSQL.ConnectionString = GetDBConnectionString()
                    oCommandSQL = New SqlCommand
                    oCommandSQL.Connection = oConnectionSQL
                    oCommandSQL.Connection.Open()

                Case "ORA"
                    oConnectionORA = New OracleConnection
                    oConnectionORA.ConnectionString = GetDBConnectionString()
                    oCommandORA = New OracleCommand
                    oCommandORA.Connection = oConnectionORA
                    oCommandORA.Connection.Open()
            End Select
            _isConnected = True
        Catch ex As Exception
            _isConnected = False
            subWriteLog("DAL.Connect", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the flag first, so the next Exec call reconnects even if closing fails. Closes only a
    ''' connection that is neither Closed nor Broken and returns at once when none was created.
    ''' Errors are logged but not rethrown, because the Exec methods call this from their catch
    ''' blocks and then return a failure value or rethrow the first error.
    ''' </summary>
    Public Sub Disconnect()
        Try
            _isConnected = False
            Select Case _DBType.ToUpper
                Case "SQL"
                    If oConnectionSQL Is Nothing Then Exit Sub
                    If Not (oConnectionSQL.State = ConnectionState.Closed Or oConnectionSQL.State = ConnectionState.Broken) Then

                        oConnectionSQL.Close()

                    End If
                Case "ORA"
                    If oConnectionORA Is Nothing Then Exit Sub
                    If Not (oConnectionORA.State = ConnectionState.Closed Or oConnectionORA.State = ConnectionState.Broken) Then

                        oConnectionORA.Close()

                    End If
            End Select
        Catch ex As Exception
            subWriteLog("DAL.Disconnect", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Disposes only the connection for the current type, which raises Disposed and clears the flag
    ''' through the handlers above. Before any Connect the field is Nothing, so the call fails and
    ''' the error is logged and rethrown.
    ''' </summary>
    Public Sub Dispose()
        Try
            Select Case _DBType.ToUpper
                Case "SQL"
                    oConnectionSQL.Dispose()
                Case "ORA"
                    oConnectionORA.Dispose()
            End Select
        Catch ex As Exception
            subWriteLog("DAL.Dispose", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
End Class
