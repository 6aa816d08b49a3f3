' Loads a fixed-width warning file into the database inside one transaction. The service type in
' the first content line selects a service code and a detail table. Their field definitions give
' the widths used to slice every content line. The header is written first, then one INSERT per
' content line, then the trailer. Each step's success flag is collected, and the transaction
' commits only if none is False; otherwise it rolls back and returns False.
Imports DBTools
Imports Microsoft.VisualBasic
Imports Common.CommonUsing
Imports Common.mdlIBPS_Tux
Imports System.ServiceProcess
Imports System.Data.OleDb

Partial Public Class objCom
#Region "Ham xu ly tra cuu huong cu Warning"
    Private Shared Function fcnUpdateDataWarningFile2DB(ByVal strFileName As String, _
                                      ByVal strHeaderFile As String, _
                                      ByVal strTrailerFile As String, _
                                      ByVal iContentFile() As String, _
                                      ByVal strYear As String, _
                                      ByVal objDAL As DBTools.DAL) As Boolean


        Dim blnCheck As Boolean
        Dim blnCheckExec As Boolean
        Dim strTrxCode As String
        Dim strServType As String
        Dim strMSG_KEY As String

        ' An empty content array returns False before any connection or transaction is opened.
        If iContentFile.Length < 1 Then Return False

        Dim lst_CheckTrx As New Collections.ArrayList

        strTrxCode = "I"

        If Not objDAL.isConnected Then objDAL.Connect()

        Dim table_Name As String
        '**** Lay ma dich vu ****
        strServType = iContentFile(0).Substring(8, 6)
        ' The service type is the six characters from index 8 of the first line. A first line
        ' shorter than 14 characters throws here, before the Try block.
        Dim service_Code As String = fcnGetServ_Code2(strServType)

        If service_Code Is Nothing Then
            subWriteLog("objCom.fcnUpdateDataWarningFile", "Khong lay duoc SERV_CODE lay cau truc du lieu ")
            Return False
        End If

        table_Name = fcnGetTable_Name2(strServType, strFileName)
        If table_Name Is Nothing Then
            subWriteLog("objCom.fcnUpdateDataWarningFile", "Khong lay duoc ten bang lay cau truc du lieu ")
            Return False
        End If

        Dim lst_Common As New List(Of clsField)
        Dim lst_Detail As New List(Of clsField)
        Dim lstDataCommon As Object
        Dim lsrDataDetail As Object

        ' The service-code fields in lst_Common fix the slicing order and widths. The table fields
        ' in lst_Detail only feed the ordered list used for matching.
        lstDataCommon = fcn_GetFieldName(service_Code, lst_Common, objDAL)

        lsrDataDetail = fcn_GetFieldName(table_Name, lst_Detail, objDAL)

        Try
            objDAL.StartTransaction("T1")

            blnCheck = fcnUpdateHeaderFile(strHeaderFile, objDAL, False)
            lst_CheckTrx.Add(blnCheck)

            Dim lst_FieldIn_Order As New List(Of clsField)
            lst_FieldIn_Order = fcnOrderMsgByFile(lst_Common, lst_Detail)


            For i As Integer = 0 To iContentFile.Length - 1
                Dim strListField As String = ""
                Dim strListValue As String = ""
                Dim intStartPos As Integer = 0

                ' Every common field consumes FieldSize characters, even when no column matches
                ' it. With sizes 3 and 5, characters 0–2 and 3–7 are read.
                For Each fld As clsField In lst_Common
                    Dim strValue As String = iContentFile(i).Substring(intStartPos, fld.FieldSize)

                    For Each f As clsField In lst_FieldIn_Order
                        If f.FieldName = fld.FieldName Then
                            ' Money fields drop their last two characters. If a minus sign
                            ' remains, the text is kept from the sign onward (Mid is 1-based, so
                            ' IndexOf+1 lands on it). The result is then parsed as Decimal, e.g. "
                            ' -0012550" → "  -00125" → "-00125" → -125.
                            If f.MoneyField = "T" Then
                                strValue = strValue.Substring(0, strValue.Length - 2)
                                If strValue.Contains("-") Then
                                    strValue = Mid(strValue, strValue.IndexOf("-") + 1)
                                End If
                                Dim decValue As Decimal = Convert.ToDecimal(strValue)
                                strValue = decValue.ToString
                            End If
                            ' Doubling single quotes keeps each value intact inside its N'...'
                            ' literal.
                            strValue = strValue.Replace("'", "''")
                            strListField = strListField & "," & f.FieldName
                            strListValue = strListValue & ",N'" & strValue & "'"
                            Exit For
                        End If
                    Next
                    intStartPos = intStartPos + fld.FieldSize
                Next

                '**** Khi da ghi xong tat ca cac field thi ghi nhan vao bang detail
                strListField = "(MSG_KEY" & strListField & ",TRX_FILE_NAME)"
                ' A new key is made per line from "I", the service code and two year digits, e.g.
                ' "2024" gives "24".
                strMSG_KEY = fcnCreateKey(strTrxCode, service_Code, strYear.Substring(2, 2), objDAL, False)
                strListValue = "('" & strMSG_KEY & "'" & strListValue & ",'" & strFileName.Replace("'", "''") & "')"
                Dim strUpdateDetail As String = "INSERT INTO " & table_Name & strListField & " VALUES " & strListValue
                strUpdateDetail = ibps_StringToUTF8(strUpdateDetail)
                blnCheckExec = objDAL.ExecNonQuery(strUpdateDetail, False)
                lst_CheckTrx.Add(blnCheckExec)
            Next

            blnCheck = fcnUpdateTrailerFile(strTrailerFile, objDAL, False)
            lst_CheckTrx.Add(blnCheck)

            ' Results are checked only here, so a failed insert does not stop the remaining lines
            ' from being attempted.
            If lst_CheckTrx.Contains(False) Then
                objDAL.RollbackTransaction("T1")
                Return False
            Else
                objDAL.CommitTransaction()
                Return True
            End If
        Catch ex As Exception
            ' Any exception, such as a line too short for its fields or non-numeric money text,
            ' undoes the whole file.
            objDAL.RollbackTransaction("T1")
            subWriteLog("objCom.fcnUpdateDataWarningFile2DB", strFileName, ex.Message)
            Return False
        End Try
    End Function

#End Region
End Class
