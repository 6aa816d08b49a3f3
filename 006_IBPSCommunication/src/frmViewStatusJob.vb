' Shows job runs from a gateway database in one grid and the log entries of a selected run in a
' second grid, with dialogs that show details of a single log entry. On load, the job combo is
' filled and the status combo is set to its first entry. The query button then builds a filtered
' SELECT from the date pickers and both combos. Every database access first calls subGetGW on the
' single shared objDALGW, runs one query, then disconnects and disposes it. After a job query, or
' a click on a job row, subQueryLog loads the logs for that run's job ID and start time.
Imports Common.CommonUsing
Imports System.Data.OleDb
Imports System.Data.SqlClient

Public Class frmViewStatusJob
    ''' <summary>
    ''' Shared by all three query methods. subGetGW reapplies the global gateway connection settings
    ''' to it before each use.
    ''' </summary>
    Dim objDALGW As New DBTools.DAL("SQL")
    Private Sub frmViewStatusJob_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subLoadCboJob()
        subLoadCboStatus()
    End Sub

    ''' <summary>
    ''' Copies the gateway settings into objDALGW and connects only when it is not already
    ''' connected, so callers invoke it before every query. Failures are logged and rethrown
    ''' carrying only the message.
    ''' </summary>
    Private Sub subGetGW()
        Try
            objDALGW.DBType = DBTypeGW
            objDALGW.ServerName = DBServerNameGW
            objDALGW.DatabaseName = DBDatabaseNameGW
            objDALGW.UserName = DBUserNameGW
            objDALGW.Password = DBPasswordGW
            If Not objDALGW.isConnected Then
                objDALGW.Connect()
            End If
        Catch ex As Exception
            subWriteLog("frmViewStatusJob:", "subLoadCboJob", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub

    Private Sub subLoadCboJob()
        Try
            subGetGW()
            ' The UNION adds a sentinel row whose code is 'ALL'. subQuery checks for that code to
            ' skip the job filter. UNION also drops duplicate code and name pairs.
            Dim strSQL As String = "SELECT JOB_CODE, JOB_NAME FROM TBLJOB_DEFINE union SELECT 'ALL','Tất cả' from DUAL  "
            Dim tblJob As DataTable

            tblJob = objDALGW.ExecQuery(strSQL, "tbl")
            ' The connection is closed right after the read, because the DataTable holds the rows
            ' from here on.
            objDALGW.Disconnect()
            objDALGW.Dispose()

            cboJob.DisplayMember = "JOB_NAME"
            cboJob.ValueMember = "JOB_CODE"

            cboJob.DataSource = tblJob

        Catch ex As Exception
            If objDALGW.isConnected Then
                objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
            subWriteLog("frmViewStatusJob:", "subLoadCboJob", ex.Message)
            Throw New Exception(ex.Message)
        End Try

    End Sub

    Private Sub subLoadCboStatus()
        Try
            ' subQuery treats index 0 as no status filter. Any other index n filters on status
            ' n-1, so index 2 selects status '1'.
            cboStatus.SelectedIndex = 0
        Catch ex As Exception
            subWriteLog("frmViewStatusJob:", "sunLoadCboStatus", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Private Sub subQuery()
        Try
            Dim strSQL As String = ""
            subGetGW()
            strSQL &= "SELECT t.JOB_ID,job.JOB_NAME,t.START_TIME,t.END_TIME,To_Char(t.JOB_STATUS) JOB_STATUS FROM TBLJOB_STATUS t "
            strSQL &= "INNER JOIN TBLJOB_DEFINE job ON t.JOB_ID=job.JOB_ID "
            ' In Oracle, substr from position 0 takes the first eight characters, which compare as
            ' yyyyMMdd text. Both bounds are inclusive, so the same day in both pickers returns
            ' that day's runs.
            strSQL &= "WHERE substr(t.START_TIME,0,8)>='" & dtpFromDate.Value.ToString("yyyyMMdd") & "' "
            strSQL &= "AND substr(t.START_TIME,0,8)<='" & dtpToDate.Value.ToString("yyyyMMdd") & "' "

            If cboJob.SelectedValue.ToString() <> "ALL" Then
                strSQL &= "AND job.JOB_CODE ='" & cboJob.SelectedValue.ToString() & "' "
            End If
            If cboStatus.SelectedIndex > 0 Then
                strSQL &= "AND t.JOB_STATUS ='" & (cboStatus.SelectedIndex - 1).ToString() & "' "
            End If
            Dim tblResult As DataTable
            tblResult = objDALGW.ExecQuery(strSQL, "tbl")
            objDALGW.Disconnect()
            objDALGW.Dispose()
            Dim intRowindex As Integer = 0
            Dim strJoblog As String = ""
            If tblResult.Rows.Count > 0 Then
                ' The row number column is added only when rows exist. The grid does not generate
                ' columns itself, so it shows only the columns it already defines, matched by
                ' field name.
                tblResult.Columns.Add("STT", Type.GetType("System.Int32"))
                For Each dr As DataRow In tblResult.Rows
                    intRowindex += 1
                    dr("STT") = intRowindex
                    dr("START_TIME") = fcnConvertTrxDate(dr("START_TIME").ToString())
                    dr("END_TIME") = fcnConvertTrxDate(dr("END_TIME").ToString())
                    ' JOB_STATUS was converted with To_Char in the SELECT, so it compares as text.
                    ' Code '0' and code '1' each get their own label, and any other code gets a
                    ' third label.
                    strJoblog = dr("JOB_STATUS")
                    If strJoblog = "0" Then
                        dr("JOB_STATUS") = "Đang chạy"
                    ElseIf strJoblog = "1" Then
                        dr("JOB_STATUS") = "Thành công"
                    Else
                        dr("JOB_STATUS") = "Không thành công"
                    End If
                Next
            End If
            dgvJobList.AutoGenerateColumns = False
            ' Binding happens even for an empty result, which clears the previous list.
            dgvJobList.DataSource = tblResult
        Catch ex As Exception
            If objDALGW.isConnected Then
                objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
            subWriteLog("frmViewStatusJob:", "subQuery()", ex.Message)
            Throw New Exception(ex.Message)
        End Try
    End Sub
    Private Sub tsbQuery_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbQuery.Click
        Call subQuery()
        If dgvJobList.RowCount > 0 Then
            ' Loads the log for the first listed run. The displayed start time was passed through
            ' fcnConvertTrxDate, so fcnConvDate is applied before it is used as the JOB_START_TIME
            ' key.
            subQueryLog(dgvJobList.Item("JOB_ID", 0).Value.ToString(), fcnConvDate(dgvJobList.Item("START_TIME", 0).Value.ToString()))
        Else
            dgvErrorDetail.AutoGenerateColumns = False
            dgvErrorDetail.DataSource = Nothing
        End If
    End Sub

    Private Sub tsbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Fills the log grid for one run. Unlike the other loaders, it does not rethrow: on failure it
    ''' clears the grid and only logs the error, so the job list stays usable.
    ''' </summary>
    Private Sub subQueryLog(ByVal jobID As String, ByVal startTime As String)
        Try
            Dim strSQL As String = ""
            Dim intLevel As Integer
            Dim intRowindex As Integer
            Dim tblResult As DataTable = Nothing

            subGetGW()
            strSQL = "SELECT t.LOG_ID, t.LOG_TIME,t.LOG_TITLE,To_Char(t.LOG_LEVEL) LOG_LEVEL " _
            & "FROM TBLJOB_LOG t WHERE t.JOB_ID='" & jobID & "' " _
            & "AND t.JOB_START_TIME='" & startTime & "' "


            tblResult = objDALGW.ExecQuery(strSQL, "tbl")
            objDALGW.Disconnect()
            objDALGW.Dispose()
            intRowindex = 0
            intLevel = 0
            ' STTErr numbers the rows from 1, and btnError gets the same caption on every row.
            tblResult.Columns.Add("STTErr", Type.GetType("System.Int32"))
            tblResult.Columns.Add("btnError", Type.GetType("System.String"))
            For Each dr As DataRow In tblResult.Rows
                intRowindex += 1
                dr("STTErr") = intRowindex
                dr("LOG_TIME") = fcnConvertTrxDate(dr("LOG_TIME").ToString())
                ' Integer.Parse throws on an empty or non-numeric level. The catch below logs
                ' it and clears the grid. Levels outside 1 to 4 keep their
                ' numeric text.
                intLevel = Integer.Parse(dr("LOG_LEVEL").ToString())
                If intLevel = 1 Then
                    dr("LOG_LEVEL") = "Lỗi nghiêm trọng"
                ElseIf intLevel = 2 Then
                    dr("LOG_LEVEL") = "Lỗi bình thường"
                ElseIf intLevel = 3 Then
                    dr("LOG_LEVEL") = "Cảnh báo"
                ElseIf intLevel = 4 Then
                    dr("LOG_LEVEL") = "Thông báo"
                End If
                dr("btnError") = "Chi tiết lỗi"
            Next
            dgvErrorDetail.AutoGenerateColumns = False
            dgvErrorDetail.DataSource = tblResult

        Catch ex As Exception
            If objDALGW.isConnected Then
                objDALGW.Disconnect()
                objDALGW.Dispose()
            End If
            dgvErrorDetail.DataSource = Nothing
            subWriteLog("frmViewStatusJob:", "subQueryLog", ex.Message)

        End Try

    End Sub

    Private Sub dgvJobList_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvJobList.CellClick
        Dim strJobID As String = ""
        Dim strStatus As String
        Dim strStartTime As String = ""
        strStatus = ""
        Dim tbl As DataTable = Nothing

        Try
            If dgvJobList.RowCount > 0 Then
                ' Reads the job ID and start time from the clicked row. The start time goes
                ' through fcnConvDate, as in tsbQuery_Click. Errors are logged here and not
                ' rethrown.
                strJobID = dgvJobList.Item("JOB_ID", e.RowIndex).Value.ToString()
                strStartTime = fcnConvDate(dgvJobList.Item("START_TIME", e.RowIndex).Value.ToString())

                subQueryLog(strJobID, strStartTime)
            Else
                dgvErrorDetail.AutoGenerateColumns = False
                dgvErrorDetail.DataSource = Nothing
            End If


        Catch ex As Exception
            subWriteLog("frmViewStatusJob:", "dgvJobList_CellClick", ex.Message)
        End Try
    End Sub

    Private Sub dgvErrorDetail_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvErrorDetail.CellClick
        ' RowIndex >= 0 skips header clicks, and only cells in column 5 open the detail dialog.
        If e.ColumnIndex = 5 AndAlso e.RowIndex >= 0 Then
            Dim fErrorDetail As New frmJobErrorDetail()
            fErrorDetail.strLogID = dgvErrorDetail.Item("LOG_ID", e.RowIndex).Value.ToString()
            ' For levels 1 to 4, LOG_LEVEL holds the label set by subQueryLog, not the numeric
            ' level.
            fErrorDetail.strLogLevel = dgvErrorDetail.Item("LOG_LEVEL", e.RowIndex).Value.ToString()
            ' ShowDialog is modal, so both fields must be set before it is called.
            fErrorDetail.ShowDialog()
        End If
    End Sub

    Private Sub dgvErrorDetail_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvErrorDetail.MouseDoubleClick
        ' Uses the first selected row and does nothing when no row is selected.
        If dgvErrorDetail.SelectedRows.Count = 0 Then
            Exit Sub
        End If
        Dim fErrorDetail As New frmJobErrorDetail()
        fErrorDetail.strLogID = dgvErrorDetail.SelectedRows(0).Cells("LOG_ID").Value.ToString()
        fErrorDetail.strLogLevel = dgvErrorDetail.SelectedRows(0).Cells("LOG_LEVEL").Value.ToString()
        fErrorDetail.ShowDialog()

    End Sub
End Class
