' Declares the designer half of the communication window: the disposal override, the WithEvents
' controls, and form-wide state shared by every method of the class. The flags, DAL instances,
' data tables, background-processing workers and threads are only declared here and hold Nothing
' or their initial values until assigned. A kernel32 SetSystemTime import lets the form set the
' machine clock from a SYSTEMTIME value.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading
Imports System.ServiceProcess
Imports System.TimeZoneInfo

Imports Common.ClsCITAD

Imports DBTools.DAL
Imports IBPSCommunication.ClsSystem
Imports FormCommon.Common
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call (disposing True); on
        ' the finalizer path they may already be collected, so they are left untouched.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in both cases so the window handle and base form resources are freed
        ' even when components is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods of this class handle timer ticks, menu clicks and button presses
    ''' through Handles clauses; reassigning a field moves those handlers to the new object.
    ''' </summary>
    Friend WithEvents TimerLetter As System.Windows.Forms.Timer
    Friend WithEvents mnuViewJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewStatusJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewLogJob As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateVSTQ As System.Windows.Forms.Button
    Friend WithEvents txtMSG_KEY As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtR_CI_ID As System.Windows.Forms.TextBox
    Friend WithEvents txtSerialNo As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents mnuWRITELOGTEST As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerRefreshMsgSend As System.Windows.Forms.Timer
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents rdbManual As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAuto As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Two parallel grid column sets follow; the second, suffixed 1, carries FILE_STATUS_CODE where
    ''' the first has FILE_KEY and FILE_DIR.
    ''' </summary>
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TRX_FILE_NAME As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_TYPE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESCRIPTION_V As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESCRIPTION_E As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_SIZE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_STATUS_EN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_KEY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_DIR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TRX_FILE_NAME1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_TYPE1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESCRIPTION_V1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DESCRIPTION_E1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_SIZE1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_STATUS1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_STATUS_EN1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FILE_STATUS_CODE As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Windows time zone identifier, usable with FindSystemTimeZoneById from the imported
    ''' TimeZoneInfo members.
    ''' </summary>
    Private Const _TIME_ZONE_ID As String = "SE Asia Standard Time"

    Dim clsDALQueue As DBTools.DAL
    Dim clsDALFileDownload As DBTools.DAL

    Dim dtOptionAuto As System.Data.DataTable

    Dim dtQueue As System.Data.DataTable
    Dim dtResult As System.Data.DataTable

    Dim isAutoSend As Boolean
    Dim isAutoRecv As Boolean
    Dim isAutoSendRecv As Boolean
    Dim isAuto As Boolean = False
    Dim sAUTO_TYPE As String = "00"
    ''' <summary>
    ''' Both intervals are Const, so they are fixed at compile time and changing either needs a
    ''' rebuild.
    ''' </summary>
    Const autoConnectTime As Integer = 20  '20s phai connect 1 lan
    Const FileRefreshTime As Integer = 20
    ''' <summary>
    ''' These booleans start True, unlike isConnectRPC and isConnectDBGateway, which start False;
    ''' code reading them before any assignment sees these defaults.
    ''' </summary>
    Dim isGettingMessage As Boolean = True
    Dim isGettingMessageSent As Boolean = True
    Dim fVer As FrmVersionConfig
    Dim DUN As LDial
    Dim isCore2CI As Boolean = True
    Dim isResult2Core As Boolean = True
    Dim isCI2Core As Boolean = True
    Dim isCIRecon2Core As Boolean = True
    Dim isCIRescode2Core As Boolean = True
    Dim isCIExport2Core As Boolean = True
    ''' <summary>
    ''' Worker and Thread fields start as Nothing, so any use must follow their creation or check
    ''' for Nothing first.
    ''' </summary>
    Dim objConnectRPC As BackGroundProcessingX
    Dim objMsgQueue As BackGroundProcessingX
    Dim objMsgSent As BackGroundProcessingX
    Dim objMsgSend As BackGroundProcessingX
    Dim objFileDownload As BackGroundProcessingX
    Dim objFileProcess As BackGroundProcessingX

    Dim objCore2CI As BackGroundProcessingX
    Dim objCI2Core As BackGroundProcessingX
    Dim objCIRecon2Core As BackGroundProcessingX
    Dim objCIRescode2Core As BackGroundProcessingX
    Dim objCIExport2Core As BackGroundProcessingX
    Dim mThreadDownLoadFile As Thread
    Dim mThreadProcessFile As Thread
    Dim mThreadProcessSend As Thread

    Dim mThreadCore2CI As Thread
    Dim mThreadResult2Core As Thread
    Dim mThreadCI2Core As Thread
    Dim mThreadRecon2Core As Thread

    Dim iCouter As Integer
    Dim iCouter2 As Integer
    Dim isConnectRPC As Boolean = False
    Dim isProcessConnectRPC As Boolean = True
    Dim isConnectDBGateway As Boolean = False

    Dim isProcessFile As Boolean = True
    Dim isDownLoadFile As Boolean = True
    Dim isProcessSend As Boolean = True

    Dim isExistFileQueueError As Boolean = False

    Dim sDialName As String = "IBPS_Dialup"
    Dim flog As frmViewLog
    Dim fSeach As FrmSearch
    Dim fUpdate As FrmUpdateFile
    Dim dtAuto As DataTable
    Dim fDelete As frmDeleteData
    Dim fBackup As frmBackup
    Private _TRX_DATE As String = ""
    Private _dgvMsgQueue_datasource As DataTable

    Dim isLetterCI2Core As Boolean = True
    Dim isLetterCore2CI As Boolean = True
    ''' <summary>
    ''' These two workers use BackGroundProcessingY rather than the BackGroundProcessingX type used
    ''' by the other workers.
    ''' </summary>
    Dim objLetterCI2Core As BackGroundProcessingY
    Dim objLetterCore2CI As BackGroundProcessingY
    ''' <summary>
    ''' SetSystemTime treats the SYSTEMTIME as UTC, not local time. ByRef passes the structure by
    ''' address as the API expects. SetLastError lets a False result be explained through
    ''' Marshal.GetLastWin32Error, for example when the process lacks the system-time privilege.
    ''' </summary>
    <DllImport("kernel32.dll", EntryPoint:="SetSystemTime", SetLastError:=True)> _
    Public Shared Function SetSystemTime(ByRef theDateTime As SYSTEMTIME) As Boolean
    End Function

    ''' <summary>
    ''' InitializeComponent must run first so the WithEvents fields hold their controls before any
    ''' load or handler code touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
