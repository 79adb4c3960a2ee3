' Combines a typed DataSet for six tables (GeneralAttributes, IgnoredModules, Languages,
' GeneralTexts, Properties, GeneralIDs), linked by three relations, with the ITranslationStore and
' IProjectInfo members that read a SQL Server Compact database through table adapters. The
' constructors build the schema through InitClass or rebuild it from serialized data. InitVars
' then rebinds the typed table and relation fields to whatever the base collections hold, and
' SchemaChanged reruns it whenever a table or relation is removed. The store members run fresh
' adapter queries on each call rather than reading the in-memory tables, and they use the adapter
' fields without null checks, so those fields must be set before any call. Dispose detaches and
' releases the adapters and the connection, while TryCheckOut and the two bulk-update counters
' hold per-instance state that the interface members report.
Option Strict On
Option Explicit On

Imports System.Data.SqlServerCe
Imports MultiLangServices

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("PdbSqlCompact"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class PdbSqlCompact
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore
    Implements IProjectInfo
    
    ''' <summary>
    ''' Typed shortcut to the "GeneralAttributes" entry of the base Tables collection; InitVars
    ''' reassigns it because deserialization, Reset or removal can replace or drop the table object.
    ''' </summary>
    Private tableGeneralAttributes As GeneralAttributesDataTable
    
    Private tableIgnoredModules As IgnoredModulesDataTable
    
    Private tableLanguages As LanguagesDataTable
    
    Private tableGeneralTexts As GeneralTextsDataTable
    
    Private tableProperties As PropertiesDataTable
    
    Private tableGeneralIDs As GeneralIDsDataTable
    
    ''' <summary>
    ''' Relation fields are looked up again by name in InitVars, so they become Nothing if a
    ''' relation with that name is no longer in Relations.
    ''' </summary>
    Private relationGeneralTextsStringID As Global.System.Data.DataRelation
    
    Private relationGeneralTextsIetfLanguageTag As Global.System.Data.DataRelation
    
    Private relationGeneralIDs_Properties As Global.System.Data.DataRelation
    
    ''' <summary>
    ''' Default mode, returned by the SchemaSerializationMode override and copied onto clones;
    ''' InitClass also sets it explicitly.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

#Region " Member data "

    Private mInitialised As Boolean = False
    ''' <summary>
    ''' Path of the database file, used by TryCheckOut both for the check-out call and to read the
    ''' file's read-only attribute.
    ''' </summary>
    Private mSdfFileName As String
    ''' <summary>
    ''' Stays False until TryCheckOut reads the file attributes; one property reports it for both
    ''' interfaces.
    ''' </summary>
    Private mPdbReadOnly As Boolean = False
    ''' <summary>
    ''' Set only after a check-out call has returned, so TryCheckOut does its work at most once per
    ''' instance.
    ''' </summary>
    Private mCheckOutAttempted As Boolean = False
    Private mConnectionString As String
    ''' <summary>
    ''' Released last in Dispose, after every adapter has been detached from it and the base DataSet
    ''' has been disposed.
    ''' </summary>
    Private mPdbAdoNetConnection As SqlCeConnection

    ''' <summary>
    ''' Each store query goes through one of these adapters; Dispose clears them to Nothing after
    ''' releasing them.
    ''' </summary>
    Private mAdapterGeneralIDs As PdbSqlCompactTableAdapters.GeneralIDsTableAdapter
    Private mAdapterLanguages As PdbSqlCompactTableAdapters.LanguagesTableAdapter
    Private mAdapterGeneralTexts As PdbSqlCompactTableAdapters.GeneralTextsTableAdapter
    Private mAdapterAttributes As PdbSqlCompactTableAdapters.GeneralAttributesTableAdapter
    Private mAdapterProperties As PdbSqlCompactTableAdapters.PropertiesTableAdapter
    Private mAdapterIgnoredModules As PdbSqlCompactTableAdapters.IgnoredModulesTableAdapter

    ''' <summary>
    ''' Separate counters for ITranslationStore and IProjectInfo; BulkUpdate is True while a counter
    ''' is above zero, and the Zero methods reset it outright instead of stepping down, so after
    ''' three increments a single Zero call ends the bulk state.
    ''' </summary>
    Private mBulkUpdateTS_Counter As Integer = 0
    Private mBulkUpdatePI_Counter As Integer = 0

    ''' <summary>
    ''' Used by GetLanguage to record duplicate language tags.
    ''' </summary>
    Private _log As LoggingService = LoggingService.GetService()

    ''' <summary>
    ''' One property implements IsReadOnly for both interfaces, so the two views never disagree
    ''' about whether the database file can be written.
    ''' </summary>
    Private ReadOnly Property IsReadOnly() As Boolean Implements ITranslationStore.IsReadOnly, IProjectInfo.IsReadOnly
        Get
            IsReadOnly = mPdbReadOnly
        End Get
    End Property

    Private ReadOnly Property CheckOutAttempted() As Boolean
        Get
            CheckOutAttempted = mCheckOutAttempted
        End Get
    End Property

#End Region
    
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
        ' In the binary case the tables already exist, so InitVars(false) only rebinds the typed
        ' fields and skips each table's own InitVars.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The schema text is stored under the key "XmlSchema"; it is read in both branches below.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        ' With IncludeSchema, the schema is read into a scratch DataSet and each known table is
        ' wrapped in its typed class before Merge adds anything else; a table missing from the
        ' schema leaves its field Nothing after InitVars.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            If (Not (ds.Tables("IgnoredModules")) Is Nothing) Then
                MyBase.Tables.Add(New IgnoredModulesDataTable(ds.Tables("IgnoredModules")))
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
            If (Not (ds.Tables("GeneralIDs")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralIDsDataTable(ds.Tables("GeneralIDs")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' MissingSchemaAction.Add brings across any tables, columns or relations not already
            ' present, such as the relations defined in the schema.
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema is complete, so each row lands in a table that
        ' already exists.
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property GeneralAttributes() As GeneralAttributesDataTable
        Get
            Return Me.tableGeneralAttributes
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property IgnoredModules() As IgnoredModulesDataTable
        Get
            Return Me.tableIgnoredModules
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Languages() As LanguagesDataTable
        Get
            Return Me.tableLanguages
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property GeneralTexts() As GeneralTextsDataTable
        Get
            Return Me.tableGeneralTexts
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Properties() As PropertiesDataTable
        Get
            Return Me.tableProperties
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property GeneralIDs() As GeneralIDsDataTable
        Get
            Return Me.tableGeneralIDs
        End Get
    End Property
    
    ''' <summary>
    ''' Controls whether serialization writes the schema; Clone copies this value to the new
    ''' instance.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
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
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As PdbSqlCompact = CType(MyBase.Clone,PdbSqlCompact)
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
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            If (Not (ds.Tables("IgnoredModules")) Is Nothing) Then
                MyBase.Tables.Add(New IgnoredModulesDataTable(ds.Tables("IgnoredModules")))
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
            If (Not (ds.Tables("GeneralIDs")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralIDsDataTable(ds.Tables("GeneralIDs")))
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
            ' Without an embedded schema, the XML is read into the existing tables, and InitVars
            ' refreshes the fields in case ReadXml changed the collections.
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
        Me.tableGeneralAttributes = CType(MyBase.Tables("GeneralAttributes"),GeneralAttributesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableGeneralAttributes) Is Nothing) Then
                Me.tableGeneralAttributes.InitVars
            End If
        End If
        Me.tableIgnoredModules = CType(MyBase.Tables("IgnoredModules"),IgnoredModulesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableIgnoredModules) Is Nothing) Then
                Me.tableIgnoredModules.InitVars
            End If
        End If
        Me.tableLanguages = CType(MyBase.Tables("Languages"),LanguagesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableLanguages) Is Nothing) Then
                Me.tableLanguages.InitVars
            End If
        End If
        Me.tableGeneralTexts = CType(MyBase.Tables("GeneralTexts"),GeneralTextsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableGeneralTexts) Is Nothing) Then
                Me.tableGeneralTexts.InitVars
            End If
        End If
        Me.tableProperties = CType(MyBase.Tables("Properties"),PropertiesDataTable)
        If (initTable = true) Then
            If (Not (Me.tableProperties) Is Nothing) Then
                Me.tableProperties.InitVars
            End If
        End If
        Me.tableGeneralIDs = CType(MyBase.Tables("GeneralIDs"),GeneralIDsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableGeneralIDs) Is Nothing) Then
                Me.tableGeneralIDs.InitVars
            End If
        End If
        Me.relationGeneralTextsStringID = Me.Relations("GeneralTextsStringID")
        Me.relationGeneralTextsIetfLanguageTag = Me.Relations("GeneralTextsIetfLanguageTag")
        Me.relationGeneralIDs_Properties = Me.Relations("GeneralIDs_Properties")
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "PdbSqlCompact"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PdbSqlCompact.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableGeneralAttributes = New GeneralAttributesDataTable()
        MyBase.Tables.Add(Me.tableGeneralAttributes)
        Me.tableIgnoredModules = New IgnoredModulesDataTable()
        MyBase.Tables.Add(Me.tableIgnoredModules)
        Me.tableLanguages = New LanguagesDataTable()
        MyBase.Tables.Add(Me.tableLanguages)
        Me.tableGeneralTexts = New GeneralTextsDataTable()
        MyBase.Tables.Add(Me.tableGeneralTexts)
        Me.tableProperties = New PropertiesDataTable()
        MyBase.Tables.Add(Me.tableProperties)
        Me.tableGeneralIDs = New GeneralIDsDataTable()
        MyBase.Tables.Add(Me.tableGeneralIDs)
        ' GeneralIDs.StringID is the parent of GeneralTexts.StringID; the final False creates no
        ' constraints, so a text row whose StringID has no GeneralIDs row is still accepted.
        Me.relationGeneralTextsStringID = New Global.System.Data.DataRelation("GeneralTextsStringID", New Global.System.Data.DataColumn() {Me.tableGeneralIDs.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.StringIDColumn}, false)
        Me.Relations.Add(Me.relationGeneralTextsStringID)
        ' Languages.IetfLanguageTag is the parent of GeneralTexts.IetfLanguageTag, again without a
        ' foreign-key constraint.
        Me.relationGeneralTextsIetfLanguageTag = New Global.System.Data.DataRelation("GeneralTextsIetfLanguageTag", New Global.System.Data.DataColumn() {Me.tableLanguages.IetfLanguageTagColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.IetfLanguageTagColumn}, false)
        Me.Relations.Add(Me.relationGeneralTextsIetfLanguageTag)
        ' The same GeneralIDs.StringID column is also the parent of Properties.StringID, so one ID
        ' row can have both texts and properties.
        Me.relationGeneralIDs_Properties = New Global.System.Data.DataRelation("GeneralIDs_Properties", New Global.System.Data.DataColumn() {Me.tableGeneralIDs.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableProperties.StringIDColumn}, false)
        Me.Relations.Add(Me.relationGeneralIDs_Properties)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeGeneralAttributes() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeIgnoredModules() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeLanguages() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeGeneralTexts() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeProperties() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeGeneralIDs() As Boolean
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
        Dim ds As PdbSqlCompact = New PdbSqlCompact()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' Equality is tested by writing both schemas to memory streams and comparing them: the
        ' lengths first, then byte by byte.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try 
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                    ' s2 is truncated and reused for each candidate schema in the same target
                    ' namespace.
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        ' The loop stops at the first differing byte. For two 1200-byte streams
                        ' that differ at byte 40, the position ends at 41, not 1200, so the next
                        ' candidate is tried; a full match leaves the position at 1200 and returns
                        ' without adding.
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
        ' Reached when the namespace is absent or no candidate matched byte for byte.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Releases resources in a fixed order: adapters first, then the DataSet itself, then the
    ''' connection. Each field is set to Nothing, so a second call finds nothing left to release.
    ''' </summary>
    Private Sub ITranslationStore_Dispose() Implements ITranslationStore.Dispose
        If mAdapterGeneralIDs IsNot Nothing Then
            ' The adapter is detached from the shared connection before it is disposed. The
            ' connection object itself is disposed and dereferenced at the end of this method.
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
        If mAdapterAttributes IsNot Nothing Then
            mAdapterAttributes.Connection = Nothing
            mAdapterAttributes.Dispose()
            mAdapterAttributes = Nothing
        End If
        If mAdapterProperties IsNot Nothing Then
            mAdapterProperties.Connection = Nothing
            mAdapterProperties.Dispose()
            mAdapterProperties = Nothing
        End If
        If mAdapterIgnoredModules IsNot Nothing Then
            mAdapterIgnoredModules.Connection = Nothing
            mAdapterIgnoredModules.Dispose()
            mAdapterIgnoredModules = Nothing
        End If
        ' The base DataSet is disposed while the connection still exists, and the connection is
        ' released only afterwards.
        MyBase.Dispose()
        If mPdbAdoNetConnection IsNot Nothing Then
            mPdbAdoNetConnection.Dispose()
        End If
        mPdbAdoNetConnection = Nothing
    End Sub

    ''' <summary>
    ''' Only the first call does anything. If CheckOutFile throws, the flag stays False and a later
    ''' call tries again. The read-only flag comes from the file's attributes after the attempt,
    ''' whatever the check-out result was.
    ''' </summary>
    Private Sub TryCheckOut(VisStudioDTE As EnvDTE.DTE) Implements ITranslationStore.TryCheckOut
        If Not mCheckOutAttempted Then
            modDteUtil.CheckOutFile(VisStudioDTE, mSdfFileName)
            mCheckOutAttempted = True
            ' Bitwise And isolates the read-only bit: attributes of ReadOnly plus Archive give a
            ' nonzero result and set the flag to True, while Archive alone gives 0 and sets it to
            ' False.
            mPdbReadOnly = (System.IO.File.GetAttributes(mSdfFileName) And System.IO.FileAttributes.ReadOnly) <> 0
        End If
    End Sub

    ''' <summary>
    ''' Queries the Languages table for the tag. No row gives Nothing, one row returns that row, and
    ''' several rows are logged before the first one is returned. This relies on the row type
    ''' implementing ILanguage.
    ''' </summary>
    Private Function GetLanguage(IetfTag As String) As ILanguage Implements ITranslationStore.GetLanguage
        Dim languageTable As LanguagesDataTable = mAdapterLanguages.GetDataByIetfTag(IetfTag)
        Select Case languageTable.Count
            Case 0
                Return Nothing
            Case 1
                Return CType(languageTable.Rows(0), ILanguage)
            Case Else
                _log.Log("Multiple languages with same Ietf tag {0}", IetfTag)
                Return CType(languageTable.Rows(0), ILanguage)
        End Select
    End Function

    ''' <summary>
    ''' Select() with no filter returns every row of the freshly queried table as an array, which is
    ''' then presented as a collection of ITranslation.
    ''' </summary>
    Private Function TranslationsForID(Id As Integer) As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForID
        Return CType(mAdapterGeneralTexts.GetDataByStringID(Id).Select(), ICollection(Of ITranslation))
    End Function

    ''' <summary>
    ''' Copies the queried rows into a new list. Only stStringIDAscending sorts it; every other
    ''' value keeps the order the query returned.
    ''' </summary>
    Private Function TranslationsForLang(IetfTag As String, Optional Sort As ITranslationStore.SortTranslations = ITranslationStore.SortTranslations.stNone) As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForLang
        Dim translations As New List(Of ITranslation)(mAdapterGeneralTexts.GetDataByIetfTag(IetfTag))
        If Sort = ITranslationStore.SortTranslations.stStringIDAscending Then
            translations.Sort(AddressOf CompareTranslationByStringID)
        End If
        Return translations
    End Function

    ''' <summary>
    ''' Keyed by language tag. Dictionary.Add throws ArgumentException if two translations of the
    ''' same ID share a tag, so the map assumes at most one text per ID and language.
    ''' </summary>
    Private Function TranslationsMapForID(Id As Integer) As Dictionary(Of String, ITranslation) Implements ITranslationStore.TranslationsMapForID
        Dim map As New Dictionary(Of String, ITranslation)
        For Each translation As ITranslation In TranslationsForID(Id)
            map.Add(translation.IetfTag, translation)
        Next
        Return map
    End Function

    ''' <summary>
    ''' Keyed by StringID for one language, so two rows with the same ID in that language make Add
    ''' throw.
    ''' </summary>
    Private Function TranslationsMapForLang(IetfTag As String) As Dictionary(Of Integer, ITranslation) Implements ITranslationStore.TranslationsMapForLang
        Dim map As New Dictionary(Of Integer, ITranslation)
        For Each translation As ITranslation In mAdapterGeneralTexts.GetDataByIetfTag(IetfTag)
            map.Add(translation.ID, translation)
        Next
        Return map
    End Function

    ''' <summary>
    ''' Returns Nothing when no text exists for the pair, and the first row when the query returns
    ''' more than one.
    ''' </summary>
    Private Function TranslationForIDAndLang(Id As Integer, IetfTag As String) As ITranslation Implements ITranslationStore.TranslationForIDAndLang
        Dim textTable As GeneralTextsDataTable = mAdapterGeneralTexts.GetDataByStringIDIetfTag(Id, IetfTag)
        If textTable.Count > 0 Then
            Return CType(textTable.Rows(0), ITranslation)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' The adapter returns a nullable count; .Value throws InvalidOperationException if the query
    ''' yields no value, and the other Count members below depend on the same condition.
    ''' </summary>
    Private Function CountForLang(IetfTag As String) As Integer Implements ITranslationStore.CountForLang
        Return mAdapterGeneralTexts.GetCountForIetfTag(IetfTag).Value
    End Function

    Private Function CountForNotLang(IetfTag As String) As Integer Implements ITranslationStore.CountForNotLang
        Return mAdapterGeneralTexts.GetCountNotForIetfTag(IetfTag).Value
    End Function

    Private Function CountForStatus(Status As ITranslation.enumTranslationStatus) As Integer Implements ITranslationStore.CountForStatus
        ' The status enum is passed as its integer value, which is the form the adapter query
        ' expects.
        Return mAdapterGeneralTexts.GetCountForStatus(CInt(Status)).Value
    End Function

    Private Function CountForStatusAndNotLang(Status As ITranslation.enumTranslationStatus, IetfTag As String) As Integer Implements ITranslationStore.CountForStatusAndNotLang
        Return mAdapterGeneralTexts.GetCountForStatusAndNotForIetfTag(CInt(Status), IetfTag).Value
    End Function

    Private Function CountForId(Id As Integer) As Integer Implements ITranslationStore.CountForId
        Return mAdapterGeneralTexts.GetCountForStringID(Id).Value
    End Function

    ''' <summary>
    ''' Uses -1 from FindExistingId as the not-found marker and maps it to Nothing; any other ID is
    ''' resolved through GetStringID.
    ''' </summary>
    Private Function FindExistingStringId(Text As String, OriginalLangIetfTag As String) As IStringID Implements ITranslationStore.FindExistingStringId
        Dim existingId As Integer = FindExistingId(Text, OriginalLangIetfTag)
        If existingId = -1 Then
            Return Nothing
        Else
            Return GetStringID(existingId)
        End If
    End Function

    ''' <summary>
    ''' Queries the texts for the language and text, then checks LanguageText again with VB's
    ''' default binary '=' so that only an identical string counts. The first match's StringID is
    ''' returned, and -1 if none match.
    ''' </summary>
    Private Function FindExistingId(Text As String, OriginalLangIetfTag As String) As Integer Implements ITranslationStore.FindExistingId
        Dim rows As GeneralTextsRow() = CType(mAdapterGeneralTexts.GetDataByIetfTagAndText(OriginalLangIetfTag, Text).Select(), GeneralTextsRow())
        For Each row As GeneralTextsRow In rows
            If row.LanguageText = Text Then
                Return row.StringID
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Each access runs a new query, so callers get a current array of all language rows rather
    ''' than a cached list.
    ''' </summary>
    Private ReadOnly Property AllLanguages() As IEnumerable Implements ITranslationStore.AllLanguages
        Get
            Return mAdapterLanguages.GetData().Select()
        End Get
    End Property

    ''' <summary>
    ''' True while IncrementBulkUpdate has been called more times since the last ZeroBulkUpdate;
    ''' this is independent of the IProjectInfo counter.
    ''' </summary>
    Private ReadOnly Property BulkUpdateTS() As Boolean Implements ITranslationStore.BulkUpdate
        Get
            Return mBulkUpdateTS_Counter > 0
        End Get
    End Property

    Private Sub IncrementBulkUpdateTS() Implements ITranslationStore.IncrementBulkUpdate
        mBulkUpdateTS_Counter += 1
    End Sub

    Private Sub ZeroBulkUpdateTS() Implements ITranslationStore.ZeroBulkUpdate
        mBulkUpdateTS_Counter = 0
    End Sub

    ''' <summary>
    ''' The IProjectInfo counterpart, with the same increment-and-reset rules but its own counter.
    ''' </summary>
    Private ReadOnly Property BulkUpdatePI() As Boolean Implements IProjectInfo.BulkUpdate
        Get
            Return mBulkUpdatePI_Counter > 0
        End Get
    End Property

    Private Sub IncrementBulkUpdatePI() Implements IProjectInfo.IncrementBulkUpdate
        mBulkUpdatePI_Counter += 1
    End Sub

    Private Sub ZeroBulkUpdatePI() Implements IProjectInfo.ZeroBulkUpdate
        mBulkUpdatePI_Counter = 0
    End Sub

    ''' <summary>
    ''' MAX over the GeneralIDs rows comes back as a nullable value. For IDs 1, 5 and 9 the result
    ''' is 9; with no rows it has no value and 0 is returned, so a caller adding one gets 1 as the
    ''' first ID.
    ''' </summary>
    Public ReadOnly Property MaxStringID() As Integer Implements ITranslationStore.MaxStringID
        Get
            Dim maxId As Integer? = mAdapterGeneralIDs.MaxStringID()
            If maxId.HasValue Then
                Return maxId.Value
            Else
                Return 0
            End If
        End Get
    End Property

    ''' <summary>
    ''' Runs the same query as AllLanguages but presents the rows as a collection of ILanguage.
    ''' </summary>
    Private ReadOnly Property ProjectLanguages() As ICollection(Of ILanguage) Implements ITranslationStore.ProjectLanguages
        Get
            Return CType(mAdapterLanguages.GetData().Select(), ICollection(Of ILanguage))
        End Get
    End Property

End Class
