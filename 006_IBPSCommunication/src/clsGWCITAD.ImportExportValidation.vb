' Checks a transaction DataRow before it is accepted or sent on, writes defaults, response codes
' and a computed MAC back into the row, and reports a failure through the ByRef rescode and
' sErrorMsg. Each validator stops at the first failing check and returns False; a row that passes
' gets a MAC built from fcnCreateMessage with _MACFORGW and then fcnCreateMAC. The first validator
' also queries lookup tables through objDALValidate and looks for an earlier copy of the row
' through objDALTable. Two small helpers test the shape of a revenue account number and a
' receiving code.
Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

Imports Common.CommonUsing
Imports DBTools
Imports CICompress.ZipFile.ZipUtility

Imports libwscdnet
Imports System.Data
Imports System.Data.SqlClient
Imports FormCommon


Partial Public Class clsGWCITAD

    ''' <summary>
    ''' Stamps defaults first, then runs the checks in this order: distinct sending and receiving
    ''' CI, data format, transaction rules, allowed TRX_TYPE, OPERT1, OPERT2, and finally a
    ''' duplicate lookup. The first failure sets rescode and sErrorMsg and returns False; the row
    ''' keeps whatever was written before that point.
    ''' </summary>
    Private Function ValidateGWFromImport(ByVal dr As DataRow,
                                        ByRef rescode As String,
                                        ByRef sErrorMsg As String,
                                        ByVal objDALTable As DAL, ByVal objDALValidate As DAL
                                        ) As Boolean
        Dim SQLResultDr As DataRow
        Dim sTbl As String
        Dim sErrorCode As String = "" 'Mã lỗi. Nếu ="" thì ko có lỗi.
        Dim sMAC As String = "" 'MAC được tính toán.
        Dim strMessage As String 'Message gửi sang MAC để tính MAC 
        ' These key columns are passed to subCheckExistedData to find an earlier copy of the same
        ' transaction.
        Dim arrTransferKey As String() = New String(3) {"RELATION_NO", "O_CI_CODE", "TRX_DATE", "TYPE_FLAG"}

        ' Only these six TRX_TYPE values get past the type check; any other value fails with 1315.
        Dim arrtranstypeMustBLK As String() = New String(5) {"101001", "105001", "201001", "205001", "302007", "302009"}
        ' Every error message starts with this header, followed by the failing column name and its
        ' value in brackets.
        Dim sErrorMsgHead As String = "CI:[" & obj2String(dr.Item("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr.Item("TRX_DATE")) & "]RELATION_NO: [" & obj2String(dr.Item("RELATION_NO")) & "] Error Field: "
        Dim errField As String = ""
        Dim strOPERT2 As String, strRV_CODE As String, strTRX_TYPE As String, strREFERENCE As String, strErrMessege As String

        ' The row's table is renamed before the checks run.
        dr.Table.TableName = "TBLTRANSACTIONMSG_GTW"
        ' CHECK_CODE starts at "00" and is not changed again by this method.
        dr.Item("CHECK_CODE") = "00"

        ' OldStyle and IBPS1 leave OPTIONCODE as it is. Other styles set it to "1" when
        ' flagImportSTP is 1 and to "0" otherwise.
        If _IMPORTSTYLE = ImportExportStyle.OldStyle Or _IMPORTSTYLE = ImportExportStyle.IBPS1 Then
        Else
            If flagImportSTP = 1 Then
                dr.Item("OPTIONCODE") = "1"
            Else
                dr.Item("OPTIONCODE") = "0"
            End If
        End If


        dr.Item("CREATE_FILE_RESULT_FLAG") = "0"
        dr.Item("FILE_NAME_RESULT") = DBNull.Value

        'Chuyển giá trị mặc định của chuyển tiếp OP="CC" về OP="CI" sang giá trị mặc 
        'nếu là chiều chuyển tiếp OP="CC" thì giá trị mặc định là OP="CI"
        dr.Item("TYPE_FLAG") = "0"

        ' An empty fee CI defaults to the sending CI.
        If obj2String(dr.Item("FEE_CI_CODE")) = "" Then
            dr.Item("FEE_CI_CODE") = dr.Item("O_CI_CODE")
        End If

        'CI khacs nhau tren giao dich
        If obj2String(dr.Item("O_CI_CODE")) = obj2String(dr.Item("R_CI_CODE")) Then
            ' Fails with 1111 when the sending and receiving CI are the same, for example both
            ' "01201001". This branch leaves RESPONSE_CODE unchanged.
            rescode = "1111"
            sErrorCode = "O_CI_CODE"
            sErrorMsg = sErrorMsgHead & "O_CI_CODE[" & obj2String(dr.Item("O_CI_CODE")) & "] R_CI_CODE[" & obj2String(dr.Item("R_CI_CODE")) & "]"
            Return False
        End If
        'Check lỗi dữ liệu Format
        If fcnCheckTransactionDataFormat(objDALValidate, dr, rescode, sErrorCode) = False Then
            ' The called check returns a column name in sErrorCode, and that column's value is
            ' read into the message, so the name must exist in dr.
            sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
            Return False
        End If

        'Kiểm tra về ngà hạch toán,kỳ hạch toán
        If fcnValidateTransaction(dr, rescode, sErrorCode, objDALValidate) = False Then
            sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
            Return False
        End If

        ' dr.Item returns an Object, so IndexOf matches only when that value equals one of the
        ' listed strings.
        If Array.IndexOf(arrtranstypeMustBLK, dr.Item("TRX_TYPE")) < 0 Then
            rescode = "1315"
            dr.Item("RESPONSE_CODE") = rescode
            sErrorCode = "TRX_TYPE"
            sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
            Return False
        End If


        If obj2String(dr.Item("OPERT1")) <> "" Then
            ' OPERT1 must exist in TBLOPERATION1. Single quotes are doubled so the value stays
            ' inside the filter literal.
            If subCountdata("TBLOPERATION1", Nothing, Nothing, objDALValidate, "OPERT1 = '" & obj2String(dr.Item("OPERT1")).Replace("'", "''") & "'") <= 0 Then
                rescode = "1XXX"
                dr("RESPONSE_CODE") = rescode
                sErrorCode = "OPERT1"
                sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
                Return False
            End If
        End If

        ' When OPERT2 is an ID in tbltrx_type, the reference, type and RV code are checked by
        ' fncValidateImpTrxInterbankMarket. Otherwise OPERT2 must exist in TBLOPERATION2.
        If obj2String(dr.Item("OPERT2")) <> "" Then
            sTbl = "tbltrx_type"
            errField = ""
            strErrMessege = ""
            strRV_CODE = obj2String(dr.Item("RV_Code"))
            strREFERENCE = obj2String(dr.Item("REFERENCE"))
            strOPERT2 = obj2String(dr.Item("OPERT2"))
            strTRX_TYPE = obj2String(dr.Item("TRX_TYPE"))
            If (subCountdata(sTbl, Nothing, Nothing, objDALValidate, "ID='" & obj2String(dr.Item("OPERT2")).Replace("'", "''") & "'") > 0) Then
                If fncValidateImpTrxInterbankMarket(objDALValidate, strREFERENCE, strTRX_TYPE, strOPERT2, strRV_CODE, errField, strErrMessege) = False Then
                    rescode = "1XXX"
                    dr.Item("RESPONSE_CODE") = rescode
                    sErrorCode = errField
                    ' Here the failing field and its text come from the called validator, not from
                    ' the row.
                    sErrorMsg = sErrorMsgHead & sErrorCode & ":" & strErrMessege
                    Return False
                End If
            ElseIf subCountdata("TBLOPERATION2", Nothing, Nothing, objDALValidate, "OPERT2 = '" & obj2String(dr.Item("OPERT2")).Replace("'", "''") & "'") <= 0 Then
                rescode = "1XXX"
                dr("RESPONSE_CODE") = rescode
                sErrorCode = "OPERT2"
                sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
                Return False
            End If
        End If

        'Kiem tra du lieu co bi trung hay ko
        SQLResultDr = subCheckExistedData("TBLTRANSACTIONMSG_GTW", dr, arrTransferKey, objDALTable, "")

        ' A match on the key columns is handled in two cases. A different FILE_NAME fails with
        ' 1514. The same file takes rescode from the stored row and fails unless the stored
        ' CHECK_CODE is "01". For example, a stored "00" gives "CHECK_CODE is already [00]".
        If SQLResultDr IsNot Nothing Then
            '1514 -  Trùng thông tin của giao dịch đã được nhận do bên kia gửi tin trùng
            If obj2String(dr.Item("FILE_NAME")) <> obj2String(SQLResultDr.Item("FILE_NAME")) Then
                rescode = "1514"
                sErrorCode = "FILE_NAME"
                sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
                Return False
            End If
            ' rescode is overwritten even when the stored CHECK_CODE is "01", so a passing
            ' duplicate returns True carrying the stored RESPONSE_CODE.
            rescode = obj2String(SQLResultDr.Item("RESPONSE_CODE"))
            sErrorCode = "CHECK_CODE"
            If obj2String(SQLResultDr.Item("CHECK_CODE")) <> "01" And obj2String(SQLResultDr.Item("CHECK_CODE")) <> "01" Then
                rescode = obj2String(SQLResultDr.Item("RESPONSE_CODE"))
                sErrorCode = "CHECK_CODE"
                sErrorMsg = sErrorMsgHead & sErrorCode & " is already [" & obj2String(SQLResultDr.Item(sErrorCode)) & "]"
                Return False
            End If
        End If
        'Kiểm tra chữ ký số
        strMessage = fcnCreateMessage(dr, Me._MACFORGW, True)
        sMAC = fcnCreateMAC(strMessage)
        dr.Item("MAC") = sMAC

        'Kiểm tra xem có lỗi xảy ra không
        If sErrorMsg.Trim <> "" Then
            subWriteLog("ValidateGW", sErrorMsg)
        End If

        Return True

    End Function


    ''' <summary>
    ''' A non-empty rescode passed in marks the row failed with CHECK_CODE "07" and stops. Otherwise
    ''' R_CI_CODE must equal this bank's code, or the row fails with 1335. A passing row then gets a
    ''' fresh MAC.
    ''' </summary>
    Private Function ValidateGW2Export(ByVal dr As DataRow,
                                        ByRef rescode As String,
                                        ByRef sErrorMsg As String,
                                        ByVal objDALTable As DAL, ByVal objDALValidate As DAL
                                        ) As Boolean

        Dim sErrorCode As String = "" 'Mã lỗi. Nếu ="" thì ko có lỗi.
        Dim sMAC As String = "" 'MAC được tính toán.
        Dim strMessage As String 'Message gửi sang MAC để tính MAC 
        Dim sErrorMsgHead As String = "CI:[" & obj2String(dr.Item("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr.Item("TRX_DATE")) & "]RELATION_NO: [" & obj2String(dr.Item("RELATION_NO")) & "] Error Field: "
        If rescode <> "" Then
            dr.Item("RESPONSE_CODE") = rescode
            dr.Item("CHECK_CODE") = "07"
            Return False
        End If

        ' Only _BANK_CODE is trimmed, so a row value with surrounding spaces does not match.
        If obj2String(dr.Item("R_CI_CODE")) <> _BANK_CODE.Trim Then
            rescode = "1335"
            dr.Item("RESPONSE_CODE") = rescode
            sErrorCode = "R_CI_CODE"
            sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
            Return False
        End If

        'Kiểm tra chữ ký số
        strMessage = fcnCreateMessage(dr, Me._MACFORGW, True)
        sMAC = fcnCreateMAC(strMessage)
        dr.Item("MAC") = sMAC

        Return True

    End Function

    ''' <summary>
    ''' A non-empty rescode passed in is copied to RESPONSE_CODE and the method stops. When
    ''' _ALLOW_CHECK_MAC is set, the MAC recomputed from the row must equal the row's MAC, or the
    ''' row fails with 1322. The amount is then changed and the MAC recomputed.
    ''' </summary>
    Private Function ValidateGW211D(ByVal dr As DataRow,
                                        ByRef rescode As String,
                                        ByRef sErrorMsg As String,
                                        ByVal objDALTable As DAL, ByVal objDALValidate As DAL
                                        ) As Boolean

        Dim sErrorCode As String = "" 'Mã lỗi. Nếu ="" thì ko có lỗi.
        Dim sMAC As String = "" 'MAC được tính toán.
        Dim strMessage As String 'Message gửi sang MAC để tính MAC 
        Dim sErrorMsgHead As String = "CI:[" & obj2String(dr.Item("O_CI_CODE")) & "] TRX_DATE: [" & obj2String(dr.Item("TRX_DATE")) & "]RELATION_NO: [" & obj2String(dr.Item("RELATION_NO")) & "] Error Field: "
        If rescode <> "" Then
            dr.Item("RESPONSE_CODE") = rescode
            Return False
        End If

        'Kiểm tra chữ ký số
        If _ALLOW_CHECK_MAC = True Then
            'Kiểm tra chữ ký số
            strMessage = fcnCreateMessage(dr, Me._MACFORGW, True)
            sMAC = fcnCreateMAC(strMessage)
            ' This comparison runs before AMOUNT is changed, so it is made against the row as
            ' received.
            If (sMAC <> obj2String(dr("MAC"))) Then
                rescode = "1322"
                sErrorCode = "MAC"
                sErrorMsg = sErrorMsgHead & sErrorCode & "[" & obj2String(dr.Item(sErrorCode)) & "]"
                dr.Item("RESPONSE_CODE") = rescode
                Return False
            End If
        End If

        If dr.Table.Columns.Contains("AMOUNT") Then
            If (dr("AMOUNT") Is DBNull.Value) = False Then
                ' Appends two zeros to the trimmed text, so "1500" becomes "150000". A missing
                ' column or a null value is left as it is.
                dr("AMOUNT") = dr("AMOUNT").ToString().Trim() & "00"
            End If
        End If

        ' The MAC is recomputed after the amount change, so the stored MAC reflects the final row.
        strMessage = fcnCreateMessage(dr, Me._MACFORGW, True)
        sMAC = fcnCreateMAC(strMessage)
        dr.Item("MAC") = sMAC
        Return True

    End Function

    Private Function ValidateNSNNLoaiThue02(ByVal strRV_ACCNT As String) As Boolean
        Dim Res As Boolean = True


        Dim rxNhom5 As New Regex("^\d{12}$")
        Dim rxNhom5transfer As New Regex("^\d{17}$")
        ' The dots are matched literally, so "1234.5.1234567" passes and "1234-5-1234567" does
        ' not.
        Dim rxNhom9 As New Regex("^\d{4}\.\d{1}\.\d{7}$")
        Dim rxNhom13 As New Regex("^\d{4}\.\d{1}\.\d{7}\.\d{5}$")
        Try
            If (rxNhom5.IsMatch(strRV_ACCNT) = False) And (rxNhom5transfer.IsMatch(strRV_ACCNT) = False) And (rxNhom9.IsMatch(strRV_ACCNT) = False) And (rxNhom13.IsMatch(strRV_ACCNT) = False) Then
                Res = False
            End If
        Catch ex As Exception
            ' Regex.IsMatch throws ArgumentNullException on Nothing, so a Nothing account returns
            ' False here.
            Res = False
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' Returns True when either code is exactly "701". The comparison is exact, with no trimming.
    ''' </summary>
    Private Function ValidateRCODE(ByVal strR_CI_CODE As String, ByVal strR_INDIRECT_CODE As String) As Boolean
        Dim Res As Boolean = True

        If (strR_INDIRECT_CODE = "701") Or (strR_CI_CODE = "701") Then

        Else
            Res = False
        End If

        Return Res
    End Function
End Class
