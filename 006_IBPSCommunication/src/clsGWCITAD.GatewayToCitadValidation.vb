' Validates one transaction row held in a DataRow and records the outcome on the row itself. A
' fixed chain of checks runs, most of them gated on the running result ValidateGW2CI, so usually
' the first failing rule sets rescode, RESPONSE_CODE and sErrorMsg. Lookups go through
' objDALValidate, the TBLVST_ACCNT account table through _objDALCore2Ci, and file-error
' bookkeeping through objDALTable. REFERENCE sends the row down one of three paths: NSNN content
' carried as XML in CONTENT_EX, a VSDGOVBOND (TPCP) reference with an optional TTLNH part, or an
' ordinary transfer. Along the way the row is also changed: defaults for FEE_CI_CODE, OPERT1 and
' OPERT2, RV_NAME, a rounded AMOUNT, and either error columns or a CREATE_TIME stamp.
Imports System.Xml
Imports Common

Partial Public Class clsGWCITAD

    '-------------------------------------------------------------------------------------
    'Purpose: Kiem tra du lieu cua ban ghi
    '-------------------------------------------------------------------------------------
    Private Function ValidateGW2CI(ByVal dr As DataRow, ByRef rescode As String, ByRef sErrorMsg As String, ByVal objDALTable As DBTools.DAL, ByVal objDALValidate As DBTools.DAL) As Boolean
        ' rescode arrives ByRef and may already hold a code from earlier processing. Each failing
        ' check overwrites it, together with sErrorMsg and the row's RESPONSE_CODE.
        Dim sLV_LIMIT As String
        Dim sErrorField As String
        ' Prefix of the row-specific error messages, so a log line identifies the transaction by
        ' sending bank, date and RELATION_NO.
        Dim sHeader As String = "O_CI_CODE:[" & obj2String(dr("O_CI_CODE")) & "] TRX_DATE:[" & obj2String(dr("TRX_DATE")) & "]RELATION_NO:[" & obj2String(dr("RELATION_NO")) & "] Error Field: "
        Dim sSqlString As String
        Dim sContentVST, SqlFiledSearch, sTableNameSearch, _PaymentContent As String
        Dim xmldoc As XmlDocument
        Dim sMaCQ, sLTH, sTableCode, sCode As String
        Dim sSD_NAME As String
        Dim _serialNo As Integer
        sErrorField = ""
        ' Running result. Later checks are mostly skipped once it is False, so the first failing
        ' rule normally decides the code.
        ValidateGW2CI = True
        'RULE 0 - Kiem tra tham chieu RELATION_NO
        'Neu trung tham chieu thi dung ghi nhan
        sSqlString = "select count(*) from TBLTRANSACTIONMSG_ORG where " & _
                    " TRX_DATE='" & Replace(obj2String(dr("TRX_DATE")), "'", "''") & _
                    "' and RELATION_NO ='" & Replace(obj2String(dr("RELATION_NO")), "'", "''") & "' "
        ' The duplicate check is scoped to this bank: the same RELATION_NO on the same TRX_DATE
        ' already stored for gBANK_ID rejects the row with 1514. Single quotes in row values are
        ' doubled so the SQL literal stays intact.
        sSqlString += " and O_CI_ID='" & gBANK_ID & "'"

        If subCheckExistedRelationNo(sSqlString, objDALValidate) > 0 Then
            rescode = "1514"
            dr("RESPONSE_CODE") = rescode
            sErrorField = ("RELATION_NO")
            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][Trùng số bút toán]")
            ValidateGW2CI = False
        End If

        'thong tin field bi loi
        If ValidateGW2CI And rescode <> "" And rescode <> "ZZZZ" Then
            ' A code passed in by the caller, other than empty or ZZZZ, is kept on the row. Only
            ' its last three characters are tested, so 0000 or 1000 pass while 1322 fails with
            ' RESPONSE_CODE as the error field.
            dr("RESPONSE_CODE") = rescode ' Muc dich luu file theo thý muc loi
            If rescode.Substring(1) <> "000" Then
                sErrorField = ("RESPONSE_CODE")
                sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "]")
                ValidateGW2CI = False
            End If
        End If

        '2.5.3. Kiem tra MAC
        If gALLOW_PACKAGE Then
            If ValidateGW2CI Then
                ' MAC is required only when gALLOW_PACKAGE is set, and a whitespace-only value
                ' counts as missing.
                If dr("MAC").ToString.Trim = "" Then
                    rescode = "1322"
                    dr("RESPONSE_CODE") = rescode ' Muc dich luu file theo thý muc loi
                    sErrorField = ("MAC")
                    sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "]")
                    ValidateGW2CI = False
                End If
            End If
        End If


        If ValidateGW2CI = True And obj2String(dr("FEE_CI_CODE")) = "" Then
            ' A blank fee bank defaults to the sending bank, but only for rows that are still
            ' valid at this point.
            dr("FEE_CI_CODE") = dr("O_CI_CODE")
        End If

        ' Kiem tra pelroro dang du lieu
        If ValidateGW2CI = True And Not fcnCheckTransactionDataFormat(objDALValidate, dr, rescode, sErrorField) Then
            ' fcnCheckTransactionDataFormat reports the failing column through sErrorField and the
            ' code through rescode. That column's value is then quoted in the message.
            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][Lỗi định dạng]")
            dr("RESPONSE_CODE") = rescode
            ValidateGW2CI = False
        End If

        ' fcnValidateTransaction follows the same ByRef contract and receives objDALValidate for
        ' its own lookups.
        If ValidateGW2CI = True And Not fcnValidateTransaction(dr, rescode, sErrorField, objDALValidate) Then
            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "]")
            dr("RESPONSE_CODE") = rescode
            ValidateGW2CI = False
        End If

        'NH gui khong dung
        If ValidateGW2CI = True And obj2String(dr("O_CI_CODE")) <> _BANK_CODE.Trim Then
            ' Only rows whose sending bank equals this gateway's own trimmed _BANK_CODE are
            ' accepted.
            rescode = "1335"
            dr("RESPONSE_CODE") = rescode
            sErrorField = ("O_CI_CODE")
            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "] [Ngân hàng gửi không hợp lệ]")
            ValidateGW2CI = False
        End If

        'NH nhan khong dung
        If ValidateGW2CI = True And obj2String(dr("O_CI_CODE")) = obj2String(dr("R_CI_CODE")) Then
            ' A transfer whose receiving bank is the sending bank itself is rejected with 1111.
            rescode = "1111"
            dr("RESPONSE_CODE") = rescode
            sErrorField = ("R_CI_CODE")
            sErrorMsg = (sHeader & "O_CI_CODE[" & obj2String(dr("O_CI_CODE")) & "] " & _
                             "R_CI_CODE[" & obj2String(dr("R_CI_CODE")) & "][Ngân hàng nhận không hợp lệ]")
            ValidateGW2CI = False
        End If

        'loai nghiep vu 1
        If ValidateGW2CI = True And obj2String(dr("OPERT1")) <> "" Then
            ' A non-empty OPERT1 must exist in TBLOPERATION1.
            If subCountdata("TBLOPERATION1", Nothing, Nothing, objDALValidate, "OPERT1 = '" & Replace(obj2String(dr("OPERT1")), "'", "''") + "'") <= 0 Then
                rescode = "1XXX"
                dr("RESPONSE_CODE") = rescode
                sErrorField = ("OPERT1")
                sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][Loại nghiệp vụ 1 không hợp lệ]")
                ValidateGW2CI = False
            End If

            ' This test is not gated on the lookup above. A TRX_TYPE whose third character is 1
            ' demands OPERT1 = 30, and its 1315 replaces an earlier 1XXX; for example, TRX_TYPE
            ' 101001 with OPERT1 10 fails. Substring(2, 1) throws if TRX_TYPE has fewer than three
            ' characters.
            If obj2String(dr("TRX_TYPE")).Substring(2, 1) = "1" And obj2String(dr("OPERT1")) <> "30" Then
                rescode = "1315"
                dr("RESPONSE_CODE") = rescode
                sErrorField = ("OPERT1")
                sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][Loại nghiệp vụ 1 không hợp lệ]")
                ValidateGW2CI = False
            End If
        Else
            ' The Else also covers rows that already failed, so those rows get their OPERT1
            ' replaced by the fcnGetDefaultOpert1 value as well.
            dr("OPERT1") = fcnGetDefaultOpert1(objDALValidate)
        End If

        'kiem tra thu NSNN
        Dim sInfor, sSearchValue As String
        Dim r_indirect, RCode_, receiverAccount, sAccountextData, sAccountextField, sAccountextwhere As String
        Dim sIBPSVST As String
        SqlFiledSearch = "" : sInfor = "" : sAccountextData = "" : sAccountextField = "" : sAccountextwhere = ""
        ' REFERENCE selects the path below: IBPSVST000 takes the NSNN path, a VSDGOVBOND prefix
        ' takes the TPCP path, and anything else takes the ordinary path.
        sIBPSVST = obj2String(dr("REFERENCE"))
        sContentVST = obj2String(dr("CONTENT_EX"))

        receiverAccount = obj2String(dr("RV_ACCNT"))
        r_indirect = obj2String(dr("R_INDIRECT_CODE"))
        RCode_ = obj2String(dr("R_CI_CODE"))
        sSD_NAME = obj2String(dr("SD_NAME"))

        ' These two length checks are not gated on ValidateGW2CI, so a short code overwrites any
        ' earlier code and message. A code of 8 or more characters is cut to its characters at
        ' positions 2 to 4; for example, 01101014 becomes 101, which is the form passed to
        ' ValidateRCODE.
        If r_indirect.Trim.Length < 8 Then
            rescode = "1XXX"
            dr("RESPONSE_CODE") = rescode
            sErrorField = ("R_INDIRECT_CODE")
            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][R_INDIRECT_CODE không hợp lệ]")
            ValidateGW2CI = False
        Else
            r_indirect = r_indirect.Substring(2, 3)
        End If

        ' If both codes are short, this R_CI_CODE message is the one that is kept.
        If RCode_.Trim.Length < 8 Then
            rescode = "1XXX"
            dr("RESPONSE_CODE") = rescode
            sErrorField = ("R_CI_CODE")
            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][R_CI_CODE không hợp lệ]")
            ValidateGW2CI = False
        Else
            RCode_ = RCode_.Substring(2, 3)
        End If

        '2. Kiem tra trong tai khoan vst
        sAccountextData = "TBLVST_ACCNT"
        sAccountextField = "ACCNT_ID"
        ' This receiver-account lookup in TBLVST_ACCNT (USED='U') runs through _objDALCore2Ci. The
        ' three paths use it in opposite senses: a match is required on the NSNN path and rejected
        ' on the others whenever ValidateRCODE holds.
        sAccountextwhere = " ACCNT_ID='" & Replace(receiverAccount, "'", "''") & "' and USED='U'"

        ' Only a still-valid row enters the NSNN path. A row that failed earlier falls into the
        ' Else branches, where gated checks are skipped but a default OPERT2 may still be
        ' assigned.
        If ValidateGW2CI = True And sIBPSVST = "IBPSVST000" Then
            xmldoc = New XmlDocument()
            ' With no XmlResolver, loading CONTENT_EX does not fetch external DTDs or entities.
            xmldoc.XmlResolver = Nothing
            'BAT BUOC PHAI CO NOI DUNG THU NSNN
            If sContentVST.Trim.Length = 0 Then
                rescode = "1XXX"
                dr("RESPONSE_CODE") = rescode
                sErrorField = ("CONTENT_EX")
                sInfor = "Không có thông tin thu NSNN"
                sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                ValidateGW2CI = False
            Else
                ' Malformed XML makes LoadXml throw, and a missing VST/TCQ or VST/LTH node makes
                ' InnerText throw. Neither is caught in this method.
                xmldoc.LoadXml(sContentVST)

                sMaCQ = xmldoc.SelectSingleNode("//VST/TCQ").InnerText
                sLTH = xmldoc.SelectSingleNode("//VST/LTH").InnerText

                ' When ValidateRCODE accepts the receiver codes and LTH is not 02, the TCQ text
                ' becomes RV_NAME. It is trimmed and cut to 70 characters only when longer; a
                ' shorter value is stored untrimmed.
                If ValidateGW2CI = True And ValidateRCODE(RCode_, r_indirect) = True And sLTH.Trim <> "02" Then
                    If sMaCQ.Trim.Length > 70 Then
                        dr("RV_NAME") = sMaCQ.Trim.Substring(0, 70)
                    Else
                        dr("RV_NAME") = sMaCQ
                    End If
                End If

                ' The empty Then branch means NSNN content is accepted only with the NewStyle21
                ' import style; any other style fails with REFERENCE as the field.
                If ValidateGW2CI = True And _IMPORTSTYLE = ImportExportStyle.NewStyle21 Then
                Else
                    rescode = "1XXX"
                    dr("RESPONSE_CODE") = rescode
                    sErrorField = ("REFERENCE")
                    sInfor = sIBPSVST + ":GD có thông tin thu NSNN nhưng loại IMPORT không đúng định dạng IBPS2.3"
                    sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                    ValidateGW2CI = False
                End If

                If ValidateGW2CI = True Then
                    If gTRX_DATE >= gVER_DATE Then
                        ' The account rules apply only from gVER_DATE onward. An empty RV_ACCNT
                        ' fails here, and the LTH checks below then skip because they are gated on
                        ' the result.
                        If ValidateGW2CI = True And String.IsNullOrEmpty(receiverAccount) = True Then
                            rescode = "1XXX"
                            dr("RESPONSE_CODE") = rescode
                            sErrorField = ("RV_ACCNT")
                            sInfor = receiverAccount + ":Tài khoản người nhận không được trống"
                            sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                            ValidateGW2CI = False
                        End If
                        ' For LTH 02, ValidateNSNNLoaiThue02 checks the account's shape against
                        ' the patterns shown in the message. Other LTH values require a used
                        ' account in TBLVST_ACCNT. Both apply only when ValidateRCODE accepts the
                        ' receiver codes.
                        If sLTH.Trim = "02" Then
                            If ValidateGW2CI And (ValidateRCODE(RCode_, r_indirect)) Then
                                If ValidateNSNNLoaiThue02(receiverAccount) = False Then
                                    rescode = "1XXX"
                                    dr("RESPONSE_CODE") = rescode
                                    sErrorField = ("RV_ACCNT")
                                    sInfor = "RV_ACCNT:" + receiverAccount + ": Số tài khoản không đúng định dạng ( xxxx.x.xxxxxxx hoặc xxxx.x.xxxxxxx.xxxxx )"
                                    sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                                    ValidateGW2CI = False
                                End If
                            End If
                        Else
                            If (ValidateGW2CI And ValidateRCODE(RCode_, r_indirect)) Then
                                If ValidateGW2CI = True And Not fcnIsExistValue(sAccountextData, sAccountextField, sAccountextwhere, _objDALCore2Ci) Then
                                    rescode = "1XXX"
                                    dr("RESPONSE_CODE") = rescode
                                    sErrorField = ("RV_ACCNT")
                                    sInfor = receiverAccount + ":GD có thông tin thu NSNN nhưng tài khoản thu NSNN sai định dạng"
                                    sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                                    ValidateGW2CI = False
                                End If
                            End If
                        End If

                    End If
                End If

                If ValidateGW2CI Then
                    'Them validate thong tin thu NSNN
                    If Not fncValidateImpTrxVST(sContentVST, obj2String(dr("TRX_DATE")), obj2String(dr("AMOUNT")), sInfor) Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("CONTENT_EX")
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If
                End If
            End If
        Else
            ' This branch is reached when REFERENCE is not IBPSVST000 or the row already failed.
            ' The TPCP path needs a still-valid row, the gVER_DATE rule, and REFERENCE starting
            ' with VSDGOVBOND in any letter case.
            If ValidateGW2CI = True And gTRX_DATE >= gVER_DATE And (sIBPSVST.ToUpper.StartsWith("VSDGOVBOND")) Then 'Nghiep vu trai phieu chinh phu
                ' After trimming, the text following the 10-character prefix must be exactly 10
                ' characters. VSDGOVBOND1234567890 passes, while VSDGOVBOND alone leaves an empty
                ' remainder and fails.
                If ValidateGW2CI = True And Not (sIBPSVST.Trim.Substring(10)).Length = 10 Then
                    rescode = "1XXX"
                    dr("RESPONSE_CODE") = rescode
                    sErrorField = ("REFERENCE")
                    sInfor = obj2String(dr("REFERENCE")) + ":Giao dịch TPCP mã giao dịch TPCP không đúng định dạng(xxxxxxxxxx)"
                    sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                    ValidateGW2CI = False
                End If

                ' Without TTLNH, the row must go to bank 01101014 as TRX_TYPE 201001. It fails if
                ' RV_ACCNT is a used TBLVST_ACCNT account and ValidateRCODE also holds.
                If Not sIBPSVST.Trim.Contains("TTLNH") Then  ' neu khong phai GD thi truong LNH
                    If ValidateGW2CI = True And obj2String(dr("R_CI_CODE")) <> "01101014" Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("R_CI_CODE")
                        sInfor = obj2String(dr("R_CI_CODE")) + ": Giao dịch TPCP nhưng mã ngân hàng nhận không phải là Sở Giao dịch – Ngân hàng Nhà nước Việt Nam"
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If

                    If ValidateGW2CI = True And obj2String(dr("TRX_TYPE")) <> "201001" Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("TRX_TYPE")
                        sInfor = obj2String(dr("TRX_TYPE")) + ": Giao dịch TPCP Chỉ được thực hiện đối với lệnh chuyển có giá trị cao"
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If

                    If ValidateGW2CI = True And fcnIsExistValue(sAccountextData, sAccountextField, sAccountextwhere, _objDALCore2Ci) = True And ValidateRCODE(RCode_, r_indirect) Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("RV_ACCNT")
                        sInfor = "R_INDIRECT_CODE:" + obj2String(dr("R_INDIRECT_CODE")) + "; RV_ACCNT:" + receiverAccount + ":Giao dịch TPCP không áp dụng cho TK và NH thụ hưởng thuộc KBNN"
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If
                Else ' Neu la GD thi truong LNH
                    sTableNameSearch = "tbltrx_type"
                    sSearchValue = obj2String(dr("RV_Code"))
                    sCode = obj2String(dr("OPERT2"))
                    sTableCode = obj2String(dr("TRX_TYPE"))

                    ' _PaymentContent is the text after the first TTLNH; for example,
                    ' VSDGOVBOND12TTLNHabc gives abc. That remainder, not the whole REFERENCE, is
                    ' what the interbank-market check receives on this path.
                    _PaymentContent = sIBPSVST.Trim.Substring(sIBPSVST.Trim.IndexOf("TTLNH") + 5)

                    ' These are the same three checks as the plain TPCP path, with messages naming
                    ' the LNH case.
                    If ValidateGW2CI = True And obj2String(dr("R_CI_CODE")) <> "01101014" Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("R_CI_CODE")
                        sInfor = obj2String(dr("R_CI_CODE")) + ": Giao dịch TPCP và GD thị trường LNH nhưng mã ngân hàng nhận không phải là Sở Giao dịch – Ngân hàng Nhà nước Việt Nam"
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If

                    If ValidateGW2CI = True And obj2String(dr("TRX_TYPE")) <> "201001" Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("TRX_TYPE")
                        sInfor = obj2String(dr("TRX_TYPE")) + ": Giao dịch TPCP và GD thị trường LNH Chỉ được thực hiện đối với lệnh chuyển có giá trị cao"
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If

                    If ValidateGW2CI = True And fcnIsExistValue(sAccountextData, sAccountextField, sAccountextwhere, _objDALCore2Ci) = True And ValidateRCODE(RCode_, r_indirect) Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("RV_ACCNT")
                        sInfor = "R_INDIRECT_CODE:" + obj2String(dr("R_INDIRECT_CODE")) + "; RV_ACCNT:" + receiverAccount + ":Giao dịch TPCP và GD thị trường LNH không áp dụng cho TK và NH thụ hưởng thuộc KBNN"
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If

                    'Check loai giao dich thi truong LNH
                    If ValidateGW2CI = True And obj2String(dr("OPERT2")) <> "" Then
                        ' OPERT2 must be an ID in tbltrx_type. fncValidateImpTrxInterbankMarket
                        ' then checks the content against TRX_TYPE, OPERT2 and RV_Code and names
                        ' the failing field through SqlFiledSearch. An empty OPERT2 gets no
                        ' default on this path.
                        If subCountdata(sTableNameSearch, Nothing, Nothing, objDALValidate, "ID='" & Replace(obj2String(dr("OPERT2")), "'", "''") + "'") > 0 Then
                            If fncValidateImpTrxInterbankMarket(objDALValidate, _PaymentContent, sTableCode, sCode, sSearchValue, SqlFiledSearch, sInfor) = False Then
                                rescode = "1XXX"
                                dr("RESPONSE_CODE") = rescode
                                sErrorField = SqlFiledSearch
                                sErrorMsg = sHeader & sErrorField & ":" & sInfor
                                ValidateGW2CI = False
                            End If
                        Else
                            rescode = "1XXX"
                            dr("RESPONSE_CODE") = rescode
                            sErrorField = ("OPERT2")
                            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "] : Loại GD thị trường LNH không đúng.")
                            ValidateGW2CI = False
                        End If
                    End If
                End If
            Else
                ' The ordinary path applies only to NewStyle21 imports from gVER_DATE on. A
                ' receiver that is a used TBLVST_ACCNT account accepted by ValidateRCODE fails for
                ' lacking NSNN content. Any receiver accepted by ValidateRCODE must still match
                ' the ValidateNSNNLoaiThue02 account format.
                If ValidateGW2CI = True And _IMPORTSTYLE = ImportExportStyle.NewStyle21 Then
                    If gTRX_DATE >= gVER_DATE Then
                        If ValidateGW2CI = True Then
                            If ValidateGW2CI = True And fcnIsExistValue(sAccountextData, sAccountextField, sAccountextwhere, _objDALCore2Ci) = True And ValidateRCODE(RCode_, r_indirect) Then
                                rescode = "1XXX"
                                dr("RESPONSE_CODE") = rescode
                                sErrorField = ("RV_ACCNT")
                                sInfor = "R_INDIRECT_CODE:" + obj2String(dr("R_INDIRECT_CODE")) + ";RV_ACCNT:" + receiverAccount + ":GD có NH thụ hưởng là KBNN, TK=" + receiverAccount + " nhưng không có TT thu NSNN"
                                sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                                ValidateGW2CI = False
                            End If

                            If ValidateGW2CI And (ValidateRCODE(RCode_, r_indirect)) Then
                                If ValidateNSNNLoaiThue02(receiverAccount) = False Then
                                    rescode = "1XXX"
                                    dr("RESPONSE_CODE") = rescode
                                    sErrorField = ("RV_ACCNT")
                                    sInfor = "RV_ACCNT:" + receiverAccount + ": Số tài khoản gửi kho bạc không đúng định dạng ( xxxx.x.xxxxxxx hoặc xxxx.x.xxxxxxx.xxxxx )"
                                    sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                                    ValidateGW2CI = False
                                End If
                            End If
                        End If
                    End If
                End If

                ' CONTENT_EX must be empty unless REFERENCE is IBPSVST000; content arriving with
                ' another reference is rejected here.
                If ValidateGW2CI = True Then
                    'NH thu huong khong phai KBNN
                    If sContentVST.Trim.Length > 0 Then
                        rescode = "1XXX"
                        dr("RESPONSE_CODE") = rescode
                        sErrorField = ("REFERENCE")
                        sInfor = "Có thông tin thu NSNN trường REFERENCE không đúng định dạng:" + sIBPSVST
                        sErrorMsg = (sHeader & sErrorField & "[" & sInfor & "]")
                        ValidateGW2CI = False
                    End If
                End If

                'Validate Thay doi LNH
                sTableNameSearch = "tbltrx_type"
                sSearchValue = obj2String(dr("RV_Code"))
                sCode = obj2String(dr("OPERT2"))
                sTableCode = obj2String(dr("TRX_TYPE"))
                ''kiem tra loai giao dich
                'Check loai giao dich thi truong LNH
                If ValidateGW2CI = True And obj2String(dr("OPERT2")) <> "" Then
                    ' Here OPERT2 is tried first as a tbltrx_type ID and validated against the
                    ' whole REFERENCE. Otherwise it must exist in TBLOPERATION2.
                    If subCountdata(sTableNameSearch, Nothing, Nothing, objDALValidate, "ID='" & Replace(obj2String(dr("OPERT2")), "'", "''") + "'") > 0 Then
                        If fncValidateImpTrxInterbankMarket(objDALValidate, sIBPSVST, sTableCode, sCode, sSearchValue, SqlFiledSearch, sInfor) = False Then
                            rescode = "1XXX"
                            dr("RESPONSE_CODE") = rescode
                            sErrorField = SqlFiledSearch
                            sErrorMsg = sHeader & sErrorField & ":" & sInfor
                            ValidateGW2CI = False
                        End If
                    Else
                        If subCountdata("TBLOPERATION2", Nothing, Nothing, objDALValidate, "OPERT2 = '" & Replace(obj2String(dr("OPERT2")), "'", "''") + "'") <= 0 Then
                            rescode = "1XXX"
                            dr("RESPONSE_CODE") = rescode
                            sErrorField = ("OPERT2")
                            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "]")
                            ValidateGW2CI = False
                        End If
                    End If
                Else
                    ' A blank OPERT2, and any row that already failed, gets the
                    ' fcnGetDefaultOpert2 value.
                    dr("OPERT2") = fcnGetDefaultOpert2(objDALValidate)
                End If
            End If
        End If

        'kiem tra so tien
        If IsNumeric(dr("AMOUNT")) AndAlso CType(dr("AMOUNT"), Double) > 0 Then
            ' The amount check is not gated: a non-numeric or non-positive AMOUNT sets 15XX over
            ' any earlier code. For file-based imports the amount is rounded with Math.Round's
            ' default to-even rule, so 2.5 becomes 2 and 3.5 becomes 4.
            If _IMPORTTYPE = ImportExportType.FileBased Then
                dr("AMOUNT") = Math.Round(CType(dr("AMOUNT"), Double))
            End If
        Else
            rescode = "15XX"
            dr("RESPONSE_CODE") = rescode
            sErrorField = ("AMOUNT")
            sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][Sai số tiền]")
            ValidateGW2CI = False
        End If

        'kiem tra gioi han GD
        sLV_LIMIT = objCom.fcnGetENV_ControlValue("LV_LIMIT", objDALValidate)
        ' LV_LIMIT is read from control values on every call. A row whose TRX_TYPE starts with 10
        ' fails with 1512 when AMOUNT equals or exceeds the limit; for example, a limit of
        ' 500000000 rejects exactly 500000000.
        If ValidateGW2CI = True And obj2String(dr("TRX_TYPE")).PadRight(2, " "c).Trim.Substring(0, 2) = "10" Then
            If (CType(dr("AMOUNT"), Double) >= CType(sLV_LIMIT, Double)) Then
                rescode = "1512"
                dr("RESPONSE_CODE") = rescode
                sErrorField = ("AMOUNT")
                sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "][Vượt quá giới hạn LV]")
                ValidateGW2CI = False
            End If
        End If

        'kiem tra so giao dich phan chi nhanh
        If ValidateGW2CI = True And mdlCommon.gBANK_CODE.Substring(2, 3) = "101" Then
            ' These checks apply only when characters 2 to 4 of gBANK_CODE are 101. SERIAL_NO must
            ' be non-blank, exactly 8 characters and numeric, and its integer value must print
            ' with 8 digits. So 12345678 passes, while 01234567 becomes 1234567 and fails.
            If obj2String(dr("SERIAL_NO")).Trim = "" Then
                sErrorMsg = "[SERIAL_NO=NULL: Không có số giao dịch]"
                ValidateGW2CI = False
            Else
                If Not obj2String(dr("SERIAL_NO")).Trim.Length = 8 Then
                    sErrorMsg = "[SERIAL_NO: Sai định dạng]"
                    ValidateGW2CI = False
                Else
                    If Not IsNumeric(dr("SERIAL_NO")) Then
                        sErrorMsg = "[SERIAL_NO: Sai kiểu dữ liệu]"
                        ValidateGW2CI = False
                    Else
                        If IsNumeric(dr("SERIAL_NO")) Then
                            _serialNo = CType(dr("SERIAL_NO"), Integer)
                            If _serialNo.ToString.Length < 8 Then
                                sErrorMsg = "[SERIAL_NO: Sai kiểu dữ liệu]"
                                ValidateGW2CI = False
                            End If
                        End If
                    End If
                End If
            End If

            ' The inner checks leave only a short reason in sErrorMsg. This step prepends the
            ' header, field and value and sets 1XXX.
            If Not ValidateGW2CI Then
                rescode = "1XXX"
                dr("RESPONSE_CODE") = rescode
                sErrorField = ("SERIAL_NO")
                sErrorMsg = (sHeader & sErrorField & "[" & obj2String(dr(sErrorField)) & "]" & sErrorMsg)
            End If
        End If

        If ValidateGW2CI = False Then
            ' A failed row gets CHECK_CODE 01 and its message. A passing row has RESPONSE_CODE and
            ' ERR_MSG cleared, which also drops any code the caller passed in, and gets
            ' CREATE_TIME stamped.
            dr("CHECK_CODE") = "01"
            dr("ERR_MSG") = sErrorMsg
        Else
            dr("ERR_MSG") = ""
            dr("RESPONSE_CODE") = ""
            dr("CREATE_TIME") = Date.Now.ToString(C_DATETIMEFORMAT)
        End If

        If ValidateGW2CI = False And _EXPORTTYPE = ImportExportType.FileBased Then
            ' For file-based export, a failed row decrements SUCC_CNT, increments ERR_CNT and sets
            ' FILE_STATUS 04 on the file record matched by TRX_DATE, file name and processing
            ' time. If this update fails, the method returns at once, skipping the error detail,
            ' the response file and the log.
            sSqlString = "Update tblfiles_GTW set FILE_STATUS ='04', SUCC_CNT = SUCC_CNT -1, ERR_CNT = ERR_CNT +1 " & _
                " where TRX_DATE = '" & Replace(obj2String(dr("TRX_DATE")), "'", "''") & "' and File_name = '" & Replace(obj2String(dr("FILE_NAME")), "'", "''") & "' and ProcessingTime = '" & Replace(obj2String(dr("FIleProcessingTime")), "'", "''") & "'"
            If objDALTable.ExecNonQuery(sSqlString, True) = False Then
                Return False
            End If

            Dim sCONTENTFROMFILE As String = dr("CONTENTFROMFILE")
            ' When DBType is SQL, the content literal gets the N prefix so Unicode text from the
            ' file is kept. The ErrorMsg column receives the response code, not the message text.
            If CommonUsing.DBType.ToUpper() = "SQL" Then
                sSqlString = "INSERT INTO FILEERRORDETAIL(trx_date,File_Name,LinePosition,MsgContent,ErrorMsg,CreatedOn,ProcessingTime)  Values ('" & Replace(obj2String(dr("TRX_DATE")), "'", "''") & "','" & Replace(obj2String(dr("File_Name")), "'", "''") & "','" & Replace(obj2String(dr("LinePosition")), "'", "''") & "',N'" & Replace(sCONTENTFROMFILE, "'", "''") & "','" & rescode & "','" & DateTime.Now.ToString(C_DATETIMEFORMAT) & "','" & Replace(obj2String(dr("FIleProcessingTime")), "'", "''") & "')"
            Else
                sSqlString = "INSERT INTO FILEERRORDETAIL(trx_date,File_Name,LinePosition,MsgContent,ErrorMsg,CreatedOn,ProcessingTime)  Values ('" & Replace(obj2String(dr("TRX_DATE")), "'", "''") & "','" & Replace(obj2String(dr("File_Name")), "'", "''") & "','" & Replace(obj2String(dr("LinePosition")), "'", "''") & "','" & Replace(sCONTENTFROMFILE, "'", "''") & "','" & rescode & "','" & DateTime.Now.ToString(C_DATETIMEFORMAT) & "','" & Replace(obj2String(dr("FIleProcessingTime")), "'", "''") & "')"
            End If

            If objDALTable.ExecNonQuery(sSqlString, True) = False Then
                Return False
            End If

            ' fcnCreateResponseFile receives the file name, the outgoing response path, the
            ' message and the code.
            fcnCreateResponseFile(_TRX_DATE, dr("FILE_NAME"), _PATH_FILE_OUTGOING_RESPONSE, sErrorMsg, rescode)
        End If

        If sErrorMsg.Trim <> "" Then
            ' Any non-blank message is logged, including failures that had no file bookkeeping
            ' because export is not file-based.
            CommonUsing.subWriteLog(sErrorMsg)
        End If

        Return ValidateGW2CI
    End Function

End Class
