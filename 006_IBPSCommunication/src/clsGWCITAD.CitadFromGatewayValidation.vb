' Normalizes and classifies incoming transaction rows, using three variants that share one
' sequence of steps. Each variant maps the five bank-code columns to bank IDs through objDALTable.
' It rejects the row with response code 1XXX when any of the four party IDs fails to map, fills
' fee and timestamp defaults, and flattens free-text columns to single lines. It then looks up an
' existing row in TBLTRANSACTIONMSG_ORG by TRX_DATE, O_CI_ID and RELATION_NO to carry over its
' response code. Finally it sets PROCESS and TRX_STATUS from the required-element check and the
' class-level _ALLOW_PASS_1_STEP and _TRX_STEP settings. The row is changed in place, so callers
' read the outcome from the row as well as from the return value and ByRef outputs.
Imports System.Data.SqlClient
Imports libWSCDNET.CLSWS
Imports CommonLib.Utility

Partial Public Class clsGWCITAD
    '***************step control**************************
    '***************************************************
    Private Function ValidateCIfromGW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, _
                                          ByVal objDALTable As DBTools.DAL, _
                                          ByVal objDALValidate As DBTools.DAL) As Boolean
        ' Returns False only when one of the four party IDs cannot be mapped, with rescode and
        ' sErrorMsg set. Every other path returns True and leaves the result in the row's PROCESS
        ' and TRX_STATUS columns. rescode is also overwritten when a matching row already exists.
        ' The row must have every column this method reads or writes, since DataRow indexing by
        ' name throws on an unknown column.
        Dim drTMP As DataRow
        Dim strPREFIX As String, strErr As String
        Dim strReference As String = ""

        ' Column names that together identify a transaction; subCheckExistedData below uses them
        ' to find an earlier copy of this row.
        Dim key(2) As String
        key(0) = "TRX_DATE"
        key(1) = "O_CI_ID"
        key(2) = "RELATION_NO"
        ' Built before the bank-code conversion, so the message shows the codes as received.
        ' Example: O_CI_ID "A1", TRX_DATE "D", RELATION_NO "7" and an unmapped receiver give
        ' "CI:[A1] TRX_DATE: [D]RELATION_NO: [7] Error Field: R_CI_ID".
        strPREFIX = "CI:[" & obj2String(dr("O_CI_ID")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]RELATION_NO: [" & obj2String(dr("RELATION_NO")) & "] Error Field: "
        strErr = ""

        ' Each code is replaced by the ID BankCode2BankID finds through objDALTable, passed
        ' through ConvertDBnullData before being stored. The checks below treat a value that reads
        ' as an empty string as an unmapped code.
        dr("O_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_CI_ID")), objDALTable))
        dr("R_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_CI_ID")), objDALTable))
        dr("O_INDIRECT_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_INDIRECT_ID")), objDALTable))
        dr("R_INDIRECT_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_INDIRECT_ID")), objDALTable))
        dr("FEE_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("FEE_CI_ID")), objDALTable))

        ' The four checks run in this order and stop at the first failure, so only one missing
        ' field is reported per call, and the defaults and cleanup below never run for a rejected
        ' row. FEE_CI_ID is not checked here because it has a fallback.
        If obj2String(dr("O_CI_ID")) = "" Then
            strErr = "O_CI_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("R_CI_ID")) = "" Then
            strErr = "R_CI_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("O_INDIRECT_ID")) = "" Then
            strErr = "O_INDIRECT_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("R_INDIRECT_ID")) = "" Then
            strErr = "R_INDIRECT_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If

        ' The fallback fires only when the converted fee bank is DBNull.Value; because it runs
        ' after the O_CI_ID check, the copied value is never empty.
        If dr("FEE_CI_ID") Is DBNull.Value Then
            dr("FEE_CI_ID") = dr("O_CI_ID")
        End If

        ' Overwrites any incoming FEE_FLAG with the default read through objDALValidate.
        dr("FEE_FLAG") = fcnGetDefaultFeeFlag(objDALValidate)

        ' An existing CREATE_TIME is kept; only an empty one is stamped with the current local
        ' time in C_DATETIMEFORMAT.
        If obj2String(dr("CREATE_TIME")) = "" Then dr("CREATE_TIME") = Date.Now.ToString(C_DATETIMEFORMAT)



        ' Each text column is trimmed first, then CRLF and LF become single spaces, and tabs and
        ' null characters are dropped. CRLF is replaced before LF so a Windows line break yields
        ' one space rather than a leftover CR. Example: "  Pay<CRLF>rent<TAB> " trims to
        ' "Pay<CRLF>rent" and ends as "Pay rent". A DBNull value reads as an empty string.
        dr("CONTENT") = obj2String(dr("CONTENT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_NAME") = obj2String(dr("SD_NAME").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_ADDR") = obj2String(dr("SD_ADDR").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_NAME") = obj2String(dr("RV_NAME").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_ADDR") = obj2String(dr("RV_ADDR").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_ACCNT") = obj2String(dr("SD_ACCNT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_ACCNT") = obj2String(dr("RV_ACCNT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("REFERENCE") = obj2String(dr("REFERENCE").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf

        ' Sets the row's input type; the automatic variant further down leaves INPUT_TYPE
        ' untouched.
        dr("INPUT_TYPE") = "M"

        ' Cleared before the existing-row lookup, so any incoming value is discarded.
        dr("ex_e_sign") = ""
        ' If a row with the same TRX_DATE, O_CI_ID (already converted to a bank ID) and
        ' RELATION_NO exists, its RESPONSE_CODE is copied into both rescode and this row. The
        ' method still continues and returns True, so a match does not reject the row.
        drTMP = subCheckExistedData("TBLTRANSACTIONMSG_ORG", dr, key, objDALTable, "")
        If Not drTMP Is Nothing Then
            rescode = obj2String(drTMP("RESPONSE_CODE"))
            dr("RESPONSE_CODE") = rescode
            strErr = "RESPONSE_CODE"
        End If


        ' Or does not short-circuit, so fcnCheckRequiredElements runs even when _ALLOW_PASS_1_STEP
        ' is "0". Failing the check, or that setting, sends the row to PROCESS 1; otherwise
        ' _TRX_STEP 3 gives PROCESS 2 and _TRX_STEP 2 gives PROCESS 1. The check sees the row
        ' after the mapping and cleanup above.
        If (Not fcnCheckRequiredElements(objDALValidate, dr)) Or (_ALLOW_PASS_1_STEP = "0") Then
            dr("PROCESS") = "1"
            ' Only the first two characters of TRX_TYPE decide the status: a type starting "20"
            ' gets the all-zero tail, any other gets the string with a 1 in the thirteenth
            ' position. A TRX_TYPE shorter than two characters makes Substring throw.
            If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                dr("TRX_STATUS") = "100000000000000"
            Else
                dr("TRX_STATUS") = "100000000000100"
            End If
            Return True

        ElseIf _TRX_STEP = "3" Then
            dr("PROCESS") = "2"
            If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                dr("TRX_STATUS") = "100000000000000"
            Else
                dr("TRX_STATUS") = "100000000000100"
            End If
            Return True
        ElseIf _TRX_STEP = "2" Then
            dr("PROCESS") = "1"
            If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                dr("TRX_STATUS") = "100000000000000"
            Else
                dr("TRX_STATUS") = "100000000000100"
            End If
            Return True
        End If
        ' Reached when the check passes and _TRX_STEP is neither 2 nor 3; PROCESS and TRX_STATUS
        ' keep whatever values the row arrived with.
        Return True
    End Function
    '04.10.2011 co khoan thu
    Private Function ValidateADDCIfromGW(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, _
                                         ByVal objDALTable As DBTools.DAL, _
                                         ByVal objDALValidate As DBTools.DAL) As Boolean
        ' Same steps and outcomes as ValidateCIfromGW, with CONTENT_EX also flattened, so the row
        ' must carry a CONTENT_EX column as well.
        Dim drTMP As DataRow
        Dim strPREFIX As String, strErr As String
        Dim strReference As String = ""
        Dim key(2) As String
        key(0) = "TRX_DATE"
        key(1) = "O_CI_ID"
        key(2) = "RELATION_NO"
        strPREFIX = "CI:[" & obj2String(dr("O_CI_ID")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]RELATION_NO: [" & obj2String(dr("RELATION_NO")) & "] Error Field: "
        strErr = ""

        dr("O_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_CI_ID")), objDALTable))
        dr("R_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_CI_ID")), objDALTable))
        dr("O_INDIRECT_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_INDIRECT_ID")), objDALTable))
        dr("R_INDIRECT_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_INDIRECT_ID")), objDALTable))
        dr("FEE_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("FEE_CI_ID")), objDALTable))

        If obj2String(dr("O_CI_ID")) = "" Then
            strErr = "O_CI_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("R_CI_ID")) = "" Then
            strErr = "R_CI_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("O_INDIRECT_ID")) = "" Then
            strErr = "O_INDIRECT_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("R_INDIRECT_ID")) = "" Then
            strErr = "R_INDIRECT_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If

        If dr("FEE_CI_ID") Is DBNull.Value Then
            dr("FEE_CI_ID") = dr("O_CI_ID")
        End If

        dr("FEE_FLAG") = fcnGetDefaultFeeFlag(objDALValidate)

        If obj2String(dr("CREATE_TIME")) = "" Then dr("CREATE_TIME") = Date.Now.ToString(C_DATETIMEFORMAT)

        dr("CONTENT") = obj2String(dr("CONTENT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        ' CONTENT_EX goes through the same trim and line flattening as CONTENT.
        dr("CONTENT_EX") = obj2String(dr("CONTENT_EX").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_NAME") = obj2String(dr("SD_NAME").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_ADDR") = obj2String(dr("SD_ADDR").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_NAME") = obj2String(dr("RV_NAME").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_ADDR") = obj2String(dr("RV_ADDR").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_ACCNT") = obj2String(dr("SD_ACCNT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_ACCNT") = obj2String(dr("RV_ACCNT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("REFERENCE") = obj2String(dr("REFERENCE").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf

        dr("INPUT_TYPE") = "M"
        dr("ex_e_sign") = ""
        drTMP = subCheckExistedData("TBLTRANSACTIONMSG_ORG", dr, key, objDALTable, "")
        If Not drTMP Is Nothing Then
            rescode = obj2String(drTMP("RESPONSE_CODE"))
            dr("RESPONSE_CODE") = rescode
            strErr = "RESPONSE_CODE"
        End If

        ' Step selection matches ValidateCIfromGW exactly, including leaving PROCESS unset when
        ' the check passes and _TRX_STEP is neither 2 nor 3.
        If (Not fcnCheckRequiredElements(objDALValidate, dr)) Or (_ALLOW_PASS_1_STEP = "0") Then
            dr("PROCESS") = "1"
            If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                dr("TRX_STATUS") = "100000000000000"
            Else
                dr("TRX_STATUS") = "100000000000100"
            End If
            Return True

        ElseIf _TRX_STEP = "3" Then
            dr("PROCESS") = "2"
            If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                dr("TRX_STATUS") = "100000000000000"
            Else
                dr("TRX_STATUS") = "100000000000100"
            End If
            Return True
        ElseIf _TRX_STEP = "2" Then
            dr("PROCESS") = "1"
            If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                dr("TRX_STATUS") = "100000000000000"
            Else
                dr("TRX_STATUS") = "100000000000100"
            End If
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs the same mapping, rejection, defaults, cleanup and existing-row lookup as
    ''' ValidateCIfromGW, but does not set INPUT_TYPE and chooses PROCESS differently. A row that
    ''' passes the required-element check goes straight to PROCESS 3 with the second TRX_STATUS
    ''' character set to 1, regardless of _ALLOW_PASS_1_STEP and _TRX_STEP.
    ''' </summary>
    Private Function ValidateCIfromGW_Auto(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, _
                                          ByVal objDALTable As DBTools.DAL, _
                                          ByVal objDALValidate As DBTools.DAL) As Boolean
        Dim drTMP As DataRow
        Dim strPREFIX As String, strErr As String
        Dim strReference As String = ""

        Dim key(2) As String
        key(0) = "TRX_DATE"
        key(1) = "O_CI_ID"
        key(2) = "RELATION_NO"
        strPREFIX = "CI:[" & obj2String(dr("O_CI_ID")) & "] TRX_DATE: [" & obj2String(dr("TRX_DATE")) & "]RELATION_NO: [" & obj2String(dr("RELATION_NO")) & "] Error Field: "
        strErr = ""

        dr("O_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_CI_ID")), objDALTable))
        dr("R_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_CI_ID")), objDALTable))
        dr("O_INDIRECT_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("O_INDIRECT_ID")), objDALTable))
        dr("R_INDIRECT_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("R_INDIRECT_ID")), objDALTable))
        dr("FEE_CI_ID") = ConvertDBnullData(BankCode2BankID(obj2String(dr("FEE_CI_ID")), objDALTable))

        If obj2String(dr("O_CI_ID")) = "" Then
            strErr = "O_CI_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("R_CI_ID")) = "" Then
            strErr = "R_CI_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("O_INDIRECT_ID")) = "" Then
            strErr = "O_INDIRECT_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If
        If obj2String(dr("R_INDIRECT_ID")) = "" Then
            strErr = "R_INDIRECT_ID"
            rescode = "1XXX"
            sErrorMsg = strPREFIX & strErr
            Return False
        End If

        If dr("FEE_CI_ID") Is DBNull.Value Then
            dr("FEE_CI_ID") = dr("O_CI_ID")
        End If

        dr("FEE_FLAG") = fcnGetDefaultFeeFlag(objDALValidate)

        If obj2String(dr("CREATE_TIME")) = "" Then dr("CREATE_TIME") = Date.Now.ToString(C_DATETIMEFORMAT)

        dr("CONTENT") = obj2String(dr("CONTENT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_NAME") = obj2String(dr("SD_NAME").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_ADDR") = obj2String(dr("SD_ADDR").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_NAME") = obj2String(dr("RV_NAME").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_ADDR") = obj2String(dr("RV_ADDR").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("SD_ACCNT") = obj2String(dr("SD_ACCNT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("RV_ACCNT") = obj2String(dr("RV_ACCNT").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf
        dr("REFERENCE") = obj2String(dr("REFERENCE").ToString.Trim()).Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbTab, String.Empty).Replace(vbNullChar, String.Empty) 'replace vbCrLf

        dr("ex_e_sign") = ""
        ' Same lookup as in the manual variants; a match only copies RESPONSE_CODE and never
        ' rejects the row.
        drTMP = subCheckExistedData("TBLTRANSACTIONMSG_ORG", dr, key, objDALTable, "")
        If Not drTMP Is Nothing Then
            rescode = obj2String(drTMP("RESPONSE_CODE"))
            dr("RESPONSE_CODE") = rescode
            strErr = "RESPONSE_CODE"
        End If

        If fcnCheckRequiredElements(objDALValidate, dr) Then
            ' A passing row gets PROCESS 3; TRX_STATUS still depends on the first two characters
            ' of TRX_TYPE, giving 110000000000000 for "20" types and 110000000000100 otherwise.
            dr("PROCESS") = "3"
            If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                dr("TRX_STATUS") = "110000000000000"
            Else
                dr("TRX_STATUS") = "110000000000100"
            End If
        Else
            If (Not fcnCheckRequiredElements(objDALValidate, dr)) Or (_ALLOW_PASS_1_STEP = "0") Then
                ' A row failing the required-element check is held at PROCESS 1 with the same
                ' status strings the manual variants use.
                dr("PROCESS") = "1"
                If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                    dr("TRX_STATUS") = "100000000000000"
                Else
                    dr("TRX_STATUS") = "100000000000100"
                End If
            Else
                If _TRX_STEP = "3" Then
                    dr("PROCESS") = "2"
                    If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                        dr("TRX_STATUS") = "100000000000000"
                    Else
                        dr("TRX_STATUS") = "100000000000100"
                    End If
                Else
                    dr("PROCESS") = "3"
                    If (obj2String(dr("TRX_TYPE")).Substring(0, 2) = "20") Then
                        dr("TRX_STATUS") = "110000000000000"
                    Else
                        dr("TRX_STATUS") = "110000000000100"
                    End If
                End If
            End If
        End If
        ' Once the four party IDs map, this variant returns True, and the decision is carried in
        ' PROCESS and TRX_STATUS. Unlike the other two variants, every branch here assigns
        ' PROCESS.
        Return True
    End Function


End Class
