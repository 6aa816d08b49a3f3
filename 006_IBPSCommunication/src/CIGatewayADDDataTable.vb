' Defines a DataTable subclass whose constructor builds a fixed schema of 47 string columns by
' calling the private TableAddColumn helper once per column. Each column is nullable and capped at
' a maximum length. The columns match CIGatewayDataTable's in name, length and order, with one
' extra CONTENT_EX column of length 6000 at the end. A new instance holds no rows; callers fill
' rows against this schema, and the DataTable refuses any string longer than its column's
' MaxLength.
Imports System.Data

Public Class CIGatewayAddDataTable
    Inherits DataTable

    ''' <summary>
    ''' Call order fixes each column's ordinal, so CHECK_CODE is column 0 and CONTENT_EX is column
    ''' 46. Every call passes the column name again as the title and True for nullability, so each
    ''' caption equals its name and every column accepts DBNull.
    ''' </summary>
    Public Sub New()
        Call TableAddColumn(Me, "CHECK_CODE", GetType(String), 4, True, "CHECK_CODE")
        Call TableAddColumn(Me, "CREATE_FILE_RESULT_FLAG", GetType(String), 2, True, "CREATE_FILE_RESULT_FLAG")
        Call TableAddColumn(Me, "FILE_NAME_RESULT", GetType(String), 50, True, "FILE_NAME_RESULT")
        Call TableAddColumn(Me, "TRX_TYPE", GetType(String), 12, True, "TRX_TYPE")
        Call TableAddColumn(Me, "ERR_STATUS", GetType(String), 8, True, "ERR_STATUS")
        Call TableAddColumn(Me, "SD_TIME", GetType(String), 28, True, "SD_TIME")
        Call TableAddColumn(Me, "RESPONSE_CODE", GetType(String), 8, True, "RESPONSE_CODE")
        Call TableAddColumn(Me, "SERIAL_NO", GetType(String), 16, True, "SERIAL_NO")
        Call TableAddColumn(Me, "O_CI_CODE", GetType(String), 24, True, "O_CI_CODE")
        Call TableAddColumn(Me, "R_CI_CODE", GetType(String), 24, True, "R_CI_CODE")
        Call TableAddColumn(Me, "O_INDIRECT_CODE", GetType(String), 24, True, "O_INDIRECT_CODE")
        Call TableAddColumn(Me, "R_INDIRECT_CODE", GetType(String), 24, True, "R_INDIRECT_CODE")
        Call TableAddColumn(Me, "FEE_CI_CODE", GetType(String), 24, True, "FEE_CI_CODE")
        Call TableAddColumn(Me, "TRX_DATE", GetType(String), 16, True, "TRX_DATE")
        Call TableAddColumn(Me, "BALANCE_TIME", GetType(String), 28, True, "BALANCE_TIME")
        Call TableAddColumn(Me, "CURRENCY", GetType(String), 6, True, "CURRENCY")
        Call TableAddColumn(Me, "AMOUNT", GetType(String), 44, True, "AMOUNT")
        ' Lengths are character limits on the stored string; for example, a 141-character SD_NAME
        ' would exceed the 140 set here when a row is filled.
        Call TableAddColumn(Me, "SD_NAME", GetType(String), 140, True, "SD_NAME")
        Call TableAddColumn(Me, "SD_ADDR", GetType(String), 200, True, "SD_ADDR")
        Call TableAddColumn(Me, "SD_ACCNT", GetType(String), 50, True, "SD_ACCNT")
        Call TableAddColumn(Me, "RV_NAME", GetType(String), 140, True, "RV_NAME")
        Call TableAddColumn(Me, "RV_ADDR", GetType(String), 200, True, "RV_ADDR")
        Call TableAddColumn(Me, "RV_ACCNT", GetType(String), 50, True, "RV_ACCNT")
        Call TableAddColumn(Me, "CONTENT", GetType(String), 420, True, "CONTENT")
        Call TableAddColumn(Me, "OPERT1", GetType(String), 4, True, "OPERT1")
        Call TableAddColumn(Me, "OPERT2", GetType(String), 6, True, "OPERT2")
        Call TableAddColumn(Me, "FILE_NAME", GetType(String), 50, True, "FILE_NAME")
        Call TableAddColumn(Me, "RELATION_NO", GetType(String), 80, True, "RELATION_NO")
        Call TableAddColumn(Me, "SD_IDENTIFY", GetType(String), 50, True, "SD_IDENTIFY")
        Call TableAddColumn(Me, "RV_IDENTIFY", GetType(String), 50, True, "RV_IDENTIFY")
        Call TableAddColumn(Me, "AUTHORIZED", GetType(String), 2, True, "AUTHORIZED")
        Call TableAddColumn(Me, "FEE_FLAG", GetType(String), 2, True, "FEE_FLAG")
        Call TableAddColumn(Me, "REFERENCE", GetType(String), 100, True, "REFERENCE")
        Call TableAddColumn(Me, "TAX_CODE", GetType(String), 26, True, "TAX_CODE")
        Call TableAddColumn(Me, "SD_CODE", GetType(String), 40, True, "SD_CODE")
        Call TableAddColumn(Me, "RV_CODE", GetType(String), 40, True, "RV_CODE")
        Call TableAddColumn(Me, "EX_E_SIGN", GetType(String), 400, True, "EX_E_SIGN")
        Call TableAddColumn(Me, "OPTIONCODE", GetType(String), 30, True, "OPTIONCODE")
        Call TableAddColumn(Me, "MSG_REASON", GetType(String), 420, True, "MSG_REASON")
        Call TableAddColumn(Me, "ORIG_ID", GetType(String), 32, True, "ORIG_ID")
        Call TableAddColumn(Me, "CONFIRM_ID", GetType(String), 32, True, "CONFIRM_ID")
        Call TableAddColumn(Me, "APPR_ID", GetType(String), 32, True, "APPR_ID")
        Call TableAddColumn(Me, "CREATE_TIME", GetType(String), 28, True, "CREATE_TIME")
        Call TableAddColumn(Me, "APPR_TIME", GetType(String), 28, True, "APPR_TIME")
        Call TableAddColumn(Me, "MAC", GetType(String), 28, True, "MAC")
        Call TableAddColumn(Me, "TYPE_FLAG", GetType(String), 1, True, "TYPE_FLAG")
        ' CONTENT_EX is the only column not in CIGatewayDataTable, and at 6000 it is far wider
        ' than the 420 given to CONTENT and MSG_REASON.
        Call TableAddColumn(Me, "CONTENT_EX", GetType(String), 6000, True, "CONTENT_EX")
    End Sub

    ''' <summary>
    ''' Builds one DataColumn from the arguments and appends it to tMyTable; the constructor always
    ''' passes Me, so the columns land on this instance.
    ''' </summary>
    Private Sub TableAddColumn(ByVal tMyTable As DataTable, _
                               ByVal sColumnName As String, _
                               ByVal ColumnType As System.Type, _
                               Optional ByVal ColumnLength As Integer = 0, _
                               Optional ByVal is_NULL As Boolean = True, _
                               Optional ByVal sColumnTitle As String = "")
        Dim tColumn As New DataColumn
        Try
            With tColumn
                .ColumnName = sColumnName
                .DataType = ColumnType
                ' Caption starts as the column name, so a blank title still leaves a readable
                ' caption.
                .Caption = sColumnName

                ' MaxLength is applied only when the type's full name is System.String, so a
                ' length passed with any other type is ignored.
                If ColumnType.ToString = "System.String" Then
                    .MaxLength = ColumnLength
                End If

                If is_NULL = True Then
                    .AllowDBNull = True
                Else
                    .AllowDBNull = False
                End If

                ' Titles that are empty or all spaces fail this test after Trim$; for example, a
                ' title of two spaces keeps the caption as sColumnName.
                If Trim$(sColumnTitle) <> "" Then
                    .Caption = sColumnTitle
                End If
            End With
            ' Adding fails if the table already has a column of this name, and that error lands in
            ' the Catch below.
            tMyTable.Columns.Add(tColumn)
        Catch ex As Exception
            ' Any failure is shown in a message box instead of being thrown, so the constructor
            ' goes on and the table is left without that column.
            MsgBox(ex.Message)
        End Try
        tColumn.Dispose()
    End Sub

End Class
