' Runs a caller-supplied delegate over and over on a timer, handing each run to a BackgroundWorker
' so the timer tick itself returns quickly. RunBackground stores the delegate and the run count
' and starts the timer. Each tick either stops the timer once the count reaches zero, or counts
' down and starts the worker if it is idle. The worker calls RunMethod, which runs the delegate. A
' LoopType of 0 means the loop has no limit. The first class marshals the delegate onto a parent
' form's thread and can be paused; the X and Y variants run it directly on the worker thread.
Imports Common.CommonUsing
Public Class BackGroundProcessing
    ''Chuong trinh ho tro BackGround
    ''Giai quyet van de UI bi treo khi chay cac chuong trinh nen phuc tap

    Public Delegate Sub DelegateMethod()
    ''' <summary>
    ''' Set by RunBackground and read on the worker thread in RunMethod.
    ''' </summary>
    Private myMethod As DelegateMethod
    Private WithEvents bgw As New System.ComponentModel.BackgroundWorker
    Private WithEvents tm As New Timer
    ''' <summary>
    ''' The delegate is marshalled to this form's thread when it is called from another thread.
    ''' </summary>
    Private myParentForm As Form 'Bien luu tru form cha
    ''' <summary>
    ''' Remaining runs when myLoopTYpe is nonzero; tm_Tick stops the timer when it reaches zero. A
    ''' negative LoopType counts away from zero, so the loop never ends on its own.
    ''' </summary>
    Private myCounter As Integer
    Private myLoopTYpe As Integer
    ''' <summary>
    ''' False only while the delegate is executing, so tm_Tick does not count down during that time.
    ''' </summary>
    Private RunFlag As Boolean = False 'co bao hoa
    ''Phuong thuc chay Background Process
    ''0:Vo han
    Public Function RunBackground(ByVal inputForm As Form, ByVal mydelegate As DelegateMethod, ByVal LoopType As Integer, Optional ByVal priodTime As Integer = 100) As Integer
        ' Nothing runs here; the first run comes on the first tick, priodTime milliseconds later.
        ' Calling this again resets the count.
        myMethod = mydelegate
        myParentForm = inputForm
        myCounter = LoopType
        myLoopTYpe = LoopType
        RunFlag = True

        tm.Interval = priodTime
        tm.Enabled = True
    End Function
    Private Sub RunMethod()
        RunFlag = False
        ' This runs on the worker thread, so Invoke is normally taken. It blocks until the
        ' delegate finishes on the form's thread, which keeps the worker busy for that whole time.
        If myParentForm.InvokeRequired Then
            myParentForm.Invoke(myMethod)
        Else
            myMethod.Invoke()
        End If
        RunFlag = True
    End Sub

    Private Sub bgw_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork
        RunMethod()
    End Sub

    Private Sub tm_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tm.Tick
        ' Trace for LoopType 3 with quick runs: three ticks take the counter 3→2→1→0 and start
        ' three runs, and the fourth tick sees zero and stops the timer. LoopType 0 never enters
        ' this branch.
        If myCounter = 0 And Not myLoopTYpe = 0 Then
            tm.Enabled = False
        Else
            ' A tick that finds the worker busy still counts down unless the delegate is mid-call,
            ' so fewer than LoopType runs can happen.
            If Not myLoopTYpe = 0 And RunFlag = True Then
                myCounter = myCounter - 1
            End If
            If Not bgw.IsBusy Then
                bgw.RunWorkerAsync()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Stops the ticks without resetting the counter; a run already on the worker still finishes.
    ''' </summary>
    Public Sub Pause()
        tm.Enabled = False
    End Sub

    Public Sub UnPause()
        tm.Enabled = True
    End Sub
End Class

''' <summary>
''' The same timer loop without a parent form: the delegate runs on the worker thread, so any
''' control access inside it must be marshalled by the delegate itself.
''' </summary>
Public Class BackGroundProcessingX
    Public Delegate Sub DelegateMethod()
    Private myMethod As DelegateMethod
    Private WithEvents bgw As New System.ComponentModel.BackgroundWorker
    Private WithEvents tm As New Timer

    Private myCounter As Integer
    Private myLoopTYpe As Integer
    Private RunFlag As Boolean = False 'co bao hoa
    ''Phuong thuc chay Background Process
    ''0:Vo han
    Public Function RunBackground(ByVal mydelegate As DelegateMethod, ByVal LoopType As Integer, Optional ByVal priodTime As Integer = 100) As Integer
        myMethod = mydelegate
        myCounter = LoopType
        myLoopTYpe = LoopType
        RunFlag = True

        tm.Interval = priodTime
        tm.Enabled = True
    End Function
    Private Sub RunMethod()
        myMethod.Invoke()
    End Sub

    Private Sub bgw_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork
        RunMethod()
    End Sub

    Private Sub tm_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tm.Tick
        If myCounter = 0 And Not myLoopTYpe = 0 Then
            tm.Enabled = False
        Else
            ' RunFlag stays True here, so only counted ticks that find the worker idle decrement;
            ' ticks skipped because the worker is busy do not.
            If Not myLoopTYpe = 0 And RunFlag = True And Not bgw.IsBusy Then
                myCounter = myCounter - 1
            End If
            If Not bgw.IsBusy Then
                bgw.RunWorkerAsync()
            End If
        End If

    End Sub
End Class

''' <summary>
''' Behaves the same as BackGroundProcessingX; it gives a second, independent timer and worker pair.
''' </summary>
Public Class BackGroundProcessingY
    Public Delegate Sub DelegateMethod()
    Private myMethod As DelegateMethod
    Private WithEvents bgw As New System.ComponentModel.BackgroundWorker
    Private WithEvents tm As New Timer

    Private myCounter As Integer
    Private myLoopTYpe As Integer
    Private RunFlag As Boolean = False 'co bao hoa
    ''Phuong thuc chay Background Process
    ''0:Vo han
    Public Function RunBackground(ByVal mydelegate As DelegateMethod, ByVal LoopType As Integer, Optional ByVal priodTime As Integer = 100) As Integer
        myMethod = mydelegate
        myCounter = LoopType
        myLoopTYpe = LoopType
        RunFlag = True

        tm.Interval = priodTime
        tm.Enabled = True
    End Function
    Private Sub RunMethod()
        myMethod.Invoke()
    End Sub

    Private Sub bgw_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgw.DoWork
        RunMethod()
    End Sub

    Private Sub tm_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tm.Tick
        If myCounter = 0 And Not myLoopTYpe = 0 Then
            tm.Enabled = False
        Else
            If Not myLoopTYpe = 0 And RunFlag = True And Not bgw.IsBusy Then
                myCounter = myCounter - 1
            End If
            If Not bgw.IsBusy Then
                bgw.RunWorkerAsync()
            End If
        End If

    End Sub
End Class
