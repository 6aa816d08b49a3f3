Partial Public Class frmCommunication
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.STAThread()> _
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCommunication))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitFile = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgvFileQueue = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.lblSoFileXuLy = New System.Windows.Forms.Label()
        Me.lblFileQueueTotal = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.dgvFileReceive = New System.Windows.Forms.DataGridView()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.lblSoFileNhan = New System.Windows.Forms.Label()
        Me.lblFileProcessTotal = New System.Windows.Forms.Label()
        Me.tsbControl = New System.Windows.Forms.ToolStrip()
        Me.tsbExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbConnect = New System.Windows.Forms.ToolStripButton()
        Me.tsbDisConnect = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbConfig = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSend = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.lblTRX_DATE = New System.Windows.Forms.ToolStripLabel()
        Me.txtTRX_DATE = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tabData = New System.Windows.Forms.TabControl()
        Me.tclSendData = New System.Windows.Forms.TabPage()
        Me.tabSendData = New System.Windows.Forms.TabControl()
        Me.tabWaiting = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.dgvMsgQueue = New System.Windows.Forms.DataGridView()
        Me.MSG_KEY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SERIAL_NO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SQ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TRX_TYPE_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TRX_TYPE_NAME_EN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.R_CI_CODE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TRX_TYPE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MSG_CONTENT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlMsgControl = New System.Windows.Forms.Panel()
        Me.txtR_CI_ID = New System.Windows.Forms.TextBox()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtMSG_KEY = New System.Windows.Forms.TextBox()
        Me.CreateVSTQ = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrevious = New System.Windows.Forms.Button()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblMsgQueueTotal = New System.Windows.Forms.Label()
        Me.tabResult = New System.Windows.Forms.TabPage()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.dgvMsgResult = New System.Windows.Forms.DataGridView()
        Me.MSG_KEY1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SERIAL_NO1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SQ1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SD_TIME1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TRX_TYPE_NAME1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TRX_TYPE_NAME_EN1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CI_NAME1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRIPTION = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRIPTION_EN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TRX_TYPE1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.rdbManual = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.rdbAuto = New System.Windows.Forms.RadioButton()
        Me.lblMsgSentTotal = New System.Windows.Forms.Label()
        Me.btnRefreshSent = New System.Windows.Forms.Button()
        Me.tclReceiveData = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.pnlFile = New System.Windows.Forms.Panel()
        Me.btnReProcessFile = New System.Windows.Forms.Button()
        Me.btnRefreshFileQueue = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnFileList = New System.Windows.Forms.Button()
        Me.btnUnselect = New System.Windows.Forms.Button()
        Me.btnReceive = New System.Windows.Forms.Button()
        Me.TimerMsg = New System.Windows.Forms.Timer(Me.components)
        Me.TimerFile = New System.Windows.Forms.Timer(Me.components)
        Me.TimerGateway = New System.Windows.Forms.Timer(Me.components)
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuHeThong = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDangNhap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLogoff = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDoiMatKhau = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuPhienBan = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfigDB = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfigDBCITAD = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfigDBGateway = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuConfigGatewayDir = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuKetThuc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuCongViecKhac = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLOG = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileRequireRecv = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuUpdateFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckDBConnectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportIncommingTrxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuVietNam = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEnglish = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOrder = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOrderByFIFO = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOrderByTrx = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHangup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuWRITELOGTEST = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewJob = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewStatusJob = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewLogJob = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTroGiup = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuNoiDung = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.cboAutoOption = New System.Windows.Forms.ComboBox()
        Me.TimerConnect = New System.Windows.Forms.Timer(Me.components)
        Me.TimerLetter = New System.Windows.Forms.Timer(Me.components)
        Me.TimerRefreshMsgSend = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TRX_FILE_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_TYPE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRIPTION_V = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRIPTION_E = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_SIZE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_STATUS_EN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_KEY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_DIR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TRX_FILE_NAME1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_TYPE1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRIPTION_V1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DESCRIPTION_E1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_SIZE1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_STATUS1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_STATUS_EN1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FILE_STATUS_CODE = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SplitFile.Panel1.SuspendLayout()
        Me.SplitFile.Panel2.SuspendLayout()
        Me.SplitFile.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvFileQueue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.dgvFileReceive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel8.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.tsbControl.SuspendLayout()
        Me.tabData.SuspendLayout()
        Me.tclSendData.SuspendLayout()
        Me.tabSendData.SuspendLayout()
        Me.tabWaiting.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.dgvMsgQueue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMsgControl.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.tabResult.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.dgvMsgResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.tclReceiveData.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.pnlFile.SuspendLayout()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitFile
        '
        Me.SplitFile.AccessibleDescription = Nothing
        Me.SplitFile.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitFile, "SplitFile")
        Me.SplitFile.BackgroundImage = Nothing
        Me.SplitFile.Font = Nothing
        Me.SplitFile.Name = "SplitFile"
        '
        'SplitFile.Panel1
        '
        Me.SplitFile.Panel1.AccessibleDescription = Nothing
        Me.SplitFile.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitFile.Panel1, "SplitFile.Panel1")
        Me.SplitFile.Panel1.BackgroundImage = Nothing
        Me.SplitFile.Panel1.Controls.Add(Me.GroupBox1)
        Me.SplitFile.Panel1.Font = Nothing
        '
        'SplitFile.Panel2
        '
        Me.SplitFile.Panel2.AccessibleDescription = Nothing
        Me.SplitFile.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.SplitFile.Panel2, "SplitFile.Panel2")
        Me.SplitFile.Panel2.BackgroundImage = Nothing
        Me.SplitFile.Panel2.Controls.Add(Me.GroupBox4)
        Me.SplitFile.Panel2.Font = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = Nothing
        Me.GroupBox1.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.BackgroundImage = Nothing
        Me.GroupBox1.Controls.Add(Me.dgvFileQueue)
        Me.GroupBox1.Controls.Add(Me.Panel1)
        Me.GroupBox1.Font = Nothing
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'dgvFileQueue
        '
        Me.dgvFileQueue.AccessibleDescription = Nothing
        Me.dgvFileQueue.AccessibleName = Nothing
        Me.dgvFileQueue.AllowUserToAddRows = False
        Me.dgvFileQueue.AllowUserToDeleteRows = False
        Me.dgvFileQueue.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvFileQueue, "dgvFileQueue")
        Me.dgvFileQueue.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvFileQueue.BackgroundImage = Nothing
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFileQueue.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvFileQueue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvFileQueue.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewCheckBoxColumn1, Me.TRX_FILE_NAME, Me.FILE_TYPE, Me.DESCRIPTION_V, Me.DESCRIPTION_E, Me.FILE_SIZE, Me.FILE_STATUS, Me.FILE_STATUS_EN, Me.FILE_KEY, Me.FILE_DIR})
        DataGridViewCellStyle26.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle26.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle26.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle26.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle26.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle26.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvFileQueue.DefaultCellStyle = DataGridViewCellStyle26
        Me.dgvFileQueue.Font = Nothing
        Me.dgvFileQueue.MultiSelect = False
        Me.dgvFileQueue.Name = "dgvFileQueue"
        Me.dgvFileQueue.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFileQueue.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvFileQueue.RowHeadersVisible = False
        Me.dgvFileQueue.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvFileQueue.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.Panel10)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Panel10
        '
        Me.Panel10.AccessibleDescription = Nothing
        Me.Panel10.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel10, "Panel10")
        Me.Panel10.BackgroundImage = Nothing
        Me.Panel10.Controls.Add(Me.lblSoFileXuLy)
        Me.Panel10.Controls.Add(Me.lblFileQueueTotal)
        Me.Panel10.Font = Nothing
        Me.Panel10.Name = "Panel10"
        '
        'lblSoFileXuLy
        '
        Me.lblSoFileXuLy.AccessibleDescription = Nothing
        Me.lblSoFileXuLy.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSoFileXuLy, "lblSoFileXuLy")
        Me.lblSoFileXuLy.Name = "lblSoFileXuLy"
        '
        'lblFileQueueTotal
        '
        Me.lblFileQueueTotal.AccessibleDescription = Nothing
        Me.lblFileQueueTotal.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFileQueueTotal, "lblFileQueueTotal")
        Me.lblFileQueueTotal.Name = "lblFileQueueTotal"
        '
        'GroupBox4
        '
        Me.GroupBox4.AccessibleDescription = Nothing
        Me.GroupBox4.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.BackgroundImage = Nothing
        Me.GroupBox4.Controls.Add(Me.dgvFileReceive)
        Me.GroupBox4.Controls.Add(Me.Panel8)
        Me.GroupBox4.Font = Nothing
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'dgvFileReceive
        '
        Me.dgvFileReceive.AccessibleDescription = Nothing
        Me.dgvFileReceive.AccessibleName = Nothing
        Me.dgvFileReceive.AllowUserToAddRows = False
        Me.dgvFileReceive.AllowUserToDeleteRows = False
        Me.dgvFileReceive.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvFileReceive, "dgvFileReceive")
        Me.dgvFileReceive.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvFileReceive.BackgroundImage = Nothing
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFileReceive.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.dgvFileReceive.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvFileReceive.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column11, Me.TRX_FILE_NAME1, Me.FILE_TYPE1, Me.DESCRIPTION_V1, Me.DESCRIPTION_E1, Me.FILE_SIZE1, Me.FILE_STATUS1, Me.FILE_STATUS_EN1, Me.FILE_STATUS_CODE})
        DataGridViewCellStyle32.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle32.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle32.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle32.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle32.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle32.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle32.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvFileReceive.DefaultCellStyle = DataGridViewCellStyle32
        Me.dgvFileReceive.Font = Nothing
        Me.dgvFileReceive.MultiSelect = False
        Me.dgvFileReceive.Name = "dgvFileReceive"
        Me.dgvFileReceive.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFileReceive.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvFileReceive.RowHeadersVisible = False
        Me.dgvFileReceive.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvFileReceive.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'Panel8
        '
        Me.Panel8.AccessibleDescription = Nothing
        Me.Panel8.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.BackgroundImage = Nothing
        Me.Panel8.Controls.Add(Me.Label3)
        Me.Panel8.Controls.Add(Me.Panel11)
        Me.Panel8.Font = Nothing
        Me.Panel8.Name = "Panel8"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Panel11
        '
        Me.Panel11.AccessibleDescription = Nothing
        Me.Panel11.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel11, "Panel11")
        Me.Panel11.BackgroundImage = Nothing
        Me.Panel11.Controls.Add(Me.lblSoFileNhan)
        Me.Panel11.Controls.Add(Me.lblFileProcessTotal)
        Me.Panel11.Font = Nothing
        Me.Panel11.Name = "Panel11"
        '
        'lblSoFileNhan
        '
        Me.lblSoFileNhan.AccessibleDescription = Nothing
        Me.lblSoFileNhan.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSoFileNhan, "lblSoFileNhan")
        Me.lblSoFileNhan.Name = "lblSoFileNhan"
        '
        'lblFileProcessTotal
        '
        Me.lblFileProcessTotal.AccessibleDescription = Nothing
        Me.lblFileProcessTotal.AccessibleName = Nothing
        resources.ApplyResources(Me.lblFileProcessTotal, "lblFileProcessTotal")
        Me.lblFileProcessTotal.Name = "lblFileProcessTotal"
        '
        'tsbControl
        '
        Me.tsbControl.AccessibleDescription = Nothing
        Me.tsbControl.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbControl, "tsbControl")
        Me.tsbControl.BackgroundImage = Nothing
        Me.tsbControl.Font = Nothing
        Me.tsbControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbExit, Me.ToolStripSeparator1, Me.tsbConnect, Me.tsbDisConnect, Me.ToolStripSeparator5, Me.tsbConfig, Me.ToolStripSeparator2, Me.tsbSend, Me.ToolStripSeparator4, Me.lblTRX_DATE, Me.txtTRX_DATE, Me.ToolStripSeparator3})
        Me.tsbControl.Name = "tsbControl"
        '
        'tsbExit
        '
        Me.tsbExit.AccessibleDescription = Nothing
        Me.tsbExit.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbExit, "tsbExit")
        Me.tsbExit.BackgroundImage = Nothing
        Me.tsbExit.Name = "tsbExit"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.AccessibleDescription = Nothing
        Me.ToolStripSeparator1.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsbConnect
        '
        Me.tsbConnect.AccessibleDescription = Nothing
        Me.tsbConnect.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbConnect, "tsbConnect")
        Me.tsbConnect.BackgroundImage = Nothing
        Me.tsbConnect.Name = "tsbConnect"
        Me.tsbConnect.Tag = "btnConnect"
        '
        'tsbDisConnect
        '
        Me.tsbDisConnect.AccessibleDescription = Nothing
        Me.tsbDisConnect.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbDisConnect, "tsbDisConnect")
        Me.tsbDisConnect.BackgroundImage = Nothing
        Me.tsbDisConnect.Name = "tsbDisConnect"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.AccessibleDescription = Nothing
        Me.ToolStripSeparator5.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'tsbConfig
        '
        Me.tsbConfig.AccessibleDescription = Nothing
        Me.tsbConfig.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbConfig, "tsbConfig")
        Me.tsbConfig.BackgroundImage = Nothing
        Me.tsbConfig.Name = "tsbConfig"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.AccessibleDescription = Nothing
        Me.ToolStripSeparator2.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'tsbSend
        '
        Me.tsbSend.AccessibleDescription = Nothing
        Me.tsbSend.AccessibleName = Nothing
        resources.ApplyResources(Me.tsbSend, "tsbSend")
        Me.tsbSend.BackgroundImage = Nothing
        Me.tsbSend.Name = "tsbSend"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.AccessibleDescription = Nothing
        Me.ToolStripSeparator4.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'lblTRX_DATE
        '
        Me.lblTRX_DATE.AccessibleDescription = Nothing
        Me.lblTRX_DATE.AccessibleName = Nothing
        resources.ApplyResources(Me.lblTRX_DATE, "lblTRX_DATE")
        Me.lblTRX_DATE.BackgroundImage = Nothing
        Me.lblTRX_DATE.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblTRX_DATE.Name = "lblTRX_DATE"
        '
        'txtTRX_DATE
        '
        Me.txtTRX_DATE.AccessibleDescription = Nothing
        Me.txtTRX_DATE.AccessibleName = Nothing
        resources.ApplyResources(Me.txtTRX_DATE, "txtTRX_DATE")
        Me.txtTRX_DATE.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.txtTRX_DATE.ForeColor = System.Drawing.Color.Red
        Me.txtTRX_DATE.Name = "txtTRX_DATE"
        Me.txtTRX_DATE.ReadOnly = True
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.AccessibleDescription = Nothing
        Me.ToolStripSeparator3.AccessibleName = Nothing
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'tabData
        '
        Me.tabData.AccessibleDescription = Nothing
        Me.tabData.AccessibleName = Nothing
        resources.ApplyResources(Me.tabData, "tabData")
        Me.tabData.BackgroundImage = Nothing
        Me.tabData.Controls.Add(Me.tclSendData)
        Me.tabData.Controls.Add(Me.tclReceiveData)
        Me.tabData.Font = Nothing
        Me.tabData.Name = "tabData"
        Me.tabData.SelectedIndex = 0
        '
        'tclSendData
        '
        Me.tclSendData.AccessibleDescription = Nothing
        Me.tclSendData.AccessibleName = Nothing
        resources.ApplyResources(Me.tclSendData, "tclSendData")
        Me.tclSendData.BackgroundImage = Nothing
        Me.tclSendData.Controls.Add(Me.tabSendData)
        Me.tclSendData.Font = Nothing
        Me.tclSendData.Name = "tclSendData"
        Me.tclSendData.UseVisualStyleBackColor = True
        '
        'tabSendData
        '
        Me.tabSendData.AccessibleDescription = Nothing
        Me.tabSendData.AccessibleName = Nothing
        resources.ApplyResources(Me.tabSendData, "tabSendData")
        Me.tabSendData.BackgroundImage = Nothing
        Me.tabSendData.Controls.Add(Me.tabWaiting)
        Me.tabSendData.Controls.Add(Me.tabResult)
        Me.tabSendData.Font = Nothing
        Me.tabSendData.Name = "tabSendData"
        Me.tabSendData.SelectedIndex = 0
        '
        'tabWaiting
        '
        Me.tabWaiting.AccessibleDescription = Nothing
        Me.tabWaiting.AccessibleName = Nothing
        resources.ApplyResources(Me.tabWaiting, "tabWaiting")
        Me.tabWaiting.BackgroundImage = Nothing
        Me.tabWaiting.Controls.Add(Me.Panel2)
        Me.tabWaiting.Controls.Add(Me.Panel5)
        Me.tabWaiting.Font = Nothing
        Me.tabWaiting.Name = "tabWaiting"
        Me.tabWaiting.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.AccessibleDescription = Nothing
        Me.Panel2.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BackgroundImage = Nothing
        Me.Panel2.Controls.Add(Me.Panel4)
        Me.Panel2.Controls.Add(Me.pnlMsgControl)
        Me.Panel2.Font = Nothing
        Me.Panel2.Name = "Panel2"
        '
        'Panel4
        '
        Me.Panel4.AccessibleDescription = Nothing
        Me.Panel4.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.BackgroundImage = Nothing
        Me.Panel4.Controls.Add(Me.dgvMsgQueue)
        Me.Panel4.Font = Nothing
        Me.Panel4.Name = "Panel4"
        '
        'dgvMsgQueue
        '
        Me.dgvMsgQueue.AccessibleDescription = Nothing
        Me.dgvMsgQueue.AccessibleName = Nothing
        Me.dgvMsgQueue.AllowUserToAddRows = False
        Me.dgvMsgQueue.AllowUserToDeleteRows = False
        Me.dgvMsgQueue.AllowUserToResizeRows = False
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.LemonChiffon
        Me.dgvMsgQueue.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        resources.ApplyResources(Me.dgvMsgQueue, "dgvMsgQueue")
        Me.dgvMsgQueue.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvMsgQueue.BackgroundImage = Nothing
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMsgQueue.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgvMsgQueue.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvMsgQueue.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MSG_KEY, Me.SERIAL_NO, Me.SQ, Me.TRX_TYPE_NAME, Me.TRX_TYPE_NAME_EN, Me.R_CI_CODE, Me.TRX_TYPE, Me.MSG_CONTENT})
        Me.dgvMsgQueue.Cursor = System.Windows.Forms.Cursors.Default
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMsgQueue.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgvMsgQueue.Font = Nothing
        Me.dgvMsgQueue.MultiSelect = False
        Me.dgvMsgQueue.Name = "dgvMsgQueue"
        Me.dgvMsgQueue.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMsgQueue.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvMsgQueue.RowHeadersVisible = False
        Me.dgvMsgQueue.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'MSG_KEY
        '
        Me.MSG_KEY.DataPropertyName = "MSG_KEY"
        resources.ApplyResources(Me.MSG_KEY, "MSG_KEY")
        Me.MSG_KEY.Name = "MSG_KEY"
        Me.MSG_KEY.ReadOnly = True
        Me.MSG_KEY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SERIAL_NO
        '
        Me.SERIAL_NO.DataPropertyName = "SERIAL_NO"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.SERIAL_NO.DefaultCellStyle = DataGridViewCellStyle8
        resources.ApplyResources(Me.SERIAL_NO, "SERIAL_NO")
        Me.SERIAL_NO.Name = "SERIAL_NO"
        Me.SERIAL_NO.ReadOnly = True
        Me.SERIAL_NO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SQ
        '
        Me.SQ.DataPropertyName = "SQ"
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.SQ.DefaultCellStyle = DataGridViewCellStyle9
        resources.ApplyResources(Me.SQ, "SQ")
        Me.SQ.Name = "SQ"
        Me.SQ.ReadOnly = True
        Me.SQ.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TRX_TYPE_NAME
        '
        Me.TRX_TYPE_NAME.DataPropertyName = "TRX_TYPE_NAME"
        resources.ApplyResources(Me.TRX_TYPE_NAME, "TRX_TYPE_NAME")
        Me.TRX_TYPE_NAME.Name = "TRX_TYPE_NAME"
        Me.TRX_TYPE_NAME.ReadOnly = True
        Me.TRX_TYPE_NAME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TRX_TYPE_NAME_EN
        '
        Me.TRX_TYPE_NAME_EN.DataPropertyName = "TRX_TYPE_NAME_EN"
        resources.ApplyResources(Me.TRX_TYPE_NAME_EN, "TRX_TYPE_NAME_EN")
        Me.TRX_TYPE_NAME_EN.Name = "TRX_TYPE_NAME_EN"
        Me.TRX_TYPE_NAME_EN.ReadOnly = True
        '
        'R_CI_CODE
        '
        Me.R_CI_CODE.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.R_CI_CODE.DataPropertyName = "R_CI_CODE"
        resources.ApplyResources(Me.R_CI_CODE, "R_CI_CODE")
        Me.R_CI_CODE.Name = "R_CI_CODE"
        Me.R_CI_CODE.ReadOnly = True
        Me.R_CI_CODE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TRX_TYPE
        '
        Me.TRX_TYPE.DataPropertyName = "TRX_TYPE"
        resources.ApplyResources(Me.TRX_TYPE, "TRX_TYPE")
        Me.TRX_TYPE.Name = "TRX_TYPE"
        Me.TRX_TYPE.ReadOnly = True
        Me.TRX_TYPE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'MSG_CONTENT
        '
        Me.MSG_CONTENT.DataPropertyName = "MSG_CONTENT"
        resources.ApplyResources(Me.MSG_CONTENT, "MSG_CONTENT")
        Me.MSG_CONTENT.Name = "MSG_CONTENT"
        Me.MSG_CONTENT.ReadOnly = True
        Me.MSG_CONTENT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'pnlMsgControl
        '
        Me.pnlMsgControl.AccessibleDescription = Nothing
        Me.pnlMsgControl.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlMsgControl, "pnlMsgControl")
        Me.pnlMsgControl.BackgroundImage = Nothing
        Me.pnlMsgControl.Controls.Add(Me.txtR_CI_ID)
        Me.pnlMsgControl.Controls.Add(Me.txtSerialNo)
        Me.pnlMsgControl.Controls.Add(Me.Label9)
        Me.pnlMsgControl.Controls.Add(Me.Label8)
        Me.pnlMsgControl.Controls.Add(Me.Label5)
        Me.pnlMsgControl.Controls.Add(Me.txtMSG_KEY)
        Me.pnlMsgControl.Controls.Add(Me.CreateVSTQ)
        Me.pnlMsgControl.Controls.Add(Me.btnRefresh)
        Me.pnlMsgControl.Controls.Add(Me.btnNext)
        Me.pnlMsgControl.Controls.Add(Me.btnPrevious)
        Me.pnlMsgControl.Controls.Add(Me.btnLast)
        Me.pnlMsgControl.Controls.Add(Me.btnFirst)
        Me.pnlMsgControl.Font = Nothing
        Me.pnlMsgControl.Name = "pnlMsgControl"
        '
        'txtR_CI_ID
        '
        Me.txtR_CI_ID.AccessibleDescription = Nothing
        Me.txtR_CI_ID.AccessibleName = Nothing
        resources.ApplyResources(Me.txtR_CI_ID, "txtR_CI_ID")
        Me.txtR_CI_ID.BackgroundImage = Nothing
        Me.txtR_CI_ID.Font = Nothing
        Me.txtR_CI_ID.Name = "txtR_CI_ID"
        '
        'txtSerialNo
        '
        Me.txtSerialNo.AccessibleDescription = Nothing
        Me.txtSerialNo.AccessibleName = Nothing
        resources.ApplyResources(Me.txtSerialNo, "txtSerialNo")
        Me.txtSerialNo.BackgroundImage = Nothing
        Me.txtSerialNo.Font = Nothing
        Me.txtSerialNo.Name = "txtSerialNo"
        '
        'Label9
        '
        Me.Label9.AccessibleDescription = Nothing
        Me.Label9.AccessibleName = Nothing
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Font = Nothing
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = Nothing
        Me.Label8.AccessibleName = Nothing
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Font = Nothing
        Me.Label8.Name = "Label8"
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'txtMSG_KEY
        '
        Me.txtMSG_KEY.AccessibleDescription = Nothing
        Me.txtMSG_KEY.AccessibleName = Nothing
        resources.ApplyResources(Me.txtMSG_KEY, "txtMSG_KEY")
        Me.txtMSG_KEY.BackgroundImage = Nothing
        Me.txtMSG_KEY.Font = Nothing
        Me.txtMSG_KEY.Name = "txtMSG_KEY"
        '
        'CreateVSTQ
        '
        Me.CreateVSTQ.AccessibleDescription = Nothing
        Me.CreateVSTQ.AccessibleName = Nothing
        resources.ApplyResources(Me.CreateVSTQ, "CreateVSTQ")
        Me.CreateVSTQ.BackgroundImage = Nothing
        Me.CreateVSTQ.Font = Nothing
        Me.CreateVSTQ.Name = "CreateVSTQ"
        Me.CreateVSTQ.UseVisualStyleBackColor = True
        '
        'btnRefresh
        '
        Me.btnRefresh.AccessibleDescription = Nothing
        Me.btnRefresh.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.BackgroundImage = Nothing
        Me.btnRefresh.Font = Nothing
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.AccessibleDescription = Nothing
        Me.btnNext.AccessibleName = Nothing
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.BackgroundImage = Nothing
        Me.btnNext.Font = Nothing
        Me.btnNext.Name = "btnNext"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrevious
        '
        Me.btnPrevious.AccessibleDescription = Nothing
        Me.btnPrevious.AccessibleName = Nothing
        resources.ApplyResources(Me.btnPrevious, "btnPrevious")
        Me.btnPrevious.BackgroundImage = Nothing
        Me.btnPrevious.Font = Nothing
        Me.btnPrevious.Name = "btnPrevious"
        Me.btnPrevious.UseVisualStyleBackColor = True
        '
        'btnLast
        '
        Me.btnLast.AccessibleDescription = Nothing
        Me.btnLast.AccessibleName = Nothing
        resources.ApplyResources(Me.btnLast, "btnLast")
        Me.btnLast.BackgroundImage = Nothing
        Me.btnLast.Font = Nothing
        Me.btnLast.Name = "btnLast"
        Me.btnLast.UseVisualStyleBackColor = True
        '
        'btnFirst
        '
        Me.btnFirst.AccessibleDescription = Nothing
        Me.btnFirst.AccessibleName = Nothing
        resources.ApplyResources(Me.btnFirst, "btnFirst")
        Me.btnFirst.BackgroundImage = Nothing
        Me.btnFirst.Font = Nothing
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.UseVisualStyleBackColor = True
        '
        'Panel5
        '
        Me.Panel5.AccessibleDescription = Nothing
        Me.Panel5.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.BackgroundImage = Nothing
        Me.Panel5.Controls.Add(Me.Label4)
        Me.Panel5.Controls.Add(Me.Label10)
        Me.Panel5.Controls.Add(Me.Panel3)
        Me.Panel5.Font = Nothing
        Me.Panel5.Name = "Panel5"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label10
        '
        Me.Label10.AccessibleDescription = Nothing
        Me.Label10.AccessibleName = Nothing
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Panel3
        '
        Me.Panel3.AccessibleDescription = Nothing
        Me.Panel3.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.BackgroundImage = Nothing
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Controls.Add(Me.lblMsgQueueTotal)
        Me.Panel3.Font = Nothing
        Me.Panel3.Name = "Panel3"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblMsgQueueTotal
        '
        Me.lblMsgQueueTotal.AccessibleDescription = Nothing
        Me.lblMsgQueueTotal.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsgQueueTotal, "lblMsgQueueTotal")
        Me.lblMsgQueueTotal.Name = "lblMsgQueueTotal"
        '
        'tabResult
        '
        Me.tabResult.AccessibleDescription = Nothing
        Me.tabResult.AccessibleName = Nothing
        resources.ApplyResources(Me.tabResult, "tabResult")
        Me.tabResult.BackgroundImage = Nothing
        Me.tabResult.Controls.Add(Me.Panel6)
        Me.tabResult.Controls.Add(Me.Panel7)
        Me.tabResult.Font = Nothing
        Me.tabResult.Name = "tabResult"
        Me.tabResult.UseVisualStyleBackColor = True
        '
        'Panel6
        '
        Me.Panel6.AccessibleDescription = Nothing
        Me.Panel6.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.BackgroundImage = Nothing
        Me.Panel6.Controls.Add(Me.dgvMsgResult)
        Me.Panel6.Font = Nothing
        Me.Panel6.Name = "Panel6"
        '
        'dgvMsgResult
        '
        Me.dgvMsgResult.AccessibleDescription = Nothing
        Me.dgvMsgResult.AccessibleName = Nothing
        Me.dgvMsgResult.AllowUserToAddRows = False
        Me.dgvMsgResult.AllowUserToDeleteRows = False
        Me.dgvMsgResult.AllowUserToResizeRows = False
        DataGridViewCellStyle10.BackColor = System.Drawing.Color.LemonChiffon
        Me.dgvMsgResult.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle10
        resources.ApplyResources(Me.dgvMsgResult, "dgvMsgResult")
        Me.dgvMsgResult.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvMsgResult.BackgroundImage = Nothing
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMsgResult.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.dgvMsgResult.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvMsgResult.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.MSG_KEY1, Me.SERIAL_NO1, Me.SQ1, Me.SD_TIME1, Me.TRX_TYPE_NAME1, Me.TRX_TYPE_NAME_EN1, Me.CI_NAME1, Me.DESCRIPTION, Me.DESCRIPTION_EN, Me.TRX_TYPE1})
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMsgResult.DefaultCellStyle = DataGridViewCellStyle12
        Me.dgvMsgResult.Font = Nothing
        Me.dgvMsgResult.MultiSelect = False
        Me.dgvMsgResult.Name = "dgvMsgResult"
        Me.dgvMsgResult.ReadOnly = True
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvMsgResult.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.dgvMsgResult.RowHeadersVisible = False
        Me.dgvMsgResult.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        Me.dgvMsgResult.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'MSG_KEY1
        '
        Me.MSG_KEY1.DataPropertyName = "MSG_KEY"
        resources.ApplyResources(Me.MSG_KEY1, "MSG_KEY1")
        Me.MSG_KEY1.Name = "MSG_KEY1"
        Me.MSG_KEY1.ReadOnly = True
        Me.MSG_KEY1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SERIAL_NO1
        '
        Me.SERIAL_NO1.DataPropertyName = "SERIAL_NO"
        resources.ApplyResources(Me.SERIAL_NO1, "SERIAL_NO1")
        Me.SERIAL_NO1.Name = "SERIAL_NO1"
        Me.SERIAL_NO1.ReadOnly = True
        Me.SERIAL_NO1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SQ1
        '
        Me.SQ1.DataPropertyName = "SQ"
        resources.ApplyResources(Me.SQ1, "SQ1")
        Me.SQ1.Name = "SQ1"
        Me.SQ1.ReadOnly = True
        Me.SQ1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SD_TIME1
        '
        Me.SD_TIME1.DataPropertyName = "SD_TIME"
        resources.ApplyResources(Me.SD_TIME1, "SD_TIME1")
        Me.SD_TIME1.Name = "SD_TIME1"
        Me.SD_TIME1.ReadOnly = True
        Me.SD_TIME1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TRX_TYPE_NAME1
        '
        Me.TRX_TYPE_NAME1.DataPropertyName = "TRX_TYPE_NAME"
        resources.ApplyResources(Me.TRX_TYPE_NAME1, "TRX_TYPE_NAME1")
        Me.TRX_TYPE_NAME1.Name = "TRX_TYPE_NAME1"
        Me.TRX_TYPE_NAME1.ReadOnly = True
        Me.TRX_TYPE_NAME1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TRX_TYPE_NAME_EN1
        '
        Me.TRX_TYPE_NAME_EN1.DataPropertyName = "TRX_TYPE_NAME_EN"
        resources.ApplyResources(Me.TRX_TYPE_NAME_EN1, "TRX_TYPE_NAME_EN1")
        Me.TRX_TYPE_NAME_EN1.Name = "TRX_TYPE_NAME_EN1"
        Me.TRX_TYPE_NAME_EN1.ReadOnly = True
        '
        'CI_NAME1
        '
        Me.CI_NAME1.DataPropertyName = "R_CI_CODE"
        resources.ApplyResources(Me.CI_NAME1, "CI_NAME1")
        Me.CI_NAME1.Name = "CI_NAME1"
        Me.CI_NAME1.ReadOnly = True
        Me.CI_NAME1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DESCRIPTION
        '
        Me.DESCRIPTION.DataPropertyName = "DESCRIPTION"
        resources.ApplyResources(Me.DESCRIPTION, "DESCRIPTION")
        Me.DESCRIPTION.Name = "DESCRIPTION"
        Me.DESCRIPTION.ReadOnly = True
        Me.DESCRIPTION.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DESCRIPTION_EN
        '
        Me.DESCRIPTION_EN.DataPropertyName = "DESCRIPTION_EN"
        resources.ApplyResources(Me.DESCRIPTION_EN, "DESCRIPTION_EN")
        Me.DESCRIPTION_EN.Name = "DESCRIPTION_EN"
        Me.DESCRIPTION_EN.ReadOnly = True
        '
        'TRX_TYPE1
        '
        Me.TRX_TYPE1.DataPropertyName = "TRX_TYPE"
        resources.ApplyResources(Me.TRX_TYPE1, "TRX_TYPE1")
        Me.TRX_TYPE1.Name = "TRX_TYPE1"
        Me.TRX_TYPE1.ReadOnly = True
        '
        'Panel7
        '
        Me.Panel7.AccessibleDescription = Nothing
        Me.Panel7.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.BackgroundImage = Nothing
        Me.Panel7.Controls.Add(Me.Label7)
        Me.Panel7.Controls.Add(Me.Panel9)
        Me.Panel7.Controls.Add(Me.btnRefreshSent)
        Me.Panel7.Font = Nothing
        Me.Panel7.Name = "Panel7"
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = Nothing
        Me.Label7.AccessibleName = Nothing
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Panel9
        '
        Me.Panel9.AccessibleDescription = Nothing
        Me.Panel9.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel9, "Panel9")
        Me.Panel9.BackgroundImage = Nothing
        Me.Panel9.Controls.Add(Me.Label30)
        Me.Panel9.Controls.Add(Me.rdbManual)
        Me.Panel9.Controls.Add(Me.Label6)
        Me.Panel9.Controls.Add(Me.rdbAuto)
        Me.Panel9.Controls.Add(Me.lblMsgSentTotal)
        Me.Panel9.Font = Nothing
        Me.Panel9.Name = "Panel9"
        '
        'Label30
        '
        Me.Label30.AccessibleDescription = Nothing
        Me.Label30.AccessibleName = Nothing
        resources.ApplyResources(Me.Label30, "Label30")
        Me.Label30.Name = "Label30"
        '
        'rdbManual
        '
        Me.rdbManual.AccessibleDescription = Nothing
        Me.rdbManual.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbManual, "rdbManual")
        Me.rdbManual.BackgroundImage = Nothing
        Me.rdbManual.Font = Nothing
        Me.rdbManual.Name = "rdbManual"
        Me.rdbManual.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = Nothing
        Me.Label6.AccessibleName = Nothing
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'rdbAuto
        '
        Me.rdbAuto.AccessibleDescription = Nothing
        Me.rdbAuto.AccessibleName = Nothing
        resources.ApplyResources(Me.rdbAuto, "rdbAuto")
        Me.rdbAuto.BackgroundImage = Nothing
        Me.rdbAuto.Checked = True
        Me.rdbAuto.Font = Nothing
        Me.rdbAuto.Name = "rdbAuto"
        Me.rdbAuto.TabStop = True
        Me.rdbAuto.UseVisualStyleBackColor = True
        '
        'lblMsgSentTotal
        '
        Me.lblMsgSentTotal.AccessibleDescription = Nothing
        Me.lblMsgSentTotal.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsgSentTotal, "lblMsgSentTotal")
        Me.lblMsgSentTotal.Name = "lblMsgSentTotal"
        '
        'btnRefreshSent
        '
        Me.btnRefreshSent.AccessibleDescription = Nothing
        Me.btnRefreshSent.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRefreshSent, "btnRefreshSent")
        Me.btnRefreshSent.BackgroundImage = Nothing
        Me.btnRefreshSent.Font = Nothing
        Me.btnRefreshSent.Name = "btnRefreshSent"
        Me.btnRefreshSent.UseVisualStyleBackColor = True
        '
        'tclReceiveData
        '
        Me.tclReceiveData.AccessibleDescription = Nothing
        Me.tclReceiveData.AccessibleName = Nothing
        resources.ApplyResources(Me.tclReceiveData, "tclReceiveData")
        Me.tclReceiveData.BackgroundImage = Nothing
        Me.tclReceiveData.Controls.Add(Me.GroupBox3)
        Me.tclReceiveData.Controls.Add(Me.pnlFile)
        Me.tclReceiveData.Font = Nothing
        Me.tclReceiveData.Name = "tclReceiveData"
        Me.tclReceiveData.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.AccessibleDescription = Nothing
        Me.GroupBox3.AccessibleName = Nothing
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.BackgroundImage = Nothing
        Me.GroupBox3.Controls.Add(Me.SplitFile)
        Me.GroupBox3.Font = Nothing
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'pnlFile
        '
        Me.pnlFile.AccessibleDescription = Nothing
        Me.pnlFile.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlFile, "pnlFile")
        Me.pnlFile.BackgroundImage = Nothing
        Me.pnlFile.Controls.Add(Me.btnReProcessFile)
        Me.pnlFile.Controls.Add(Me.btnRefreshFileQueue)
        Me.pnlFile.Controls.Add(Me.btnSelectAll)
        Me.pnlFile.Controls.Add(Me.btnFileList)
        Me.pnlFile.Controls.Add(Me.btnUnselect)
        Me.pnlFile.Controls.Add(Me.btnReceive)
        Me.pnlFile.Font = Nothing
        Me.pnlFile.Name = "pnlFile"
        '
        'btnReProcessFile
        '
        Me.btnReProcessFile.AccessibleDescription = Nothing
        Me.btnReProcessFile.AccessibleName = Nothing
        resources.ApplyResources(Me.btnReProcessFile, "btnReProcessFile")
        Me.btnReProcessFile.BackgroundImage = Nothing
        Me.btnReProcessFile.Font = Nothing
        Me.btnReProcessFile.Name = "btnReProcessFile"
        Me.btnReProcessFile.UseVisualStyleBackColor = True
        '
        'btnRefreshFileQueue
        '
        Me.btnRefreshFileQueue.AccessibleDescription = Nothing
        Me.btnRefreshFileQueue.AccessibleName = Nothing
        resources.ApplyResources(Me.btnRefreshFileQueue, "btnRefreshFileQueue")
        Me.btnRefreshFileQueue.BackgroundImage = Nothing
        Me.btnRefreshFileQueue.Font = Nothing
        Me.btnRefreshFileQueue.Name = "btnRefreshFileQueue"
        Me.btnRefreshFileQueue.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.AccessibleDescription = Nothing
        Me.btnSelectAll.AccessibleName = Nothing
        resources.ApplyResources(Me.btnSelectAll, "btnSelectAll")
        Me.btnSelectAll.BackgroundImage = Nothing
        Me.btnSelectAll.Font = Nothing
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnFileList
        '
        Me.btnFileList.AccessibleDescription = Nothing
        Me.btnFileList.AccessibleName = Nothing
        resources.ApplyResources(Me.btnFileList, "btnFileList")
        Me.btnFileList.BackgroundImage = Nothing
        Me.btnFileList.Font = Nothing
        Me.btnFileList.Name = "btnFileList"
        Me.btnFileList.UseVisualStyleBackColor = True
        '
        'btnUnselect
        '
        Me.btnUnselect.AccessibleDescription = Nothing
        Me.btnUnselect.AccessibleName = Nothing
        resources.ApplyResources(Me.btnUnselect, "btnUnselect")
        Me.btnUnselect.BackgroundImage = Nothing
        Me.btnUnselect.Font = Nothing
        Me.btnUnselect.Name = "btnUnselect"
        Me.btnUnselect.UseVisualStyleBackColor = True
        '
        'btnReceive
        '
        Me.btnReceive.AccessibleDescription = Nothing
        Me.btnReceive.AccessibleName = Nothing
        resources.ApplyResources(Me.btnReceive, "btnReceive")
        Me.btnReceive.BackgroundImage = Nothing
        Me.btnReceive.Font = Nothing
        Me.btnReceive.Name = "btnReceive"
        Me.btnReceive.UseVisualStyleBackColor = True
        '
        'TimerMsg
        '
        Me.TimerMsg.Interval = 50
        '
        'TimerFile
        '
        Me.TimerFile.Interval = 15000
        '
        'TimerGateway
        '
        Me.TimerGateway.Interval = 5000
        '
        'mnuMain
        '
        Me.mnuMain.AccessibleDescription = Nothing
        Me.mnuMain.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuMain, "mnuMain")
        Me.mnuMain.BackgroundImage = Nothing
        Me.mnuMain.Font = Nothing
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuHeThong, Me.mnuCongViecKhac, Me.mnuOption, Me.mnuViewJob, Me.mnuTroGiup})
        Me.mnuMain.Name = "mnuMain"
        '
        'mnuHeThong
        '
        Me.mnuHeThong.AccessibleDescription = Nothing
        Me.mnuHeThong.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuHeThong, "mnuHeThong")
        Me.mnuHeThong.BackgroundImage = Nothing
        Me.mnuHeThong.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDangNhap, Me.mnuLogoff, Me.mnuDoiMatKhau, Me.mnuPhienBan, Me.mnuConfigDB, Me.mnuConfigGatewayDir, Me.mnuKetThuc})
        Me.mnuHeThong.Name = "mnuHeThong"
        Me.mnuHeThong.ShortcutKeyDisplayString = Nothing
        '
        'mnuDangNhap
        '
        Me.mnuDangNhap.AccessibleDescription = Nothing
        Me.mnuDangNhap.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuDangNhap, "mnuDangNhap")
        Me.mnuDangNhap.BackgroundImage = Nothing
        Me.mnuDangNhap.Name = "mnuDangNhap"
        Me.mnuDangNhap.ShortcutKeyDisplayString = Nothing
        '
        'mnuLogoff
        '
        Me.mnuLogoff.AccessibleDescription = Nothing
        Me.mnuLogoff.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuLogoff, "mnuLogoff")
        Me.mnuLogoff.BackgroundImage = Nothing
        Me.mnuLogoff.Name = "mnuLogoff"
        Me.mnuLogoff.ShortcutKeyDisplayString = Nothing
        '
        'mnuDoiMatKhau
        '
        Me.mnuDoiMatKhau.AccessibleDescription = Nothing
        Me.mnuDoiMatKhau.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuDoiMatKhau, "mnuDoiMatKhau")
        Me.mnuDoiMatKhau.BackgroundImage = Nothing
        Me.mnuDoiMatKhau.Name = "mnuDoiMatKhau"
        Me.mnuDoiMatKhau.ShortcutKeyDisplayString = Nothing
        '
        'mnuPhienBan
        '
        Me.mnuPhienBan.AccessibleDescription = Nothing
        Me.mnuPhienBan.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuPhienBan, "mnuPhienBan")
        Me.mnuPhienBan.BackgroundImage = Nothing
        Me.mnuPhienBan.Name = "mnuPhienBan"
        Me.mnuPhienBan.ShortcutKeyDisplayString = Nothing
        '
        'mnuConfigDB
        '
        Me.mnuConfigDB.AccessibleDescription = Nothing
        Me.mnuConfigDB.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuConfigDB, "mnuConfigDB")
        Me.mnuConfigDB.BackgroundImage = Nothing
        Me.mnuConfigDB.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuConfigDBCITAD, Me.mnuConfigDBGateway})
        Me.mnuConfigDB.Name = "mnuConfigDB"
        Me.mnuConfigDB.ShortcutKeyDisplayString = Nothing
        '
        'mnuConfigDBCITAD
        '
        Me.mnuConfigDBCITAD.AccessibleDescription = Nothing
        Me.mnuConfigDBCITAD.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuConfigDBCITAD, "mnuConfigDBCITAD")
        Me.mnuConfigDBCITAD.BackgroundImage = Nothing
        Me.mnuConfigDBCITAD.Name = "mnuConfigDBCITAD"
        Me.mnuConfigDBCITAD.ShortcutKeyDisplayString = Nothing
        '
        'mnuConfigDBGateway
        '
        Me.mnuConfigDBGateway.AccessibleDescription = Nothing
        Me.mnuConfigDBGateway.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuConfigDBGateway, "mnuConfigDBGateway")
        Me.mnuConfigDBGateway.BackgroundImage = Nothing
        Me.mnuConfigDBGateway.Name = "mnuConfigDBGateway"
        Me.mnuConfigDBGateway.ShortcutKeyDisplayString = Nothing
        '
        'mnuConfigGatewayDir
        '
        Me.mnuConfigGatewayDir.AccessibleDescription = Nothing
        Me.mnuConfigGatewayDir.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuConfigGatewayDir, "mnuConfigGatewayDir")
        Me.mnuConfigGatewayDir.BackgroundImage = Nothing
        Me.mnuConfigGatewayDir.Name = "mnuConfigGatewayDir"
        Me.mnuConfigGatewayDir.ShortcutKeyDisplayString = Nothing
        '
        'mnuKetThuc
        '
        Me.mnuKetThuc.AccessibleDescription = Nothing
        Me.mnuKetThuc.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuKetThuc, "mnuKetThuc")
        Me.mnuKetThuc.BackgroundImage = Nothing
        Me.mnuKetThuc.Name = "mnuKetThuc"
        Me.mnuKetThuc.ShortcutKeyDisplayString = Nothing
        '
        'mnuCongViecKhac
        '
        Me.mnuCongViecKhac.AccessibleDescription = Nothing
        Me.mnuCongViecKhac.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuCongViecKhac, "mnuCongViecKhac")
        Me.mnuCongViecKhac.BackgroundImage = Nothing
        Me.mnuCongViecKhac.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLOG, Me.mnuFileRequireRecv, Me.mnuUpdateFile, Me.CheckDBConnectionToolStripMenuItem, Me.ExportIncommingTrxToolStripMenuItem, Me.ClearToolStripMenuItem})
        Me.mnuCongViecKhac.Name = "mnuCongViecKhac"
        Me.mnuCongViecKhac.ShortcutKeyDisplayString = Nothing
        '
        'mnuLOG
        '
        Me.mnuLOG.AccessibleDescription = Nothing
        Me.mnuLOG.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuLOG, "mnuLOG")
        Me.mnuLOG.BackgroundImage = Nothing
        Me.mnuLOG.Name = "mnuLOG"
        Me.mnuLOG.ShortcutKeyDisplayString = Nothing
        '
        'mnuFileRequireRecv
        '
        Me.mnuFileRequireRecv.AccessibleDescription = Nothing
        Me.mnuFileRequireRecv.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuFileRequireRecv, "mnuFileRequireRecv")
        Me.mnuFileRequireRecv.BackgroundImage = Nothing
        Me.mnuFileRequireRecv.Name = "mnuFileRequireRecv"
        Me.mnuFileRequireRecv.ShortcutKeyDisplayString = Nothing
        '
        'mnuUpdateFile
        '
        Me.mnuUpdateFile.AccessibleDescription = Nothing
        Me.mnuUpdateFile.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuUpdateFile, "mnuUpdateFile")
        Me.mnuUpdateFile.BackgroundImage = Nothing
        Me.mnuUpdateFile.Name = "mnuUpdateFile"
        Me.mnuUpdateFile.ShortcutKeyDisplayString = Nothing
        '
        'CheckDBConnectionToolStripMenuItem
        '
        Me.CheckDBConnectionToolStripMenuItem.AccessibleDescription = Nothing
        Me.CheckDBConnectionToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.CheckDBConnectionToolStripMenuItem, "CheckDBConnectionToolStripMenuItem")
        Me.CheckDBConnectionToolStripMenuItem.BackgroundImage = Nothing
        Me.CheckDBConnectionToolStripMenuItem.Name = "CheckDBConnectionToolStripMenuItem"
        Me.CheckDBConnectionToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ExportIncommingTrxToolStripMenuItem
        '
        Me.ExportIncommingTrxToolStripMenuItem.AccessibleDescription = Nothing
        Me.ExportIncommingTrxToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ExportIncommingTrxToolStripMenuItem, "ExportIncommingTrxToolStripMenuItem")
        Me.ExportIncommingTrxToolStripMenuItem.BackgroundImage = Nothing
        Me.ExportIncommingTrxToolStripMenuItem.Name = "ExportIncommingTrxToolStripMenuItem"
        Me.ExportIncommingTrxToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.AccessibleDescription = Nothing
        Me.ClearToolStripMenuItem.AccessibleName = Nothing
        resources.ApplyResources(Me.ClearToolStripMenuItem, "ClearToolStripMenuItem")
        Me.ClearToolStripMenuItem.BackgroundImage = Nothing
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.ShortcutKeyDisplayString = Nothing
        '
        'mnuOption
        '
        Me.mnuOption.AccessibleDescription = Nothing
        Me.mnuOption.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuOption, "mnuOption")
        Me.mnuOption.BackgroundImage = Nothing
        Me.mnuOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuLanguage, Me.mnuOrder, Me.mnuSearch, Me.mnuHangup, Me.mnuWRITELOGTEST})
        Me.mnuOption.Name = "mnuOption"
        Me.mnuOption.ShortcutKeyDisplayString = Nothing
        '
        'mnuLanguage
        '
        Me.mnuLanguage.AccessibleDescription = Nothing
        Me.mnuLanguage.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuLanguage, "mnuLanguage")
        Me.mnuLanguage.BackgroundImage = Nothing
        Me.mnuLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuVietNam, Me.mnuEnglish})
        Me.mnuLanguage.Name = "mnuLanguage"
        Me.mnuLanguage.ShortcutKeyDisplayString = Nothing
        '
        'mnuVietNam
        '
        Me.mnuVietNam.AccessibleDescription = Nothing
        Me.mnuVietNam.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuVietNam, "mnuVietNam")
        Me.mnuVietNam.BackgroundImage = Nothing
        Me.mnuVietNam.CheckOnClick = True
        Me.mnuVietNam.Name = "mnuVietNam"
        Me.mnuVietNam.ShortcutKeyDisplayString = Nothing
        '
        'mnuEnglish
        '
        Me.mnuEnglish.AccessibleDescription = Nothing
        Me.mnuEnglish.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuEnglish, "mnuEnglish")
        Me.mnuEnglish.BackgroundImage = Nothing
        Me.mnuEnglish.CheckOnClick = True
        Me.mnuEnglish.Name = "mnuEnglish"
        Me.mnuEnglish.ShortcutKeyDisplayString = Nothing
        '
        'mnuOrder
        '
        Me.mnuOrder.AccessibleDescription = Nothing
        Me.mnuOrder.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuOrder, "mnuOrder")
        Me.mnuOrder.BackgroundImage = Nothing
        Me.mnuOrder.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOrderByFIFO, Me.mnuOrderByTrx})
        Me.mnuOrder.Name = "mnuOrder"
        Me.mnuOrder.ShortcutKeyDisplayString = Nothing
        '
        'mnuOrderByFIFO
        '
        Me.mnuOrderByFIFO.AccessibleDescription = Nothing
        Me.mnuOrderByFIFO.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuOrderByFIFO, "mnuOrderByFIFO")
        Me.mnuOrderByFIFO.BackgroundImage = Nothing
        Me.mnuOrderByFIFO.CheckOnClick = True
        Me.mnuOrderByFIFO.Name = "mnuOrderByFIFO"
        Me.mnuOrderByFIFO.ShortcutKeyDisplayString = Nothing
        '
        'mnuOrderByTrx
        '
        Me.mnuOrderByTrx.AccessibleDescription = Nothing
        Me.mnuOrderByTrx.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuOrderByTrx, "mnuOrderByTrx")
        Me.mnuOrderByTrx.BackgroundImage = Nothing
        Me.mnuOrderByTrx.CheckOnClick = True
        Me.mnuOrderByTrx.Name = "mnuOrderByTrx"
        Me.mnuOrderByTrx.ShortcutKeyDisplayString = Nothing
        '
        'mnuSearch
        '
        Me.mnuSearch.AccessibleDescription = Nothing
        Me.mnuSearch.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuSearch, "mnuSearch")
        Me.mnuSearch.BackgroundImage = Nothing
        Me.mnuSearch.Name = "mnuSearch"
        Me.mnuSearch.ShortcutKeyDisplayString = Nothing
        '
        'mnuHangup
        '
        Me.mnuHangup.AccessibleDescription = Nothing
        Me.mnuHangup.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuHangup, "mnuHangup")
        Me.mnuHangup.BackgroundImage = Nothing
        Me.mnuHangup.Name = "mnuHangup"
        Me.mnuHangup.ShortcutKeyDisplayString = Nothing
        '
        'mnuWRITELOGTEST
        '
        Me.mnuWRITELOGTEST.AccessibleDescription = Nothing
        Me.mnuWRITELOGTEST.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuWRITELOGTEST, "mnuWRITELOGTEST")
        Me.mnuWRITELOGTEST.BackgroundImage = Nothing
        Me.mnuWRITELOGTEST.CheckOnClick = True
        Me.mnuWRITELOGTEST.Name = "mnuWRITELOGTEST"
        Me.mnuWRITELOGTEST.ShortcutKeyDisplayString = Nothing
        '
        'mnuViewJob
        '
        Me.mnuViewJob.AccessibleDescription = Nothing
        Me.mnuViewJob.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuViewJob, "mnuViewJob")
        Me.mnuViewJob.BackgroundImage = Nothing
        Me.mnuViewJob.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewStatusJob, Me.mnuViewLogJob})
        Me.mnuViewJob.Name = "mnuViewJob"
        Me.mnuViewJob.ShortcutKeyDisplayString = Nothing
        '
        'mnuViewStatusJob
        '
        Me.mnuViewStatusJob.AccessibleDescription = Nothing
        Me.mnuViewStatusJob.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuViewStatusJob, "mnuViewStatusJob")
        Me.mnuViewStatusJob.BackgroundImage = Nothing
        Me.mnuViewStatusJob.Name = "mnuViewStatusJob"
        Me.mnuViewStatusJob.ShortcutKeyDisplayString = Nothing
        '
        'mnuViewLogJob
        '
        Me.mnuViewLogJob.AccessibleDescription = Nothing
        Me.mnuViewLogJob.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuViewLogJob, "mnuViewLogJob")
        Me.mnuViewLogJob.BackgroundImage = Nothing
        Me.mnuViewLogJob.Name = "mnuViewLogJob"
        Me.mnuViewLogJob.ShortcutKeyDisplayString = Nothing
        '
        'mnuTroGiup
        '
        Me.mnuTroGiup.AccessibleDescription = Nothing
        Me.mnuTroGiup.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuTroGiup, "mnuTroGiup")
        Me.mnuTroGiup.BackgroundImage = Nothing
        Me.mnuTroGiup.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNoiDung, Me.mnuAbout})
        Me.mnuTroGiup.Name = "mnuTroGiup"
        Me.mnuTroGiup.ShortcutKeyDisplayString = Nothing
        '
        'mnuNoiDung
        '
        Me.mnuNoiDung.AccessibleDescription = Nothing
        Me.mnuNoiDung.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuNoiDung, "mnuNoiDung")
        Me.mnuNoiDung.BackgroundImage = Nothing
        Me.mnuNoiDung.Name = "mnuNoiDung"
        Me.mnuNoiDung.ShortcutKeyDisplayString = Nothing
        '
        'mnuAbout
        '
        Me.mnuAbout.AccessibleDescription = Nothing
        Me.mnuAbout.AccessibleName = Nothing
        resources.ApplyResources(Me.mnuAbout, "mnuAbout")
        Me.mnuAbout.BackgroundImage = Nothing
        Me.mnuAbout.Name = "mnuAbout"
        Me.mnuAbout.ShortcutKeyDisplayString = Nothing
        '
        'cboAutoOption
        '
        Me.cboAutoOption.AccessibleDescription = Nothing
        Me.cboAutoOption.AccessibleName = Nothing
        resources.ApplyResources(Me.cboAutoOption, "cboAutoOption")
        Me.cboAutoOption.BackgroundImage = Nothing
        Me.cboAutoOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAutoOption.Font = Nothing
        Me.cboAutoOption.FormattingEnabled = True
        Me.cboAutoOption.Name = "cboAutoOption"
        '
        'TimerConnect
        '
        Me.TimerConnect.Interval = 1000
        '
        'TimerLetter
        '
        Me.TimerLetter.Interval = 30000
        '
        'TimerRefreshMsgSend
        '
        Me.TimerRefreshMsgSend.Interval = 2000
        '
        'DataGridViewCheckBoxColumn1
        '
        resources.ApplyResources(Me.DataGridViewCheckBoxColumn1, "DataGridViewCheckBoxColumn1")
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.ReadOnly = True
        '
        'TRX_FILE_NAME
        '
        Me.TRX_FILE_NAME.DataPropertyName = "TRX_FILE_NAME"
        resources.ApplyResources(Me.TRX_FILE_NAME, "TRX_FILE_NAME")
        Me.TRX_FILE_NAME.Name = "TRX_FILE_NAME"
        Me.TRX_FILE_NAME.ReadOnly = True
        Me.TRX_FILE_NAME.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FILE_TYPE
        '
        Me.FILE_TYPE.DataPropertyName = "FILE_TYPE"
        DataGridViewCellStyle30.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.FILE_TYPE.DefaultCellStyle = DataGridViewCellStyle30
        resources.ApplyResources(Me.FILE_TYPE, "FILE_TYPE")
        Me.FILE_TYPE.Name = "FILE_TYPE"
        Me.FILE_TYPE.ReadOnly = True
        Me.FILE_TYPE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DESCRIPTION_V
        '
        Me.DESCRIPTION_V.DataPropertyName = "DESCRIPTION_V"
        resources.ApplyResources(Me.DESCRIPTION_V, "DESCRIPTION_V")
        Me.DESCRIPTION_V.Name = "DESCRIPTION_V"
        Me.DESCRIPTION_V.ReadOnly = True
        '
        'DESCRIPTION_E
        '
        Me.DESCRIPTION_E.DataPropertyName = "DESCRIPTION_E"
        resources.ApplyResources(Me.DESCRIPTION_E, "DESCRIPTION_E")
        Me.DESCRIPTION_E.Name = "DESCRIPTION_E"
        Me.DESCRIPTION_E.ReadOnly = True
        '
        'FILE_SIZE
        '
        Me.FILE_SIZE.DataPropertyName = "FILE_SIZE"
        DataGridViewCellStyle31.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.FILE_SIZE.DefaultCellStyle = DataGridViewCellStyle31
        resources.ApplyResources(Me.FILE_SIZE, "FILE_SIZE")
        Me.FILE_SIZE.Name = "FILE_SIZE"
        Me.FILE_SIZE.ReadOnly = True
        Me.FILE_SIZE.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FILE_STATUS
        '
        Me.FILE_STATUS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.FILE_STATUS.DataPropertyName = "FILE_STATUS"
        resources.ApplyResources(Me.FILE_STATUS, "FILE_STATUS")
        Me.FILE_STATUS.Name = "FILE_STATUS"
        Me.FILE_STATUS.ReadOnly = True
        Me.FILE_STATUS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FILE_STATUS_EN
        '
        Me.FILE_STATUS_EN.DataPropertyName = "FILE_STATUS_EN"
        resources.ApplyResources(Me.FILE_STATUS_EN, "FILE_STATUS_EN")
        Me.FILE_STATUS_EN.Name = "FILE_STATUS_EN"
        Me.FILE_STATUS_EN.ReadOnly = True
        '
        'FILE_KEY
        '
        Me.FILE_KEY.DataPropertyName = "FILE_KEY"
        resources.ApplyResources(Me.FILE_KEY, "FILE_KEY")
        Me.FILE_KEY.Name = "FILE_KEY"
        Me.FILE_KEY.ReadOnly = True
        '
        'FILE_DIR
        '
        resources.ApplyResources(Me.FILE_DIR, "FILE_DIR")
        Me.FILE_DIR.Name = "FILE_DIR"
        Me.FILE_DIR.ReadOnly = True
        '
        'Column11
        '
        resources.ApplyResources(Me.Column11, "Column11")
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        '
        'TRX_FILE_NAME1
        '
        Me.TRX_FILE_NAME1.DataPropertyName = "TRX_FILE_NAME"
        resources.ApplyResources(Me.TRX_FILE_NAME1, "TRX_FILE_NAME1")
        Me.TRX_FILE_NAME1.Name = "TRX_FILE_NAME1"
        Me.TRX_FILE_NAME1.ReadOnly = True
        Me.TRX_FILE_NAME1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FILE_TYPE1
        '
        Me.FILE_TYPE1.DataPropertyName = "FILE_TYPE"
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.FILE_TYPE1.DefaultCellStyle = DataGridViewCellStyle28
        resources.ApplyResources(Me.FILE_TYPE1, "FILE_TYPE1")
        Me.FILE_TYPE1.Name = "FILE_TYPE1"
        Me.FILE_TYPE1.ReadOnly = True
        Me.FILE_TYPE1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DESCRIPTION_V1
        '
        Me.DESCRIPTION_V1.DataPropertyName = "DESCRIPTION_V1"
        resources.ApplyResources(Me.DESCRIPTION_V1, "DESCRIPTION_V1")
        Me.DESCRIPTION_V1.Name = "DESCRIPTION_V1"
        Me.DESCRIPTION_V1.ReadOnly = True
        Me.DESCRIPTION_V1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DESCRIPTION_E1
        '
        Me.DESCRIPTION_E1.DataPropertyName = "DESCRIPTION_E1"
        resources.ApplyResources(Me.DESCRIPTION_E1, "DESCRIPTION_E1")
        Me.DESCRIPTION_E1.Name = "DESCRIPTION_E1"
        Me.DESCRIPTION_E1.ReadOnly = True
        '
        'FILE_SIZE1
        '
        Me.FILE_SIZE1.DataPropertyName = "FILE_SIZE1"
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.FILE_SIZE1.DefaultCellStyle = DataGridViewCellStyle29
        resources.ApplyResources(Me.FILE_SIZE1, "FILE_SIZE1")
        Me.FILE_SIZE1.Name = "FILE_SIZE1"
        Me.FILE_SIZE1.ReadOnly = True
        Me.FILE_SIZE1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FILE_STATUS1
        '
        Me.FILE_STATUS1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.FILE_STATUS1.DataPropertyName = "FILE_STATUS1"
        resources.ApplyResources(Me.FILE_STATUS1, "FILE_STATUS1")
        Me.FILE_STATUS1.Name = "FILE_STATUS1"
        Me.FILE_STATUS1.ReadOnly = True
        Me.FILE_STATUS1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FILE_STATUS_EN1
        '
        Me.FILE_STATUS_EN1.DataPropertyName = "FILE_STATUS_EN"
        resources.ApplyResources(Me.FILE_STATUS_EN1, "FILE_STATUS_EN1")
        Me.FILE_STATUS_EN1.Name = "FILE_STATUS_EN1"
        Me.FILE_STATUS_EN1.ReadOnly = True
        '
        'FILE_STATUS_CODE
        '
        Me.FILE_STATUS_CODE.DataPropertyName = "FILE_STATUS_CODE"
        resources.ApplyResources(Me.FILE_STATUS_CODE, "FILE_STATUS_CODE")
        Me.FILE_STATUS_CODE.Name = "FILE_STATUS_CODE"
        Me.FILE_STATUS_CODE.ReadOnly = True
        '
        'frmCommunication
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.cboAutoOption)
        Me.Controls.Add(Me.tabData)
        Me.Controls.Add(Me.tsbControl)
        Me.Controls.Add(Me.mnuMain)
        Me.Font = Nothing
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "frmCommunication"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitFile.Panel1.ResumeLayout(False)
        Me.SplitFile.Panel2.ResumeLayout(False)
        Me.SplitFile.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.dgvFileQueue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.dgvFileReceive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel8.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.tsbControl.ResumeLayout(False)
        Me.tsbControl.PerformLayout()
        Me.tabData.ResumeLayout(False)
        Me.tclSendData.ResumeLayout(False)
        Me.tabSendData.ResumeLayout(False)
        Me.tabWaiting.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.dgvMsgQueue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMsgControl.ResumeLayout(False)
        Me.pnlMsgControl.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.tabResult.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        CType(Me.dgvMsgResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.tclReceiveData.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.pnlFile.ResumeLayout(False)
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
