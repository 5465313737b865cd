Option Strict Off
Option Explicit On

'''<summary>
'''Represents a strongly typed in-memory cache of data: the data set's own body with its six tables,
'''the first half of CropDataTable, the tail of LoadsRow and the row change delegates and events.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("YieldMonDataSet"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class YieldMonDataSet
    Inherits Global.System.Data.DataSet
    
    Private tableCrop As CropDataTable
    
    Private tableFields As FieldsDataTable
    
    Private tableFieldStats As FieldStatsDataTable
    
    Private tableTrucks As TrucksDataTable
    
    Private tableVarieties As VarietiesDataTable
    
    Private tableLoads As LoadsDataTable
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
            If (Not (ds.Tables("Crop")) Is Nothing) Then
                MyBase.Tables.Add(New CropDataTable(ds.Tables("Crop")))
            End If
            If (Not (ds.Tables("Fields")) Is Nothing) Then
                MyBase.Tables.Add(New FieldsDataTable(ds.Tables("Fields")))
            End If
            If (Not (ds.Tables("FieldStats")) Is Nothing) Then
                MyBase.Tables.Add(New FieldStatsDataTable(ds.Tables("FieldStats")))
            End If
            If (Not (ds.Tables("Trucks")) Is Nothing) Then
                MyBase.Tables.Add(New TrucksDataTable(ds.Tables("Trucks")))
            End If
            If (Not (ds.Tables("Varieties")) Is Nothing) Then
                MyBase.Tables.Add(New VarietiesDataTable(ds.Tables("Varieties")))
            End If
            If (Not (ds.Tables("Loads")) Is Nothing) Then
                MyBase.Tables.Add(New LoadsDataTable(ds.Tables("Loads")))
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
    Public ReadOnly Property Crop() As CropDataTable
        Get
            Return Me.tableCrop
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false),  _
         Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Fields() As FieldsDataTable
        Get
            Return Me.tableFields
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false),  _
         Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property FieldStats() As FieldStatsDataTable
        Get
            Return Me.tableFieldStats
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false),  _
         Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Trucks() As TrucksDataTable
        Get
            Return Me.tableTrucks
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false),  _
         Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Varieties() As VarietiesDataTable
        Get
            Return Me.tableVarieties
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.ComponentModel.Browsable(false),  _
         Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Loads() As LoadsDataTable
        Get
            Return Me.tableLoads
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As YieldMonDataSet = CType(MyBase.Clone,YieldMonDataSet)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Crop")) Is Nothing) Then
                MyBase.Tables.Add(New CropDataTable(ds.Tables("Crop")))
            End If
            If (Not (ds.Tables("Fields")) Is Nothing) Then
                MyBase.Tables.Add(New FieldsDataTable(ds.Tables("Fields")))
            End If
            If (Not (ds.Tables("FieldStats")) Is Nothing) Then
                MyBase.Tables.Add(New FieldStatsDataTable(ds.Tables("FieldStats")))
            End If
            If (Not (ds.Tables("Trucks")) Is Nothing) Then
                MyBase.Tables.Add(New TrucksDataTable(ds.Tables("Trucks")))
            End If
            If (Not (ds.Tables("Varieties")) Is Nothing) Then
                MyBase.Tables.Add(New VarietiesDataTable(ds.Tables("Varieties")))
            End If
            If (Not (ds.Tables("Loads")) Is Nothing) Then
                MyBase.Tables.Add(New LoadsDataTable(ds.Tables("Loads")))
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
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableCrop = CType(MyBase.Tables("Crop"),CropDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCrop) Is Nothing) Then
                Me.tableCrop.InitVars
            End If
        End If
        Me.tableFields = CType(MyBase.Tables("Fields"),FieldsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableFields) Is Nothing) Then
                Me.tableFields.InitVars
            End If
        End If
        Me.tableFieldStats = CType(MyBase.Tables("FieldStats"),FieldStatsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableFieldStats) Is Nothing) Then
                Me.tableFieldStats.InitVars
            End If
        End If
        Me.tableTrucks = CType(MyBase.Tables("Trucks"),TrucksDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTrucks) Is Nothing) Then
                Me.tableTrucks.InitVars
            End If
        End If
        Me.tableVarieties = CType(MyBase.Tables("Varieties"),VarietiesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableVarieties) Is Nothing) Then
                Me.tableVarieties.InitVars
            End If
        End If
        Me.tableLoads = CType(MyBase.Tables("Loads"),LoadsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableLoads) Is Nothing) Then
                Me.tableLoads.InitVars
            End If
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "YieldMonDataSet"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/YieldMonDataSet.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableCrop = New CropDataTable()
        MyBase.Tables.Add(Me.tableCrop)
        Me.tableFields = New FieldsDataTable()
        MyBase.Tables.Add(Me.tableFields)
        Me.tableFieldStats = New FieldStatsDataTable()
        MyBase.Tables.Add(Me.tableFieldStats)
        Me.tableTrucks = New TrucksDataTable()
        MyBase.Tables.Add(Me.tableTrucks)
        Me.tableVarieties = New VarietiesDataTable()
        MyBase.Tables.Add(Me.tableVarieties)
        Me.tableLoads = New LoadsDataTable()
        MyBase.Tables.Add(Me.tableLoads)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeCrop() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeFields() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeFieldStats() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeTrucks() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeVarieties() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeLoads() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As YieldMonDataSet = New YieldMonDataSet()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        If Not xs.Contains(dsSchema.TargetNamespace) Then
            xs.Add(dsSchema)
        End If
        Return type
    End Function
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub CropRowChangeEventHandler(ByVal sender As Object, ByVal e As CropRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub FieldsRowChangeEventHandler(ByVal sender As Object, ByVal e As FieldsRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub FieldStatsRowChangeEventHandler(ByVal sender As Object, ByVal e As FieldStatsRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub TrucksRowChangeEventHandler(ByVal sender As Object, ByVal e As TrucksRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub VarietiesRowChangeEventHandler(ByVal sender As Object, ByVal e As VarietiesRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub LoadsRowChangeEventHandler(ByVal sender As Object, ByVal e As LoadsRowChangeEvent)
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class CropDataTable
        
        Public Sub New()
            MyBase.New
            Me.TableName = "Crop"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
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
        
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        Public ReadOnly Property IDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnID
            End Get
        End Property
        
        Public ReadOnly Property CropNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCropName
            End Get
        End Property
        
        Public ReadOnly Property HarvUnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnHarvUnit
            End Get
        End Property
        
        Public ReadOnly Property LbsUnitDivColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLbsUnitDiv
            End Get
        End Property
        
        Public ReadOnly Property TarePercenColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTarePercen
            End Get
        End Property
        
        <Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        Public Default ReadOnly Property Item(ByVal index As Integer) As CropRow
            Get
                Return CType(Me.Rows(index),CropRow)
            End Get
        End Property
        
        Public Event CropRowChanging As CropRowChangeEventHandler
        
        Public Event CropRowChanged As CropRowChangeEventHandler
        
        Public Event CropRowDeleting As CropRowChangeEventHandler
        
        Public Event CropRowDeleted As CropRowChangeEventHandler
        
        Public Overloads Sub AddCropRow(ByVal row As CropRow)
            Me.Rows.Add(row)
        End Sub
        
        Public Overloads Function AddCropRow(ByVal CropName As String, ByVal HarvUnit As String, ByVal LbsUnitDiv As Single, ByVal TarePercen As Single) As CropRow
            Dim rowCropRow As CropRow = CType(Me.NewRow,CropRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, CropName, HarvUnit, LbsUnitDiv, TarePercen}
            rowCropRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowCropRow)
            Return rowCropRow
        End Function
    End Class
    
    Partial Public Class LoadsRow
        
        Public Property Weight() As Single
            Get
                Try 
                    Return CType(Me(Me.tableLoads.WeightColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Weight' in table 'Loads' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLoads.WeightColumn) = value
            End Set
        End Property
        
        Public Property Area() As Single
            Get
                Try 
                    Return CType(Me(Me.tableLoads.AreaColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Area' in table 'Loads' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLoads.AreaColumn) = value
            End Set
        End Property
        
        Public Property DateLoaded() As Date
            Get
                Try 
                    Return CType(Me(Me.tableLoads.DateLoadedColumn),Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DateLoaded' in table 'Loads' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLoads.DateLoadedColumn) = value
            End Set
        End Property
        
        Public Property GrossWeight() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableLoads.GrossWeightColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'GrossWeight' in table 'Loads' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLoads.GrossWeightColumn) = value
            End Set
        End Property
        
        Public Property LoadAverageYld() As Single
            Get
                Try 
                    Return CType(Me(Me.tableLoads.LoadAverageYldColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LoadAverageYld' in table 'Loads' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLoads.LoadAverageYldColumn) = value
            End Set
        End Property
        
        Public Property SugarPerc() As Single
            Get
                Try 
                    Return CType(Me(Me.tableLoads.SugarPercColumn),Single)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SugarPerc' in table 'Loads' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLoads.SugarPercColumn) = value
            End Set
        End Property
        
        Public Function IsFieldIDNull() As Boolean
            Return Me.IsNull(Me.tableLoads.FieldIDColumn)
        End Function
        
        Public Sub SetFieldIDNull()
            Me(Me.tableLoads.FieldIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsHarvesterIDNull() As Boolean
            Return Me.IsNull(Me.tableLoads.HarvesterIDColumn)
        End Function
        
        Public Sub SetHarvesterIDNull()
            Me(Me.tableLoads.HarvesterIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsLoadIDNull() As Boolean
            Return Me.IsNull(Me.tableLoads.LoadIDColumn)
        End Function
        
        Public Sub SetLoadIDNull()
            Me(Me.tableLoads.LoadIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsTruckIDNull() As Boolean
            Return Me.IsNull(Me.tableLoads.TruckIDColumn)
        End Function
        
        Public Sub SetTruckIDNull()
            Me(Me.tableLoads.TruckIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsWeightNull() As Boolean
            Return Me.IsNull(Me.tableLoads.WeightColumn)
        End Function
        
        Public Sub SetWeightNull()
            Me(Me.tableLoads.WeightColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsAreaNull() As Boolean
            Return Me.IsNull(Me.tableLoads.AreaColumn)
        End Function
        
        Public Sub SetAreaNull()
            Me(Me.tableLoads.AreaColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsDateLoadedNull() As Boolean
            Return Me.IsNull(Me.tableLoads.DateLoadedColumn)
        End Function
        
        Public Sub SetDateLoadedNull()
            Me(Me.tableLoads.DateLoadedColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsGrossWeightNull() As Boolean
            Return Me.IsNull(Me.tableLoads.GrossWeightColumn)
        End Function
        
        Public Sub SetGrossWeightNull()
            Me(Me.tableLoads.GrossWeightColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsLoadAverageYldNull() As Boolean
            Return Me.IsNull(Me.tableLoads.LoadAverageYldColumn)
        End Function
        
        Public Sub SetLoadAverageYldNull()
            Me(Me.tableLoads.LoadAverageYldColumn) = Global.System.Convert.DBNull
        End Sub
        
        Public Function IsSugarPercNull() As Boolean
            Return Me.IsNull(Me.tableLoads.SugarPercColumn)
        End Function
        
        Public Sub SetSugarPercNull()
            Me(Me.tableLoads.SugarPercColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class CropRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As CropRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As CropRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As CropRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class FieldsRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As FieldsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As FieldsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As FieldsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class FieldStatsRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As FieldStatsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As FieldStatsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As FieldStatsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class TrucksRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As TrucksRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As TrucksRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As TrucksRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class VarietiesRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As VarietiesRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As VarietiesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As VarietiesRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class LoadsRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As LoadsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        Public Sub New(ByVal row As LoadsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        Public ReadOnly Property Row() As LoadsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
