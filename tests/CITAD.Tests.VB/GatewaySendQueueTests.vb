Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports IBPSCommunication

''' <summary>
''' The gateway's send queue as its main window shows it (tab "Lệnh chờ gửi"): the total, and the
''' buttons that move a message in the send order.
''' </summary>
Public Class GatewaySendQueueTests
    Implements IClassFixture(Of DisplayFixture)

    <Fact>
    Public Sub QueueShowsItsTotalAndTheMoveButtonsReorderIt()
        Dim sDir As String = Path.Combine(Path.GetTempPath(), "citad_queue_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(sDir)
        WriteDBConfig(Path.Combine(sDir, "DBConfig.ini"), "CITAD")
        Dim sCwd As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = sDir
        Dim sKey As String = "QT" & Now.ToString("HHmmssff")
        Using db = OpenDatabase("CITAD"), frm As New frmCommunication()
            Try
                Assert.True(frm.fcnConnectDB())
                Run("subGetBankInfo")
                Dim sDate As String = CStr(Field("gTRX_DATE"))
                For i As Integer = 1 To 3
                    Sql(db, "INSERT INTO TBLMESSAGE_QUEUE (MSG_KEY, TRX_TYPE, SERIAL_NO, TRX_DATE, MSG_CONTENT, PROCESS, PRIORITY, SQ, R_CI_ID) VALUES (:p0, '201001', :p1, :p2, 'IBPS', 'F', 1, :p3, 1101014)",
                        sKey & i, "0000000" & i, sDate, sDate & "09000" & i)
                Next
                ' The binding context that the shown window gives its grids.
                frm.BindingContext = New BindingContext()
                frm.subViewMsgInQueue()
                Dim dgv As DataGridView = CType(GetType(frmCommunication).GetProperty("dgvMsgQueue", ANY).GetValue(frm), DataGridView)
                Dim keys = Function() dgv.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("MSG_KEY").Value)).Where(Function(k) k.StartsWith(sKey)).ToArray()
                Assert.Equal(dgv.Rows.Count & "/" & dgv.Rows.Count, CType(GetType(frmCommunication).GetProperty("lblMsgQueueTotal", ANY).GetValue(frm), Label).Text)
                Assert.Equal({sKey & 1, sKey & 2, sKey & 3}, keys())
                ' The first of them goes to the bottom (Xuống cuối), then one place up (Lên trên), as
                ' the operator picks it and presses the buttons.
                Dim pick = Sub() dgv.CurrentCell = dgv.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("MSG_KEY").Value) = sKey & 1).Cells("MSG_KEY")
                pick()
                frm.subMoveRowOnBottom()
                Assert.Equal({sKey & 2, sKey & 3, sKey & 1}, keys())
                pick()
                frm.subMoveRowToPrevious()
                Assert.Equal({sKey & 2, sKey & 1, sKey & 3}, keys())
            Finally
                Environment.CurrentDirectory = sCwd
                Sql(db, "DELETE FROM TBLMESSAGE_QUEUE WHERE MSG_KEY LIKE :p0", sKey & "%")
                Directory.Delete(sDir, True)
            End Try
        End Using
    End Sub
End Class
