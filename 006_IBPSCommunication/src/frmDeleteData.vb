' Lets the user pick a date range and purges rows in that range from the application database and,
' when the gateway is enabled, from a separate gateway database. The Execute button hands
' subDeleteData to a reusable BackGroundProcessingX instance. subDeleteData builds two arrays of
' DELETE statements whose syntax depends on each database's type, runs the gateway batch first and
' then the main batch, and reports completion or failure in Vietnamese or English according to
' gLang. Connection settings, database types, the gateway switch and the current transaction date
' all come from shared globals, and the form's load sets both pickers to that transaction date.
Imports System.Data.OleDb
Imports Common.CommonUsing
Public Class frmDeleteData

    Private Sub tbnExecute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbnExecute.Click
        ' The button does not delete directly; it routes through subBackGroundDeleteData so the
        ' work goes through the BackGroundProcessingX runner.
        Call subBackGroundDeleteData()
    End Sub
    ''' <summary>
    ''' Created on first use and kept for the form's lifetime, so repeated clicks reuse the same
    ''' runner instead of creating a new one each time.
    ''' </summary>
    Dim objDeleteData As BackGroundProcessingX

    Sub subBackGroundDeleteData()
        Try

            If objDeleteData Is Nothing Then
                objDeleteData = New BackGroundProcessingX
            End If

            ' The delegate wraps subDeleteData, and the numeric arguments 1 and 10 are passed
            ' through as given; an exception raised while starting the run is only written to the
            ' log, not shown to the user.
            objDeleteData.RunBackground(New BackGroundProcessingX.DelegateMethod(AddressOf subDeleteData), 1, 10)
        Catch ex As Exception
            subWriteLog("subBackGroundDeleteData", ex.ToString)
        End Try
    End Sub
    Sub subDeleteData()
        ' ArrSQL(17) declares 18 slots, indexes 0 through 17, and arrGtwSQL(8) declares 9, indexes
        ' 0 through 8; the execution loops below walk every slot of each array.
        Dim ArrSQL(17), arrGtwSQL(8) As String, ArrData As New ArrayList, i As Integer
        Dim objDb, objDbGtw As DBTools.DAL
        Dim result As Boolean
        Dim TmpDateFrom, TmpDateTo As String
        ' Both bounds become zero-padded yyyyMMdd text so the SQL can compare them as strings:
        ' with a four-digit year first, a later day gives a greater string, so >= From and <= To
        ' selects an inclusive day range, and if From is after To every date filter matches
        ' nothing.
        TmpDateFrom = Format(dtpFrom.Value, "yyyyMMdd")
        TmpDateTo = Format(dtpTo.Value, "yyyyMMdd")
        Try

            ' DBType = "ORA" selects the Oracle form; any other value gets the same statements,
            ' differing only in using substring instead of substr for TBLRESTORE.
            If DBType = "ORA" Then
                ArrSQL(1) = "Delete TBLRECOVERY WHERE  TRX_DATE>='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(2) = "Delete TBLMESSAGE_QUEUE WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(3) = "Delete TBLFILE_LIST  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(4) = "Delete TBLHEADERFILE  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(5) = "Delete TBLTRAILERFILE  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"

                ' These TBLGENID statements ignore the chosen dates: for each listed table name
                ' they delete every row whose currentid is below that name's maximum, so only the
                ' row or rows holding the highest currentid remain.
                ArrSQL(6) = "delete TBLGENID where tablename ='TBLBACKUP_TABLE' and currentid" & _
                        "  <  (select max(currentid) from TBLGENID where  tablename ='TBLBACKUP_TABLE') "
                ArrSQL(7) = "delete TBLGENID where tablename ='TBLUSER_LOG' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLUSER_LOG') "
                ArrSQL(8) = "delete TBLGENID where tablename ='TBLHDD_SERIAL' and currentid " & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLHDD_SERIAL') "
                ArrSQL(9) = "delete TBLGENID where tablename ='TBLBACKUP_REQ' and currentid" & _
                           " < (select max(currentid) from TBLGENID where " & _
                           " tablename ='TBLBACKUP_REQ') "
                ArrSQL(10) = "delete TBLGENID where tablename ='TBLGROUP' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLGROUP' ) "
                ArrSQL(11) = "delete TBLGENID where tablename ='TBLBACKUP_FILE' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLBACKUP_FILE') "
                ArrSQL(12) = "delete TBLGENID where tablename ='TBLTRANSACTIONMSG_AUDIT' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLTRANSACTIONMSG_AUDIT') "

                ArrSQL(13) = "Delete TBLGEN  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ' RST_TIME is compared on its first eight characters (positions are 1-based), so a
                ' longer value such as a date followed by a time is filtered by its yyyyMMdd
                ' prefix.
                ArrSQL(17) = "Delete TBLRESTORE WHERE ((substr(RST_TIME,1,8) >='" & TmpDateFrom & "') and (substr(RST_TIME,1,8) <='" & TmpDateTo & "'))"


            Else
                ' Same statements as the Oracle branch, so a change to a table or filter here has
                ' to be mirrored there.
                ArrSQL(1) = "Delete TBLRECOVERY WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(2) = "Delete TBLMESSAGE_QUEUE WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(3) = "Delete TBLFILE_LIST  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(4) = "Delete TBLHEADERFILE  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(5) = "Delete TBLTRAILERFILE  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"

                ArrSQL(6) = "delete TBLGENID where tablename ='TBLBACKUP_TABLE' and currentid" & _
                        "  <  (select max(currentid) from TBLGENID where  tablename ='TBLBACKUP_TABLE') "
                ArrSQL(7) = "delete TBLGENID where tablename ='TBLUSER_LOG' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLUSER_LOG') "
                ArrSQL(8) = "delete TBLGENID where tablename ='TBLHDD_SERIAL' and currentid " & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLHDD_SERIAL') "
                ArrSQL(9) = "delete TBLGENID where tablename ='TBLBACKUP_REQ' and currentid" & _
                           " < (select max(currentid) from TBLGENID where " & _
                           " tablename ='TBLBACKUP_REQ') "
                ArrSQL(10) = "delete TBLGENID where tablename ='TBLGROUP' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLGROUP' ) "
                ArrSQL(11) = "delete TBLGENID where tablename ='TBLBACKUP_FILE' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLBACKUP_FILE') "
                ArrSQL(12) = "delete TBLGENID where tablename ='TBLTRANSACTIONMSG_AUDIT' and currentid" & _
                            " < (select max(currentid) from TBLGENID where " & _
                            " tablename ='TBLTRANSACTIONMSG_AUDIT') "
                ArrSQL(13) = "Delete TBLGEN  WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                ArrSQL(17) = "Delete TBLRESTORE WHERE ((substring(RST_TIME,1,8) >='" & TmpDateFrom & "') and (substring(RST_TIME,1,8) <='" & TmpDateTo & "'))"


            End If

            ' The gateway database has its own type setting, DBTypeGW, chosen independently of
            ' DBType; F12 is matched on its first eight characters while F102 is compared whole
            ' against the eight-character bounds.
            If DBTypeGW = "ORA" Then
                arrGtwSQL(0) = "Delete TBLEXPORT Where substr(F12,1,8) >= '" & TmpDateFrom & "' and substr(F12,1,8) <= '" & TmpDateTo & "'"
                arrGtwSQL(1) = "Delete TBLIMPORT Where substr(F12,1,8) >= '" & TmpDateFrom & "' and substr(F12,1,8) <= '" & TmpDateTo & "'"
                arrGtwSQL(2) = "Delete TBLHHV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(3) = "Delete TBLHLV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(4) = "Delete TBLHV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(5) = "Delete TBLLV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(6) = "Delete TBLFILES_GTW Where TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                arrGtwSQL(7) = "Delete TBLTRANSACTIONMSG_GTW Where TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                arrGtwSQL(8) = "Delete FILEERRORDETAIL WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
            Else
                arrGtwSQL(0) = "Delete TBLEXPORT Where substring(F12,1,8) >= '" & TmpDateFrom & "' and substring(F12,1,8) <= '" & TmpDateTo & "'"
                arrGtwSQL(1) = "Delete TBLIMPORT Where substring(F12,1,8) >= '" & TmpDateFrom & "' and substring(F12,1,8) <= '" & TmpDateTo & "'"
                arrGtwSQL(2) = "Delete TBLHHV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(3) = "Delete TBLHLV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(4) = "Delete TBLHV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(5) = "Delete TBLLV11D Where F102 >= '" & TmpDateFrom & "' and F102 <= '" & TmpDateTo & "'"
                arrGtwSQL(6) = "Delete TBLFILES_GTW Where TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                arrGtwSQL(7) = "Delete TBLTRANSACTIONMSG_GTW Where TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
                arrGtwSQL(8) = "Delete FILEERRORDETAIL WHERE  TRX_DATE >='" & TmpDateFrom & "' and TRX_DATE <='" & TmpDateTo & "'"
            End If


            ' Gateway rows are purged only when gUseGateway is exactly "1"; otherwise the gateway
            ' statements are built but never run.
            If gUseGateway = "1" Then
                objDbGtw = New DBTools.DAL("SQL")
                objDbGtw.DBType = DBTypeGW
                objDbGtw.ServerName = DBServerNameGW
                objDbGtw.DatabaseName = DBDatabaseNameGW
                objDbGtw.UserName = DBUserNameGW
                objDbGtw.Password = DBPasswordGW
                ' Connect is called only if the new object reports that it is not already
                ' connected.
                If Not objDbGtw.isConnected Then
                    objDbGtw.Connect()
                End If

                ' Each gateway statement runs in index order, and an exception from any
                ' ExecNonQuery skips the rest and jumps to Catch.
                For i = 0 To arrGtwSQL.Length - 1
                    result = objDbGtw.ExecNonQuery(arrGtwSQL(i), True)
                Next
                objDbGtw.Disconnect()
                objDbGtw.Dispose()
                ' Releasing and clearing the gateway object before the main phase means Catch
                ' finds objDbGtw non-Nothing only when the failure came from the gateway phase.
                objDbGtw = Nothing
            End If

            ' The main database is purged after the gateway, so a gateway failure reaches Catch
            ' before any main-database statement has run.
            objDb = New DBTools.DAL("SQL")
            objDb.DBType = DBType
            objDb.ServerName = DBServerName
            objDb.DatabaseName = DBDatabaseName
            objDb.UserName = DBUserName
            objDb.Password = DBPassword

            If Not objDb.isConnected Then
                objDb.Connect()
            End If

            ' Statements run in index order; if any ExecNonQuery throws, the remaining ones are
            ' skipped and control goes to Catch.
            For i = 0 To ArrSQL.Length - 1
                result = objDb.ExecNonQuery(ArrSQL(i), True)
            Next
            ' The completion message is shown before Disconnect, so the main connection stays open
            ' until the user dismisses the box.
            If gLang = "VN" Then
                MsgBox("Hoàn thành xóa dữ liệu từ ngày: " & fcnGetDate(TmpDateFrom).ToString("dd/MM/yyyy") & " đến ngày: " & fcnGetDate(TmpDateTo).ToString("dd/MM/yyyy"))
            Else
                MsgBox("Finished deleting data from: " & fcnGetDate(TmpDateFrom).ToString("dd/MM/yyyy") & " to: " & fcnGetDate(TmpDateTo).ToString("dd/MM/yyyy"))
            End If

            objDb.Disconnect()
            objDb.Dispose()


        Catch ex As Exception
            ' isConnected is checked before Disconnect because the exception may have come from
            ' Connect itself or from setting up the connection.
            If objDbGtw IsNot Nothing Then
                If objDbGtw.isConnected Then objDbGtw.Disconnect()
                objDbGtw.Dispose()
            End If
            If objDb IsNot Nothing Then
                If objDb.isConnected Then objDb.Disconnect()
                objDb.Dispose()
            End If
            ' The log entry is always in English and carries only ex.Message, while the dialog
            ' below follows gLang and shows the message on a new line.
            subWriteLog("subDeleteData", "Delete data error from: " & fcnGetDate(TmpDateFrom).ToString("dd/MM/yyyy") & " to: " & fcnGetDate(TmpDateTo).ToString("dd/MM/yyyy") & " - " & ex.Message)
            If gLang = "VN" Then
                MsgBox("Lỗi trong quá trình xóa dữ liệu từ ngày: " & fcnGetDate(TmpDateFrom).ToString("dd/MM/yyyy") & " đến ngày: " & fcnGetDate(TmpDateTo).ToString("dd/MM/yyyy") & vbCrLf & ex.Message)
            Else
                MsgBox("Delete data error from: " & fcnGetDate(TmpDateFrom).ToString("dd/MM/yyyy") & " to: " & fcnGetDate(TmpDateTo).ToString("dd/MM/yyyy") & vbCrLf & ex.Message)
            End If
        End Try

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmDeleteData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both pickers start on the global transaction date gTRX_DATE, so pressing Execute without
        ' changing them purges just that single day.
        dtpFrom.Value = fcnGetDate(gTRX_DATE)
        dtpTo.Value = fcnGetDate(gTRX_DATE)
    End Sub
End Class
