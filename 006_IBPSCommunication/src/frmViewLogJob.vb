''' <summary>
''' Lists job log entries from the gateway database for the date range in the two date pickers and
''' opens a detail window for any entry. The Query button runs subQuery, which calls subGetGW to
''' load connection settings from Common.CommonUsing and connect. subQuery then builds the SQL,
''' fetches a table, disconnects, numbers the rows and binds them to dgvLog. A click on column 5 or
''' a double-click on the grid passes the row's LOG_ID to frmLogDetail, which opens as a modal
''' dialog.
''' </summary>
Public Class frmViewLogJob
    ''' <summary>
    ''' Created in the constructor before InitializeComponent, and disconnected and disposed by
    ''' subQuery at the end of every query.
    ''' </summary>
    Dim objDALGW As DBTools.DAL

    Sub New()
        objDALGW = New DBTools.DAL("SQL")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any new initialization after the InitializeComponent() call.

    End Sub
    Private Sub frmViewLogJob_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub tsbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click
        Me.Close()
    End Sub

    Private Sub tsbQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbQuery.Click
        subQuery()

    End Sub
#Region "CONNECT GW DATABASE"
    Private Sub subGetGW()
        Try
            ' Settings are copied from the shared values on each call, and Connect runs only when
            ' the object reports no open connection.
            objDALGW.DBType = Common.CommonUsing.DBTypeGW
            objDALGW.ServerName = Common.CommonUsing.DBServerNameGW
            objDALGW.DatabaseName = Common.CommonUsing.DBDatabaseNameGW
            objDALGW.UserName = Common.CommonUsing.DBUserNameGW
            objDALGW.Password = Common.CommonUsing.DBPasswordGW
            If Not objDALGW.isConnected Then
                objDALGW.Connect()
            End If

        Catch ex As Exception
            '1. LOGFILE 
            Common.CommonUsing.subWriteLog("frmViewStatusJob:", "subLoadCboJob", ex.Message)
            '2. LOI RA CHO NGUOI SU DUNG
            Throw New Exception(ex.Message)
        End Try
    End Sub
#End Region
    Private Sub subQuery()
        Try
            Dim strSQL As String = ""

            '1. Lay trong database 
            subGetGW()
            '2. truy van
            strSQL = strSQL & "SELECT t.LOG_ID, t.LOG_TIME,t.LOG_TITLE,t.LOG_CONTENT  FROM TBLJOB_LOG t WHERE t.LOG_TIME>='" & dtpFromDate.Value.ToString("yyyyMMdd") & "' "
            ' The From bound compares the whole LOG_TIME string, while the To bound compares only
            ' the substring taken by substr, so stored times that carry digits after the date
            ' still count for the To day.
            strSQL = strSQL & "AND substr(t.LOG_TIME,0,8) <='" & dtpToDate.Value.ToString("yyyyMMdd") & "' "
            '3.Thuc hien truy van
            Dim dt As DataTable = Nothing
            Try
                ' The Finally block disconnects and disposes even when ExecQuery throws.
                dt = objDALGW.ExecQuery(strSQL, "tbl")
            Finally
                objDALGW.Disconnect()
                objDALGW.Dispose()
            End Try

            Dim i As Integer = 0
            ' The STT and btnDetail columns are added only when rows came back, and STT counts 1,
            ' 2, 3 in the table's row order.
            If dt.Rows.Count > 0 Then
                dt.Columns.Add("STT", System.Type.GetType("System.Int32"))
                dt.Columns.Add("btnDetail", System.Type.GetType("System.String"))
                For Each dr As DataRow In dt.Rows
                    i = i + 1
                    dr("STT") = i
                    ' LOG_TIME is overwritten in place with the string returned by
                    ' fcnConvertTrxDate.
                    dr("LOG_TIME") = Common.CommonUsing.fcnConvertTrxDate(dr("LOG_TIME").ToString)
                    dr("btnDetail") = "Chi tiết log"
                Next
            End If
            ' With auto-generation off, only the columns already defined on dgvLog are shown.
            dgvLog.AutoGenerateColumns = False
            dgvLog.DataSource = dt
        Catch ex As Exception
            '1. LOGFILE 
            Common.CommonUsing.subWriteLog("frmViewLogJob:", "subQuery()", ex.Message)
            '2. LOI RA CHO NGUOI SU DUNG
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub dgvLog_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvLog.CellClick
        ' The check accepts only cells in column index 5, and RowIndex -1 (the header row) is
        ' skipped.
        If e.ColumnIndex = 5 AndAlso e.RowIndex >= 0 Then
            Dim frmLD As New frmLogDetail
            frmLD.strLogID = dgvLog("LOG_ID", e.RowIndex).Value.ToString()
            frmLD.ShowDialog()
        End If
    End Sub

    Private Sub dgvLog_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvLog.MouseDoubleClick
        If dgvLog.SelectedRows.Count > 0 Then
            Dim frmLD As New frmLogDetail
            ' The first entry in SelectedRows is used when several rows are selected.
            frmLD.strLogID = dgvLog.SelectedRows(0).Cells("LOG_ID").Value.ToString()
            frmLD.ShowDialog()
        End If
    End Sub
End Class
