' Runs a gateway console form: on load it shows the global transaction date as day/month/year and
' appends the bank ID to the caption. The post button and the timer both call subPerformmance,
' which reads the process checkboxes. The manual and automatic radio buttons toggle the timer,
' whose period is nudScanTime minutes. One toolbar button calls objGWCITAD.CIRecon2Core.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Common.CommonUsing
Imports FormCommon.frmLoginStatus
Imports System.Data.OleDb
Imports DBTools.csDBSql
Imports CICompress.clsCompression
Public Class frmGateway

    Private Sub frmGateWay_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' gTRX_DATE is read as yyyyMMdd: Mid is 1-based, so characters 7 onward give the day,
            ' 5–6 the month and 1–4 the year, producing dd/MM/yyyy.
            Me.txtTrx_Date.Text = Mid(gTRX_DATE, 7) & "/" & Mid(gTRX_DATE, 5, 2) & "/" & Mid(gTRX_DATE, 1, 4)
            Me.Text = Me.Text & " " & gBANK_ID.Trim
        Catch ex As Exception
            ' Errors are logged and not rethrown, so the form still opens with whatever was set
            ' before the failure.
            subWriteLog("frmGateWay_Load", ex.Message)
        End Try

    End Sub

    Private Sub subPerformmance()

        If chkOutFileProcess.Checked Then
        End If
        If chkOutTrxProcess.Checked Then
        End If
        If chkExportGiaoDich.Checked Then
        End If
        If chkImportTrxProcess.Checked Then
        End If
        If chkCreateInTrx.Checked Then
        End If
        If chkUpdateResultOut.Checked Then
        End If
        If chkCreateFile.Checked Then
        End If
        If chkHHVCompare.Checked Then
        End If
        If chkCompare2GTW.Checked Then
        End If
    End Sub
    'Xử lý tiến trình
    Private Sub tsbPost_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbPost.Click
        ' Clears RichTextBox1 before each manual run, so its text covers only that run.
        RichTextBox1.Text = ""
        subPerformmance()
    End Sub


    Private Sub rdoAutomatic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoAutomatic.CheckedChanged
        nudScanTime.Enabled = True
        Timer1.Enabled = True
        ' The interval is in milliseconds, so minutes times 60000; for example 5 becomes 300000.
        ' Timer.Interval accepts only positive values, so zero minutes would raise an exception
        ' here.
        Timer1.Interval = 60 * 1000 * nudScanTime.Value
    End Sub

    Private Sub rdoManual_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rdoManual.CheckedChanged
        nudScanTime.Enabled = False
        Timer1.Enabled = False
    End Sub

    Private Sub nudScanTime_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudScanTime.ValueChanged
        ' The interval stays in step with the spin box even in manual mode, because only the
        ' timer's period changes, not whether it runs.
        Timer1.Interval = 60 * 1000 * nudScanTime.Value
    End Sub
    'Hàm tạo lịch tự động chạy tiến trình backend 
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Each tick runs the same routine as the post button, using the checkboxes as they stand
        ' at that moment.
        subPerformmance()
    End Sub

#Region "Họp Core-Đôi Voi CB"

    Private Sub chkAllowPass1Step_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllowPass1Step.CheckedChanged
        If chkAllowPass1Step.Checked = True Then
        End If
    End Sub

    Private Sub chkCompare2GTW_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCompare2GTW.CheckedChanged
    End Sub

#End Region

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
    End Sub
    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
    End Sub
    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
    End Sub
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        ' Calls the shared objGWCITAD directly, without going through subPerformmance or its
        ' checkboxes.
        objGWCITAD.CIRecon2Core()
    End Sub
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
    End Sub
End Class
