Option Strict Off
Option Explicit On

Namespace CITAD.WEB.VB
'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("DataSet1"),  _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Public Class DataSet1
    Inherits Global.System.Data.DataSet
    
    Private tableTBLCI_LIST As TBLCI_LISTDataTable
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("TBLCI_LIST")) Is Nothing) Then
                MyBase.Tables.Add(New TBLCI_LISTDataTable(ds.Tables("TBLCI_LIST")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TBLCI_LIST() As TBLCI_LISTDataTable
        Get
            Return Me.tableTBLCI_LIST
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As DataSet1 = CType(MyBase.Clone,DataSet1)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("TBLCI_LIST")) Is Nothing) Then
                MyBase.Tables.Add(New TBLCI_LISTDataTable(ds.Tables("TBLCI_LIST")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableTBLCI_LIST = CType(MyBase.Tables("TBLCI_LIST"),TBLCI_LISTDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTBLCI_LIST) Is Nothing) Then
                Me.tableTBLCI_LIST.InitVars
            End If
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub InitClass()
        Me.DataSetName = "DataSet1"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/DataSet1.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableTBLCI_LIST = New TBLCI_LISTDataTable()
        MyBase.Tables.Add(Me.tableTBLCI_LIST)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Function ShouldSerializeTBLCI_LIST() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As DataSet1 = New DataSet1()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try 
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                            
                            
                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If
                    
                Loop
            Finally
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        xs.Add(dsSchema)
        Return type
    End Function
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0"),  _
     Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Public Class TBLCI_LISTDataTable
        Inherits Global.System.Data.DataTable
        Implements Global.System.Collections.IEnumerable
        
        Private columnTenNHGui As Global.System.Data.DataColumn
        
        Private columnMaNHGui As Global.System.Data.DataColumn
        
        Private columnMaNHNhan As Global.System.Data.DataColumn
        
        Private columnTenNHNhan As Global.System.Data.DataColumn
        
        Private columnMaNHGuiUQ As Global.System.Data.DataColumn
        
        Private columnTenNHGuiUQ As Global.System.Data.DataColumn
        
        Private columnMaNHNhanUQ As Global.System.Data.DataColumn
        
        Private columnTenNHNhanUQ As Global.System.Data.DataColumn
        
        Private columnMaKS As Global.System.Data.DataColumn
        
        Private columnLoaiGD As Global.System.Data.DataColumn
        
        Private columnSoHieuGD As Global.System.Data.DataColumn
        
        Private columnSoButoan As Global.System.Data.DataColumn
        
        Private columnTenNguoiGui As Global.System.Data.DataColumn
        
        Private columnDiaChiNguoiGui As Global.System.Data.DataColumn
        
        Private columnCMND_NguoiGui As Global.System.Data.DataColumn
        
        Private columnTaiKhoan_NguoiGui As Global.System.Data.DataColumn
        
        Private columnTenNguoiNhan As Global.System.Data.DataColumn
        
        Private columnDiaChiNguoiNhan As Global.System.Data.DataColumn
        
        Private columnCMND_NguoiNhan As Global.System.Data.DataColumn
        
        Private columnTaiKhoan_NguoiNhan As Global.System.Data.DataColumn
        
        Private columnNoiDung As Global.System.Data.DataColumn
        
        Private columnSoTien As Global.System.Data.DataColumn
        
        Private columnTKNo As Global.System.Data.DataColumn
        
        Private columnTKCo As Global.System.Data.DataColumn
        
        Private columnMSG_KEY As Global.System.Data.DataColumn
        
        Private columnO_CI_ID As Global.System.Data.DataColumn
        
        Private columnNgayGioNhan As Global.System.Data.DataColumn
        
        Private columnNgayGioNhan1 As Global.System.Data.DataColumn
        
        Private columnREFERENCE As Global.System.Data.DataColumn
        
        Private columnNDG1 As Global.System.Data.DataColumn
        
        Private columnNDK1 As Global.System.Data.DataColumn
        
        Private columnMCH1 As Global.System.Data.DataColumn
        
        Private columnSTN1 As Global.System.Data.DataColumn
        
        Private columnNDG2 As Global.System.Data.DataColumn
        
        Private columnNDK2 As Global.System.Data.DataColumn
        
        Private columnMCH2 As Global.System.Data.DataColumn
        
        Private columnSTN2 As Global.System.Data.DataColumn
        
        Private columnNDG3 As Global.System.Data.DataColumn
        
        Private columnNDK3 As Global.System.Data.DataColumn
        
        Private columnMCH3 As Global.System.Data.DataColumn
        
        Private columnSTN3 As Global.System.Data.DataColumn
        
        Private columnNDG4 As Global.System.Data.DataColumn
        
        Private columnNDK4 As Global.System.Data.DataColumn
        
        Private columnMCH4 As Global.System.Data.DataColumn
        
        Private columnSTN4 As Global.System.Data.DataColumn
        
        Private columnNDG5 As Global.System.Data.DataColumn
        
        Private columnNDK5 As Global.System.Data.DataColumn
        
        Private columnMCH5 As Global.System.Data.DataColumn
        
        Private columnSTN5 As Global.System.Data.DataColumn
        
        Private columnMST As Global.System.Data.DataColumn
        
        Private columnCQT As Global.System.Data.DataColumn
        
        Private columnTCQ As Global.System.Data.DataColumn
        
        Private columnLTH As Global.System.Data.DataColumn
        
        Private columnSKH As Global.System.Data.DataColumn
        
        Private columnSMA As Global.System.Data.DataColumn
        
        Private columnSTK As Global.System.Data.DataColumn
        
        Private columnNTK As Global.System.Data.DataColumn
        
        Private columnXNK As Global.System.Data.DataColumn
        
        Private columnCQP As Global.System.Data.DataColumn
        
        Private columnTKH As Global.System.Data.DataColumn
        
        Private columnNNT As Global.System.Data.DataColumn
        
        Private columnSoTienBangChu As Global.System.Data.DataColumn
        
        Private columnLenhChuyenCo As Global.System.Data.DataColumn
        
        Private columnThoiGianIn As Global.System.Data.DataColumn
        
        Private columnSD_TIME As Global.System.Data.DataColumn
        
        Private columnNgayGioLap_Label As Global.System.Data.DataColumn
        
        Private columnTNT As Global.System.Data.DataColumn
        
        Private columnMDT As Global.System.Data.DataColumn
        
        Private columnDNT As Global.System.Data.DataColumn
        
        Private columnSKH1 As Global.System.Data.DataColumn
        
        Private columnSKH2 As Global.System.Data.DataColumn
        
        Private columnSKH3 As Global.System.Data.DataColumn
        
        Private columnSKH4 As Global.System.Data.DataColumn
        
        Private columnSKH5 As Global.System.Data.DataColumn
        
        Private columnSMA1 As Global.System.Data.DataColumn
        
        Private columnSMA2 As Global.System.Data.DataColumn
        
        Private columnSMA3 As Global.System.Data.DataColumn
        
        Private columnSMA4 As Global.System.Data.DataColumn
        
        Private columnSMA5 As Global.System.Data.DataColumn
        
        Private columnSTK1 As Global.System.Data.DataColumn
        
        Private columnSTK2 As Global.System.Data.DataColumn
        
        Private columnSTK3 As Global.System.Data.DataColumn
        
        Private columnSTK4 As Global.System.Data.DataColumn
        
        Private columnSTK5 As Global.System.Data.DataColumn
        
        Private columnNTK1 As Global.System.Data.DataColumn
        
        Private columnNTK2 As Global.System.Data.DataColumn
        
        Private columnNTK3 As Global.System.Data.DataColumn
        
        Private columnNTK4 As Global.System.Data.DataColumn
        
        Private columnNTK5 As Global.System.Data.DataColumn
        
        Private columnSTH1 As Global.System.Data.DataColumn
        
        Private columnSTH2 As Global.System.Data.DataColumn
        
        Private columnSTH3 As Global.System.Data.DataColumn
        
        Private columnSTH4 As Global.System.Data.DataColumn
        
        Private columnSTH5 As Global.System.Data.DataColumn
        
        Private columnKYT1 As Global.System.Data.DataColumn
        
        Private columnKYT2 As Global.System.Data.DataColumn
        
        Private columnKYT3 As Global.System.Data.DataColumn
        
        Private columnKYT4 As Global.System.Data.DataColumn
        
        Private columnKYT5 As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "TBLCI_LIST"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TenNHGuiColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTenNHGui
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MaNHGuiColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMaNHGui
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MaNHNhanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMaNHNhan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TenNHNhanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTenNHNhan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MaNHGuiUQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMaNHGuiUQ
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TenNHGuiUQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTenNHGuiUQ
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MaNHNhanUQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMaNHNhanUQ
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TenNHNhanUQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTenNHNhanUQ
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MaKSColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMaKS
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property LoaiGDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLoaiGD
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SoHieuGDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSoHieuGD
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SoButoanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSoButoan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TenNguoiGuiColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTenNguoiGui
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property DiaChiNguoiGuiColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDiaChiNguoiGui
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property CMND_NguoiGuiColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCMND_NguoiGui
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TaiKhoan_NguoiGuiColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTaiKhoan_NguoiGui
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TenNguoiNhanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTenNguoiNhan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property DiaChiNguoiNhanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDiaChiNguoiNhan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property CMND_NguoiNhanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCMND_NguoiNhan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TaiKhoan_NguoiNhanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTaiKhoan_NguoiNhan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NoiDungColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNoiDung
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SoTienColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSoTien
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TKNoColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTKNo
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TKCoColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTKCo
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MSG_KEYColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMSG_KEY
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property O_CI_IDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnO_CI_ID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NgayGioNhanColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNgayGioNhan
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NgayGioNhan1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNgayGioNhan1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property REFERENCEColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnREFERENCE
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDG1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDG1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDK1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDK1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MCH1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnMCH1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STN1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTN1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDG2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDG2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDK2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDK2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MCH2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnMCH2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STN2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTN2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDG3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDG3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDK3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDK3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MCH3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnMCH3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STN3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTN3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDG4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDG4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDK4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDK4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MCH4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnMCH4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STN4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTN4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDG5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDG5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NDK5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNDK5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MCH5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnMCH5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STN5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTN5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MSTColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMST
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property CQTColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCQT
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TCQColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTCQ
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property LTHColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLTH
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SKHColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSKH
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SMAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSMA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STKColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTK
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NTKColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNTK
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property XNKColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnXNK
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property CQPColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCQP
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TKHColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTKH
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NNTColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNNT
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SoTienBangChuColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSoTienBangChu
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property LenhChuyenCoColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLenhChuyenCo
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property ThoiGianInColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnThoiGianIn
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SD_TIMEColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSD_TIME
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NgayGioLap_LabelColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNgayGioLap_Label
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property TNTColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTNT
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property MDTColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMDT
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property DNTColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDNT
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SKH1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSKH1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SKH2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSKH2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SKH3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSKH3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SKH4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSKH4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SKH5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSKH5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SMA1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSMA1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SMA2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSMA2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SMA3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSMA3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SMA4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSMA4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property SMA5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSMA5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STK1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTK1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STK2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTK2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STK3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTK3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STK4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTK4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STK5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTK5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NTK1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNTK1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NTK2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNTK2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NTK3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNTK3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NTK4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNTK4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property NTK5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnNTK5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STH1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTH1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STH2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTH2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STH3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTH3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STH4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTH4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property STH5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnSTH5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property KYT1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnKYT1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property KYT2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnKYT2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property KYT3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnKYT3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property KYT4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnKYT4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property KYT5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnKYT5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As TBLCI_LISTRow
            Get
                Return CType(Me.Rows(index),TBLCI_LISTRow)
            End Get
        End Property
        
        Public Event TBLCI_LISTRowChanging As TBLCI_LISTRowChangeEventHandler
        
        Public Event TBLCI_LISTRowChanged As TBLCI_LISTRowChangeEventHandler
        
        Public Event TBLCI_LISTRowDeleting As TBLCI_LISTRowChangeEventHandler
        
        Public Event TBLCI_LISTRowDeleted As TBLCI_LISTRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Sub AddTBLCI_LISTRow(ByVal row As TBLCI_LISTRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overloads Function AddTBLCI_LISTRow( _
                    ByVal TenNHGui As String,  _
                    ByVal MaNHGui As String,  _
                    ByVal MaNHNhan As String,  _
                    ByVal TenNHNhan As String,  _
                    ByVal MaNHGuiUQ As String,  _
                    ByVal TenNHGuiUQ As String,  _
                    ByVal MaNHNhanUQ As String,  _
                    ByVal TenNHNhanUQ As String,  _
                    ByVal MaKS As String,  _
                    ByVal LoaiGD As String,  _
                    ByVal SoHieuGD As String,  _
                    ByVal SoButoan As String,  _
                    ByVal TenNguoiGui As String,  _
                    ByVal DiaChiNguoiGui As String,  _
                    ByVal CMND_NguoiGui As String,  _
                    ByVal TaiKhoan_NguoiGui As String,  _
                    ByVal TenNguoiNhan As String,  _
                    ByVal DiaChiNguoiNhan As String,  _
                    ByVal CMND_NguoiNhan As String,  _
                    ByVal TaiKhoan_NguoiNhan As String,  _
                    ByVal NoiDung As String,  _
                    ByVal SoTien As String,  _
                    ByVal TKNo As Integer,  _
                    ByVal TKCo As Integer,  _
                    ByVal MSG_KEY As String,  _
                    ByVal O_CI_ID As Long,  _
                    ByVal NgayGioNhan As String,  _
                    ByVal NgayGioNhan1 As Integer,  _
                    ByVal REFERENCE As String,  _
                    ByVal NDG1 As String,  _
                    ByVal NDK1 As String,  _
                    ByVal MCH1 As String,  _
                    ByVal STN1 As String,  _
                    ByVal NDG2 As String,  _
                    ByVal NDK2 As String,  _
                    ByVal MCH2 As String,  _
                    ByVal STN2 As String,  _
                    ByVal NDG3 As String,  _
                    ByVal NDK3 As String,  _
                    ByVal MCH3 As String,  _
                    ByVal STN3 As String,  _
                    ByVal NDG4 As String,  _
                    ByVal NDK4 As String,  _
                    ByVal MCH4 As String,  _
                    ByVal STN4 As String,  _
                    ByVal NDG5 As String,  _
                    ByVal NDK5 As String,  _
                    ByVal MCH5 As String,  _
                    ByVal STN5 As String,  _
                    ByVal MST As String,  _
                    ByVal CQT As String,  _
                    ByVal TCQ As String,  _
                    ByVal LTH As String,  _
                    ByVal SKH As String,  _
                    ByVal SMA As String,  _
                    ByVal STK As String,  _
                    ByVal NTK As String,  _
                    ByVal XNK As String,  _
                    ByVal CQP As String,  _
                    ByVal TKH As String,  _
                    ByVal NNT As String,  _
                    ByVal SoTienBangChu As String,  _
                    ByVal LenhChuyenCo As String,  _
                    ByVal ThoiGianIn As String,  _
                    ByVal SD_TIME As String,  _
                    ByVal NgayGioLap_Label As String,  _
                    ByVal TNT As String,  _
                    ByVal MDT As String,  _
                    ByVal DNT As String,  _
                    ByVal SKH1 As String,  _
                    ByVal SKH2 As String,  _
                    ByVal SKH3 As String,  _
                    ByVal SKH4 As String,  _
                    ByVal SKH5 As String,  _
                    ByVal SMA1 As String,  _
                    ByVal SMA2 As String,  _
                    ByVal SMA3 As String,  _
                    ByVal SMA4 As String,  _
                    ByVal SMA5 As String,  _
                    ByVal STK1 As String,  _
                    ByVal STK2 As String,  _
                    ByVal STK3 As String,  _
                    ByVal STK4 As String,  _
                    ByVal STK5 As String,  _
                    ByVal NTK1 As String,  _
                    ByVal NTK2 As String,  _
                    ByVal NTK3 As String,  _
                    ByVal NTK4 As String,  _
                    ByVal NTK5 As String,  _
                    ByVal STH1 As String,  _
                    ByVal STH2 As String,  _
                    ByVal STH3 As String,  _
                    ByVal STH4 As String,  _
                    ByVal STH5 As String,  _
                    ByVal KYT1 As String,  _
                    ByVal KYT2 As String,  _
                    ByVal KYT3 As String,  _
                    ByVal KYT4 As String,  _
                    ByVal KYT5 As String) As TBLCI_LISTRow
            Dim rowTBLCI_LISTRow As TBLCI_LISTRow = CType(Me.NewRow,TBLCI_LISTRow)
            Dim columnValuesArray() As Object = New Object() {TenNHGui, MaNHGui, MaNHNhan, TenNHNhan, MaNHGuiUQ, TenNHGuiUQ, MaNHNhanUQ, TenNHNhanUQ, MaKS, LoaiGD, SoHieuGD, SoButoan, TenNguoiGui, DiaChiNguoiGui, CMND_NguoiGui, TaiKhoan_NguoiGui, TenNguoiNhan, DiaChiNguoiNhan, CMND_NguoiNhan, TaiKhoan_NguoiNhan, NoiDung, SoTien, TKNo, TKCo, MSG_KEY, O_CI_ID, NgayGioNhan, NgayGioNhan1, REFERENCE, NDG1, NDK1, MCH1, STN1, NDG2, NDK2, MCH2, STN2, NDG3, NDK3, MCH3, STN3, NDG4, NDK4, MCH4, STN4, NDG5, NDK5, MCH5, STN5, MST, CQT, TCQ, LTH, SKH, SMA, STK, NTK, XNK, CQP, TKH, NNT, SoTienBangChu, LenhChuyenCo, ThoiGianIn, SD_TIME, NgayGioLap_Label, TNT, MDT, DNT, SKH1, SKH2, SKH3, SKH4, SKH5, SMA1, SMA2, SMA3, SMA4, SMA5, STK1, STK2, STK3, STK4, STK5, NTK1, NTK2, NTK3, NTK4, NTK5, STH1, STH2, STH3, STH4, STH5, KYT1, KYT2, KYT3, KYT4, KYT5}
            rowTBLCI_LISTRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowTBLCI_LISTRow)
            Return rowTBLCI_LISTRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function FindByMSG_KEY(ByVal MSG_KEY As String) As TBLCI_LISTRow
            Return CType(Me.Rows.Find(New Object() {MSG_KEY}),TBLCI_LISTRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overridable Function GetEnumerator() As Global.System.Collections.IEnumerator Implements Global.System.Collections.IEnumerable.GetEnumerator
            Return Me.Rows.GetEnumerator
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As TBLCI_LISTDataTable = CType(MyBase.Clone,TBLCI_LISTDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New TBLCI_LISTDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub InitVars()
            Me.columnTenNHGui = MyBase.Columns("TenNHGui")
            Me.columnMaNHGui = MyBase.Columns("MaNHGui")
            Me.columnMaNHNhan = MyBase.Columns("MaNHNhan")
            Me.columnTenNHNhan = MyBase.Columns("TenNHNhan")
            Me.columnMaNHGuiUQ = MyBase.Columns("MaNHGuiUQ")
            Me.columnTenNHGuiUQ = MyBase.Columns("TenNHGuiUQ")
            Me.columnMaNHNhanUQ = MyBase.Columns("MaNHNhanUQ")
            Me.columnTenNHNhanUQ = MyBase.Columns("TenNHNhanUQ")
            Me.columnMaKS = MyBase.Columns("MaKS")
            Me.columnLoaiGD = MyBase.Columns("LoaiGD")
            Me.columnSoHieuGD = MyBase.Columns("SoHieuGD")
            Me.columnSoButoan = MyBase.Columns("SoButoan")
            Me.columnTenNguoiGui = MyBase.Columns("TenNguoiGui")
            Me.columnDiaChiNguoiGui = MyBase.Columns("DiaChiNguoiGui")
            Me.columnCMND_NguoiGui = MyBase.Columns("CMND_NguoiGui")
            Me.columnTaiKhoan_NguoiGui = MyBase.Columns("TaiKhoan_NguoiGui")
            Me.columnTenNguoiNhan = MyBase.Columns("TenNguoiNhan")
            Me.columnDiaChiNguoiNhan = MyBase.Columns("DiaChiNguoiNhan")
            Me.columnCMND_NguoiNhan = MyBase.Columns("CMND_NguoiNhan")
            Me.columnTaiKhoan_NguoiNhan = MyBase.Columns("TaiKhoan_NguoiNhan")
            Me.columnNoiDung = MyBase.Columns("NoiDung")
            Me.columnSoTien = MyBase.Columns("SoTien")
            Me.columnTKNo = MyBase.Columns("TKNo")
            Me.columnTKCo = MyBase.Columns("TKCo")
            Me.columnMSG_KEY = MyBase.Columns("MSG_KEY")
            Me.columnO_CI_ID = MyBase.Columns("O_CI_ID")
            Me.columnNgayGioNhan = MyBase.Columns("NgayGioNhan")
            Me.columnNgayGioNhan1 = MyBase.Columns("NgayGioNhan1")
            Me.columnREFERENCE = MyBase.Columns("REFERENCE")
            Me.columnNDG1 = MyBase.Columns("NDG1")
            Me.columnNDK1 = MyBase.Columns("NDK1")
            Me.columnMCH1 = MyBase.Columns("MCH1")
            Me.columnSTN1 = MyBase.Columns("STN1")
            Me.columnNDG2 = MyBase.Columns("NDG2")
            Me.columnNDK2 = MyBase.Columns("NDK2")
            Me.columnMCH2 = MyBase.Columns("MCH2")
            Me.columnSTN2 = MyBase.Columns("STN2")
            Me.columnNDG3 = MyBase.Columns("NDG3")
            Me.columnNDK3 = MyBase.Columns("NDK3")
            Me.columnMCH3 = MyBase.Columns("MCH3")
            Me.columnSTN3 = MyBase.Columns("STN3")
            Me.columnNDG4 = MyBase.Columns("NDG4")
            Me.columnNDK4 = MyBase.Columns("NDK4")
            Me.columnMCH4 = MyBase.Columns("MCH4")
            Me.columnSTN4 = MyBase.Columns("STN4")
            Me.columnNDG5 = MyBase.Columns("NDG5")
            Me.columnNDK5 = MyBase.Columns("NDK5")
            Me.columnMCH5 = MyBase.Columns("MCH5")
            Me.columnSTN5 = MyBase.Columns("STN5")
            Me.columnMST = MyBase.Columns("MST")
            Me.columnCQT = MyBase.Columns("CQT")
            Me.columnTCQ = MyBase.Columns("TCQ")
            Me.columnLTH = MyBase.Columns("LTH")
            Me.columnSKH = MyBase.Columns("SKH")
            Me.columnSMA = MyBase.Columns("SMA")
            Me.columnSTK = MyBase.Columns("STK")
            Me.columnNTK = MyBase.Columns("NTK")
            Me.columnXNK = MyBase.Columns("XNK")
            Me.columnCQP = MyBase.Columns("CQP")
            Me.columnTKH = MyBase.Columns("TKH")
            Me.columnNNT = MyBase.Columns("NNT")
            Me.columnSoTienBangChu = MyBase.Columns("SoTienBangChu")
            Me.columnLenhChuyenCo = MyBase.Columns("LenhChuyenCo")
            Me.columnThoiGianIn = MyBase.Columns("ThoiGianIn")
            Me.columnSD_TIME = MyBase.Columns("SD_TIME")
            Me.columnNgayGioLap_Label = MyBase.Columns("NgayGioLap_Label")
            Me.columnTNT = MyBase.Columns("TNT")
            Me.columnMDT = MyBase.Columns("MDT")
            Me.columnDNT = MyBase.Columns("DNT")
            Me.columnSKH1 = MyBase.Columns("SKH1")
            Me.columnSKH2 = MyBase.Columns("SKH2")
            Me.columnSKH3 = MyBase.Columns("SKH3")
            Me.columnSKH4 = MyBase.Columns("SKH4")
            Me.columnSKH5 = MyBase.Columns("SKH5")
            Me.columnSMA1 = MyBase.Columns("SMA1")
            Me.columnSMA2 = MyBase.Columns("SMA2")
            Me.columnSMA3 = MyBase.Columns("SMA3")
            Me.columnSMA4 = MyBase.Columns("SMA4")
            Me.columnSMA5 = MyBase.Columns("SMA5")
            Me.columnSTK1 = MyBase.Columns("STK1")
            Me.columnSTK2 = MyBase.Columns("STK2")
            Me.columnSTK3 = MyBase.Columns("STK3")
            Me.columnSTK4 = MyBase.Columns("STK4")
            Me.columnSTK5 = MyBase.Columns("STK5")
            Me.columnNTK1 = MyBase.Columns("NTK1")
            Me.columnNTK2 = MyBase.Columns("NTK2")
            Me.columnNTK3 = MyBase.Columns("NTK3")
            Me.columnNTK4 = MyBase.Columns("NTK4")
            Me.columnNTK5 = MyBase.Columns("NTK5")
            Me.columnSTH1 = MyBase.Columns("STH1")
            Me.columnSTH2 = MyBase.Columns("STH2")
            Me.columnSTH3 = MyBase.Columns("STH3")
            Me.columnSTH4 = MyBase.Columns("STH4")
            Me.columnSTH5 = MyBase.Columns("STH5")
            Me.columnKYT1 = MyBase.Columns("KYT1")
            Me.columnKYT2 = MyBase.Columns("KYT2")
            Me.columnKYT3 = MyBase.Columns("KYT3")
            Me.columnKYT4 = MyBase.Columns("KYT4")
            Me.columnKYT5 = MyBase.Columns("KYT5")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Private Sub InitClass()
            Me.columnTenNHGui = New Global.System.Data.DataColumn("TenNHGui", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTenNHGui)
            Me.columnMaNHGui = New Global.System.Data.DataColumn("MaNHGui", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMaNHGui)
            Me.columnMaNHNhan = New Global.System.Data.DataColumn("MaNHNhan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMaNHNhan)
            Me.columnTenNHNhan = New Global.System.Data.DataColumn("TenNHNhan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTenNHNhan)
            Me.columnMaNHGuiUQ = New Global.System.Data.DataColumn("MaNHGuiUQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMaNHGuiUQ)
            Me.columnTenNHGuiUQ = New Global.System.Data.DataColumn("TenNHGuiUQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTenNHGuiUQ)
            Me.columnMaNHNhanUQ = New Global.System.Data.DataColumn("MaNHNhanUQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMaNHNhanUQ)
            Me.columnTenNHNhanUQ = New Global.System.Data.DataColumn("TenNHNhanUQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTenNHNhanUQ)
            Me.columnMaKS = New Global.System.Data.DataColumn("MaKS", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMaKS)
            Me.columnLoaiGD = New Global.System.Data.DataColumn("LoaiGD", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLoaiGD)
            Me.columnSoHieuGD = New Global.System.Data.DataColumn("SoHieuGD", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSoHieuGD)
            Me.columnSoButoan = New Global.System.Data.DataColumn("SoButoan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSoButoan)
            Me.columnTenNguoiGui = New Global.System.Data.DataColumn("TenNguoiGui", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTenNguoiGui)
            Me.columnDiaChiNguoiGui = New Global.System.Data.DataColumn("DiaChiNguoiGui", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDiaChiNguoiGui)
            Me.columnCMND_NguoiGui = New Global.System.Data.DataColumn("CMND_NguoiGui", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCMND_NguoiGui)
            Me.columnTaiKhoan_NguoiGui = New Global.System.Data.DataColumn("TaiKhoan_NguoiGui", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTaiKhoan_NguoiGui)
            Me.columnTenNguoiNhan = New Global.System.Data.DataColumn("TenNguoiNhan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTenNguoiNhan)
            Me.columnDiaChiNguoiNhan = New Global.System.Data.DataColumn("DiaChiNguoiNhan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDiaChiNguoiNhan)
            Me.columnCMND_NguoiNhan = New Global.System.Data.DataColumn("CMND_NguoiNhan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCMND_NguoiNhan)
            Me.columnTaiKhoan_NguoiNhan = New Global.System.Data.DataColumn("TaiKhoan_NguoiNhan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTaiKhoan_NguoiNhan)
            Me.columnNoiDung = New Global.System.Data.DataColumn("NoiDung", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNoiDung)
            Me.columnSoTien = New Global.System.Data.DataColumn("SoTien", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSoTien)
            Me.columnTKNo = New Global.System.Data.DataColumn("TKNo", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTKNo)
            Me.columnTKCo = New Global.System.Data.DataColumn("TKCo", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTKCo)
            Me.columnMSG_KEY = New Global.System.Data.DataColumn("MSG_KEY", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMSG_KEY)
            Me.columnO_CI_ID = New Global.System.Data.DataColumn("O_CI_ID", GetType(Long), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnO_CI_ID)
            Me.columnNgayGioNhan = New Global.System.Data.DataColumn("NgayGioNhan", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNgayGioNhan)
            Me.columnNgayGioNhan1 = New Global.System.Data.DataColumn("NgayGioNhan1", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNgayGioNhan1)
            Me.columnREFERENCE = New Global.System.Data.DataColumn("REFERENCE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnREFERENCE)
            Me.columnNDG1 = New Global.System.Data.DataColumn("NDG1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDG1)
            Me.columnNDK1 = New Global.System.Data.DataColumn("NDK1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDK1)
            Me.columnMCH1 = New Global.System.Data.DataColumn("MCH1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMCH1)
            Me.columnSTN1 = New Global.System.Data.DataColumn("STN1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTN1)
            Me.columnNDG2 = New Global.System.Data.DataColumn("NDG2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDG2)
            Me.columnNDK2 = New Global.System.Data.DataColumn("NDK2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDK2)
            Me.columnMCH2 = New Global.System.Data.DataColumn("MCH2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMCH2)
            Me.columnSTN2 = New Global.System.Data.DataColumn("STN2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTN2)
            Me.columnNDG3 = New Global.System.Data.DataColumn("NDG3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDG3)
            Me.columnNDK3 = New Global.System.Data.DataColumn("NDK3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDK3)
            Me.columnMCH3 = New Global.System.Data.DataColumn("MCH3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMCH3)
            Me.columnSTN3 = New Global.System.Data.DataColumn("STN3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTN3)
            Me.columnNDG4 = New Global.System.Data.DataColumn("NDG4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDG4)
            Me.columnNDK4 = New Global.System.Data.DataColumn("NDK4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDK4)
            Me.columnMCH4 = New Global.System.Data.DataColumn("MCH4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMCH4)
            Me.columnSTN4 = New Global.System.Data.DataColumn("STN4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTN4)
            Me.columnNDG5 = New Global.System.Data.DataColumn("NDG5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDG5)
            Me.columnNDK5 = New Global.System.Data.DataColumn("NDK5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNDK5)
            Me.columnMCH5 = New Global.System.Data.DataColumn("MCH5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMCH5)
            Me.columnSTN5 = New Global.System.Data.DataColumn("STN5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTN5)
            Me.columnMST = New Global.System.Data.DataColumn("MST", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMST)
            Me.columnCQT = New Global.System.Data.DataColumn("CQT", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCQT)
            Me.columnTCQ = New Global.System.Data.DataColumn("TCQ", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTCQ)
            Me.columnLTH = New Global.System.Data.DataColumn("LTH", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLTH)
            Me.columnSKH = New Global.System.Data.DataColumn("SKH", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSKH)
            Me.columnSMA = New Global.System.Data.DataColumn("SMA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSMA)
            Me.columnSTK = New Global.System.Data.DataColumn("STK", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTK)
            Me.columnNTK = New Global.System.Data.DataColumn("NTK", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTK)
            Me.columnXNK = New Global.System.Data.DataColumn("XNK", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnXNK)
            Me.columnCQP = New Global.System.Data.DataColumn("CQP", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCQP)
            Me.columnTKH = New Global.System.Data.DataColumn("TKH", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTKH)
            Me.columnNNT = New Global.System.Data.DataColumn("NNT", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNNT)
            Me.columnSoTienBangChu = New Global.System.Data.DataColumn("SoTienBangChu", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSoTienBangChu)
            Me.columnLenhChuyenCo = New Global.System.Data.DataColumn("LenhChuyenCo", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLenhChuyenCo)
            Me.columnThoiGianIn = New Global.System.Data.DataColumn("ThoiGianIn", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnThoiGianIn)
            Me.columnSD_TIME = New Global.System.Data.DataColumn("SD_TIME", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSD_TIME)
            Me.columnNgayGioLap_Label = New Global.System.Data.DataColumn("NgayGioLap_Label", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNgayGioLap_Label)
            Me.columnTNT = New Global.System.Data.DataColumn("TNT", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTNT)
            Me.columnMDT = New Global.System.Data.DataColumn("MDT", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMDT)
            Me.columnDNT = New Global.System.Data.DataColumn("DNT", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDNT)
            Me.columnSKH1 = New Global.System.Data.DataColumn("SKH1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSKH1)
            Me.columnSKH2 = New Global.System.Data.DataColumn("SKH2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSKH2)
            Me.columnSKH3 = New Global.System.Data.DataColumn("SKH3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSKH3)
            Me.columnSKH4 = New Global.System.Data.DataColumn("SKH4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSKH4)
            Me.columnSKH5 = New Global.System.Data.DataColumn("SKH5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSKH5)
            Me.columnSMA1 = New Global.System.Data.DataColumn("SMA1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSMA1)
            Me.columnSMA2 = New Global.System.Data.DataColumn("SMA2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSMA2)
            Me.columnSMA3 = New Global.System.Data.DataColumn("SMA3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSMA3)
            Me.columnSMA4 = New Global.System.Data.DataColumn("SMA4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSMA4)
            Me.columnSMA5 = New Global.System.Data.DataColumn("SMA5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSMA5)
            Me.columnSTK1 = New Global.System.Data.DataColumn("STK1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTK1)
            Me.columnSTK2 = New Global.System.Data.DataColumn("STK2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTK2)
            Me.columnSTK3 = New Global.System.Data.DataColumn("STK3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTK3)
            Me.columnSTK4 = New Global.System.Data.DataColumn("STK4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTK4)
            Me.columnSTK5 = New Global.System.Data.DataColumn("STK5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTK5)
            Me.columnNTK1 = New Global.System.Data.DataColumn("NTK1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTK1)
            Me.columnNTK2 = New Global.System.Data.DataColumn("NTK2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTK2)
            Me.columnNTK3 = New Global.System.Data.DataColumn("NTK3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTK3)
            Me.columnNTK4 = New Global.System.Data.DataColumn("NTK4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTK4)
            Me.columnNTK5 = New Global.System.Data.DataColumn("NTK5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTK5)
            Me.columnSTH1 = New Global.System.Data.DataColumn("STH1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTH1)
            Me.columnSTH2 = New Global.System.Data.DataColumn("STH2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTH2)
            Me.columnSTH3 = New Global.System.Data.DataColumn("STH3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTH3)
            Me.columnSTH4 = New Global.System.Data.DataColumn("STH4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTH4)
            Me.columnSTH5 = New Global.System.Data.DataColumn("STH5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSTH5)
            Me.columnKYT1 = New Global.System.Data.DataColumn("KYT1", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnKYT1)
            Me.columnKYT2 = New Global.System.Data.DataColumn("KYT2", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnKYT2)
            Me.columnKYT3 = New Global.System.Data.DataColumn("KYT3", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnKYT3)
            Me.columnKYT4 = New Global.System.Data.DataColumn("KYT4", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnKYT4)
            Me.columnKYT5 = New Global.System.Data.DataColumn("KYT5", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnKYT5)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnMSG_KEY}, true))
            Me.columnTenNHGui.MaxLength = 100
            Me.columnMaNHGui.MaxLength = 12
            Me.columnMaNHNhan.MaxLength = 12
            Me.columnTenNHNhan.MaxLength = 100
            Me.columnMaNHGuiUQ.MaxLength = 12
            Me.columnTenNHGuiUQ.MaxLength = 100
            Me.columnMaNHNhanUQ.MaxLength = 12
            Me.columnTenNHNhanUQ.MaxLength = 100
            Me.columnMaKS.MaxLength = 16
            Me.columnLoaiGD.MaxLength = 6
            Me.columnSoHieuGD.MaxLength = 8
            Me.columnSoButoan.MaxLength = 40
            Me.columnTenNguoiGui.MaxLength = 70
            Me.columnDiaChiNguoiGui.MaxLength = 70
            Me.columnCMND_NguoiGui.MaxLength = 25
            Me.columnTaiKhoan_NguoiGui.MaxLength = 25
            Me.columnTenNguoiNhan.MaxLength = 70
            Me.columnDiaChiNguoiNhan.MaxLength = 70
            Me.columnCMND_NguoiNhan.MaxLength = 25
            Me.columnTaiKhoan_NguoiNhan.MaxLength = 25
            Me.columnNoiDung.MaxLength = 210
            Me.columnSoTien.MaxLength = 22
            Me.columnTKNo.ReadOnly = true
            Me.columnTKCo.ReadOnly = true
            Me.columnMSG_KEY.AllowDBNull = false
            Me.columnMSG_KEY.Unique = true
            Me.columnMSG_KEY.MaxLength = 12
            Me.columnNgayGioNhan.MaxLength = 14
            Me.columnNgayGioNhan1.ReadOnly = true
            Me.columnREFERENCE.MaxLength = 100
            Me.columnNDG1.ReadOnly = true
            Me.columnNDK1.ReadOnly = true
            Me.columnMCH1.ReadOnly = true
            Me.columnSTN1.ReadOnly = true
            Me.columnNDG2.ReadOnly = true
            Me.columnNDK2.ReadOnly = true
            Me.columnMCH2.ReadOnly = true
            Me.columnSTN2.ReadOnly = true
            Me.columnNDG3.ReadOnly = true
            Me.columnNDK3.ReadOnly = true
            Me.columnMCH3.ReadOnly = true
            Me.columnSTN3.ReadOnly = true
            Me.columnNDG4.ReadOnly = true
            Me.columnNDK4.ReadOnly = true
            Me.columnMCH4.ReadOnly = true
            Me.columnSTN4.ReadOnly = true
            Me.columnNDG5.ReadOnly = true
            Me.columnNDK5.ReadOnly = true
            Me.columnMCH5.ReadOnly = true
            Me.columnSTN5.ReadOnly = true
            Me.columnMST.ReadOnly = true
            Me.columnCQT.ReadOnly = true
            Me.columnTCQ.ReadOnly = true
            Me.columnLTH.ReadOnly = true
            Me.columnSKH.ReadOnly = true
            Me.columnSMA.ReadOnly = true
            Me.columnSTK.ReadOnly = true
            Me.columnNTK.ReadOnly = true
            Me.columnXNK.ReadOnly = true
            Me.columnCQP.ReadOnly = true
            Me.columnTKH.ReadOnly = true
            Me.columnNNT.ReadOnly = true
            Me.columnSoTienBangChu.ReadOnly = true
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function NewTBLCI_LISTRow() As TBLCI_LISTRow
            Return CType(Me.NewRow,TBLCI_LISTRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New TBLCI_LISTRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(TBLCI_LISTRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent TBLCI_LISTRowChanged(Me, New TBLCI_LISTRowChangeEvent(CType(e.Row,TBLCI_LISTRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent TBLCI_LISTRowChanging(Me, New TBLCI_LISTRowChangeEvent(CType(e.Row,TBLCI_LISTRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent TBLCI_LISTRowDeleted(Me, New TBLCI_LISTRowChangeEvent(CType(e.Row,TBLCI_LISTRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent TBLCI_LISTRowDeleting(Me, New TBLCI_LISTRowChangeEvent(CType(e.Row,TBLCI_LISTRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub RemoveTBLCI_LISTRow(ByVal row As TBLCI_LISTRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As DataSet1 = New DataSet1()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "TBLCI_LISTDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class TBLCI_LISTRow
        Inherits Global.System.Data.DataRow
        
        Private tableTBLCI_LIST As TBLCI_LISTDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableTBLCI_LIST = CType(Me.Table,TBLCI_LISTDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TenNHGui() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TenNHGuiColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TenNHGui' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TenNHGuiColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MaNHGui() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MaNHGuiColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MaNHGui' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MaNHGuiColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MaNHNhan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MaNHNhanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MaNHNhan' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MaNHNhanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TenNHNhan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TenNHNhanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TenNHNhan' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TenNHNhanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MaNHGuiUQ() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MaNHGuiUQColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MaNHGuiUQ' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MaNHGuiUQColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TenNHGuiUQ() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TenNHGuiUQColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TenNHGuiUQ' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TenNHGuiUQColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MaNHNhanUQ() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MaNHNhanUQColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MaNHNhanUQ' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MaNHNhanUQColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TenNHNhanUQ() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TenNHNhanUQColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TenNHNhanUQ' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TenNHNhanUQColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MaKS() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MaKSColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MaKS' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MaKSColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property LoaiGD() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.LoaiGDColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LoaiGD' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.LoaiGDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SoHieuGD() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SoHieuGDColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SoHieuGD' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SoHieuGDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SoButoan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SoButoanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SoButoan' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SoButoanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TenNguoiGui() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TenNguoiGuiColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TenNguoiGui' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TenNguoiGuiColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property DiaChiNguoiGui() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.DiaChiNguoiGuiColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DiaChiNguoiGui' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.DiaChiNguoiGuiColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property CMND_NguoiGui() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.CMND_NguoiGuiColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CMND_NguoiGui' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.CMND_NguoiGuiColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TaiKhoan_NguoiGui() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TaiKhoan_NguoiGuiColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TaiKhoan_NguoiGui' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TaiKhoan_NguoiGuiColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TenNguoiNhan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TenNguoiNhanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TenNguoiNhan' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TenNguoiNhanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property DiaChiNguoiNhan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.DiaChiNguoiNhanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DiaChiNguoiNhan' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.DiaChiNguoiNhanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property CMND_NguoiNhan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.CMND_NguoiNhanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CMND_NguoiNhan' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.CMND_NguoiNhanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TaiKhoan_NguoiNhan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TaiKhoan_NguoiNhanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TaiKhoan_NguoiNhan' in table 'TBLCI_LIST' is DBNull" & _ 
                            ".", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TaiKhoan_NguoiNhanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NoiDung() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NoiDungColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NoiDung' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NoiDungColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SoTien() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SoTienColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SoTien' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SoTienColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TKNo() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TKNoColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TKNo' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TKNoColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TKCo() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TKCoColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TKCo' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TKCoColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MSG_KEY() As String
            Get
                Return CType(Me(Me.tableTBLCI_LIST.MSG_KEYColumn),String)
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MSG_KEYColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property O_CI_ID() As Long
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.O_CI_IDColumn),Long)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'O_CI_ID' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.O_CI_IDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NgayGioNhan() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NgayGioNhanColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NgayGioNhan' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NgayGioNhanColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NgayGioNhan1() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NgayGioNhan1Column),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NgayGioNhan1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NgayGioNhan1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property REFERENCE() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.REFERENCEColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'REFERENCE' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.REFERENCEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDG1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDG1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDG1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDG1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDK1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDK1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDK1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDK1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MCH1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MCH1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MCH1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MCH1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STN1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STN1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STN1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STN1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDG2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDG2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDG2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDG2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDK2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDK2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDK2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDK2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MCH2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MCH2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MCH2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MCH2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STN2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STN2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STN2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STN2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDG3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDG3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDG3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDG3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDK3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDK3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDK3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDK3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MCH3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MCH3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MCH3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MCH3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STN3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STN3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STN3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STN3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDG4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDG4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDG4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDG4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDK4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDK4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDK4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDK4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MCH4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MCH4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MCH4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MCH4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STN4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STN4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STN4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STN4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDG5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDG5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDG5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDG5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NDK5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NDK5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NDK5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NDK5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MCH5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MCH5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MCH5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MCH5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STN5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STN5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STN5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STN5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MST() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MSTColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MST' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MSTColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property CQT() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.CQTColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CQT' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.CQTColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TCQ() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TCQColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TCQ' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TCQColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property LTH() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.LTHColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LTH' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.LTHColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SKH() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SKHColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SKH' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SKHColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SMA() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SMAColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SMA' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SMAColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STK() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STKColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STK' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STKColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NTK() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NTKColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NTK' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NTKColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property XNK() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.XNKColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'XNK' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.XNKColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property CQP() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.CQPColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CQP' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.CQPColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TKH() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TKHColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TKH' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TKHColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NNT() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NNTColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NNT' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NNTColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SoTienBangChu() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SoTienBangChuColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SoTienBangChu' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SoTienBangChuColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property LenhChuyenCo() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.LenhChuyenCoColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LenhChuyenCo' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.LenhChuyenCoColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property ThoiGianIn() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.ThoiGianInColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ThoiGianIn' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.ThoiGianInColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SD_TIME() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SD_TIMEColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SD_TIME' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SD_TIMEColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NgayGioLap_Label() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NgayGioLap_LabelColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NgayGioLap_Label' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NgayGioLap_LabelColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property TNT() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.TNTColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TNT' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.TNTColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property MDT() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.MDTColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MDT' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.MDTColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property DNT() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.DNTColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DNT' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.DNTColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SKH1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SKH1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SKH1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SKH1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SKH2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SKH2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SKH2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SKH2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SKH3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SKH3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SKH3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SKH3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SKH4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SKH4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SKH4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SKH4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SKH5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SKH5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SKH5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SKH5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SMA1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SMA1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SMA1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SMA1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SMA2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SMA2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SMA2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SMA2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SMA3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SMA3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SMA3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SMA3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SMA4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SMA4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SMA4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SMA4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property SMA5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.SMA5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SMA5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.SMA5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STK1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STK1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STK1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STK1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STK2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STK2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STK2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STK2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STK3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STK3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STK3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STK3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STK4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STK4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STK4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STK4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STK5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STK5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STK5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STK5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NTK1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NTK1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NTK1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NTK1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NTK2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NTK2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NTK2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NTK2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NTK3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NTK3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NTK3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NTK3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NTK4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NTK4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NTK4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NTK4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property NTK5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.NTK5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NTK5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.NTK5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STH1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STH1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STH1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STH1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STH2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STH2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STH2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STH2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STH3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STH3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STH3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STH3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STH4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STH4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STH4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STH4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property STH5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.STH5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'STH5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.STH5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property KYT1() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.KYT1Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'KYT1' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.KYT1Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property KYT2() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.KYT2Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'KYT2' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.KYT2Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property KYT3() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.KYT3Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'KYT3' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.KYT3Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property KYT4() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.KYT4Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'KYT4' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.KYT4Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Property KYT5() As String
            Get
                Try 
                    Return CType(Me(Me.tableTBLCI_LIST.KYT5Column),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'KYT5' in table 'TBLCI_LIST' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTBLCI_LIST.KYT5Column) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTenNHGuiNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TenNHGuiColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTenNHGuiNull()
            Me(Me.tableTBLCI_LIST.TenNHGuiColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMaNHGuiNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MaNHGuiColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMaNHGuiNull()
            Me(Me.tableTBLCI_LIST.MaNHGuiColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMaNHNhanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MaNHNhanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMaNHNhanNull()
            Me(Me.tableTBLCI_LIST.MaNHNhanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTenNHNhanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TenNHNhanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTenNHNhanNull()
            Me(Me.tableTBLCI_LIST.TenNHNhanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMaNHGuiUQNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MaNHGuiUQColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMaNHGuiUQNull()
            Me(Me.tableTBLCI_LIST.MaNHGuiUQColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTenNHGuiUQNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TenNHGuiUQColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTenNHGuiUQNull()
            Me(Me.tableTBLCI_LIST.TenNHGuiUQColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMaNHNhanUQNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MaNHNhanUQColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMaNHNhanUQNull()
            Me(Me.tableTBLCI_LIST.MaNHNhanUQColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTenNHNhanUQNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TenNHNhanUQColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTenNHNhanUQNull()
            Me(Me.tableTBLCI_LIST.TenNHNhanUQColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMaKSNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MaKSColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMaKSNull()
            Me(Me.tableTBLCI_LIST.MaKSColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsLoaiGDNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.LoaiGDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetLoaiGDNull()
            Me(Me.tableTBLCI_LIST.LoaiGDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSoHieuGDNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SoHieuGDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSoHieuGDNull()
            Me(Me.tableTBLCI_LIST.SoHieuGDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSoButoanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SoButoanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSoButoanNull()
            Me(Me.tableTBLCI_LIST.SoButoanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTenNguoiGuiNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TenNguoiGuiColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTenNguoiGuiNull()
            Me(Me.tableTBLCI_LIST.TenNguoiGuiColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsDiaChiNguoiGuiNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.DiaChiNguoiGuiColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetDiaChiNguoiGuiNull()
            Me(Me.tableTBLCI_LIST.DiaChiNguoiGuiColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsCMND_NguoiGuiNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.CMND_NguoiGuiColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetCMND_NguoiGuiNull()
            Me(Me.tableTBLCI_LIST.CMND_NguoiGuiColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTaiKhoan_NguoiGuiNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TaiKhoan_NguoiGuiColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTaiKhoan_NguoiGuiNull()
            Me(Me.tableTBLCI_LIST.TaiKhoan_NguoiGuiColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTenNguoiNhanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TenNguoiNhanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTenNguoiNhanNull()
            Me(Me.tableTBLCI_LIST.TenNguoiNhanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsDiaChiNguoiNhanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.DiaChiNguoiNhanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetDiaChiNguoiNhanNull()
            Me(Me.tableTBLCI_LIST.DiaChiNguoiNhanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsCMND_NguoiNhanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.CMND_NguoiNhanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetCMND_NguoiNhanNull()
            Me(Me.tableTBLCI_LIST.CMND_NguoiNhanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTaiKhoan_NguoiNhanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TaiKhoan_NguoiNhanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTaiKhoan_NguoiNhanNull()
            Me(Me.tableTBLCI_LIST.TaiKhoan_NguoiNhanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNoiDungNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NoiDungColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNoiDungNull()
            Me(Me.tableTBLCI_LIST.NoiDungColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSoTienNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SoTienColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSoTienNull()
            Me(Me.tableTBLCI_LIST.SoTienColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTKNoNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TKNoColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTKNoNull()
            Me(Me.tableTBLCI_LIST.TKNoColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTKCoNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TKCoColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTKCoNull()
            Me(Me.tableTBLCI_LIST.TKCoColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsO_CI_IDNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.O_CI_IDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetO_CI_IDNull()
            Me(Me.tableTBLCI_LIST.O_CI_IDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNgayGioNhanNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NgayGioNhanColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNgayGioNhanNull()
            Me(Me.tableTBLCI_LIST.NgayGioNhanColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNgayGioNhan1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NgayGioNhan1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNgayGioNhan1Null()
            Me(Me.tableTBLCI_LIST.NgayGioNhan1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsREFERENCENull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.REFERENCEColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetREFERENCENull()
            Me(Me.tableTBLCI_LIST.REFERENCEColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDG1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDG1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDG1Null()
            Me(Me.tableTBLCI_LIST.NDG1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDK1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDK1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDK1Null()
            Me(Me.tableTBLCI_LIST.NDK1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMCH1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MCH1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMCH1Null()
            Me(Me.tableTBLCI_LIST.MCH1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTN1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STN1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTN1Null()
            Me(Me.tableTBLCI_LIST.STN1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDG2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDG2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDG2Null()
            Me(Me.tableTBLCI_LIST.NDG2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDK2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDK2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDK2Null()
            Me(Me.tableTBLCI_LIST.NDK2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMCH2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MCH2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMCH2Null()
            Me(Me.tableTBLCI_LIST.MCH2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTN2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STN2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTN2Null()
            Me(Me.tableTBLCI_LIST.STN2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDG3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDG3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDG3Null()
            Me(Me.tableTBLCI_LIST.NDG3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDK3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDK3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDK3Null()
            Me(Me.tableTBLCI_LIST.NDK3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMCH3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MCH3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMCH3Null()
            Me(Me.tableTBLCI_LIST.MCH3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTN3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STN3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTN3Null()
            Me(Me.tableTBLCI_LIST.STN3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDG4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDG4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDG4Null()
            Me(Me.tableTBLCI_LIST.NDG4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDK4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDK4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDK4Null()
            Me(Me.tableTBLCI_LIST.NDK4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMCH4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MCH4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMCH4Null()
            Me(Me.tableTBLCI_LIST.MCH4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTN4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STN4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTN4Null()
            Me(Me.tableTBLCI_LIST.STN4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDG5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDG5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDG5Null()
            Me(Me.tableTBLCI_LIST.NDG5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNDK5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NDK5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNDK5Null()
            Me(Me.tableTBLCI_LIST.NDK5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMCH5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MCH5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMCH5Null()
            Me(Me.tableTBLCI_LIST.MCH5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTN5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STN5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTN5Null()
            Me(Me.tableTBLCI_LIST.STN5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMSTNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MSTColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMSTNull()
            Me(Me.tableTBLCI_LIST.MSTColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsCQTNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.CQTColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetCQTNull()
            Me(Me.tableTBLCI_LIST.CQTColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTCQNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TCQColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTCQNull()
            Me(Me.tableTBLCI_LIST.TCQColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsLTHNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.LTHColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetLTHNull()
            Me(Me.tableTBLCI_LIST.LTHColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSKHNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SKHColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSKHNull()
            Me(Me.tableTBLCI_LIST.SKHColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSMANull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SMAColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSMANull()
            Me(Me.tableTBLCI_LIST.SMAColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTKNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STKColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTKNull()
            Me(Me.tableTBLCI_LIST.STKColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNTKNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NTKColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNTKNull()
            Me(Me.tableTBLCI_LIST.NTKColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsXNKNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.XNKColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetXNKNull()
            Me(Me.tableTBLCI_LIST.XNKColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsCQPNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.CQPColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetCQPNull()
            Me(Me.tableTBLCI_LIST.CQPColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTKHNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TKHColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTKHNull()
            Me(Me.tableTBLCI_LIST.TKHColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNNTNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NNTColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNNTNull()
            Me(Me.tableTBLCI_LIST.NNTColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSoTienBangChuNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SoTienBangChuColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSoTienBangChuNull()
            Me(Me.tableTBLCI_LIST.SoTienBangChuColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsLenhChuyenCoNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.LenhChuyenCoColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetLenhChuyenCoNull()
            Me(Me.tableTBLCI_LIST.LenhChuyenCoColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsThoiGianInNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.ThoiGianInColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetThoiGianInNull()
            Me(Me.tableTBLCI_LIST.ThoiGianInColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSD_TIMENull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SD_TIMEColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSD_TIMENull()
            Me(Me.tableTBLCI_LIST.SD_TIMEColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNgayGioLap_LabelNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NgayGioLap_LabelColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNgayGioLap_LabelNull()
            Me(Me.tableTBLCI_LIST.NgayGioLap_LabelColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsTNTNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.TNTColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetTNTNull()
            Me(Me.tableTBLCI_LIST.TNTColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsMDTNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.MDTColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetMDTNull()
            Me(Me.tableTBLCI_LIST.MDTColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsDNTNull() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.DNTColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetDNTNull()
            Me(Me.tableTBLCI_LIST.DNTColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSKH1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SKH1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSKH1Null()
            Me(Me.tableTBLCI_LIST.SKH1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSKH2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SKH2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSKH2Null()
            Me(Me.tableTBLCI_LIST.SKH2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSKH3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SKH3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSKH3Null()
            Me(Me.tableTBLCI_LIST.SKH3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSKH4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SKH4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSKH4Null()
            Me(Me.tableTBLCI_LIST.SKH4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSKH5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SKH5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSKH5Null()
            Me(Me.tableTBLCI_LIST.SKH5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSMA1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SMA1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSMA1Null()
            Me(Me.tableTBLCI_LIST.SMA1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSMA2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SMA2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSMA2Null()
            Me(Me.tableTBLCI_LIST.SMA2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSMA3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SMA3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSMA3Null()
            Me(Me.tableTBLCI_LIST.SMA3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSMA4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SMA4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSMA4Null()
            Me(Me.tableTBLCI_LIST.SMA4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSMA5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.SMA5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSMA5Null()
            Me(Me.tableTBLCI_LIST.SMA5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTK1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STK1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTK1Null()
            Me(Me.tableTBLCI_LIST.STK1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTK2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STK2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTK2Null()
            Me(Me.tableTBLCI_LIST.STK2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTK3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STK3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTK3Null()
            Me(Me.tableTBLCI_LIST.STK3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTK4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STK4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTK4Null()
            Me(Me.tableTBLCI_LIST.STK4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTK5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STK5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTK5Null()
            Me(Me.tableTBLCI_LIST.STK5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNTK1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NTK1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNTK1Null()
            Me(Me.tableTBLCI_LIST.NTK1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNTK2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NTK2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNTK2Null()
            Me(Me.tableTBLCI_LIST.NTK2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNTK3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NTK3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNTK3Null()
            Me(Me.tableTBLCI_LIST.NTK3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNTK4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NTK4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNTK4Null()
            Me(Me.tableTBLCI_LIST.NTK4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsNTK5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.NTK5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetNTK5Null()
            Me(Me.tableTBLCI_LIST.NTK5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTH1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STH1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTH1Null()
            Me(Me.tableTBLCI_LIST.STH1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTH2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STH2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTH2Null()
            Me(Me.tableTBLCI_LIST.STH2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTH3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STH3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTH3Null()
            Me(Me.tableTBLCI_LIST.STH3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTH4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STH4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTH4Null()
            Me(Me.tableTBLCI_LIST.STH4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsSTH5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.STH5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetSTH5Null()
            Me(Me.tableTBLCI_LIST.STH5Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsKYT1Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.KYT1Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetKYT1Null()
            Me(Me.tableTBLCI_LIST.KYT1Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsKYT2Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.KYT2Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetKYT2Null()
            Me(Me.tableTBLCI_LIST.KYT2Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsKYT3Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.KYT3Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetKYT3Null()
            Me(Me.tableTBLCI_LIST.KYT3Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsKYT4Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.KYT4Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetKYT4Null()
            Me(Me.tableTBLCI_LIST.KYT4Column) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Function IsKYT5Null() As Boolean
            Return Me.IsNull(Me.tableTBLCI_LIST.KYT5Column)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub SetKYT5Null()
            Me(Me.tableTBLCI_LIST.KYT5Column) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "2.0.0.0")>  _
    Public Class TBLCI_LISTRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As TBLCI_LISTRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public Sub New(ByVal row As TBLCI_LISTRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Row() As TBLCI_LISTRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    Public Delegate Sub TBLCI_LISTRowChangeEventHandler(ByVal sender As Object, ByVal e As TBLCI_LISTRowChangeEvent)
End Class
End Namespace
