' Runs a long console-logging loop on a background thread through a component-model worker and
' reports how it ended in message boxes. A caller starts a worker with startBackgroundTask and may
' stop it with cancelBackgroundTask. Only the internal BackgroundWorker1 has its DoWork and
' RunWorkerCompleted events wired here, so the loop runs only when that worker is the one passed
' in. isProcessing becomes True only after the loop runs to its end.
Imports System.ComponentModel
Imports System.Threading

Public Class BackgroundWorker
    Private WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
    Private WithEvents objBW As System.ComponentModel.BackgroundWorker
    Private isProcessing As Boolean

    Public Sub subRun()
        isProcessing = False
        Dim intI As Integer = 0
        ' The bounds are inclusive, so the loop writes 10001 timestamp lines and checks the
        ' field's CancellationPending on each pass; cancelling exits before isProcessing is set to
        ' True.
        For intI = 0 To 10000
            Console.WriteLine("subSend" & Now.ToString)
            If BackgroundWorker1.CancellationPending Then Exit Sub
        Next
        Console.WriteLine("subSend" & Now.ToString)
        isProcessing = True
    End Sub


    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Try
            Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)
            ' Cancellation is checked here, before subRun starts, and again inside the loop of subRun.
            If worker.CancellationPending = True Then
                ' The RunWorkerCompleted event reports the cancellation once the worker stops.
                e.Cancel = True
            Else
                e.Cancel = False
                subRun()
                ' A cancellation requested while subRun was running is reported as Cancelled
                ' instead of a normal finish.
                If worker.CancellationPending Then e.Cancel = True
            End If

        Catch ex As Exception
            ' Exceptions are caught here, so they appear in this box rather than as e.Error in
            ' RunWorkerCompleted.
            MsgBox(ex.Message & "1")
        End Try
    End Sub

    Public Sub startBackgroundTask(ByVal sender As System.ComponentModel.BackgroundWorker)
        Try
            If TypeOf (sender) Is System.ComponentModel.BackgroundWorker Then
                sender.RunWorkerAsync()
            End If

        Catch ex As Exception
            MsgBox(ex.Message & "2")
        End Try
    End Sub

    Public Sub cancelBackgroundTask(ByVal sender As System.ComponentModel.BackgroundWorker)
        Try
            If TypeOf (sender) Is System.ComponentModel.BackgroundWorker Then
                Thread.Sleep(100)
                ' CancelAsync throws InvalidOperationException unless WorkerSupportsCancellation
                ' is True, so it is set first.
                sender.WorkerSupportsCancellation = True
                sender.CancelAsync()
                ' Reports cancellation at once only when the worker is not running; otherwise the
                ' RunWorkerCompleted event reports it when the worker stops.
                If Not sender.IsBusy Then
                    Dim cancel As New RunWorkerCompletedEventArgs(sender, Nothing, True)
                    BackgroundWorker1_RunWorkerCompleted(sender, cancel)
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message & "21")
        End Try
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Try

            ' Cancellation is checked before Error, so a cancelled run never shows the error
            ' message.
            If (e.Cancelled) Then
                MessageBox.Show("Operation was canceled")
            ElseIf (e.Error IsNot Nothing) Then
                Dim msg As String = String.Format("An error occurred: {0}", e.Error.Message)
                MessageBox.Show(msg)

            ElseIf (TypeOf (sender) Is System.ComponentModel.BackgroundWorker) Then

            End If
        Catch ex As Exception
            MsgBox(ex.Message & "3")
        Finally
            ' objBW is cleared after every completion, whether or not an exception was caught.
            If objBW IsNot Nothing Then objBW = Nothing
        End Try
    End Sub


End Class
