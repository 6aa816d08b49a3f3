''' <summary>
''' Shows a message that closes itself: once Load enables Timer1, each tick adds one to a counter,
''' and the form closes when the count reaches iInterval (15 by default), or sooner through
''' btnChoose. setInterval turns milliseconds into whole thousands, so 15000 gives 15.
''' </summary>
Public Class FrmMessage
    Dim iCount As Integer
    Dim iInterval As Integer = 15

    Public Sub setInterval(ByVal iMilliseconds As Integer)
        iInterval = CInt(iMilliseconds / 1000)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        iCount += 1
        If iCount = iInterval Then
            iCount = 0
            Me.Close()
        End If
    End Sub

    Private Sub FrmMessage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = True
    End Sub

    Private Sub btnChoose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChoose.Click
        Me.Close()
    End Sub
End Class
