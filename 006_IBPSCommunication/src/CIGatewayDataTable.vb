' Defines a DataTable subclass whose constructor lays down a fixed schema of 46 string columns
' through the private TableAddColumn helper, one call per column in ordinal order. Every column is
' nullable, carries its name as its caption and has a maximum length, which DataTable enforces
' when string values are stored. Up to TYPE_FLAG, the column set is identical to
' CIGatewayAddDataTable's. TYPE_FLAG is the last column here, so the two tables differ only by
' that class's CONTENT_EX.
Imports System.Data

Public Class CIGatewayDataTable
    Inherits DataTable

    ''' <summary>
    ''' Ordinals follow call order: CHECK_CODE is 0 and TYPE_FLAG is 45. Any code that reads columns
    ''' by index relies on this sequence.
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
        ' AMOUNT is held as text of up to 44 characters rather than as a numeric type, so any
        ' arithmetic on it needs a conversion by the caller.
        Call TableAddColumn(Me, "AMOUNT", GetType(String), 44, True, "AMOUNT")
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
        ' TYPE_FLAG has length 1, the narrowest column; a two-character value would be refused
        ' when a row is filled.
        Call TableAddColumn(Me, "TYPE_FLAG", GetType(String), 1, True, "TYPE_FLAG")

    End Sub

    ''' <summary>
    ''' Local copy of the column builder. It works on whatever table is passed, but every call here
    ''' passes Me.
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
                .Caption = sColumnName

                ' Comparing the type's ToString with "System.String" means only string columns get
                ' a length limit; for a non-string type, ColumnLength has no effect.
                If ColumnType.ToString = "System.String" Then
                    .MaxLength = ColumnLength
                End If

                ' is_NULL maps straight onto AllowDBNull; with True passed on every call, no
                ' column here rejects DBNull.
                If is_NULL = True Then
                    .AllowDBNull = True
                Else
                    .AllowDBNull = False
                End If

                ' The caption is replaced only by a title with visible characters. Since the
                ' constructor passes each name as its own title, the caption ends up equal to the
                ' name either way.
                If Trim$(sColumnTitle) <> "" Then
                    .Caption = sColumnTitle
                End If
            End With
            tMyTable.Columns.Add(tColumn)
        Catch ex As Exception
            ' On error the message is shown and the method returns normally, so a failed column
            ' leaves a gap in the schema rather than stopping construction.
            MsgBox(ex.Message)
        End Try
        tColumn.Dispose()
    End Sub

End Class
