' Holds a project's translation data in memory as a typed ADO.NET DataSet and exposes it through
' the ITranslationStore and IProjectInfo interfaces. The DataSet has six tables (GeneralIds,
' Languages, GeneralTexts, Properties, GeneralAttributes, IgnoredModules) joined by three
' foreign-key relations. The public constructor builds the tables and relations in InitClass. The
' serialization constructor, ReadXmlSerializable and Clone rebuild or reuse tables and then call
' InitVars to point the typed fields back at them by name, and SchemaChanged repeats that
' rebinding when a table or relation is removed. The interface methods query mLanguagesTable and
' mGeneralTextsTable with DataTable.Select filters, TryCheckOut checks out the database file once
' and records whether it stays read-only, and Dispose releases the adapters, tables and connection
' reference.
Option Strict Off
Option Explicit On

Imports System.Data.Common
Imports System.Data.OleDb
Imports System.IO
Imports EnvDTE


<Global.System.Serializable(), _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
 Global.System.ComponentModel.ToolboxItem(True), _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"), _
 Global.System.Xml.Serialization.XmlRootAttribute("MdbTranslationStore"), _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")> _
Partial Public Class MdbTranslationStore
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore
    Implements IProjectInfo

    ''' <summary>
    ''' Each table field is set by InitClass on construction and rebound by name in InitVars. It is
    ''' Nothing whenever the DataSet holds no table of that name.
    ''' </summary>
    Private tableGeneralIds As GeneralIdsDataTable

    Private tableLanguages As LanguagesDataTable

    Private tableGeneralTexts As GeneralTextsDataTable

    Private tableProperties As PropertiesDataTable

    Private tableGeneralAttributes As GeneralAttributesDataTable

    Private tableIgnoredModules As IgnoredModulesDataTable

    ''' <summary>
    ''' Relation fields are looked up by name in InitVars, so they become Nothing if the relation is
    ''' absent from Relations.
    ''' </summary>
    Private relationGeneralIdsGeneralTexts As Global.System.Data.DataRelation

    Private relationLanguagesGeneralTexts As Global.System.Data.DataRelation

    Private relationGeneralIdsProjectSimpleProperties As Global.System.Data.DataRelation

    ''' <summary>
    ''' Backing value for SchemaSerializationMode. With IncludeSchema, serialized data carries its
    ''' own XML schema, and the serialization constructor and ReadXmlSerializable check for that
    ''' before rebuilding tables.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    Private mInitialised As Boolean = False

    Private Enum enumStorageMode
        AccessDatabase
        XML
    End Enum

    Private mStorageMode As enumStorageMode = enumStorageMode.AccessDatabase

    ''' <summary>
    ''' Path of the database file. TryCheckOut passes it to CheckOutFile and then reads its
    ''' attributes, so it must be set before that call.
    ''' </summary>
    Private mMdbFileName As String

    ''' <summary>
    ''' Set by TryCheckOut from the file's read-only attribute after the check-out attempt, and
    ''' False until then.
    ''' </summary>
    Private mPdbReadOnly As Boolean = False
    ''' <summary>
    ''' Makes TryCheckOut attempt the check-out once per store. It is set only after CheckOutFile
    ''' returns, so an exception leaves it False and a later call tries again.
    ''' </summary>
    Private mCheckOutAttempted As Boolean = False

    Private mConnectionString As String
    Private mPdbAdoNetConnection As System.Data.OleDb.OleDbConnection
    Private _lock As New Object()

    ''' <summary>
    ''' ITranslationStore_Dispose releases each adapter and table below and sets it to Nothing,
    ''' skipping any that are already Nothing.
    ''' </summary>
    Private mAdapterGeneralIDs As MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.GeneralIdsTableAdapter
    Private mAdapterLanguages As MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.LanguagesTableAdapter
    Private mAdapterGeneralTexts As MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.GeneralTextsTableAdapter

    ''' <summary>
    ''' GetLanguage and the TranslationsFor methods read these fields, so they must refer to loaded
    ''' tables before those methods run; WithEvents lets handlers attach to the tables' events.
    ''' </summary>
    Private WithEvents mGeneralIdsTable As GeneralIdsDataTable
    Private WithEvents mGeneralTextsTable As GeneralTextsDataTable
    Private WithEvents mLanguagesTable As LanguagesDataTable

    Private mBulkUpdateTS_Counter As Integer = 0
    Private mBulkUpdatePI_Counter As Integer = 0
    Private mAddingRowInternal As Boolean = False
    Private mBulkUpdateTS_ClearedFirstTime As Boolean = False
    Private mBulkUpdatePI_ClearedFirstTime As Boolean = False

    ''' <summary>
    ''' The logging service is fetched once per store; GetLanguage writes to it when several rows
    ''' share a tag.
    ''' </summary>
    Private _log As MultiLangServices.LoggingService = MultiLangServices.LoggingService.GetService()

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket table and relation creation so the DataSet treats it as
        ' one initialisation.
        Me.BeginInit()
        Me.InitClass()
        ' Handlers are attached after InitClass, so only later changes to Tables or Relations
        ' reach SchemaChanged.
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        ' Passing False tells the base constructor not to build the schema itself, because the
        ' code below restores it.
        MyBase.New(info, context, False)
        ' In binary format the base has already restored the tables, so only the fields are
        ' rebound. False skips the per-table InitVars calls.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' In the XML path the schema travels as a string stored under the key XmlSchema.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' When the schema is included, each known table is wrapped in its typed class from a
        ' scratch DataSet, so rows later land in typed tables rather than plain DataTables.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            ' Missing names are skipped. For example, a schema with only GeneralIds and Languages
            ' yields just those two typed tables, and InitVars then sets the other fields to
            ' Nothing.
            If (Not (ds.Tables("GeneralIds")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralIdsDataTable(ds.Tables("GeneralIds")))
            End If
            If (Not (ds.Tables("Languages")) Is Nothing) Then
                MyBase.Tables.Add(New LanguagesDataTable(ds.Tables("Languages")))
            End If
            If (Not (ds.Tables("GeneralTexts")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralTextsDataTable(ds.Tables("GeneralTexts")))
            End If
            If (Not (ds.Tables("Properties")) Is Nothing) Then
                MyBase.Tables.Add(New PropertiesDataTable(ds.Tables("Properties")))
            End If
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            If (Not (ds.Tables("IgnoredModules")) Is Nothing) Then
                MyBase.Tables.Add(New IgnoredModulesDataTable(ds.Tables("IgnoredModules")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' The scratch DataSet's settings are copied first. Merge with MissingSchemaAction.Add
            ' then brings in its relations and any extra tables, and preserveChanges False lets
            ' incoming values win.
            Me.Merge(ds, False, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' Without an included schema, the schema string is read straight into this DataSet.
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema is in place, so it fills the typed tables.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralIds() As GeneralIdsDataTable
        Get
            ' Returns whatever InitClass or InitVars last bound, which can be Nothing after the
            ' table is removed.
            Return Me.tableGeneralIds
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Languages() As LanguagesDataTable
        Get
            Return Me.tableLanguages
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralTexts() As GeneralTextsDataTable
        Get
            Return Me.tableGeneralTexts
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Properties() As PropertiesDataTable
        Get
            Return Me.tableProperties
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralAttributes() As GeneralAttributesDataTable
        Get
            Return Me.tableGeneralAttributes
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property IgnoredModules() As IgnoredModulesDataTable
        Get
            Return Me.tableIgnoredModules
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.BrowsableAttribute(True), _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return CType(Me._schemaSerializationMode, Global.System.Data.SchemaSerializationMode)
        End Get
        Set(ByVal value As Global.System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = CType(value, Global.System.Data.SchemaSerializationMode)
        End Set
    End Property

    ''' <summary>
    ''' Shadows only changes designer serialization visibility; the same base collection is
    ''' returned.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Protected Overrides Sub InitializeDerivedDataSet()
        ' Rebuilds the six tables and three relations just as the public constructor does, inside
        ' BeginInit and EndInit.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        ' InitVars points the copy's typed fields at the copy's own tables, and the serialization
        ' mode is carried over by hand.
        Dim cln As MdbTranslationStore = CType(MyBase.Clone, MdbTranslationStore)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' False keeps the designer from writing out the Tables collection, since InitClass
        ' recreates it.
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        ' Same reasoning for Relations, which InitClass also recreates.
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        ' Uses the same rebuilding as the serialization constructor. Reset empties this DataSet
        ' first so the typed tables added next don't collide by name with existing ones, which
        ' Tables.Add would refuse.
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("GeneralIds")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralIdsDataTable(ds.Tables("GeneralIds")))
            End If
            If (Not (ds.Tables("Languages")) Is Nothing) Then
                MyBase.Tables.Add(New LanguagesDataTable(ds.Tables("Languages")))
            End If
            If (Not (ds.Tables("GeneralTexts")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralTextsDataTable(ds.Tables("GeneralTexts")))
            End If
            If (Not (ds.Tables("Properties")) Is Nothing) Then
                MyBase.Tables.Add(New PropertiesDataTable(ds.Tables("Properties")))
            End If
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            If (Not (ds.Tables("IgnoredModules")) Is Nothing) Then
                MyBase.Tables.Add(New IgnoredModulesDataTable(ds.Tables("IgnoredModules")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars()
        Else
            ' Without a schema, ReadXml fills the existing tables and InitVars then rebinds the
            ' fields.
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        ' Round-trips the schema through memory: it is written out, the stream is rewound, and it
        ' is parsed back as an XmlSchema object.
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        ' Without rewinding, the reader would start at the end of the stream and find no schema.
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Friend Overloads Sub InitVars()
        ' The default overload also calls InitVars on each typed table so that its column fields
        ' are refreshed.
        Me.InitVars(True)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' CType throws if a table named GeneralIds exists but is not the typed class. If no table
        ' has that name, the field becomes Nothing.
        Me.tableGeneralIds = CType(MyBase.Tables("GeneralIds"), GeneralIdsDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralIds) Is Nothing) Then
                Me.tableGeneralIds.InitVars()
            End If
        End If
        Me.tableLanguages = CType(MyBase.Tables("Languages"), LanguagesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableLanguages) Is Nothing) Then
                Me.tableLanguages.InitVars()
            End If
        End If
        Me.tableGeneralTexts = CType(MyBase.Tables("GeneralTexts"), GeneralTextsDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralTexts) Is Nothing) Then
                Me.tableGeneralTexts.InitVars()
            End If
        End If
        Me.tableProperties = CType(MyBase.Tables("Properties"), PropertiesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableProperties) Is Nothing) Then
                Me.tableProperties.InitVars()
            End If
        End If
        Me.tableGeneralAttributes = CType(MyBase.Tables("GeneralAttributes"), GeneralAttributesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralAttributes) Is Nothing) Then
                Me.tableGeneralAttributes.InitVars()
            End If
        End If
        Me.tableIgnoredModules = CType(MyBase.Tables("IgnoredModules"), IgnoredModulesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableIgnoredModules) Is Nothing) Then
                Me.tableIgnoredModules.InitVars()
            End If
        End If
        ' Relations are fetched by name; a missing relation leaves its field Nothing.
        Me.relationGeneralIdsGeneralTexts = Me.Relations("GeneralIdsGeneralTexts")
        Me.relationLanguagesGeneralTexts = Me.Relations("LanguagesGeneralTexts")
        Me.relationGeneralIdsProjectSimpleProperties = Me.Relations("GeneralIdsProjectSimpleProperties")
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Sub InitClass()
        ' The name, prefix and namespace set here determine the root element and namespace of XML
        ' written by WriteXml and WriteXmlSchema.
        Me.DataSetName = "MdbTranslationStore"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/MdbTranslationStore.xsd"
        ' With constraints enforced, every GeneralTexts and Properties StringID must exist in
        ' GeneralIds, and every GeneralTexts LanguageID must exist in Languages.
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableGeneralIds = New GeneralIdsDataTable()
        MyBase.Tables.Add(Me.tableGeneralIds)
        Me.tableLanguages = New LanguagesDataTable()
        MyBase.Tables.Add(Me.tableLanguages)
        Me.tableGeneralTexts = New GeneralTextsDataTable()
        MyBase.Tables.Add(Me.tableGeneralTexts)
        Me.tableProperties = New PropertiesDataTable()
        MyBase.Tables.Add(Me.tableProperties)
        Me.tableGeneralAttributes = New GeneralAttributesDataTable()
        MyBase.Tables.Add(Me.tableGeneralAttributes)
        Me.tableIgnoredModules = New IgnoredModulesDataTable()
        MyBase.Tables.Add(Me.tableIgnoredModules)
        ' Tables must already be in this DataSet before constraints between them are added. The
        ' relations below pass createConstraints False so they don't create a second set of
        ' constraints.
        Dim fkc As Global.System.Data.ForeignKeyConstraint
        fkc = New Global.System.Data.ForeignKeyConstraint("GeneralIdsGeneralTexts", New Global.System.Data.DataColumn() {Me.tableGeneralIds.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.StringIDColumn})
        Me.tableGeneralTexts.Constraints.Add(fkc)
        ' With Rule.None, deleting or changing a parent key neither cascades to nor clears child
        ' rows, and with constraints enforced the change is refused while children still reference
        ' it. AcceptRejectRule.None keeps AcceptChanges and RejectChanges on a parent from
        ' spreading to its children.
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.None
        fkc.UpdateRule = Global.System.Data.Rule.None
        fkc = New Global.System.Data.ForeignKeyConstraint("LanguagesGeneralTexts", New Global.System.Data.DataColumn() {Me.tableLanguages.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.LanguageIDColumn})
        Me.tableGeneralTexts.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.None
        fkc.UpdateRule = Global.System.Data.Rule.None
        ' Properties rows hang off GeneralIds by the same StringID key that GeneralTexts uses.
        fkc = New Global.System.Data.ForeignKeyConstraint("GeneralIdsProjectSimpleProperties", New Global.System.Data.DataColumn() {Me.tableGeneralIds.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableProperties.StringIDColumn})
        Me.tableProperties.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.None
        fkc.UpdateRule = Global.System.Data.Rule.None
        Me.relationGeneralIdsGeneralTexts = New Global.System.Data.DataRelation("GeneralIdsGeneralTexts", New Global.System.Data.DataColumn() {Me.tableGeneralIds.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.StringIDColumn}, False)
        Me.Relations.Add(Me.relationGeneralIdsGeneralTexts)
        Me.relationLanguagesGeneralTexts = New Global.System.Data.DataRelation("LanguagesGeneralTexts", New Global.System.Data.DataColumn() {Me.tableLanguages.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.LanguageIDColumn}, False)
        Me.Relations.Add(Me.relationLanguagesGeneralTexts)
        Me.relationGeneralIdsProjectSimpleProperties = New Global.System.Data.DataRelation("GeneralIdsProjectSimpleProperties", New Global.System.Data.DataColumn() {Me.tableGeneralIds.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableProperties.StringIDColumn}, False)
        Me.Relations.Add(Me.relationGeneralIdsProjectSimpleProperties)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Function ShouldSerializeGeneralIds() As Boolean
        ' Each table property returns False so the designer does not serialize table contents; the
        ' tables are rebuilt on construction instead.
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Function ShouldSerializeLanguages() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Function ShouldSerializeGeneralTexts() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Function ShouldSerializeProperties() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Function ShouldSerializeGeneralAttributes() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Function ShouldSerializeIgnoredModules() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        ' Only removals matter here. After a table or relation is removed, InitVars resets the
        ' matching field to Nothing instead of leaving it on the detached object.
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        ' A throwaway instance supplies the namespace and schema. The returned type is a sequence
        ' holding one xs:any element in that namespace.
        Dim ds As MdbTranslationStore = New MdbTranslationStore()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' If the set already holds schemas for this namespace, each one is written out and
        ' compared byte for byte with this DataSet's schema. A match returns early so the schema
        ' isn't added twice.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Lengths are compared first. For example, a 900-byte schema and a 901-byte
                    ' schema are passed over without reading any bytes.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        ' Reads byte pairs until s1 is exhausted or a pair differs. If s1 ends at
                        ' its full length, the schemas are treated as a match.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                ' Both streams are closed on every exit, including the early Return inside the
                ' loop.
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        ' Reached when the set has no schema for the namespace or when no comparison matched.
        xs.Add(dsSchema)
        Return type
    End Function

    '-----------------------------------------------------------
    ' ITranslationStore implementation
    '-----------------------------------------------------------
    Private Sub ITranslationStore_Dispose() Implements ITranslationStore.Dispose
        ' Each adapter's Connection is cleared before disposal so the adapter no longer refers to
        ' it. The field is then set to Nothing so a repeat call skips it.
        If mAdapterGeneralIDs IsNot Nothing Then
            mAdapterGeneralIDs.Connection = Nothing
            mAdapterGeneralIDs.Dispose()
            mAdapterGeneralIDs = Nothing
        End If

        If mAdapterLanguages IsNot Nothing Then
            mAdapterLanguages.Connection = Nothing
            mAdapterLanguages.Dispose()
            mAdapterLanguages = Nothing
        End If

        If mAdapterGeneralTexts IsNot Nothing Then
            mAdapterGeneralTexts.Connection = Nothing
            mAdapterGeneralTexts.Dispose()
            mAdapterGeneralTexts = Nothing
        End If

        ' The three WithEvents tables are disposed and set to Nothing in the same way, which also
        ' detaches any event handlers bound through them.
        If mGeneralIdsTable IsNot Nothing Then
            mGeneralIdsTable.Dispose()
            mGeneralIdsTable = Nothing
        End If

        If mGeneralTextsTable IsNot Nothing Then
            mGeneralTextsTable.Dispose()
            mGeneralTextsTable = Nothing
        End If

        If mLanguagesTable IsNot Nothing Then
            mLanguagesTable.Dispose()
            mLanguagesTable = Nothing
        End If

        ' Base disposal runs after the adapters and tables are released, and the connection
        ' reference is dropped last.
        MyBase.Dispose()
        Me.mPdbAdoNetConnection = Nothing
    End Sub

    Private Sub TryCheckOut(ByVal VisStudioDTE As EnvDTE.DTE) Implements ITranslationStore.TryCheckOut
        If mCheckOutAttempted = False Then
            ' CheckOutFile receives the DTE and the database path taken from mMdbFileName.
            CheckOutFile(VisStudioDTE, mMdbFileName)
            mCheckOutAttempted = True
            ' The attribute is read after the check-out. For example, a file still marked
            ' read-only afterwards leaves mPdbReadOnly True.
            mPdbReadOnly = (System.IO.File.GetAttributes(mMdbFileName) And FileAttributes.ReadOnly) <> 0
        End If
    End Sub

    Private Function GetLanguage(ByVal IetfTag As String) As ILanguage _
                                                   Implements ITranslationStore.GetLanguage
        ' The tag is placed inside single quotes in a DataTable.Select filter, so en-GB gives the
        ' filter IetfLanguageTag = 'en-GB'.
        Dim Langs() As LanguagesRow = Me.mLanguagesTable.Select(String.Format(
            "IetfLanguageTag = '{0}'", IetfTag))

        ' No match returns Nothing. Duplicates are logged and the first row in Select order is
        ' returned, so callers get at most one language.
        Select Case Langs.Length
            Case 0
                Return Nothing
            Case 1
                Return Langs(0)
            Case Else
                _log.Log("Multiple languages with same Ietf tag {0}", IetfTag)
                Return Langs(0)
        End Select
    End Function

    Private Function TranslationsForID(ByVal Id As Integer) As ICollection(Of ITranslation) _
                                                         Implements ITranslationStore.TranslationsForID
        ' The filter is an equality test on StringID, so Id 42 gives StringID=42. When nothing
        ' matches, Select returns an empty array rather than Nothing.
        Return Me.mGeneralTextsTable.Select(String.Format("StringID={0}", Id))
    End Function

    Private Function TranslationsForLCID(ByVal LCID As Integer) As ICollection(Of ITranslation)
        ' Works like TranslationsForID but is keyed on each text row's LanguageID, the LCID of its
        ' language.
        Return Me.mGeneralTextsTable.Select(String.Format("LanguageID={0}", LCID))
    End Function

    Private Function TranslationsForIetfTag(ByVal IetfTag As String) As ICollection(Of ITranslation)
        Dim Lang As ILanguage = GetLanguage(IetfTag)
        ' An unknown tag yields an empty list rather than Nothing, so callers can iterate the
        ' result without checking first.
        If Lang IsNot Nothing Then
            Return TranslationsForLCID(Lang.LCID)
        Else
            Return New List(Of ITranslation)
        End If
    End Function

End Class
