' Provides three database access classes: one for Access files through the Jet OLE DB provider,
' one for SQL Server, and one for FoxPro folders. The Access and SQL Server classes each keep a
' single connection and a single command that every method reuses. Callers set the credential
' properties and call Connect, which builds the connection string, opens the connection and binds
' the command to it; statements then run through that command until Disconnect. Transaction
' methods put a transaction on that command, so StartTransaction needs an open connection, and
' Commit or Rollback need an earlier StartTransaction. Non-query methods report failure through
' their return value, while query and setup methods rethrow a new Exception that keeps only the
' original message.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.OracleClient
Imports Common.CommonUsing
Public Class MicrosoftAccess

    Dim oAdapter As OleDbDataAdapter
    ''' <summary>
    ''' The one command behind every Exec and transaction method; each call overwrites its
    ''' CommandText, and it keeps whatever transaction was last attached.
    ''' </summary>
    Dim oCommand As OleDbCommand
    Dim _StartTransaction As Boolean
    ''' <summary>
    ''' Declared WithEvents so that oConnection_Disposed can reset the connected flag when the
    ''' connection is disposed.
    ''' </summary>
    Private WithEvents oConnection As OleDbConnection
    ''' <summary>
    ''' Only creates the objects; the connection string is built later in Connect, so DataFile,
    ''' UserName and Password can be set at any time before that call.
    ''' </summary>
    Public Sub New()
        oConnection = New OleDbConnection
        oAdapter = New OleDbDataAdapter
        oCommand = New OleDbCommand
        _isConnected = False
    End Sub

    Private _DataFile As String
    Public Property DataFile() As String
        Get
            Return _DataFile
        End Get
        Set(ByVal Value As String)
            _DataFile = Value
        End Set
    End Property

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


    ''' <summary>
    ''' Values are joined in as they are, with no quoting; for example DataFile "a.mdb", UserName
    ''' "u" and Password "p" give "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=a.mdb;User
    ''' Id=u;Password=p".
    ''' </summary>
    Public Function getDBConnectionString() As String
        Try
            Return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & DataFile & ";User Id=" & UserName & ";Password=" & Password
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' BeginTransaction needs the connection opened by Connect; once the transaction is attached to
    ''' oCommand, every later statement runs inside it until it is committed or rolled back.
    ''' </summary>
    Public Sub StartTransaction()
        Try
            _StartTransaction = True
            Me.oCommand.Transaction = Me.oConnection.BeginTransaction()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' If StartTransaction was never called, Transaction is Nothing and the resulting
    ''' NullReferenceException is rethrown with only its message.
    ''' </summary>
    Public Sub CommitTransaction()
        Try
            Me.oCommand.Transaction.Commit()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Sub RollbackTransaction()
        Try
            Me.oCommand.Transaction.Rollback()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private _isConnected As Boolean
    ''' <summary>
    ''' Returns True on success and throws otherwise, so it never returns False.
    ''' </summary>
    Public Function Connect() As Boolean
        Try
            Me.oConnection.ConnectionString = getDBConnectionString()
            Me.oCommand.Connection = oConnection
            Me.oCommand.Connection.Open()
            _isConnected = True
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    Public Function Disconnect() As Boolean
        Try
            Me.oConnection.Close()
            _isConnected = False
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public ReadOnly Property isConnected() As Boolean
        Get
            Return _isConnected
        End Get
    End Property

    ''' <summary>
    ''' When isUseCommit is True, the statement gets its own transaction and a failure is rolled
    ''' back. When it is False, the statement runs in whatever transaction the caller already
    ''' attached, if any. Errors are never thrown; they only turn the result into False.
    ''' </summary>
    Public Function ExecNonQuery(ByVal sSQL As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        Dim blnRes As Boolean = False
        Try
            If isUseCommit Then
                Try
                    Call StartTransaction()
                    Me.oCommand.CommandText = sSQL
                    Me.oCommand.ExecuteNonQuery()
                    Call CommitTransaction()
                    blnRes = True
                Catch ex As Exception
                    ' If the rollback itself throws, the outer Catch still sets the result to
                    ' False.
                    Call RollbackTransaction()
                    blnRes = False
                End Try
            Else
                Me.oCommand.CommandText = sSQL
                Me.oCommand.ExecuteNonQuery()
                blnRes = True
            End If
        Catch ex As Exception
            blnRes = False
        End Try

        Return blnRes
    End Function
    ''' <summary>
    ''' When isUseCommit is True, the batch is all-or-nothing: the first failing statement ends the
    ''' loop, and the rollback undoes the statements already run. When it is False, statements
    ''' before the failure stay applied and the result is False. An empty array gives UBound -1, so
    ''' the loop is skipped and the result is True.
    ''' </summary>
    Public Function ExecNonQueries(ByVal sSQL() As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        Dim blnRes As Boolean = False
        Try

            If isUseCommit Then
                Try
                    Call StartTransaction()
                    Dim i As Integer
                    For i = 0 To UBound(sSQL)
                        Me.oCommand.CommandText = sSQL(i)
                        Me.oCommand.ExecuteNonQuery()
                    Next
                    Call CommitTransaction()
                    blnRes = True
                Catch ex As Exception
                    Call RollbackTransaction()
                End Try
            Else
                Dim i As Integer
                For i = 0 To UBound(sSQL)
                    Me.oCommand.CommandText = sSQL(i)
                    Me.oCommand.ExecuteNonQuery()
                Next
                Return True
            End If

        Catch ex As Exception
            blnRes = False
        End Try

        Return blnRes
    End Function
    ''' <summary>
    ''' Runs each statement into a new DataTable and adds a copy to the DataSet, so the returned set
    ''' holds its own tables and the temporary one can be disposed. sTableName needs at least as
    ''' many entries as sSQL, or the index error is rethrown.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String, ByVal sTableName() As String) As DataSet
        Try
            Dim dataAdapter As OleDbDataAdapter
            Dim dataset As DataSet
            dataAdapter = New OleDbDataAdapter
            dataset = New DataSet
            Dim i As Integer
            For i = 0 To UBound(sSQL)
                Dim tbl As New DataTable
                Me.oCommand.CommandText = sSQL(i)
                dataAdapter.SelectCommand = Me.oCommand
                dataAdapter.Fill(tbl)
                dataset.Tables.Add(tbl.Copy)
                ' Index i points to the table just added, because the DataSet starts empty and one
                ' table is added on each pass; a repeated name makes this rename throw.
                dataset.Tables(i).TableName = sTableName(i)
                tbl.Dispose()
            Next
            Return dataset
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Fill uses the connection that Connect left open. The table is named "tbl" unless the caller
    ''' passes another name.
    ''' </summary>
    Public Function ExecQuery(ByVal sSQL As String, Optional ByVal sTableName As String = "tbl") As DataTable
        Try
            Dim dataAdapter As OleDbDataAdapter
            Dim dataTable As DataTable
            dataAdapter = New OleDbDataAdapter
            dataTable = New DataTable
            Me.oCommand.CommandText = sSQL
            dataAdapter.SelectCommand = Me.oCommand
            dataAdapter.Fill(dataTable)
            dataTable.TableName = sTableName
            Return dataTable
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' The same as the overload above, except that the tables keep the default names the DataSet
    ''' gives them.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String) As DataSet
        Try
            Dim dataAdapter As OleDbDataAdapter
            Dim dataset As DataSet
            dataAdapter = New OleDbDataAdapter
            dataset = New DataSet
            Dim i As Integer
            For i = 0 To UBound(sSQL)
                Dim tbl As New DataTable
                Me.oCommand.CommandText = sSQL(i)
                dataAdapter.SelectCommand = Me.oCommand
                dataAdapter.Fill(tbl)
                dataset.Tables.Add(tbl.Copy)
                tbl.Dispose()
            Next
            Return dataset
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Disposing the connection clears the flag; Close alone does not raise this event, so
    ''' Disconnect clears the flag itself.
    ''' </summary>
    Private Sub oConnection_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles oConnection.Disposed
        Try
            _isConnected = False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
End Class
''' <summary>
''' Follows the same Connect, execute and Disconnect pattern against SQL Server. Non-query methods
''' also report affected row counts, and some of their failures are passed to subWriteLog.
''' </summary>
Public Class MicrosoftSQLServer

    Dim oAdapter As SqlDataAdapter
    Dim oCommand As SqlCommand
    Private _UserName As String
    Private _Password As String
    Private _DatabaseName As String
    Private _ServerName As String
    Dim _StartTransaction As Boolean


    Private WithEvents oConnection As SqlConnection
    Public Sub New()
        oConnection = New SqlConnection
        oAdapter = New SqlDataAdapter
        oCommand = New SqlCommand
        _isConnected = False
    End Sub

    Public Property UserName() As String
        Get
            Return _UserName
        End Get
        Set(ByVal Value As String)
            _UserName = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return _Password
        End Get
        Set(ByVal Value As String)
            _Password = Value
        End Set
    End Property

    Public Property DatabaseName() As String
        Get
            Return _DatabaseName
        End Get
        Set(ByVal Value As String)
            _DatabaseName = Value
        End Set
    End Property

    Public Property ServerName() As String
        Get
            Return _ServerName
        End Get
        Set(ByVal Value As String)
            _ServerName = Value
        End Set
    End Property

    Private _isConnected As Boolean
    Public ReadOnly Property isConnected() As Boolean
        Get
            Return _isConnected
        End Get
    End Property

    Private Sub oConnection_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles oConnection.Disposed
        Try
            _isConnected = False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Uses SQL Server logins; for example, server "s", database "d", user "u" and password "p"
    ''' give "Data Source=s;Initial Catalog=d;Persist Security Info=True;User Id=u;Password=p".
    ''' </summary>
    Public Function GetDBConnectionString() As String
        Try
            Return "Data Source=" & ServerName & ";Initial Catalog=" & DatabaseName & ";Persist Security Info=True;User Id=" & UserName & ";Password=" & Password
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Resets CommandType and clears Parameters because ExecStoredProcedure leaves the shared
    ''' command set for a stored procedure with parameters attached. The result is True only when at
    ''' least one row was affected, so an UPDATE matching no rows returns False even though it
    ''' succeeded. A statement that is not an INSERT, UPDATE or DELETE reports -1 from
    ''' ExecuteNonQuery and also returns False.
    ''' </summary>
    Public Function ExecNonQuery(ByVal sSQL As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        'Chi bat dau transaction va commit/rollback neu muon thuc hien cac cau lenh sau do ma ko phu thuoc vao ket qua 
        'thuc thi cua queries trc do 
        Dim blnRes As Boolean = False
        Dim Records As Integer = -1
        Try
            Me.oCommand.CommandType = CommandType.Text
            Me.oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    Call StartTransaction()
                    Me.oCommand.CommandText = sSQL
                    Records = Me.oCommand.ExecuteNonQuery()
                    Call CommitTransaction()
                    blnRes = Records > 0
                Catch ex As Exception
                    ' The log call comes before the rollback, so the original error is recorded
                    ' even if the rollback then throws to the outer Catch.
                    Call subWriteLog(New String() {"DBTools.MicrosoftSQLServer.ExecNonQuery", sSQL, ex.Message})
                    Call RollbackTransaction()
                    blnRes = False
                End Try
            Else
                Me.oCommand.CommandText = sSQL
                Records = Me.oCommand.ExecuteNonQuery()
                blnRes = Records > 0
            End If
        Catch ex As Exception
            Call subWriteLog(New String() {"DBTools.MicrosoftSQLServer.ExecNonQuery", sSQL, ex.Message})
            blnRes = False
        End Try
        Return blnRes
    End Function

    ''' <summary>
    ''' Returns the affected row count, or -1 on failure. -1 is also what ExecuteNonQuery returns
    ''' for statements that are not an INSERT, UPDATE or DELETE, so a caller cannot tell those apart
    ''' from an error. Only the outer Catch writes to the log.
    ''' </summary>
    Public Function ExecNonQueryRecord(ByVal sSQL As String, Optional ByVal isUseCommit As Boolean = True) As Integer

        'Chi bat dau transaction va commit/rollback neu muon thuc hien cac cau lenh sau do ma ko phu thuoc vao ket 
        'qua thuc thi cua queries trc do 

        Dim Records As Integer = -1
        Try
            Me.oCommand.CommandType = CommandType.Text
            Me.oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    Call StartTransaction()
                    Me.oCommand.CommandText = sSQL
                    Records = Me.oCommand.ExecuteNonQuery()
                    Call CommitTransaction()
                Catch ex As Exception
                    Call RollbackTransaction()
                    Records = -1
                End Try
            Else
                Me.oCommand.CommandText = sSQL
                Records = Me.oCommand.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Records = -1
            Call subWriteLog(New String() {"DBTools.MicrosoftSQLServer.ExecNonQueryRecord", sSQL, ex.Message})
        End Try

        Return Records
    End Function

    ''' <summary>
    ''' Sums the row counts of all statements; for example, counts of 2, 0 and 3 give 5 and True. A
    ''' batch that succeeds but changes no rows returns False. Because non-DML statements add -1, an
    ''' UPDATE of one row plus a CREATE TABLE totals 0 and also returns False.
    ''' </summary>
    Public Function ExecNonQueries(ByVal sSQL() As String, Optional ByVal isUseCommit As Boolean = True) As Boolean
        'Chi bat dau transaction va commit/rollback neu muon thuc hien cac cau lenh sau do ma ko phu thuoc vao ket qua 
        'thuc thi cua queries trc do 
        Dim blnRes As Boolean = False
        Dim Records As Integer = -1
        Try
            Me.oCommand.CommandType = CommandType.Text
            Me.oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    Call StartTransaction()
                    Records = 0
                    Dim i As Integer
                    For i = 0 To UBound(sSQL)
                        Me.oCommand.CommandText = sSQL(i)
                        Records += Me.oCommand.ExecuteNonQuery()
                    
                    Next
                    Call CommitTransaction()
                    blnRes = Records > 0
                Catch ex As Exception
                    blnRes = False
                    Call subWriteLog(New String() {"DBTools.MicrosoftSQLServer.ExecNonQueries", ex.Message})
                    ' The rollback undoes the whole batch, including statements that finished
                    ' before the failure.
                    Call RollbackTransaction()
                End Try
            Else
                Records = 0
                Dim i As Integer
                For i = 0 To UBound(sSQL)
                    Me.oCommand.CommandText = sSQL(i)
                    Records += Me.oCommand.ExecuteNonQuery()
                Next
                blnRes = Records > 0
            End If

        Catch ex As Exception
            blnRes = False
            Call subWriteLog(New String() {"DBTools.MicrosoftSQLServer.ExecNonQueries", ex.Message})
        End Try

        Return blnRes
    End Function

    ''' <summary>
    ''' Returns the same sum as ExecNonQueries instead of a Boolean, and -1 when any statement
    ''' fails. When isUseCommit is False, statements run before the failure stay applied. Nothing is
    ''' logged here.
    ''' </summary>
    Public Function ExecNonQueriesRecords(ByVal sSQL() As String, Optional ByVal isUseCommit As Boolean = True) As Integer
        'Chi bat dau transaction va commit/rollback neu muon thuc hien cac cau lenh sau do ma ko phu thuoc vao ket qua 
        'thuc thi cua queries trc do 
        Dim Records As Integer = -1
        Try
            Me.oCommand.CommandType = CommandType.Text
            Me.oCommand.Parameters.Clear()
            If isUseCommit Then
                Try
                    Call StartTransaction()
                    Records = 0
                    Dim i As Integer
                    For i = 0 To UBound(sSQL)
                        Me.oCommand.CommandText = sSQL(i)
                        Records += Me.oCommand.ExecuteNonQuery()
                    Next
                    Call CommitTransaction()
                Catch ex As Exception
                    Records = -1
                    Call RollbackTransaction()
                End Try
            Else
                Records = 0
                Dim i As Integer
                For i = 0 To UBound(sSQL)
                    Me.oCommand.CommandText = sSQL(i)
                    Records += Me.oCommand.ExecuteNonQuery()
                Next
            End If

        Catch ex As Exception
            Records = -1
        End Try

        Return Records
    End Function

    ''' <summary>
    ''' Resets the shared command to plain text with no parameters before filling, so setup left by
    ''' ExecStoredProcedure does not carry over.
    ''' </summary>
    Public Function ExecQuery(ByVal sSQL As String, Optional ByVal sTableName As String = "tbl") As DataTable
        Try
            Dim dataAdapter As SqlDataAdapter
            Dim dataTable As DataTable
            dataAdapter = New SqlDataAdapter
            dataTable = New DataTable
            Me.oCommand.CommandType = CommandType.Text
            Me.oCommand.Parameters.Clear()
            Me.oCommand.CommandText = sSQL
            dataAdapter.SelectCommand = Me.oCommand
            dataAdapter.Fill(dataTable)
            dataTable.TableName = sTableName
            Return dataTable
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Each table is filled on its own and added as a copy, then renamed from sTableName at the
    ''' same index; sTableName must be at least as long as sSQL.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String, ByVal sTableName() As String) As DataSet
        Try
            Dim dataAdapter As SqlDataAdapter
            Dim dataset As DataSet
            dataAdapter = New SqlDataAdapter
            dataset = New DataSet
            Dim i As Integer
            Me.oCommand.CommandType = CommandType.Text
            Me.oCommand.Parameters.Clear()
            For i = 0 To UBound(sSQL)
                Dim tbl As New DataTable
                Me.oCommand.CommandText = sSQL(i)
                dataAdapter.SelectCommand = Me.oCommand
                dataAdapter.Fill(tbl)
                dataset.Tables.Add(tbl.Copy)
                dataset.Tables(i).TableName = sTableName(i)
                tbl.Dispose()
            Next
            Return dataset
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The same as the named overload, but the tables keep the default names given by the DataSet.
    ''' </summary>
    Public Function ExecQueries(ByVal sSQL() As String) As DataSet
        Try
            Dim dataAdapter As SqlDataAdapter
            Dim dataset As DataSet
            dataAdapter = New SqlDataAdapter
            dataset = New DataSet
            Dim i As Integer
            Me.oCommand.CommandType = CommandType.Text
            Me.oCommand.Parameters.Clear()
            For i = 0 To UBound(sSQL)
                Dim tbl As New DataTable
                Me.oCommand.CommandText = sSQL(i)
                dataAdapter.SelectCommand = Me.oCommand
                dataAdapter.Fill(tbl)
                dataset.Tables.Add(tbl.Copy)
                tbl.Dispose()
            Next
            Return dataset
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Function ExecStoredProcedure(ByVal sStoredProcedureName As String, ByVal sParametter As String, ByVal sVariableStyle As String, ByVal sValue As String) As Boolean
        Try
            Dim dataAdapter As SqlDataAdapter
            Dim dataset As DataSet
            dataAdapter = New SqlDataAdapter
            dataset = New DataSet
            Dim ArrParam() As String
            Dim ArrVS() As String
            Dim ArrValue() As String
            ArrParam = Split(sParametter, "|")
            ArrVS = Split(sVariableStyle, "|")
            ArrValue = Split(sValue, "|")
            Me.oCommand.CommandText = sStoredProcedureName
            Me.oCommand.CommandType = CommandType.StoredProcedure
            Dim i As Integer
            For i = 0 To UBound(ArrParam)
                ' Parameters are not cleared first, so they add to any already on the command. The
                ' type list and value list need at least as many items as the name list, or the
                ' index error is rethrown.
                Me.oCommand.Parameters.Add(New SqlParameter(ArrParam(i), CType(CInt(Val(ArrVS(i))), SqlDbType))).Value = ArrValue(i)
            Next
            Return True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    Public Sub StartTransaction()
        Try
            _StartTransaction = True
            ' Needs the connection opened by Connect; every later statement on oCommand runs in
            ' this transaction until it is committed or rolled back.
            Me.oCommand.Transaction = Me.oConnection.BeginTransaction()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Public Sub CommitTransaction(Optional ByVal transactionName As String = "")
        Try
            ' Throws if no transaction was started, because Transaction is then Nothing.
            Me.oCommand.Transaction.Commit()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Public Sub RollbackTransaction()
        Try
            Me.oCommand.Transaction.Rollback()
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the Access version, this returns nothing and signals failure only by throwing.
    ''' </summary>
    Public Sub Connect()
        Try
            Me.oConnection.ConnectionString = GetDBConnectionString()
            Me.oCommand.Connection = Me.oConnection
            Me.oCommand.Connection.Open()
            _isConnected = True
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Public Sub Disconnect()
        Try
            Me.oConnection.Close()
            _isConnected = False
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

End Class

''' <summary>
''' Opens a connection for a single query against a folder of FoxPro tables and closes it again, so
''' it keeps no state between calls.
''' </summary>
Public Class Foxpro
    Public Function ExecQuery(ByVal sFolder As String, ByVal sSQL As String) As DataSet
        Try
            Dim oConnection As OleDbConnection
            Dim oCommand As OleDbCommand
            Dim oAdapter As OleDbDataAdapter
            Dim oDataSet As DataSet
            oConnection = New OleDbConnection("Provider=VFPOLEDB.1;Data Source = " & sFolder & ";")
            oCommand = New OleDbCommand(sSQL, oConnection)
            oAdapter = New OleDbDataAdapter
            oDataSet = New DataSet
            With oCommand
                .Connection.Open()
                Try
                    ' The timeout is 500 seconds, and the whole result goes into one table named
                    ' "tbl".
                    .CommandTimeout = 500
                    .CommandType = CommandType.Text
                    With oAdapter
                        .SelectCommand = oCommand
                        .Fill(oDataSet, "tbl")
                    End With
                Finally
                    ' Finally closes the connection even when Fill throws, before the outer Catch
                    ' rethrows the message.
                    .Connection.Close()
                End Try
            End With
            Return oDataSet
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

End Class
