''' <summary>
''' One field of a message layout (tblTransactionMessageFormat): its column name, type (AN, N ...),
''' width in the fixed-width message and whether it holds money ("T"/"F").
''' </summary>
Public Class clsField
    Public FieldName As String
    Public FieldType As String
    Public FieldSize As Integer
    Public MoneyField As String = "F"

    Public Sub New()
    End Sub

    Public Sub New(ByVal sFieldName As String, ByVal sFieldType As String, ByVal iFieldSize As Integer, ByVal sMoneyField As String)
        FieldName = sFieldName
        FieldType = sFieldType
        FieldSize = iFieldSize
        MoneyField = sMoneyField
    End Sub
End Class
