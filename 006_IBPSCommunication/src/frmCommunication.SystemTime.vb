Imports System.Runtime.InteropServices

Partial Public Class frmCommunication

    ''' <summary>Source name this form writes into its log lines.</summary>
    Private Const ClassName As String = "frmCommunication"

    ''' <summary>
    ''' The kernel32 SYSTEMTIME that SetSystemTime takes (UTC), field for field.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure SYSTEMTIME
        Public wYear As Short
        Public wMonth As Short
        Public wDayOfWeek As Short
        Public wDay As Short
        Public wHour As Short
        Public wMinute As Short
        Public wSecond As Short
        Public wMilliseconds As Short
    End Structure

End Class
