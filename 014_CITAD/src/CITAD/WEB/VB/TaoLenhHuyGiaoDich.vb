Option Strict Off
Imports CITAD.Data
Imports CITAD.Common.clsCommon

Namespace CITAD.WEB.VB
''' <summary>
''' Shared helpers for a cancellation order: pick a user's service code and read original
''' transaction details matched to a cancel record.
''' </summary>
Public Class TaoLenhHuyGiaoDich
    ''' <summary>
    ''' Quoted codes joined by commas, already in the form a SQL IN (...) list takes, so it can be
    ''' concatenated into a query as is.
    ''' </summary>
    Public Const fcnIsCCondition_Of_Const As String = "'000', '001', '340', '201', '203', '204', '205', '206', '207', '220', '222', '223', '230', '304', '402'"
#Region "Methods"
    
    ''' <summary>
    ''' Only the first code in the user's list is used; a Nothing or empty list gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function fcnCreateService(ByVal strUserID As String) As String
        Dim l_arrServiceCode As ArrayList = fcnGetServiceString(strUserID)
        If l_arrServiceCode Is Nothing Then Return ""

        If l_arrServiceCode.Count = 0 Then Return ""
        Return CStr(l_arrServiceCode(0))
    End Function
    ''' <summary>
    ''' Runs the SQL text unchanged through a new clsDAL, so callers must escape any values they
    ''' embed.
    ''' </summary>
    Public Shared Function fGetBySQLQuery(ByVal MySQL As String) As DataSet
        Dim objDAL As New clsDAL

        Return objDAL.fcnExecQuery(MySQL)
    End Function
    Public Shared Function fcnGet_Info_From_TBLTRANSACTIONMSG_ORG_TBLCANCEL_TRX(ByVal i_strMsgKey As String, Optional ByVal TruyVanVoi_TBLTRANSACTIONMSG_ORG As Boolean = True) As DataTable
        Dim l_strSQL As String = " SELECT TBLTRANSACTIONMSG_ORG.O_CI_ID, TBLTRANSACTIONMSG_ORG.PROCESS, " & _
                                 " TBLTRANSACTIONMSG_ORG.SERIAL_NO, TBLTRANSACTIONMSG_ORG.TRX_TYPE, " & _
                                 " TBLTRANSACTIONMSG_ORG.MAC " & _
                                 " FROM TBLTRANSACTIONMSG_ORG " & _
                                 " INNER JOIN TBLCANCEL_TRX ON TBLTRANSACTIONMSG_ORG.SERIAL_NO = TBLCANCEL_TRX.SERIAL_NO " & _
                                 "      AND TBLTRANSACTIONMSG_ORG.TRX_DATE = TBLCANCEL_TRX.TRX_DATE "
        ' The join on serial number and date is shared; the flag picks whose MSG_KEY is matched,
        ' True for the original transaction, False for the cancel record.
        If TruyVanVoi_TBLTRANSACTIONMSG_ORG Then
            ' Doubling single quotes keeps a key such as O'1 inside the string literal.
            l_strSQL += " WHERE TBLTRANSACTIONMSG_ORG.MSG_KEY = '" & Replace(i_strMsgKey, "'", "''") & "'"
        Else
            l_strSQL += " WHERE TBLCANCEL_TRX.MSG_KEY = '" & Replace(i_strMsgKey, "'", "''") & "'"
        End If
        ' Only the first result table is returned.
        Dim l_objDS As Object = fGetBySQLQuery(l_strSQL)
        Return l_objDS.Tables(0)
    End Function
#End Region
End Class
End Namespace
