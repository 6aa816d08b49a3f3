Imports Common.CommonUsing

''' <summary>
''' The files the central server holds for this bank and that can be received now (the same list
''' the Receive tab downloads from), shown by subAddRow2FileRequireReceive. The server is asked only
''' while the program is connected to it.
''' </summary>
Public Class FrmFileReceive

    ''' <summary>
    ''' Defaults to False, so until a caller sets isConnectRPC the list is never requested and the
    ''' form only shows the not-connected message.
    ''' </summary>
    Private _isConnectRPC As Boolean = False

    Public Property isConnectRPC() As Boolean
        Get
            Return _isConnectRPC
        End Get
        Set(ByVal value As Boolean)
            _isConnectRPC = value
        End Set
    End Property

    Private Sub FrmFileReceive_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Any language other than "EN" counts as Vietnamese, and this flag picks which pair of
        ' description and status columns is visible, so only one pair shows.
        Dim isVN As Boolean = (gLang <> "EN")
        If Not isVN Then
            Me.Text = "Files to receive"
            btnRefresh.Text = "Refresh"
            btnClose.Text = "Close"
            FILE_NAME.HeaderText = "File name"
            FILE_TYPE.HeaderText = "Type"
            FILE_SIZE.HeaderText = "Size"
        End If
        DESC.Visible = isVN
        STATUS.Visible = isVN
        DESC_EN.Visible = Not isVN
        STATUS_EN.Visible = Not isVN
        ' Loading fetches the list at once, and Refresh repeats the same call.
        subShowFileRequireReceive()
    End Sub

    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        subShowFileRequireReceive()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Public Sub subShowFileRequireReceive()
        Try
            ' Rows are cleared first, so a refresh that is disconnected or fails leaves an empty
            ' grid and a total of 0, not stale rows.
            dgvFileRequireReceive.Rows.Clear()
            If Not _isConnectRPC Then
                MsgBox(IIf(gLang = "EN", "Not connected to the central server", "Chưa kết nối tới trung tâm"), MsgBoxStyle.Exclamation, Me.Text)
            Else
                Dim objFt_Defines As New clsFt_Defines
                Dim dtbFileReceive As New DataTable
                ' fcnReceiveFileList fills dtbFileReceive with the FILE_NAME and FILE_SIZE columns
                ' read below. A False result skips the loop and reports the failure.
                If fcnReceiveFileList(gROUTING_CODE, gERROR_CODE, gOPTION_CODE, gSYSTEM_CODE, objFt_Defines.MSG_TYPE_RQ_FILE_LST, gBANK_ID, dtbFileReceive) Then
                    For i As Integer = 0 To dtbFileReceive.Rows.Count - 1
                        Dim sDESC As String = ""
                        Dim sDESC_EN As String = ""
                        Dim sFileName As String = dtbFileReceive.Rows(i)("FILE_NAME").ToString
                        ' The type comes from the file name, and both descriptions come back
                        ' through the ByRef arguments. The last argument is True when no type was
                        ' found for the name.
                        Dim sFileType As String = fcnGetDescriptionFile_Type(sFileName, sDESC, sDESC_EN)
                        subAddRow2FileRequireReceive(dgvFileRequireReceive, sFileName, sFileType, sDESC, sDESC_EN, dtbFileReceive.Rows(i)("FILE_SIZE").ToString, "Chờ nhận", "Waiting to receive", sFileType = "")
                    Next
                Else
                    MsgBox(IIf(gLang = "EN", "The file list could not be received", "Không nhận được danh sách file"), MsgBoxStyle.Exclamation, Me.Text)
                End If
            End If
            lblTotal.Text = dgvFileRequireReceive.Rows.Count.ToString
        Catch ex As Exception
            ' Errors are only logged, with no message box, so a failure inside the loop keeps the
            ' rows added so far and leaves lblTotal unchanged.
            subWriteLog(Me.Name & ".subShowFileRequireReceive", ex.ToString)
        End Try
    End Sub

End Class
