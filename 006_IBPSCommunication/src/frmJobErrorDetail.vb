' Shows one job-log entry. On load it connects to the GW database, reads the log row by LogID
' joined with its job definition, and copies the fields into the form's text boxes. The caller
' must set strLogID and strLogLevel before the form is shown. The level shown comes from
' strLogLevel, not from the queried row.
Imports DBTools
Imports Common
Imports Common.CommonUsing
Public Class frmJobErrorDetail

    Public strLogID As String 'Luu bien LogID bang truy xuat ben ngoai truyen vao
    Public strLogLevel As String
    ''' <summary>
    ''' subLoadDetail disconnects and disposes this object after its single query, so the detail
    ''' loads once per form instance.
    ''' </summary>
    Private objDALGW As New DBTools.DAL("SQL")
    Private Sub frmJobErrorDetail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        subLoadDetail(strLogID)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes the connection settings from the GW values and connects only if no connection is open.
    ''' Errors are logged and then rethrown carrying only the message.
    ''' </summary>
    Private Sub subGetGW()
        'GW
        Try
            With objDALGW
                .DBType = DBTypeGW
                .ServerName = DBServerNameGW
                .DatabaseName = DBDatabaseNameGW
                .UserName = DBUserNameGW
                .Password = DBPasswordGW
                If .isConnected = False Then .Connect()
            End With
        Catch ex As Exception
            subWriteLog("frmViewStatusJob:", "subLoadCboJob", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Private Sub subLoadDetail(ByVal strID As String)
        Dim strSQL As String = ""
        subGetGW()
        strSQL = "SELECT t.JOB_ID,job.JOB_NAME,t.JOB_START_TIME,t.LOG_TIME,t.LOG_LEVEL,t.LOG_TITLE,t.LOG_CONTENT FROM TBLJOB_LOG t "
        strSQL += "INNER JOIN TBLJOB_DEFINE job ON t.JOB_ID=job.JOB_ID "
        ' Single quotes are doubled so the ID stays inside the SQL string literal; for example,
        ' O'1 becomes 'O''1'.
        strSQL += "WHERE t.LOG_ID='" & Replace(strID, "'", "''") & "'"
        Dim dt As DataTable = Nothing
        ' The connection is released even if the query fails; the exception then propagates and
        ' the text boxes stay empty.
        Try
            dt = objDALGW.ExecQuery(strSQL, "tbl")
        Finally
            objDALGW.Disconnect()
            objDALGW.Dispose()
        End Try
        If dt.Rows.Count > 0 Then
            Dim drow As DataRow
            ' LOG_ID is expected to match one row; if several match, the boxes keep the last row's
            ' values.
            For Each drow In dt.Rows
                Me.txtIDJob.Text = drow.Item("JOB_ID").ToString
                Me.txtNameJob.Text = drow.Item("JOB_NAME").ToString
                Me.txtJobStartTime.Text = Common.CommonUsing.fcnConvertTrxDate(drow.Item("JOB_START_TIME").ToString)
                Me.txtLogTime.Text = Common.CommonUsing.fcnConvertTrxDate(drow.Item("LOG_TIME").ToString)
                Me.txtLevel.Text = strLogLevel
                Me.txtTitle.Text = drow.Item("LOG_TITLE").ToString
                Me.txtContent.Text = drow.Item("LOG_CONTENT").ToString
            Next
        End If
    End Sub
End Class
