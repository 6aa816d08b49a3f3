' Shows one job log entry from the gateway database. On load, the caller's log ID drives a
' connect, a TBLJOB_LOG lookup and a disconnect, then fills the time, title and content boxes.
Option Explicit On 

Imports System.Windows.Forms
Imports Microsoft.Win32
Imports DBTools
Imports Common.CommonUsing
Imports FormCommon



Public Class frmLogDetail

    ''' <summary>
    ''' Must be set by the caller before the form loads.
    ''' </summary>
    Public strLogID As String

    Dim objDALGW As New DAL("SQL")


    Private Sub frmLogDetail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        subLoadDetail(strLogID)



    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub subLoadDetail(ByVal strID As String)
        Dim strWhere As String = ""

        subGetGW()

        ' Doubling single quotes keeps the ID inside the literal, so a'b becomes 'a''b'.
        strWhere = "SELECT * FROM TBLJOB_LOG WHERE LOG_ID='" & Replace(strID, "'", "''") & "'"


        Dim dt As DataTable = objDALGW.ExecQuery(strWhere, "tbl")

        ' The DataTable is read after this, so the connection is released before the fields are
        ' filled.
        objDALGW.Disconnect()
        objDALGW.Dispose()

        If dt.Rows.Count > 0 Then
            Dim dr As DataRow
            ' Each row overwrites the boxes, so the last row shows, and no rows leaves them blank.
            For Each dr In dt.Rows

                txtLogTime.Text = fcnConvertTrxDate(dr("LOG_TIME").ToString)
                txtTilte.Text = dr("LOG_TITLE").ToString
                txtContent.Text = dr("LOG_CONTENT").ToString


            Next
        End If
    End Sub

    Private Sub subGetGW()
        Try
            With objDALGW

                .DBType = DBTypeGW
                .ServerName = DBServerNameGW
                .DatabaseName = DBDatabaseNameGW
                .UserName = DBUserNameGW
                .Password = DBPasswordGW
                ' Connects only when not already connected.
                If Not .isConnected Then
                    .Connect()
                End If

            End With
        Catch ex As Exception
            Call subWriteLog("frmViewStatusJob:", "subLoadCboJob", ex.Message)
            ' Rethrows with only the original message.
            Throw New Exception(ex.Message)
        End Try

    End Sub
End Class
