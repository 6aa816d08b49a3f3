' Stand-in for co_fwfml32.dll: the field table (generated from the central server's FML32 field
' definitions) that Common.mdlIBPS_Tux reads and writes. Only the four fields the gateway uses.
' The numbers are this stand-in's own; the folder-based server stand-in reads them from here.
Namespace Bea.Tuxedo.Autogen
    Public Class co_fwfml32
        ' FML32 field ids: field number 101..104, type FLD_STRING (5) in the top bits.
        Public Const ROUTING_CODE As Integer = (5 << 25) Or 101
        Public Const ERROR_CODE As Integer = (5 << 25) Or 102
        Public Const [OPTION] As Integer = (5 << 25) Or 103
        Public Const DATA As Integer = (5 << 25) Or 104
    End Class
End Namespace
