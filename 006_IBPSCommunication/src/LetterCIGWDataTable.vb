' Defines a DataTable subclass that, when constructed, adds 26 nullable string columns with fixed
' maximum lengths through its private TableAddColumn helper. Alongside its own fields it keeps a
' group of columns suffixed _ORG, such as TRX_TYPE_ORG and AMOUNT_ORG. Their lengths match the
' like-named columns of CIGatewayDataTable, for example 80 for RELATION_NO_ORG as for RELATION_NO.
Imports System.Data

Public Class LetterCIGWDataTable
    Inherits DataTable

    ''' <summary>
    ''' Columns take ordinals in call order, from CHECK_CODE at 0 to FILE_NAME at 25, so inserting a
    ''' call here shifts every later index.
    ''' </summary>
    Public Sub New()
        Call TableAddColumn(Me, "CHECK_CODE", GetType(String), 4, True, "CHECK_CODE")
        Call TableAddColumn(Me, "CREATE_FILE_RESULT_FLAG", GetType(String), 2, True, "CREATE_FILE_RESULT_FLAG")
        Call TableAddColumn(Me, "TRX_TYPE", GetType(String), 12, True, "TRX_TYPE")
        Call TableAddColumn(Me, "SD_TIME", GetType(String), 28, True, "SD_TIME")
        Call TableAddColumn(Me, "RESPONSE_CODE", GetType(String), 8, True, "RESPONSE_CODE")
        Call TableAddColumn(Me, "SERIAL_NO", GetType(String), 16, True, "SERIAL_NO")
        Call TableAddColumn(Me, "O_CI_CODE", GetType(String), 24, True, "O_CI_CODE")
        Call TableAddColumn(Me, "R_CI_CODE", GetType(String), 24, True, "R_CI_CODE")
        Call TableAddColumn(Me, "TRX_DATE", GetType(String), 16, True, "TRX_DATE")
        ' LETTER_CONTENT gets the 420 length used for CONTENT in the gateway tables.
        Call TableAddColumn(Me, "LETTER_CONTENT", GetType(String), 420, True, "LETTER_CONTENT")
        Call TableAddColumn(Me, "TRX_TYPE_ORG", GetType(String), 12, True, "TRX_TYPE_ORG")
        Call TableAddColumn(Me, "RELATION_NO_ORG", GetType(String), 80, True, "RELATION_NO_ORG")
        Call TableAddColumn(Me, "O_CI_CODE_ORG", GetType(String), 24, True, "O_CI_CODE_ORG")
        Call TableAddColumn(Me, "R_CI_CODE_ORG", GetType(String), 24, True, "R_CI_CODE_ORG")
        Call TableAddColumn(Me, "O_INDIRECT_ORG", GetType(String), 24, True, "O_INDIRECT_ORG")
        Call TableAddColumn(Me, "R_INDIRECT_ORG", GetType(String), 24, True, "R_INDIRECT_ORG")
        Call TableAddColumn(Me, "TRX_DATE_ORG", GetType(String), 16, True, "TRX_DATE_ORG")
        Call TableAddColumn(Me, "SERIAL_NO_ORG", GetType(String), 16, True, "SERIAL_NO_ORG")
        Call TableAddColumn(Me, "CURRENCY_ORG", GetType(String), 6, True, "CURRENCY_ORG")
        Call TableAddColumn(Me, "AMOUNT_ORG", GetType(String), 44, True, "AMOUNT_ORG")
        Call TableAddColumn(Me, "EX_E_SIGN", GetType(String), 400, True, "EX_E_SIGN")
        Call TableAddColumn(Me, "MAC", GetType(String), 28, True, "MAC")
        Call TableAddColumn(Me, "APPR_ID", GetType(String), 32, True, "APPR_ID")
        Call TableAddColumn(Me, "APPR_TIME", GetType(String), 28, True, "APPR_TIME")
        Call TableAddColumn(Me, "CREATE_TIME", GetType(String), 28, True, "CREATE_TIME")
        Call TableAddColumn(Me, "FILE_NAME", GetType(String), 50, True, "FILE_NAME")
    End Sub

    ''' <summary>
    ''' Adds one column per call to tMyTable, which the constructor always passes as Me.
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

                ' Only string columns receive MaxLength; every column here is a string, so each
                ' listed length applies.
                If ColumnType.ToString = "System.String" Then
                    .MaxLength = ColumnLength
                End If

                If is_NULL = True Then
                    .AllowDBNull = True
                Else
                    .AllowDBNull = False
                End If

                If Trim$(sColumnTitle) <> "" Then
                    .Caption = sColumnTitle
                End If
            End With
            ' A duplicate name or any other failure here is caught below and shown in a message
            ' box, leaving the table one column short while construction continues.
            tMyTable.Columns.Add(tColumn)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        tColumn.Dispose()
    End Sub

End Class
