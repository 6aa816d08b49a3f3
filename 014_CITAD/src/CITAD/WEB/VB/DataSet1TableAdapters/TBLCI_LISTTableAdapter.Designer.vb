Namespace CITAD.WEB.VB.DataSet1TableAdapters
    
    '''<summary>
    '''Represents the connection and commands used to retrieve and save data.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
     Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.ComponentModel.ToolboxItem(true),  _
     Global.System.ComponentModel.DataObjectAttribute(true),  _
     Global.System.ComponentModel.DesignerAttribute("Microsoft.VSDesigner.DataSource.Design.TableAdapterDesigner, Microsoft.VSDesigner"& _ 
        ", Version=8.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"),  _
     Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter")>  _
    Public Class TBLCI_LISTTableAdapter
        Inherits Global.System.ComponentModel.Component
        
        Private WithEvents _adapter As Global.System.Data.SqlClient.SqlDataAdapter
        
        Private _connection As Global.System.Data.SqlClient.SqlConnection
        
        Private _commandCollection() As Global.System.Data.SqlClient.SqlCommand
        
        Private _clearBeforeFill As Boolean
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New()
            MyBase.New
            Me.ClearBeforeFill = true
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private ReadOnly Property Adapter() As Global.System.Data.SqlClient.SqlDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me.InitAdapter
                End If
                Return Me._adapter
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Property Connection() As Global.System.Data.SqlClient.SqlConnection
            Get
                If (Me._connection Is Nothing) Then
                    Me.InitConnection
                End If
                Return Me._connection
            End Get
            Set
                Me._connection = value
                If (Not (Me.Adapter.InsertCommand) Is Nothing) Then
                    Me.Adapter.InsertCommand.Connection = value
                End If
                If (Not (Me.Adapter.DeleteCommand) Is Nothing) Then
                    Me.Adapter.DeleteCommand.Connection = value
                End If
                If (Not (Me.Adapter.UpdateCommand) Is Nothing) Then
                    Me.Adapter.UpdateCommand.Connection = value
                End If
                Dim i As Integer = 0
                Do While (i < Me.CommandCollection.Length)
                    If (Not (Me.CommandCollection(i)) Is Nothing) Then
                        CType(Me.CommandCollection(i),Global.System.Data.SqlClient.SqlCommand).Connection = value
                    End If
                    i = (i + 1)
                Loop
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected ReadOnly Property CommandCollection() As Global.System.Data.SqlClient.SqlCommand()
            Get
                If (Me._commandCollection Is Nothing) Then
                    Me.InitCommandCollection
                End If
                Return Me._commandCollection
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ClearBeforeFill() As Boolean
            Get
                Return Me._clearBeforeFill
            End Get
            Set
                Me._clearBeforeFill = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub InitAdapter()
            Me._adapter = New Global.System.Data.SqlClient.SqlDataAdapter
            Dim tableMapping As Global.System.Data.Common.DataTableMapping = New Global.System.Data.Common.DataTableMapping
            tableMapping.SourceTable = "Table"
            tableMapping.DataSetTable = "TBLCI_LIST"
            tableMapping.ColumnMappings.Add("TenNHGui", "TenNHGui")
            tableMapping.ColumnMappings.Add("MaNHGui", "MaNHGui")
            tableMapping.ColumnMappings.Add("MaNHNhan", "MaNHNhan")
            tableMapping.ColumnMappings.Add("TenNHNhan", "TenNHNhan")
            tableMapping.ColumnMappings.Add("MaNHGuiUQ", "MaNHGuiUQ")
            tableMapping.ColumnMappings.Add("TenNHGuiUQ", "TenNHGuiUQ")
            tableMapping.ColumnMappings.Add("MaNHNhanUQ", "MaNHNhanUQ")
            tableMapping.ColumnMappings.Add("TenNHNhanUQ", "TenNHNhanUQ")
            tableMapping.ColumnMappings.Add("MaKS", "MaKS")
            tableMapping.ColumnMappings.Add("LoaiGD", "LoaiGD")
            tableMapping.ColumnMappings.Add("SoHieuGD", "SoHieuGD")
            tableMapping.ColumnMappings.Add("SoButoan", "SoButoan")
            tableMapping.ColumnMappings.Add("TenNguoiGui", "TenNguoiGui")
            tableMapping.ColumnMappings.Add("DiaChiNguoiGui", "DiaChiNguoiGui")
            tableMapping.ColumnMappings.Add("CMND_NguoiGui", "CMND_NguoiGui")
            tableMapping.ColumnMappings.Add("TaiKhoan_NguoiGui", "TaiKhoan_NguoiGui")
            tableMapping.ColumnMappings.Add("TenNguoiNhan", "TenNguoiNhan")
            tableMapping.ColumnMappings.Add("DiaChiNguoiNhan", "DiaChiNguoiNhan")
            tableMapping.ColumnMappings.Add("CMND_NguoiNhan", "CMND_NguoiNhan")
            tableMapping.ColumnMappings.Add("TaiKhoan_NguoiNhan", "TaiKhoan_NguoiNhan")
            tableMapping.ColumnMappings.Add("NoiDung", "NoiDung")
            tableMapping.ColumnMappings.Add("SoTien", "SoTien")
            tableMapping.ColumnMappings.Add("TKNo", "TKNo")
            tableMapping.ColumnMappings.Add("TKCo", "TKCo")
            tableMapping.ColumnMappings.Add("MSG_KEY", "MSG_KEY")
            tableMapping.ColumnMappings.Add("O_CI_ID", "O_CI_ID")
            tableMapping.ColumnMappings.Add("NgayGioNhan", "NgayGioNhan")
            tableMapping.ColumnMappings.Add("NgayGioNhan1", "NgayGioNhan1")
            tableMapping.ColumnMappings.Add("REFERENCE", "REFERENCE")
            tableMapping.ColumnMappings.Add("NDG1", "NDG1")
            tableMapping.ColumnMappings.Add("NDK1", "NDK1")
            tableMapping.ColumnMappings.Add("MCH1", "MCH1")
            tableMapping.ColumnMappings.Add("STN1", "STN1")
            tableMapping.ColumnMappings.Add("NDG2", "NDG2")
            tableMapping.ColumnMappings.Add("NDK2", "NDK2")
            tableMapping.ColumnMappings.Add("MCH2", "MCH2")
            tableMapping.ColumnMappings.Add("STN2", "STN2")
            tableMapping.ColumnMappings.Add("NDG3", "NDG3")
            tableMapping.ColumnMappings.Add("NDK3", "NDK3")
            tableMapping.ColumnMappings.Add("MCH3", "MCH3")
            tableMapping.ColumnMappings.Add("STN3", "STN3")
            tableMapping.ColumnMappings.Add("NDG4", "NDG4")
            tableMapping.ColumnMappings.Add("NDK4", "NDK4")
            tableMapping.ColumnMappings.Add("MCH4", "MCH4")
            tableMapping.ColumnMappings.Add("STN4", "STN4")
            tableMapping.ColumnMappings.Add("NDG5", "NDG5")
            tableMapping.ColumnMappings.Add("NDK5", "NDK5")
            tableMapping.ColumnMappings.Add("MCH5", "MCH5")
            tableMapping.ColumnMappings.Add("STN5", "STN5")
            tableMapping.ColumnMappings.Add("MST", "MST")
            tableMapping.ColumnMappings.Add("CQT", "CQT")
            tableMapping.ColumnMappings.Add("TCQ", "TCQ")
            tableMapping.ColumnMappings.Add("LTH", "LTH")
            tableMapping.ColumnMappings.Add("SKH", "SKH")
            tableMapping.ColumnMappings.Add("SMA", "SMA")
            tableMapping.ColumnMappings.Add("STK", "STK")
            tableMapping.ColumnMappings.Add("NTK", "NTK")
            tableMapping.ColumnMappings.Add("XNK", "XNK")
            tableMapping.ColumnMappings.Add("CQP", "CQP")
            tableMapping.ColumnMappings.Add("TKH", "TKH")
            tableMapping.ColumnMappings.Add("NNT", "NNT")
            tableMapping.ColumnMappings.Add("SoTienBangChu", "SoTienBangChu")
            Me._adapter.TableMappings.Add(tableMapping)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub InitConnection()
            Me._connection = New Global.System.Data.SqlClient.SqlConnection
            Me._connection.ConnectionString = Global.System.Configuration.ConfigurationManager.ConnectionStrings("CITADConnectionString").ConnectionString
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub InitCommandCollection()
            Me._commandCollection = New Global.System.Data.SqlClient.SqlCommand(0) {}
            Me._commandCollection(0) = New Global.System.Data.SqlClient.SqlCommand
            Me._commandCollection(0).Connection = Me.Connection
            Me._commandCollection(0).CommandText = "SELECT        TBLCI_LIST.CI_NAME AS TenNHGui, TBLCI_LIST.CI_CODE AS MaNHGui"& _ 
                ", TBLCI_LIST_1.CI_CODE AS MaNHNhan, TBLCI_LIST_1.CI_NAME AS TenNHNhan, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                     "& _ 
                "    TBLCI_LIST_2.CI_CODE AS MaNHGuiUQ, TBLCI_LIST_2.CI_NAME AS TenNHGuiUQ, TBLCI_LIST_3"& _ 
                ".CI_CODE AS MaNHNhanUQ, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                       "& _ 
                "  TBLCI_LIST_3.CI_NAME AS TenNHNhanUQ, TBLTRANSACTIONMSG_ORG.APPR_ID AS MaKS, TBLTR"& _ 
                "ANSACTIONMSG_ORG.TRX_TYPE AS LoaiGD, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                        "& _ 
                " TBLTRANSACTIONMSG_ORG.SERIAL_NO AS SoHieuGD, TBLTRANSACTIONMSG_ORG.RELATION_NO AS"& _ 
                " SoButoan, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                        "& _ 
                " TBLTRANSACTIONMSG_ORG.SD_NAME AS TenNguoiGui, TBLTRANSACTIONMSG_ORG.SD_ADDR AS Di"& _ 
                "aChiNguoiGui, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                      "& _ 
                "   TBLTRANSACTIONMSG_ORG.SD_IDENTIFY AS CMND_NguoiGui, TBLTRANSACTIONMSG_ORG.SD_ACCNT"& _ 
                " AS TaiKhoan_NguoiGui, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                         "& _ 
                "TBLTRANSACTIONMSG_ORG.RV_NAME AS TenNguoiNhan, TBLTRANSACTIONMSG_ORG.RV_ADDR AS Di"& _ 
                "aChiNguoiNhan, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                      "& _ 
                "   TBLTRANSACTIONMSG_ORG.RV_IDENTIFY AS CMND_NguoiNhan, TBLTRANSACTIONMSG_ORG.RV_ACCN"& _ 
                "T AS TaiKhoan_NguoiNhan, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                         "& _ 
                "TBLTRANSACTIONMSG_ORG.CONTENT AS NoiDung, TBLTRANSACTIONMSG_ORG.AMOUNT AS SoTien, ''"& _ 
                " AS SoTienBangChu, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                         "& _ 
                "TBLTRANSACTIONMSG_ORG.SD_TIME AS NgayGioNhan, NULL AS NgayGioNhan, NULL AS TKNo, N"& _ 
                "ULL AS TKCo, TBLTRANSACTIONMSG_ORG.MSG_KEY, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                        "& _ 
                " TBLTRANSACTIONMSG_ORG.O_CI_ID, TBLTRANSACTIONMSG_ORG.REFERENCE, '' AS NDG1, '' AS"& _ 
                " NDK1, '' AS MCH1, '' AS STN1, '' AS NDG2, '' AS NDK2, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                         "& _ 
                "'' AS MCH2, '' AS STN2, '' AS NDG3, '' AS NDK3, '' AS MCH3, '' AS STN3, '' AS NDG4,"& _ 
                " '' AS NDK4, '' AS MCH4, '' AS STN4, '' AS NDG5, '' AS NDK5, '' AS MCH5, "&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                         "& _ 
                "'' AS STN5, '' AS MST, '' AS CQT, '' AS TCQ, '' AS LTH, '' AS NNT, '' AS SKH, '' A"& _ 
                "S SMA, '' AS STK, '' AS NTK, '' AS XNK, '' AS CQP, '' AS TKH"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"FROM            TBLCI_LIST INNER JO"& _ 
                "IN"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                         TBLTRANSACTIONMSG_ORG ON TBLCI_LIST.CI_"& _ 
                "ID = TBLTRANSACTIONMSG_ORG.O_CI_ID INNER JOIN"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"             "& _ 
                "            TBLCI_LIST AS TBLCI_LIST_1 ON TBLTRANSACTIONMSG_ORG.R_CI_ID = "& _ 
                "TBLCI_LIST_1.CI_ID INNER JOIN"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"                         TBLCI_LIST AS TBLCI_LIS"& _ 
                "T_2 ON TBLTRANSACTIONMSG_ORG.O_INDIRECT_ID = TBLCI_LIST_2.CI_ID INNER JOIN"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"            "& _ 
                "             TBLCI_LIST AS TBLCI_LIST_3 ON TBLTRANSACTIONMSG_ORG.R_INDIRECT_ID"& _ 
                " = TBLCI_LIST_3.CI_ID"
            Me._commandCollection(0).CommandType = Global.System.Data.CommandType.Text
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter"),  _
         Global.System.ComponentModel.DataObjectMethodAttribute(Global.System.ComponentModel.DataObjectMethodType.Fill, true)>  _
        Public Overloads Overridable Function Fill(ByVal dataTable As DataSet1.TBLCI_LISTDataTable) As Integer
            Me.Adapter.SelectCommand = Me.CommandCollection(0)
            If (Me.ClearBeforeFill = true) Then
                dataTable.Clear
            End If
            Dim returnValue As Integer = Me.Adapter.Fill(dataTable)
            Return returnValue
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.TableAdapter"),  _
         Global.System.ComponentModel.DataObjectMethodAttribute(Global.System.ComponentModel.DataObjectMethodType.[Select], true)>  _
        Public Overloads Overridable Function GetData() As DataSet1.TBLCI_LISTDataTable
            Me.Adapter.SelectCommand = Me.CommandCollection(0)
            Dim dataTable As DataSet1.TBLCI_LISTDataTable = New DataSet1.TBLCI_LISTDataTable
            Me.Adapter.Fill(dataTable)
            Return dataTable
        End Function
    End Class
    
End Namespace
