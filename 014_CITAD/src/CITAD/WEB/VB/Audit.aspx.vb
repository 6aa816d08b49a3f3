' Lists audit records of transaction messages, filtered by the user's choices, in a paged grid,
' and hands the same result set to a report viewer page for printing. On the first request
' Page_Load fills the date box from the application date and loads the grid. After that, menu
' clicks and grid paging route to subViewDgvUserAudit or fcnPrint. Both of these call fcnQuery,
' which runs SQL with the WHERE clause that fcnDieuKienLoc builds from the page controls and then
' fills the display columns. subSetControls always runs after a grid load, because it overrides
' the print-item state that fcnQuery sets from the row count.
Imports CITAD.Common
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports CITAD.Data
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace CITAD.WEB.VB
Public Class Audit
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Sets the thread culture and UI culture from Session("gstrLanguage") before controls process
    ''' the request. Any exception, such as an unknown culture name, is swallowed, so the thread
    ''' keeps whatever culture it already had.
    ''' </summary>
    Protected Overrides Sub InitializeCulture()
        Try
            If Not Session("gstrLanguage") Is Nothing Then
                Dim mstrLanguage As String = Session("gstrLanguage").ToString
                Dim mcultureInfo As New CultureInfo(mstrLanguage)
                System.Threading.Thread.CurrentThread.CurrentCulture = mcultureInfo
                System.Threading.Thread.CurrentThread.CurrentUICulture = mcultureInfo
            End If
            MyBase.InitializeCulture()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Running row counter for dgvUser_RowDataBound; the page object is created anew for each
    ''' request, so numbering restarts at zero on every bind.
    ''' </summary>
    Dim m_intGridIndex = 0
    Dim v_index As Integer = 0

    Dim objClass As New clsDAL
    ''' <summary>
    ''' Holds the database kind read from clsDAL in the constructor; fcnDieuKienLoc compares it with
    ''' eDataBaseType to choose the SQL substring function.
    ''' </summary>
    Dim TypeOfDB
    Public Sub New()

        TypeOfDB = objClass.DataBaseType

    End Sub

    ''' <summary>
    ''' Returns True when the date box is blank or Convert.ToDateTime accepts its text under the
    ''' current culture; otherwise it shows the Vmsg20 message box and returns False.
    ''' </summary>
    Public Function fcnInvalidDate() As Boolean
        Dim strDate As String
        If Not txtngaygd.Text.Trim() = "" Then
            Try
                Dim dtNgayCapCMND As DateTime = Convert.ToDateTime(txtngaygd.Text.Trim())
                Return True
            Catch
                MessageBox1.Show("VMSG20: " & clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Info)
                Return False
            End Try

        End If
        Return True
    End Function
    ''' <summary>
    ''' Enables menu items from the action-right text of the logged-in user for form id 24 by
    ''' substring search. For example, a right text containing only QUERY enables item 1 and
    ''' disables item 2, while one containing PRINT enables both.
    ''' </summary>
    Public Sub subSetControls()
        Try
            Dim strActionRight As String
            Dim i_AppFormID As Integer
            Dim strLoginID As String = CStr(Session("gstrLoginID"))
            i_AppFormID = 24
            strActionRight = clsCommon.fcnGetActionRight(strLoginID, i_AppFormID)

                If strActionRight.IndexOf("VIEW") > -1 Or strActionRight.IndexOf("QUERY") > -1 Then
                    Me.Menu1.Items(1).Enabled = True
                Else
                    Me.Menu1.Items(1).Enabled = False
                End If
                If strActionRight.IndexOf("PRINT") > -1 Then
                    Me.Menu1.Items(1).Enabled = True
                    Me.Menu1.Items(2).Enabled = True
                Else
                    Me.Menu1.Items(2).Enabled = False
                End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Splits a 14-character YYYYMMDDhhmmss string by fixed positions into DD/MM/YYYY/hh/mm/ss. On
    ''' a blank or wrong-length input, Exit Function returns Nothing, the function's default value,
    ''' not an empty string.
    ''' </summary>
    Public Function fcnString14ToDate(ByVal i_strDate As String) As String
        Dim myDate As String = ""
        If (i_strDate.Trim() = "") Or (Not (i_strDate.Trim().Length = 14)) Then
            Exit Function
        End If

        Dim year As String = i_strDate.Substring(0, 4)
        Dim month As String = i_strDate.Substring(4, 2)
        Dim day As String = i_strDate.Substring(6, 2)
        Dim hh As String = i_strDate.Substring(8, 2)
        Dim mi As String = i_strDate.Substring(10, 2)
        Dim ss As String = i_strDate.Substring(12, 2)

        myDate = day + "/" + month + "/" + year + "/" + hh + "/" + mi + "/" + ss
        Return myDate
    End Function
    ''' <summary>
    ''' Reads the first eight characters as YYYYMMDD and returns DD/MM/YYYY. Input shorter than
    ''' eight characters raises ArgumentOutOfRangeException, which is rethrown to the caller.
    ''' </summary>
    Public Function fcngetdatetime(ByVal txtdate As String) As String
        Dim strgetdate As String
       
        Try
            Dim strngay As String = txtdate.Substring(6, 2)
            Dim strthang As String = txtdate.Substring(4, 2)
            Dim strnam As String = txtdate.Substring(0, 4)
            Dim strDate1 As String = strngay + "/" + strthang + "/" + strnam
            strgetdate = strDate1
            Return strgetdate
        Catch ex As Exception
            Throw ex
        End Try
    End Function


    ''' <summary>
    ''' Returns True for an empty string or any text Convert.ToDateTime accepts. On a parse failure
    ''' it shows the modal message, and Exit Function returns False, the Boolean default.
    ''' </summary>
    Private Function fcnValidDate(ByVal v_sDate As String) As Boolean
        Dim bIsValid As Boolean = False

        If v_sDate <> "" Then
            Try
                Dim dtmDateTime As DateTime = Convert.ToDateTime(v_sDate)
                bIsValid = True
            Catch ex As Exception
                Call subShowMessage(clsCommon.fcnGetMessage("Vmsg20"))
                Exit Function
            End Try
        Else
            bIsValid = True
        End If
        Return bIsValid
    End Function

    ''' <summary>
    ''' The SQL returns empty placeholder columns (NAME_V, thaotac, ACTION_ID, STATUS_ID,
    ''' ACTION_TIME, tinhtrang) next to the raw ids suffixed with an underscore, and the loop below
    ''' fills the placeholders. The inner joins drop audit rows that have no matching service,
    ''' status or action entry. MSG_DELETE becomes 'X' only when the stored flag is 'T'.
    ''' </summary>
    Private Function fcnQuery() As DataSet
        Try
            Dim dsData As New DataSet
            Dim strMaNV As String
            Dim strSQL As String
            Dim strDieuKienLoc As String

            strDieuKienLoc = fcnDieuKienLoc()
            strSQL = _
                " SELECT '' NAME_V, '' thaotac, '' ACTION_ID, '' STATUS_ID , '' AS ACTION_TIME," _
                & "TBLTRANSACTIONMSG_AUDIT.USER_ID, TBLACTION_LIST.ID AS ACTION_ID_, TBLTRANSACTIONMSG_AUDIT.ACTION_TIME AS " _
                & "ACTION_TIME_,  " _
                & " TBLTRANSACTIONMSG_AUDIT.ID, TBLTRANSACTIONMSG_AUDIT.SERIAL_NO,TBLSERVICE_LIST.SERV_CODE,TBLSTATUS_LIST.ID AS STATUS_ID_," _
                & "(CASE WHEN TBLTRANSACTIONMSG_AUDIT.MSG_DELETE = 'T' THEN 'X' ELSE '' END) MSG_DELETE, '' as tinhtrang " _
                    & " FROM  TBLTRANSACTIONMSG_AUDIT " _
                    & "INNER JOIN TBLSERVICE_LIST ON TBLTRANSACTIONMSG_AUDIT.TRX_TYPE = TBLSERVICE_LIST.TRX_TYPE" _
                    & " INNER JOIN TBLSTATUS_LIST  ON TBLTRANSACTIONMSG_AUDIT.PROCESS = TBLSTATUS_LIST.ID" _
                    & " INNER JOIN TBLACTION_LIST ON TBLACTION_LIST.ID = TBLTRANSACTIONMSG_AUDIT.ACTION_ID " _
                      & strDieuKienLoc & " ORDER BY ACTION_TIME_ DESC"

            dsData = objClass.fcnExecQuery(strSQL)

            ' Print (item 2) is enabled only when rows exist; subSetControls, called afterwards,
            ' can still disable it from the user's rights.
            If dsData.Tables(0).Rows.Count < 1 Then
                Me.Menu1.Items(2).Enabled = False
            Else
                Me.Menu1.Items(2).Enabled = True
            End If
            For Each R As DataRow In dsData.Tables(0).Rows
                'Tên cột
                strMaNV = R("ACTION_ID_").ToString
                ' CLng throws on a non-numeric id, and that aborts the whole query. Each looked-up
                ' text is written to two columns.
                R("ACTION_ID") = clsCommon.fcnGetActionList(CLng(strMaNV))
                R("thaotac") = R("ACTION_ID")
                strMaNV = R("STATUS_ID_").ToString
                R("STATUS_ID") = clsCommon.fcnGetStatus(CLng(strMaNV))
                R("NAME_V") = R("STATUS_ID")
                strMaNV = R("ACTION_TIME_").ToString
                ' Reformats a YYYYMMDDhhmmss value to DD/MM/YYYY hh:mm:ss; values shorter than 14
                ' characters are copied unchanged.
                If strMaNV.Length >= 14 Then
                    strMaNV = strMaNV.Substring(6, 2) + "/" + strMaNV.Substring(4, 2) + "/" + strMaNV.Substring(0, 4) _
                        + " " + strMaNV.Substring(8, 2) + ":" + strMaNV.Substring(10, 2) + ":" + strMaNV.Substring(12, 2)
                End If
                R("ACTION_TIME") = strMaNV
            Next
            Return dsData
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Re-runs fcnQuery with the current filters and returns silently when there are no rows. It
    ''' then builds the report parameters as two parallel arrays of names and values, stores them
    ''' with the data in Session and redirects to the report viewer.
    ''' </summary>
    Public Sub fcnPrint()
        Try
            Dim strPara() As String = Nothing
            Dim strPara_Value() As String = Nothing

            Dim objData As New clsDAL
            Dim dsData As New DataSet
            dsData = fcnQuery()
            If dsData IsNot Nothing Then
                If dsData.Tables(0).Rows.Count = 0 Then
                    Return
                End If
            End If
            ' Only the exact value "vi-VN" selects the Vietnamese labels; any other value, or no
            ' session value, falls through to the English branch.
            If Session("gstrLanguage") = "vi-VN" Then
                ' Each pair of ReDim Preserve calls grows both arrays by one slot, keeping them
                ' the same length so that name i always matches value i.
                ReDim Preserve strPara(0)
                ReDim Preserve strPara_Value(0)
                strPara(0) = "pTieuDe"
                strPara_Value(0) = "THÔNG TIN SỬ DỤNG CHƯƠNG TRÌNH"

                ReDim Preserve strPara(1)
                ReDim Preserve strPara_Value(1)
                strPara(1) = "pstt"
                strPara_Value(1) = "TT"

                ReDim Preserve strPara(2)
                ReDim Preserve strPara_Value(2)
                strPara(2) = "ptendangnhap"
                strPara_Value(2) = "Tên đăng nhập"

                ReDim Preserve strPara(3)
                ReDim Preserve strPara_Value(3)
                strPara(3) = "pthaotac"
                strPara_Value(3) = "Thao tác"

                ReDim Preserve strPara(4)
                ReDim Preserve strPara_Value(4)
                strPara(4) = "pthoidiem"
                strPara_Value(4) = "Thời điểm"

                ReDim Preserve strPara(5)
                ReDim Preserve strPara_Value(5)
                strPara(5) = "psohieugiaodich"
                strPara_Value(5) = "Số hiệu giao dịch"

                ReDim Preserve strPara(6)
                ReDim Preserve strPara_Value(6)
                strPara(6) = "ploaigiaodich"
                strPara_Value(6) = "Loại giao dịch"

                ReDim Preserve strPara(7)
                ReDim Preserve strPara_Value(7)
                strPara(7) = "pnoidunggiaodich"
                strPara_Value(7) = "Nội dung giao dịch"

                ReDim Preserve strPara(8)
                ReDim Preserve strPara_Value(8)
                strPara(8) = "pdaxoa"
                strPara_Value(8) = "Đã xoá"

                ReDim Preserve strPara(9)
                ReDim Preserve strPara_Value(9)
                strPara(9) = "pngay"
                strPara_Value(9) = "Ngày:"

                ReDim Preserve strPara(10)
                ReDim Preserve strPara_Value(10)
                strPara(10) = "vngay"
                If txtngaygd.Text <> "" Then
                    strPara_Value(10) = txtngaygd.Text
                Else
                    ' With no date typed, the report shows the application date, which
                    ' fcngetdatetime reformats from a YYYYMMDD prefix to DD/MM/YYYY.
                    strPara_Value(10) = fcngetdatetime(Application("gstrCI_Date").ToString)
                End If
            Else
                ReDim Preserve strPara(0)
                ReDim Preserve strPara_Value(0)
                strPara(0) = "pTieuDe"
                strPara_Value(0) = "PROGRAM INFORMATION USING LIST"

                ReDim Preserve strPara(1)
                ReDim Preserve strPara_Value(1)
                strPara(1) = "pstt"
                strPara_Value(1) = "No"

                ReDim Preserve strPara(2)
                ReDim Preserve strPara_Value(2)
                strPara(2) = "ptendangnhap"
                strPara_Value(2) = "User Name"

                ReDim Preserve strPara(3)
                ReDim Preserve strPara_Value(3)
                strPara(3) = "pthaotac"
                strPara_Value(3) = "Action"

                ReDim Preserve strPara(4)
                ReDim Preserve strPara_Value(4)
                strPara(4) = "pthoidiem"
                strPara_Value(4) = "Time"

                ReDim Preserve strPara(5)
                ReDim Preserve strPara_Value(5)
                strPara(5) = "psohieugiaodich"
                strPara_Value(5) = "Relation no"

                ReDim Preserve strPara(6)
                ReDim Preserve strPara_Value(6)
                strPara(6) = "ploaigiaodich"
                strPara_Value(6) = "Transaction type"

                ReDim Preserve strPara(7)
                ReDim Preserve strPara_Value(7)
                strPara(7) = "pnoidunggiaodich"
                strPara_Value(7) = "Content"

                ReDim Preserve strPara(8)
                ReDim Preserve strPara_Value(8)
                strPara(8) = "pdaxoa"
                strPara_Value(8) = "Deleted"

                ReDim Preserve strPara(9)
                ReDim Preserve strPara_Value(9)
                strPara(9) = "pngay"
                strPara_Value(9) = "Date:"

                ReDim Preserve strPara(10)
                ReDim Preserve strPara_Value(10)
                strPara(10) = "vngay"
                If txtngaygd.Text <> "" Then
                    strPara_Value(10) = txtngaygd.Text
                Else
                    strPara_Value(10) = fcngetdatetime(Application("gstrCI_Date").ToString)
                End If
            End If
            'Thêm tham số cho câu header trang
            ReDim Preserve strPara(11)
            ReDim Preserve strPara_Value(11)
            strPara(11) = "prPageNumber"
            ' The page-number label is appended after either language branch, so it always sits at
            ' index 11.
            strPara_Value(11) = clsCommon.fcnGetMessage("rptPageNumber")

            ' Session carries the current URL, the data set, both parameter arrays and the report
            ' file name across the redirect.
            Session("BACKURL") = Request.Url.AbsoluteUri
            Session("data") = dsData
            Session("TenPara") = strPara
            Session("GiaTriPara") = strPara_Value
            Session("TenBaoCao") = "rptThongKeThongTinSuDungChuongTrinh.rpt"
            Response.Redirect("~/Modules/ViewReport/XemBaoCao.aspx")
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Puts the text in lblMessage and opens the modal popup that holds it.
    ''' </summary>
    Private Sub subShowMessage(ByVal strMessage As String)
        
            lblMessage.Text = strMessage
            ModalPopupExtender1.Show()
    End Sub

    ''' <summary>
    ''' Builds the WHERE clause from four groups joined by AND: checked actions joined by OR,
    ''' checked service categories, the user id and the date. If nothing is chosen it returns an
    ''' empty string, so the query returns every row. For example, with chkInput and chkEdit
    ''' checked, user id abc and no date, it returns WHERE ((TBLACTION_LIST.ID = '1') OR
    ''' (TBLACTION_LIST.ID='2')) AND ( (TBLTRANSACTIONMSG_AUDIT.USER_ID='abc') ).
    ''' </summary>
    Public Function fcnDieuKienLoc() As String
        Try
            Dim strServID As String = ""
            Dim strActionID As String = ""
            Dim strTrxNo As String = ""
            Dim strActionTime As String = ""

            If Me.chkInput.Checked = True Then
                If Trim(strActionID) = "" Then
                    strActionID = "(TBLACTION_LIST.ID = '1')"
                Else
                    strActionID = strActionID + " OR (TBLACTION_LIST.ID = '1')"
                End If
            End If
            'XNGD
            If Me.chkCofirm.Checked = True Then
                If Trim(strActionID) = "" Then
                    strActionID = "(TBLACTION_LIST.ID='3')"
                Else
                    strActionID = strActionID + " OR (TBLACTION_LIST.ID='3')"
                End If
            End If

            'Xóa
            If Me.chkDelete.Checked = True Then
                If Trim(strActionID) = "" Then
                    strActionID = "(TBLACTION_LIST.ID='5')"
                Else
                    strActionID = strActionID + " OR (TBLACTION_LIST.ID='5')"
                End If
            End If
            'Duyệt
            If Me.ChkApprove.Checked = True Then
                If Trim(strActionID) = "" Then
                    strActionID = "(TBLACTION_LIST.ID='4')"
                Else
                    strActionID = strActionID + " OR (TBLACTION_LIST.ID='4')"
                End If
            End If
            'Từ chối
            If Me.chkReject.Checked = True Then
                If Trim(strActionID) = "" Then
                    strActionID = "(TBLACTION_LIST.ID='7')"
                Else
                    strActionID = strActionID + " OR (TBLACTION_LIST.ID='7')"
                End If
            End If
            'Sửa
            If Me.chkEdit.Checked = True Then
                If Trim(strActionID) = "" Then
                    strActionID = "(TBLACTION_LIST.ID='2')"
                Else
                    strActionID = strActionID + " OR (TBLACTION_LIST.ID='2')"
                End If
            End If
            'Tra cứu
            If Me.chkInQuery.Checked = True Then
                If Trim(strActionID) = "" Then
                    strActionID = "(TBLACTION_LIST.ID='9')"
                Else
                    strActionID = strActionID + " OR (TBLACTION_LIST.ID='9')"
                End If
            End If
            'Hủy
            If Me.chkCancel.Checked = True Then
                If Trim(strActionID) = "" Then
                    ' chkCancel filters on transaction type rather than action id, but it is still
                    ' ORed into the same action group.
                    strActionID = " (TBLTRANSACTIONMSG_AUDIT.TRX_TYPE IN ('101006', '201006')) "
                Else
                    strActionID = strActionID + " OR  (TBLTRANSACTIONMSG_AUDIT.TRX_TYPE IN ('101006', '201006')) "
                End If
            End If

            ' The service-category conditions form their own group, separate from the actions.
            If chkLV.Checked Then
                If Trim(strServID) = "" Then
                    strServID = " (TBLSERVICE_LIST.CAT_ID='1') "
                Else
                    strServID = strServID + " (TBLSERVICE_LIST.CAT_ID='1')"
                End If
            End If

            If chkHV.Checked Then
                If Trim(strServID) = "" Then
                    strServID = " (TBLSERVICE_LIST.CAT_ID='2') "
                Else
                    strServID = strServID + " OR (TBLSERVICE_LIST.CAT_ID='2') "
                End If
            End If
            ' Wrapping the category group in parentheses keeps its OR from binding across the AND
            ' joins below.
            If Not strServID.Trim() = "" Then
                strServID = " ( " & strServID & " ) "
            End If

            If Not txtUserID.Text.Trim = "" Then
                ' Single quotes are doubled so that the typed id stays inside the SQL string
                ' literal.
                strTrxNo = "(TBLTRANSACTIONMSG_AUDIT.USER_ID='" & txtUserID.Text.Trim.Replace("'", "''") & "') "
            End If
            If txtngaygd.Text.Trim() <> "" Then
                ' Expects DD/MM/YYYY text and rearranges it by position into YYYYMMDD, which is
                ' compared with the first eight characters of ACTION_TIME. Non-blank text shorter
                ' than ten characters throws ArgumentOutOfRangeException.
                Dim mstrDayReceive As String = txtngaygd.Text.Substring(6, 4) + txtngaygd.Text.Substring(3, 2) + txtngaygd.Text.Substring(0, 2)
                mstrDayReceive = mstrDayReceive.Replace("'", "''")
                ' SQL Server uses substring and Oracle uses substr; for any other database type
                ' the date condition stays empty and no date filter applies.
                If TypeOfDB = eDataBaseType.MSSQL Then
                    strActionTime = "(substring(TBLTRANSACTIONMSG_AUDIT.ACTION_TIME,1,8)='" + mstrDayReceive & "') "
                End If
                If TypeOfDB = eDataBaseType.ORACLE Then
                    strActionTime = "(substr(TBLTRANSACTIONMSG_AUDIT.ACTION_TIME,1,8)='" + mstrDayReceive & "') "
                End If
            End If

            Dim strWithCon As String
            strWithCon = ""
            ' The whole action group is parenthesised so its ORs stay together when the later
            ' groups are ANDed on.
            If (strActionID.Trim <> "") Then
                strWithCon = "(" + strActionID + ")"
            End If
            If (strServID.Trim <> "") Then
                If (strWithCon.Trim <> "") Then
                    strWithCon = strWithCon & " AND ( " & strServID & " ) "
                Else
                    strWithCon = strServID
                End If
            End If

            If (strTrxNo.Trim() <> "") Then
                If (strWithCon.Trim <> "") Then
                    strWithCon = strWithCon & " AND ( " & strTrxNo & " ) "
                Else
                    strWithCon = strTrxNo
                End If
            End If

            If (strActionTime.Trim <> "") Then
                If (strWithCon.Trim <> "") Then
                    strWithCon = strWithCon & " AND ( " & strActionTime & " ) "
                Else
                    strWithCon = strActionTime
                End If
            End If
            ' WHERE is added only when at least one condition exists, so the caller can append the
            ' result directly before ORDER BY.
            If strWithCon.Trim <> "" Then
                strWithCon = " WHERE " + strWithCon
            End If
            Return strWithCon
        Catch ex As Exception
            Throw ex
        End Try
       
    End Function
    ''' <summary>
    ''' Returns True only for text of ten or more characters with '/' at positions 2 and 5. Shorter
    ''' text falls through and returns False, the Boolean default. A Nothing argument throws, and
    ''' the Catch turns that into False.
    ''' </summary>
    Private Function fcnCheckDate(ByVal strDate As String) As Boolean
        Try
            If strDate.Length >= 10 Then
                If strDate.Substring(2, 1) = "/" And strDate.Substring(5, 1) = "/" Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Adds hover handlers to data rows only, then numbers each row across pages as PageIndex *
    ''' PageSize + counter. For example, the third data row on page index 2 with page size 10 gets
    ''' 23.
    ''' </summary>
    Private Sub dgvUser_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs) Handles dgvUser.RowDataBound
        Try
            Dim strClientID As String = Me.dgvUser.ClientID
            If e.Row.RowType = DataControlRowType.DataRow Then
                Dim str1 As String = ""
                Dim strImage As String = ""

                e.Row.Attributes.Add("onmouseover", "row_ChangeBackColor(this,true);")
                e.Row.Attributes.Add("onmouseout", "row_ChangeBackColor(this,false);")
                m_intGridIndex += 1
                e.Row.Cells(0).Text = CStr(dgvUser.PageIndex * dgvUser.PageSize + m_intGridIndex)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Re-queries the full result and binds the requested page, then reapplies the menu rights,
    ''' because fcnQuery has just reset the print item.
    ''' </summary>
    Protected Sub dgvUser_PageIndexChanging(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewPageEventArgs)
        Try
            Call subViewDgvUserAudit(e.NewPageIndex)
            Call subSetControls()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's Value: mnuClose goes home, mnuQuery reloads the grid from
    ''' page 0, and mnuPrint validates the date and then prints.
    ''' </summary>
    Protected Sub Menu1_MenuItemClick(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.MenuEventArgs) Handles Menu1.MenuItemClick
        Try
            Dim i_strItemValue As String
            i_strItemValue = e.Item.Value.ToString
            If i_strItemValue = "mnuClose" Then
                Response.Redirect("~/Default.aspx")
            ElseIf i_strItemValue = "mnuQuery" Then
                ' Text of ten or more characters is checked with clsCommon.fcnValidDate before the
                ' query runs.
                If txtngaygd.Text.Length >= 10 Then
                    If clsCommon.fcnValidDate(txtngaygd.Text) Then
                        subViewDgvUserAudit(0)
                        subSetControls()
                    Else
                        MessageBox1.Show("VMSG20: " & clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Info)
                        Exit Sub
                    End If
                Else
                    ' Non-blank text shorter than ten characters neither queries nor shows a
                    ' message, so the grid keeps its previous contents.
                    If Me.txtngaygd.Text.Trim() = "" Then
                        subViewDgvUserAudit(0)
                        subSetControls()
                    End If

                End If
            ElseIf i_strItemValue = "mnuPrint" Then
                ' Print validates the date. fcnValidDate admits only dd/MM/yyyy, so the Substring
                ' calls in fcnDieuKienLoc always get ten characters.
                If clsCommon.fcnValidDate(txtngaygd.Text) Then
                    Call fcnPrint()
                    Call subSetControls()
                Else
                    MessageBox1.Show("VMSG20: " & clsCommon.fcnGetMessage("Vmsg20"), MessageBoxType.Info)
                    Exit Sub
                End If
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Re-runs the query on every call, takes the page size from the GRID_SIZE setting (10 when it
    ''' is blank), binds the requested page and shows the total row count for all pages in lblCount.
    ''' A non-numeric GRID_SIZE makes Integer.Parse throw.
    ''' </summary>
    Public Sub subViewDgvUserAudit(ByVal i_PageIndex As Integer)
        Try
            Dim strGrid_Size As String
            Dim objClass As New clsDAL
            Dim objData As DataSet
            objData = fcnQuery()
            strGrid_Size = clsCommon.fcnGetENVControl("GRID_SIZE") 'Lay số dòng
            If strGrid_Size = "" Then
                dgvUser.PageSize = 10
            Else
                dgvUser.PageSize = Integer.Parse(strGrid_Size)
            End If
            Me.dgvUser.DataSource = objData
            Me.dgvUser.PageIndex = i_PageIndex
            Me.dgvUser.DataBind()
            Me.lblCount.Text = objData.Tables(0).Rows.Count.ToString
            ScriptManager1.SetFocus(Me.txtUserID)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The message box gets the script manager on every request, before any handler can call it.
    ''' Only the first request fills the date box from the application date and loads the grid;
    ''' postbacks rely on the menu and paging handlers.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            MessageBox1.ScriptManager1 = ScriptManager1

            Dim strCI_Date As String
            strCI_Date = CStr(Application("gstrCI_Date"))
            If Not Page.IsPostBack Then
                txtngaygd.Text = clsCommon.subStringToDate(Application("gstrCI_Date").ToString)
                subViewDgvUserAudit(0)
                subSetControls()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub
End Class
End Namespace
