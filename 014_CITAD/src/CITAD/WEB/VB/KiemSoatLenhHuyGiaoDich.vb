Imports CITAD.Data
Imports CITAD.Core.Domain
Imports CITAD.Common
Imports System.Web

Namespace CITAD.WEB.VB
    Public Class KiemSoatLenhHuyGiaoDich
        ''' <summary>
        ''' createServices
        ''' </summary>
        ''' <param name="strUserID"></param>
        ''' <returns>Messages</returns>
        ''' <remarks>3.3	Hàm tạo chuỗi dịch vụ phát lệnh
        ''' Tìm, lấy ra chuỗi dịch vụ của user trong bảng TBLUSERSERVICE</remarks>
        Public Shared Function fcnCreateService(ByVal strUserID As String) As String
            Dim v_ArrServicesList As ArrayList
            ' Only the first service string is used. A null or empty list gives "".
            v_ArrServicesList = clsCommon.fcnGetServiceString(strUserID)
            If v_ArrServicesList Is Nothing Then
                Return ""
            End If
            If v_ArrServicesList.Count = 0 Then
                Return ""
            Else
                Return v_ArrServicesList.Item(0)
            End If
        End Function
        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Return a dataset correspond with the input SQL Query
        ''' </summary>
        ''' <param name="MySQL">SQL Query</param>
        ''' <returns>Dataset</returns>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Function fGetBySQLQuery(ByVal MySQL As String) As DataSet
            Dim v_objDAL As New Global.CITAD.Data.clsDAL
            Return v_objDAL.fcnExecQuery(MySQL)
        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Hàm lấy ra dữ liệu cần thiết từ bảng TBLTRANSACTIONMSG_ORG và TBLCANCEL_TRX đẻ load lên form chi tiết của kiểm soát lệnh hủy giao dịch
        ''' </summary>
        ''' <param name="i_strMsgKey">MSG_KEY của lệnh hủy giao dịch</param>
        ''' <returns>Data Table cần thiết</returns>
        ''' <remarks>
        ''' Truyền thêm Mã NH gửi
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Shared Function fcnGet_Info_From_TBLTRANSACTIONMSG_ORG_TBLCANCEL_TRX(ByVal i_strMsgKey As String) As DataTable
            Dim v_DAL As New Global.CITAD.Data.clsDAL
            Dim v_sql As String
            Dim v_DataSet As DataSet

            ' A cancel order matches its original by serial number and transaction date together.
            ' Quotes in the key are doubled.
            v_sql = "SELECT TBLTRANSACTIONMSG_ORG.O_CI_ID, TBLTRANSACTIONMSG_ORG.PROCESS, " & _
                    " TBLTRANSACTIONMSG_ORG.SERIAL_NO, TBLTRANSACTIONMSG_ORG.TRX_TYPE, " & _
                    " TBLTRANSACTIONMSG_ORG.MAC " & _
                    " FROM  TBLTRANSACTIONMSG_ORG INNER JOIN " & _
                    " TBLCANCEL_TRX ON TBLTRANSACTIONMSG_ORG.SERIAL_NO = TBLCANCEL_TRX.SERIAL_NO_ORG AND " & _
                    " TBLTRANSACTIONMSG_ORG.TRX_DATE = TBLCANCEL_TRX.TRX_DATE " & _
                    " WHERE TBLCANCEL_TRX.MSG_KEY = " & "'" & Replace(i_strMsgKey, "'", "''") & "'"
            v_DataSet = v_DAL.fcnExecQuery(v_sql)
            ' Nothing only when the DAL returns no DataSet. No matching rows still gives a table
            ' with zero rows.
            If v_DataSet Is Nothing Then Return Nothing

            Return v_DataSet.Tables(0)
        End Function
    End Class

    ' Lop noi tao cac lenh ACK Accepted, No-Response tu dong phuc vu cho transaction
    Public Class clsNoResponse
        Inherits System.Web.UI.Page
        ''' <summary>
        ''' Ham tao cau lenh query
        ''' </summary>
        ''' <param name="bytType">loai giao dich</param>
        ''' <returns>
        ''' String </returns>
        ''' <remarks>
        '''  Bang du lieu lien quan: 
        '''  TBLTRANSACTIONMSG_ORG
        '''  ACK va No_Response xay ra o may giao dich</remarks>
        Public Function fcnCreateSql(ByVal bytType As Byte) As String
            Dim v_objDal As New Global.CITAD.Data.clsDAL
            ' Oracle uses SUBSTR and the other database uses SUBSTRING. Both are 1-based, so
            ' (TRX_STATUS, 8, 1) is the eighth character.
            Dim v_strSubString As Object = IIf(v_objDal.DataBaseType = Global.CITAD.Data.eDataBaseType.Oracle, "SUBSTR", "SUBSTRING")
            Dim v_strMySQL As String = ""
            ' Limited to the current business date and to this bank as sender, both read from
            ' Application state. The '' AS ... columns are empty placeholders.
            v_strMySQL = " SELECT O.MSG_KEY, O.RELATION_NO, O.SERIAL_NO, O.AMOUNT, " & _
                        " O.TRX_TYPE, O.R_CI_ID, " & _
                        " TBLCI_LIST.CI_CODE AS R_CI_CODE, O.O_CI_ID , " & _
                        " O.O_INDIRECT_ID, O.R_INDIRECT_ID, " & _
                        " TBLCI_LIST.CI_CODE, '' AS STATUS_FAKE, '' AS TYPETRANS_FAKE, " & _
                        " '' AS DEBATE_FAKE, '' AS STT_FAKE " & _
                        " FROM TBLTRANSACTIONMSG_ORG O INNER JOIN TBLMESSAGE_QUEUE ON O.MSG_KEY = " & _
                        " TBLMESSAGE_QUEUE.MSG_KEY " & _
                        " LEFT OUTER JOIN TBLCI_LIST ON TBLCI_LIST.CI_ID = O.R_CI_ID " & _
                        " LEFT OUTER JOIN TBLLISTRESPONSECODE ON TBLLISTRESPONSECODE.RESPONSE_CODE = O.RESPONSE_CODE " & _
                        " WHERE O.RESPONSE_CODE = TBLLISTRESPONSECODE.RESPONSE_CODE " & _
                        "     AND " + v_strSubString + "(O.TRX_STATUS, 8, 1) <> '0' " & _
                        "     AND " + v_strSubString + "(O.RESPONSE_CODE, 2, 3) <> '000' " & _
                        "     AND O.TRX_DATE = '" & HttpContext.Current.Application("gstrCI_Date").ToString & "' " & _
                        "     AND O.O_CI_ID = " & HttpContext.Current.Application("gstrCI_ID").ToString


            ' Type 0 gives PROCESS 9 rows whose code allows resend and whose queue row is still
            ' 'P'. Type 1 gives PROCESS 9 rows that do not allow resend. Any other value gives
            ' PROCESS 14 rows.
            Select Case bytType
                Case 0
                    v_strMySQL = v_strMySQL & " AND (O.PROCESS = 9)  AND (TBLLISTRESPONSECODE.Resend = 'T') AND TBLMESSAGE_QUEUE.PROCESS = 'P' "
                Case 1
                    v_strMySQL = v_strMySQL & " AND (O.PROCESS = 9)  AND (TBLLISTRESPONSECODE.Resend <> 'T' or TBLLISTRESPONSECODE.Resend is NULL)"
                Case Else
                    v_strMySQL = v_strMySQL & " AND (O.PROCESS = 14) "
            End Select


            Return v_strMySQL
        End Function
        '*********************************************************
        '* Luu lenh phan hoi ACK
        'Input: strMsgKey tu MSG_ORG can gui ACK
        'Output: message Error
        'Note: Gui ngay cho khach hang
        '*********************************************************
        ''' <summary>
        ''' Mục đích lưu lệnh phản hồi lệnh no-response
        ''' </summary>
        ''' <param name="strMsgKey"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function fcnCreateInq(ByVal strMsgKey As String) As Boolean

            Dim v_objTransactionMsg_Org As New TBLTRANSACTIONMSG_ORGModule
            Dim v_objTBLINQ_TRX As New TBLINQ_TRXModule

            ' Only the TBLINQ_TRX module opens a transaction. The original message is read through
            ' a separate module.
            v_objTBLINQ_TRX.BeginTransaction()
            Try
                Dim v_strTRXType As String = ""
                Dim v_objTRX As TBLINQ_TRX
                Dim v_objTransactionMsg As New Global.CITAD.Core.Domain.TBLTRANSACTIONMSG_ORG
                Dim v_strMessage As String = ""
                Dim v_strMac As String = ""

                v_objTransactionMsg = v_objTransactionMsg_Org.GetById(strMsgKey)

                If v_objTransactionMsg Is Nothing Then
                    v_objTBLINQ_TRX.Rollback()
                    Return False
                End If
                v_objTRX = New TBLINQ_TRX
                ' Defaults to the "LI" inquiry. It switches to "HI", with its own TRX_STATUS, when
                ' the first two characters of the original key are a high-value service.
                v_strTRXType = "LI"
                v_objTRX.TRX_STATUS = "110100000000100"

                If clsCommon.fcnIsHighService(v_objTransactionMsg.ID.Substring(0, 2)) Then
                    v_strTRXType = "HI"
                    v_objTRX.TRX_STATUS = "110100000000000"
                End If

                ' The key takes the characters at 0-based positions 2 and 3 of gstrCI_Date, so
                ' that value must be at least 4 characters long.
                v_objTRX.ID = clsCommon.fcnCreateKey(v_strTRXType, HttpContext.Current.Application("gstrCI_Date").ToString.Substring(2, 2))
                v_objTRX.TRX_DATE = HttpContext.Current.Application("gstrCI_Date").ToString
                ' CREATE_TIME is the business date followed by the current HHmmss.
                v_objTRX.CREATE_TIME = HttpContext.Current.Application("gstrCI_Date").ToString & Date.Now.ToString("HHmmss")

                v_objTRX.MSG_TYPE = "0200"
                v_objTRX.SERIAL_NO = clsCommon.fcnCreateSerialNo(v_objTRX.TRX_DATE, HttpContext.Current.Application("gstrTAD_Code").ToString)
                v_objTRX.SERIAL_NO_ORG = v_objTransactionMsg.SERIAL_NO
                v_objTRX.TRX_TYPE = New TBLSERVICE_LISTModule().GetByUniqueField("SERV_CODE", v_strTRXType).ID
                v_objTRX.USER_ID = Session("gstrLoginID").ToString
                v_objTRX.PROCESS = 5

                ' The row is saved and flushed before the message is built from its ID and queued.
                v_objTBLINQ_TRX.Save(v_objTRX)
                v_objTBLINQ_TRX.Flush()

                v_strMessage = clsCommon.fcnMakeMessage(v_objTRX.ID, HttpContext.Current.Application("gstrCI_ID").ToString)

                clsCommon.fcnPutMessageToQueue("TBLINQ_TRX", v_objTRX.ID, v_strMessage, v_objTRX.TRX_DATE & Date.Now.ToString("HHmmss"))

                v_strMac = clsCommon.fcnCreateMAC(v_strMessage, v_objTRX.TRX_STATUS, v_objTRX.PROCESS)

                clsCommon.fcnAudit(v_objTRX.ID, v_objTransactionMsg.O_CI_ID, v_objTRX.USER_ID, Long.Parse("9"), v_objTRX.TRX_DATE, v_objTRX.TRX_STATUS, v_strMac, v_strMessage, "", "F", v_objTRX.PROCESS, v_objTransactionMsg.SERIAL_NO, v_objTRX.TRX_DATE, v_objTransactionMsg.TRX_TYPE)
                v_objTBLINQ_TRX.Commit()

                Return True

            Catch ex As Exception
                v_objTBLINQ_TRX.Rollback()
                Return False

            End Try

        End Function

        ''' <summary>
        ''' Resend RTGS message
        ''' </summary>
        ''' <param name="strMsgKey"></param>
        ''' <param name="strTrxType"></param>
        ''' <param name="bytErr"></param>
        ''' <returns>
        ''' True: Success,
        ''' False: Fail
        ''' </returns>
        ''' <remarks>Allow resend RTGS message</remarks>
        Public Function fcnResend(ByVal strMsgKey As String, ByVal strTrxType As String, ByRef bytErr As Byte) As Boolean

            Dim v_objDal As New Global.CITAD.Data.clsDAL
            Dim v_strSubString As Object = IIf(v_objDal.DataBaseType = Global.CITAD.Data.eDataBaseType.Oracle, "SUBSTR", "SUBSTRING")

            Dim v_strMySQL As String = ""
            Dim v_objTBLMESSAGE_QUEUE As New Global.CITAD.Data.TBLMESSAGE_QUEUEModule()

            v_objTBLMESSAGE_QUEUE.BeginTransaction()

            Try

                Dim v_objMessQueue As New Global.CITAD.Core.Domain.TBLMESSAGE_QUEUE()
                ' Queue rows are keyed by the pair (MSG_KEY, TRX type).
                Dim v_MassQueueID As New Global.CITAD.Core.Domain.TBLMESSAGE_QUEUE.DomainObjectID(strMsgKey, strTrxType)

                v_objMessQueue = v_objTBLMESSAGE_QUEUE.GetById(v_MassQueueID, True)

                ' bytErr is 0 on success, 1 when the queue row is absent and 2 on an exception.
                If v_objMessQueue Is Nothing Then
                    bytErr = 1 'resenMsger loi
                    Return False
                End If

                ' Only the queue row's PROCESS changes, to "F". The transaction message itself is
                ' not touched.
                v_objMessQueue.PROCESS = "F"

                v_objTBLMESSAGE_QUEUE.SaveOrUpdate(v_objMessQueue)
                v_objTBLMESSAGE_QUEUE.Commit()

                bytErr = 0
                Return True
            Catch ex As Exception
                bytErr = 2
                Return False
            End Try

        End Function


        ''' <summary>
        ''' Doan lay cac lenh No-Response tu Arraylist truyen vao
        ''' ma chua duoc chuyen sang phuc vu nen hay khong?
        ''' Neu chua chuyen sang phuc vu nen (Process = '14" )
        ''' thi lay ma cac lenh nay dua vao Query select de Bao cao lenh, 
        ''' Neu lenh da tra phan hoi ACK nhung voi may giao dich, thi khong select ma nay 
        ''' </summary>
        ''' <param name="arrMsgKey">Mang chua cac ma No-Response tu CITAD</param>
        ''' <param name="arrErrorMSG_KEY">Cac lenh co loi can bao them</param>
        ''' <returns>
        ''' True: Success,
        ''' False: Fail
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        Public Function subBlockade(ByVal arrMsgKey As ArrayList, ByVal isReturn As Boolean, ByRef vDataSet As DataSet, ByRef vNamePar() As String, ByRef vValuePar() As String, ByRef arrErrorMSG_KEY As ArrayList, ByVal i_strCI_ID As Long) As Boolean
            ' Moves each failed No-Response key from PROCESS 9 to 14, marks its queue row "R",
            ' then loads the report rows and the label parameters. It returns False when no key
            ' could be reported. Each key is handled in its own transaction.
            Dim i As Integer
            Dim v_objTBLCI_LIST As New Global.CITAD.Data.TBLCI_LISTModule
            Dim v_objTBLCI_LISTOBJ As New Global.CITAD.Core.Domain.TBLCI_LIST
            Dim v_boolIsTBT As Boolean = False 'IsTBTCode

            v_objTBLCI_LISTOBJ = v_objTBLCI_LIST.GetById(CLng(i_strCI_ID))

            If v_objTBLCI_LISTOBJ.CI_TYPE = "H" And v_objTBLCI_LISTOBJ.CI_CLASS = "S" Then
                v_boolIsTBT = True
            End If

            'Kiem tra cac lenh No-Response da duoc phuc vu chua
            'Kiem tra cac lenh No-Response da quet ra thuc ve NH nao
            ' truoc khi put vao Queue

            Dim v_Booledit As Boolean = True
            Dim arr_MsgKey As New ArrayList
            Dim v_objTransactionMsg_Org As New Global.CITAD.Data.TBLTRANSACTIONMSG_ORGModule
            Dim v_objTransactionMsg As New Global.CITAD.Core.Domain.TBLTRANSACTIONMSG_ORG
            Dim v_objTBLMESSAGE_QUEUE As New Global.CITAD.Data.TBLMESSAGE_QUEUEModule
            Dim v_objObjTBLMESSAGE_QUEUE As New Global.CITAD.Core.Domain.TBLMESSAGE_QUEUE

            For Each v_strKeyItem As String In arrMsgKey
                v_objTBLMESSAGE_QUEUE.BeginTransaction()
                v_objTransactionMsg_Org.BeginTransaction()
                Try

                    v_objTransactionMsg = v_objTransactionMsg_Org.GetById(v_strKeyItem, True)

                    ' A key already at PROCESS 14 is reported unchanged and sets v_Booledit, which
                    ' asks for the copy stamp.
                    If Convert.ToInt32(v_objTransactionMsg.PROCESS) = 14 Then
                        v_Booledit = True
                        v_objTBLMESSAGE_QUEUE.Commit()
                    Else
                        ' Kiem tra cac ban tin co RESPONSE_CODE khac "000" (khong thanh cong) cua Transaction gui ve
                        '  (O.RESPONSE_CODE, 2, 3) <> '000'
                        If Convert.ToInt32(v_objTransactionMsg.PROCESS) <> 9 Or v_objTransactionMsg.RESPONSE_CODE.Substring(1, 3) = "000" Or v_objTransactionMsg.TRX_STATUS.Substring(7, 1) = "0" Then
                            arrErrorMSG_KEY.Add(v_objTransactionMsg.SERIAL_NO & ": " & clsCommon.fcnGetMessage("Trxmsg4"))
                            Continue For
                        End If

                        ' PROCESS is set to 14 before the message and MAC are built, so the stored
                        ' MAC covers the new process value.
                        v_objTransactionMsg.PROCESS = 14

                        Dim v_strTrxStatus As String = clsCommon.fcnMakeMessage(v_objTransactionMsg)

                        v_objTransactionMsg.MAC = clsCommon.fcnCreateMAC(v_strTrxStatus, v_objTransactionMsg.TRX_STATUS, v_objTransactionMsg.PROCESS, v_objTransactionMsg.APPR_IN_ID, v_objTransactionMsg.APPR_IN_TIME)
                        v_objTransactionMsg_Org.Update(v_objTransactionMsg)

                        ' Queue rows are keyed by the pair (MSG_KEY, TRX_TYPE), so the queue row
                        ' is found through the message's own type.
                        Dim v_TBLMESSAGE_QUEUEID As New Global.CITAD.Core.Domain.TBLMESSAGE_QUEUE.DomainObjectID(v_objTransactionMsg.ID, v_objTransactionMsg.TRX_TYPE)

                        v_objObjTBLMESSAGE_QUEUE = v_objTBLMESSAGE_QUEUE.GetById(v_TBLMESSAGE_QUEUEID)

                        v_objObjTBLMESSAGE_QUEUE.PROCESS = "R"

                        v_objTBLMESSAGE_QUEUE.Update(v_objObjTBLMESSAGE_QUEUE)
                        v_objTBLMESSAGE_QUEUE.Commit()

                        ' v_Booledit is overwritten for every key that gets this far, so the last
                        ' such key alone decides whether the copy label is filled.
                        v_Booledit = False
                    End If

                    ' Keys already at 14 and keys just moved to 14 both go into the report.
                    arr_MsgKey.Add(v_objTransactionMsg.ID)

                Catch ex As Exception

                    ' Any exception reports the key with the same message as a failed check. Only
                    ' the queue transaction is rolled back here.
                    arrErrorMSG_KEY.Add(v_objTransactionMsg.SERIAL_NO & ": " & clsCommon.fcnGetMessage("Trxmsg4"))
                    v_objTBLMESSAGE_QUEUE.Rollback()

                End Try

            Next


            'Load ra cac lenh tu Transaciton_Org
            If arr_MsgKey.Count = 0 Then
                ' With no reportable key, vDataSet and both parameter arrays are left as the
                ' caller passed them.
                Return False
            End If

            Dim v_DAL As New Global.CITAD.Data.clsDAL
            Dim v_strMSG_KEY As String = ""

            For Each v_MSGKEY As String In arr_MsgKey
                ' Builds a list like "'A' ,'B' ,". The Substring below strips the final comma to
                ' give "'A' ,'B' ". arr_MsgKey is non-empty here, so the string is never empty.
                v_strMSG_KEY &= "'" & v_MSGKEY & "' ,"
            Next

            ' Load du lieu ra bao cao
            Dim v_NganHangGui As String
            ' Picks the service name column by UI language: NAME_E for "en-US", NAME_V for any
            ' other value.
            v_NganHangGui = "NAME_V"
            If Session("gstrLanguage").ToString() = "en-US" Then
                v_NganHangGui = "NAME_E"
            End If

            ' Every join is INNER. A processed key whose sender, receiver, either indirect bank,
            ' service type or approver in TBLUSER has no match is missing from the report. The ''
            ' columns are filled per row below.
            Dim v_sql As String = "SELECT TBLCI_LIST.CI_NAME AS TenNHGui, TBLCI_LIST.CI_CODE AS MaNHGui, " & _
                                 " TBLCI_LIST_1.CI_CODE AS MaNHNhan, TBLCI_LIST_1.CI_NAME AS TenNHNhan, " & _
                                 " TBLCI_LIST_2.CI_CODE AS MaNHGuiUQ, TBLCI_LIST_2.CI_NAME AS TenNHGuiUQ, " & _
                                 " TBLCI_LIST_3.CI_CODE AS MaNHNhanUQ, TBLCI_LIST_3.CI_NAME AS TenNHNhanUQ, " & _
                                 " O.APPR_ID AS MaKS, S." & v_NganHangGui & " AS LoaiGD, " & _
                                 " O.SERIAL_NO AS SoHieuGD, O.RELATION_NO AS SoButoan, " & _
                                 " O.SD_NAME AS TenNguoiGui, " & _
                                 " O.SD_ADDR AS DiaChiNguoiGui, " & _
                                 " O.REFERENCE AS CMND_NguoiGui, " & _
                                 " O.SD_ACCNT AS TaiKhoan_NguoiGui, " & _
                                 " O.RV_NAME AS TenNguoiNhan, " & _
                                 " O.RV_ADDR AS DiaChiNguoiNhan, " & _
                                 " U.USER_NAME AS CMND_NguoiNhan, " & _
                                 " O.RV_ACCNT AS TaiKhoan_NguoiNhan, " & _
                                 " O.CONTENT AS NoiDung, O.AMOUNT AS SoTien, " & _
                                 " O.SD_TIME, '' AS NgayGioNhan, '' AS TKNo, " & _
                                 " '' AS TKCo, '' AS LenhChuyenCo, '' AS NgayGioLap_Label, '' AS ThoiGianIn, " & _
                                 " '' AS SoTienBangChu, O.MSG_KEY, O.O_CI_ID " & _
                                 " FROM TBLTRANSACTIONMSG_ORG O " & _
                                 " INNER JOIN TBLSERVICE_LIST S ON O.TRX_TYPE = S.TRX_TYPE " & _
                                 " INNER JOIN TBLCI_LIST ON TBLCI_LIST.CI_ID = O.O_CI_ID " & _
                                 " INNER JOIN TBLCI_LIST TBLCI_LIST_1 ON O.R_CI_ID = TBLCI_LIST_1.CI_ID " & _
                                 " INNER JOIN TBLCI_LIST TBLCI_LIST_2 ON O.O_INDIRECT_ID = TBLCI_LIST_2.CI_ID " & _
                                 " INNER JOIN TBLCI_LIST TBLCI_LIST_3 ON O.R_INDIRECT_ID = TBLCI_LIST_3.CI_ID" & _
                                 " INNER JOIN TBLUSER U ON O.APPR_ID = U.USER_ID"

            If v_strMSG_KEY <> "" Then
                v_sql = v_sql & " WHERE O.MSG_KEY IN " & _
                                " ( " & v_strMSG_KEY.Substring(0, v_strMSG_KEY.Length - 1) & " )"
            End If

            'Hiển thị đóng dấu bản sao
            vNamePar(0) = "paraBanSao" 'Ten bien dau bien (tieng Anh)
            ' When v_Booledit is False, vValuePar(0) stays Nothing until the loop at the end turns
            ' it into "".
            If v_Booledit Then
                vValuePar(0) = clsCommon.fcnGetMessage("rptBanSao")
            End If
            vNamePar(1) = "prThanhToanDienTuLienNganHang" 'Ten bien dau bien (tieng Anh)
            vValuePar(1) = clsCommon.fcnGetMessage("rptThanhToanDienTuLienNganHang")
            vNamePar(2) = "prMaKS" 'Ten bien dau bien (tieng Anh)
            vValuePar(2) = clsCommon.fcnGetMessage("rptMaKS") & ":"
            vNamePar(3) = "prLoaiGiaoDich" 'Ten bien dau bien (tieng Anh)
            vValuePar(3) = clsCommon.fcnGetMessage("rptLoaiGiaoDich") & ":"
            vNamePar(4) = "prSoButToan" 'Ten bien dau bien (tieng Anh)
            vValuePar(4) = clsCommon.fcnGetMessage("rptSoButToan")
            vNamePar(5) = "prNgayGioLap" 'Ten bien dau bien (tieng Anh)
            vValuePar(5) = clsCommon.fcnGetMessage("rptNgayGioLap")
            vNamePar(6) = "prMaNH" 'Ten bien dau bien (tieng Anh)
            vValuePar(6) = clsCommon.fcnGetMessage("rptMaNH") & ":"
            vNamePar(7) = "prNguoiPhatLenh" 'Ten bien dau bien (tieng Anh)
            vValuePar(7) = clsCommon.fcnGetMessage("rptNguoiPhatLenh")
            vNamePar(8) = "prNguoiNhanLenh" 'Ten bien dau bien (tieng Anh)
            vValuePar(8) = clsCommon.fcnGetMessage("rptNguoiNhanLenh")
            vNamePar(9) = "prCMND" 'Ten bien dau bien (tieng Anh)
            vValuePar(9) = clsCommon.fcnGetMessage("rptChuongLoaiKhoanMuc") & ":"
            vNamePar(10) = "prTaiKhoan" 'Ten bien dau bien (tieng Anh)
            vValuePar(10) = clsCommon.fcnGetMessage("rptTaiKhoan")
            vNamePar(11) = "prNganHang" 'Ten bien dau bien (tieng Anh)
            vValuePar(11) = clsCommon.fcnGetMessage("rptTaiNH")
            vNamePar(12) = "prNoiDung" 'Ten bien dau bien (tieng Anh)
            vValuePar(12) = clsCommon.fcnGetMessage("rptNoiDung")
            vNamePar(13) = "prSoTienBangSo" 'Ten bien dau bien (tieng Anh)
            vValuePar(13) = clsCommon.fcnGetMessage("rptSoTienBangSo")
            vNamePar(14) = "prSoTienBangChu" 'Ten bien dau bien (tieng Anh)
            vValuePar(14) = clsCommon.fcnGetMessage("rptSoTienBangChu")
            vNamePar(15) = "prKeToan" 'Ten bien dau bien (tieng Anh)
            vValuePar(15) = clsCommon.fcnGetMessage("rptKeToan")
            vNamePar(16) = "prKiemSoat" 'Ten bien dau bien (tieng Anh)
            vValuePar(16) = clsCommon.fcnGetMessage("rptKiemSoat")
            vNamePar(17) = "prChuTaiKhoan" 'Ten bien dau bien (tieng Anh)
            vValuePar(17) = clsCommon.fcnGetMessage("rptChuTaiKhoan")
            vNamePar(18) = "prDiaChi" 'Ten bien dau bien (tieng Anh)
            vValuePar(18) = clsCommon.fcnGetMessage("rptDiaChiCMND")
            vNamePar(19) = "prBiPhongToa" 'Ten bien dau bien (tieng Anh)
            vValuePar(19) = clsCommon.fcnGetMessage("rptBiPhongToa")
            vNamePar(20) = "prSoHieuGiaoDich" 'Ten bien dau bien (tieng Anh)
            vValuePar(20) = clsCommon.fcnGetMessage("rptSoHieuGiaoDich")
            vNamePar(21) = "prNganHangGui" 'Ten bien dau bien (tieng Anh)
            vValuePar(21) = clsCommon.fcnGetMessage("rptNganHangGui")
            vNamePar(22) = "prNganHangNhan" 'Ten bien dau bien (tieng Anh)
            vValuePar(22) = clsCommon.fcnGetMessage("rptNganHangNhan")
            vNamePar(23) = "prNgayGioLapValue" 'Ten bien dau bien (tieng Anh)
            vValuePar(23) = clsCommon.fcnGetMessage("rptNgayGioLap") & ":"


            vDataSet = v_DAL.fcnExecQuery(v_sql)
            Dim v_TypeTrans As String

            For Each v_dr As DataRow In vDataSet.Tables(0).Rows
                ' The first two characters of MSG_KEY give the transaction kind. "PA", "HP" and
                ' "PN" get the debit order title, and the TKNo and TKCo labels are swapped for
                ' them below.
                v_TypeTrans = v_dr.Item("MSG_KEY").ToString.Substring(0, 2)

                Select Case v_TypeTrans
                    Case "PA", "HP", "PN"
                        v_dr.Item("LenhChuyenCo") = clsCommon.fcnGetMessage("XBCLenhChuyenNo")
                    Case Else
                        v_dr.Item("LenhChuyenCo") = clsCommon.fcnGetMessage("XBCLenhChuyenCo")

                End Select

                'Ngay Gio lap
                If v_dr.Item("O_CI_ID").ToString = HttpContext.Current.Application("gstrCI_ID").ToString Then
                    v_dr.Item("NgayGioLap_Label") = clsCommon.fcnGetMessage("XBCNgayGioGui")
                Else
                    v_dr.Item("NgayGioLap_Label") = clsCommon.fcnGetMessage("XBCNgayGioNhan")
                End If

                Select Case v_TypeTrans
                    Case "PA", "HP", "PN"
                        v_dr.Item("TKNo") = clsCommon.fcnGetMessage("XBCTKCo")
                        v_dr.Item("TKCo") = clsCommon.fcnGetMessage("XBCTKNo")
                    Case Else
                        v_dr.Item("TKNo") = clsCommon.fcnGetMessage("XBCTKNo")
                        v_dr.Item("TKCo") = clsCommon.fcnGetMessage("XBCTKCo")

                End Select

                If v_dr.Item("SD_TIME").ToString <> "" Then
                    Dim v_dtsd_time As DateTime = clsCommon.fcnDateExact(v_dr.Item("SD_TIME").ToString)
                    v_dr.Item("SD_TIME") = v_dtsd_time.ToString("dd/MM/yyyy HH:mm:ss")
                End If

                ' Print time joins the application business date with the current clock time, not
                ' the system date.
                v_dr.Item("ThoiGianIn") = clsCommon.fcnShortDateExact(HttpContext.Current.Application("gstrCI_Date").ToString).ToString("dd/MM/yyyy") & Date.Now.ToString(" HH:mm:ss")

                ' The amount in words is built from the raw value before SoTien is overwritten
                ' with its formatted text, so this order must stay. Any language other than
                ' "vi-VN" gets English words.
                If IsNumeric(v_dr.Item("SoTien").ToString) Then

                    If Session("gstrlanguage").ToString() = "vi-VN" Then
                        v_dr.Item("SoTienBangChu") = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(CDec(v_dr.Item("SoTien").ToString))) & " đồng"
                    Else
                        v_dr.Item("SoTienBangChu") = clsCommon.fcnFormatMoneyChar(NumberToChar.NumberToChar.fcnToChar(CDec(v_dr.Item("SoTien").ToString), "ENGLISH")) & " VNĐ"
                    End If

                    v_dr.Item("SoTien") = clsCommon.fcnFomatAmount(v_dr.Item("SoTien").ToString)
                End If

                ' CMND_NguoiNhan holds the approver's USER_NAME and is kept only when the bank is
                ' CI_TYPE "H" and CI_CLASS "S".
                If v_boolIsTBT = False Then
                    v_dr.Item("CMND_NguoiNhan") = ""
                End If

            Next

            'Bo du lieu "<NULL>" -> Report khong hien thi
            For i = 0 To vValuePar.Length - 1
                If vValuePar(i) = Nothing Then
                    vValuePar(i) = ""
                End If

            Next

            Return True

        End Function

    End Class

End Namespace
