' Holds a typed in-memory dataset of six tables and three navigation relations, and serves the
' translation-store and project-info interfaces from a SQL Server Compact database through table
' adapters. The constructors and InitClass build the schema; InitVars points the typed table and
' relation fields back at the live collections after deserialization, cloning, XML reading or
' table removal. InitForProject has to run before the translation query methods, because it
' creates the adapters they read through and gives them the one shared connection. Dispose
' releases those adapters. The StoreContents methods copy this store's content into another store
' between BulkUpdate = True and BulkUpdate = False.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlServerCe
Imports EnvDTE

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
    Implements ITranslationStore, IProjectInfo
    
    ''' <summary>
    ''' Typed fields for the tables in MyBase.Tables. InitClass fills them when the dataset is
    ''' built, and InitVars looks them up again by name, so a field becomes Nothing if no table of
    ''' that name exists.
    ''' </summary>
    Private tableGeneralAttributes As GeneralAttributesDataTable
    
    Private tableIgnoredModules As IgnoredModulesDataTable
    
    Private tableLanguages As LanguagesDataTable
    
    Private tableGeneralTexts As GeneralTextsDataTable
    
    Private tableProperties As PropertiesDataTable
    
    Private tableGeneralIDs As GeneralIDsDataTable
    
    ''' <summary>
    ''' Relations in which GeneralIDs.StringID is the parent of GeneralTexts and Properties, and
    ''' Languages.IetfLanguageTag is the parent of GeneralTexts. InitClass creates them with
    ''' createConstraints False, so they give parent/child navigation but add no unique or
    ''' foreign-key constraint.
    ''' </summary>
    Private relationGeneralTextsStringID As Global.System.Data.DataRelation
    
    Private relationGeneralTextsIetfLanguageTag As Global.System.Data.DataRelation
    
    Private relationGeneralIDs_Properties As Global.System.Data.DataRelation
    
    ''' <summary>
    ''' Backs the overridden SchemaSerializationMode property. InitClass sets it to IncludeSchema
    ''' again, and Clone copies it to the new instance.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    Private mInitialised As Boolean = False
    Private mSdfFileName As String
    Private mPdbReadOnly As Boolean = False
    Private mConnectionString As String
    ''' <summary>
    ''' The one connection that InitForProject gives to each adapter it creates. Dispose sets this
    ''' reference to Nothing.
    ''' </summary>
    Private mPdbAdoNetConnection As SqlCeConnection

    ''' <summary>
    ''' Adapters for the database tables. InitForProject creates the GeneralIDs, Languages and
    ''' GeneralTexts adapters. The language and translation queries and IProjectInfo_StoreContents
    ''' read through adapters rather than through the in-memory tables.
    ''' </summary>
    Private mAdapterGeneralIDs As PdbSqlCompactTableAdapters.GeneralIDsTableAdapter
    Private mAdapterLanguages As PdbSqlCompactTableAdapters.LanguagesTableAdapter
    Private mAdapterGeneralTexts As PdbSqlCompactTableAdapters.GeneralTextsTableAdapter
    Private mAdapterAttributes As PdbSqlCompactTableAdapters.GeneralAttributesTableAdapter
    Private mAdapterProperties As PdbSqlCompactTableAdapters.PropertiesTableAdapter
    Private mAdapterIgnoredModules As PdbSqlCompactTableAdapters.IgnoredModulesTableAdapter

    Private mBulkUpdateTS As Boolean = False
    Private mBulkUpdatePI As Boolean = False
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Sub New()
        MyBase.New
        ' BeginInit and EndInit enclose the schema build. The collection-changed handlers are
        ' attached only after InitClass, so from then on removing a table or relation makes the
        ' typed fields be looked up again.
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
        ' Deserialization constructor. Passing False tells the base class not to build a schema,
        ' so the code below supplies one from the serialized data.
        MyBase.New(info, context, false)
        ' Binary serialization already restores the tables, so only the typed fields are bound.
        ' InitVars(False) skips each table's own InitVars, and the method returns before any XML
        ' schema is read.
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' In the other case the schema arrives as an XML string stored under the key XmlSchema.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        ' With IncludeSchema, each known table found in the incoming schema is wrapped in its
        ' typed class before the merge, so the typed fields end up on typed instances. Tables with
        ' other names come in through Merge with MissingSchemaAction.Add as plain DataTables.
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
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            ' The typed fields are bound only after the merge, once the tables are in the
            ' collection.
            Me.InitVars
        Else
            ' In the other mode the schema string is read directly into this dataset.
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema is in place, so the rows have columns to fill.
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
            ' Shadows the base property only to hide it from designer serialization. It returns
            ' the same collection object.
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
        ' Builds the full typed schema when the base DataSet asks the derived class to initialize
        ' itself.
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        ' The cast succeeds because the base clone has this runtime type. InitVars then points the
        ' clone's typed fields at the clone's own tables and not at this instance's. The
        ' serialization mode is copied by hand because it is kept in a field of this class.
        Dim cln As PdbSqlCompact = CType(MyBase.Clone,PdbSqlCompact)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        ' Tables and relations are left out of designer serialization; the typed constructor
        ' rebuilds them.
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
        ' Reset clears the tables and relations first, so the typed tables added from the reader
        ' don't clash by name with the ones InitClass created. Tables.Add rejects a second table
        ' with the same name.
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
            ' Without an embedded schema, the data is read into the existing typed schema and the
            ' typed fields are bound again.
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        ' Writes the schema as XSD into memory, sets Position back to 0 and parses it into an
        ' XmlSchema object. Without resetting Position the reader would start at the end of the
        ' stream and find nothing.
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars()
        ' The parameterless form also runs each typed table's own InitVars.
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        ' Each field is looked up by table name. A missing table leaves Nothing, and the Nothing
        ' checks skip the table-level InitVars in that case. CType to the typed class would throw
        ' InvalidCastException if a plain DataTable held that name.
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
        ' Relations are also looked up by name; if no relation has that name, the field becomes
        ' Nothing.
        Me.relationGeneralTextsStringID = Me.Relations("GeneralTextsStringID")
        Me.relationGeneralTextsIetfLanguageTag = Me.Relations("GeneralTextsIetfLanguageTag")
        Me.relationGeneralIDs_Properties = Me.Relations("GeneralIDs_Properties")
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        ' Tables are added before the relations because each DataRelation is built from columns of
        ' tables that are already in place.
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
        ' The trailing False creates no constraints. EnforceConstraints, set True above, therefore
        ' has nothing from these relations to check, and a text row whose StringID has no
        ' GeneralIDs parent is still accepted.
        Me.relationGeneralTextsStringID = New Global.System.Data.DataRelation("GeneralTextsStringID", New Global.System.Data.DataColumn() {Me.tableGeneralIDs.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.StringIDColumn}, false)
        Me.Relations.Add(Me.relationGeneralTextsStringID)
        Me.relationGeneralTextsIetfLanguageTag = New Global.System.Data.DataRelation("GeneralTextsIetfLanguageTag", New Global.System.Data.DataColumn() {Me.tableLanguages.IetfLanguageTagColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.IetfLanguageTagColumn}, false)
        Me.Relations.Add(Me.relationGeneralTextsIetfLanguageTag)
        Me.relationGeneralIDs_Properties = New Global.System.Data.DataRelation("GeneralIDs_Properties", New Global.System.Data.DataColumn() {Me.tableGeneralIDs.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableProperties.StringIDColumn}, false)
        Me.Relations.Add(Me.relationGeneralIDs_Properties)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeGeneralAttributes() As Boolean
        ' Returning False keeps this typed table property out of designer serialization. The five
        ' similar functions below do the same for the other tables.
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
        ' Only removals cause InitVars to run again, so no typed field keeps pointing at a table
        ' or relation that has left the collection.
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        ' Builds the complex type that XmlSchemaProviderAttribute names for this class: a sequence
        ' holding one xs:any in this dataset's namespace. A new, temporary instance supplies the
        ' schema text.
        Dim ds As PdbSqlCompact = New PdbSqlCompact()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' If the set already holds schemas for this target namespace, each one is written out and
        ' compared byte by byte with this dataset's schema. If one matches, the type is returned
        ' without adding a copy. For example, two schemas of 900 bytes each are compared byte by
        ' byte, while 900 against 880 bytes is skipped without reading either stream.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try 
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                    ' SetLength(0) empties the reused buffer, so a shorter schema cannot leave
                    ' trailing bytes from the one written before it.
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        
                        ' ReadByte moves both streams forward together. The loop ends at the first
                        ' byte that differs or at the end of s1, and only the end of s1 means
                        ' every byte matched.
                        Do While ((s1.Position <> s1.Length)  _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                            
                            
                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If
                    
                Loop
            Finally
                ' The streams are closed here even when the loop returned early on a match.
                If (Not (s1) Is Nothing) Then
                    s1.Close
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close
                End If
            End Try
        End If
        ' Reached when the set holds no schema for the namespace or none matched byte for byte.
        ' This dataset's schema is added before the type is returned.
        xs.Add(dsSchema)
        Return type
    End Function

    ''' <summary>
    ''' Detaches each adapter from the shared connection, disposes it and sets the field to Nothing.
    ''' The Nothing checks skip adapters that were never created, and they also skip adapters
    ''' already released by an earlier call. After that the dataset itself is disposed and the
    ''' connection reference is cleared.
    ''' </summary>
    Private Sub ITranslationStore_Dispose() Implements ITranslationStore.Dispose
        ' Release the adapter and connection to files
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

        MyBase.Dispose()
        mPdbAdoNetConnection = Nothing
    End Sub

    Private Function ITranslationStore_InitForProject(ByVal Project As Project, ByVal VisStudioDTE As DTE, _
        ByVal CreateNewStore As Boolean, ByVal AdditionalInfo As String) As Boolean Implements ITranslationStore.InitForProject
        ' The result comes from CommonInitForProject. If that call or the adapter setup throws, an
        ' error dialog shows the exception and the method returns False, so callers see failure as
        ' a False result and not as an exception.
        Try
            ITranslationStore_InitForProject = CommonInitForProject(Project, VisStudioDTE, CreateNewStore, AdditionalInfo)

            ' Create adapters AFTER setting the data set schema
            mAdapterGeneralIDs = New PdbSqlCompactTableAdapters.GeneralIDsTableAdapter
            mAdapterLanguages = New PdbSqlCompactTableAdapters.LanguagesTableAdapter
            mAdapterGeneralTexts = New PdbSqlCompactTableAdapters.GeneralTextsTableAdapter
            ' All three adapters use the same connection object, so they work on one database.
            mAdapterGeneralIDs.Connection = mPdbAdoNetConnection
            mAdapterLanguages.Connection = mPdbAdoNetConnection
            mAdapterGeneralTexts.Connection = mPdbAdoNetConnection

            ' Runs only for a newly created store, and only after the adapters are connected.
            If CreateNewStore Then SaveHashAttribute()

        Catch ex As Exception
            Using dlg As New frmError
                dlg.ShowError(ex, "Error initialising translation store")
            End Using
            Return False
        End Try
    End Function

    Private Sub ITranslationStore_StoreContents(ByVal DestinationStore As ITranslationStore) Implements ITranslationStore.StoreContents

        ' Languages are copied first, then string IDs, then translations. The translations refer
        ' to languages by IetfTag and to IDs by number, so those already exist in the destination
        ' when the translations arrive. BulkUpdate is turned on before the copy and off after it.
        DestinationStore.BulkUpdate = True

        For Each lang As ILanguage In ProjectLanguages
            DestinationStore.AddLanguage(lang.IetfTag, lang.LCID, lang.Name, lang.ColumnNumber)
        Next
        For Each id As IStringID In ProjectStringIDs
            DestinationStore.NewStringID(id.ID, id.Comment, id.ResourceName)
        Next
        For Each trans As ITranslation In ProjectTranslations
            ' The old text and status outputs are fresh for each translation and are not read
            ' afterwards. A copy does not report per-translation results.
            Dim OldText As String = Nothing
            Dim Status As ITranslationStore.AddTranslationStatus
            Dim OldStatus As ITranslation.enumTranslationStatus
            DestinationStore.AddTranslation(trans.ID, trans.IetfTag, trans.Text, trans.Status, OldText, Status, OldStatus)
        Next

        DestinationStore.BulkUpdate = False
    End Sub

    Private Sub IProjectInfo_StoreContents(ByVal DestinationStore As IProjectInfo) Implements IProjectInfo.StoreContents
        DestinationStore.BulkUpdate = True

        For Each info As PdbSqlCompact.GeneralAttributesRow In GeneralAttributes
            ' Translation store manages these values
            If (String.Compare(info.Name, "DatabaseVersion", True) = 0) OrElse (String.Compare(info.Name, "XmlDatabaseVersion", True) = 0) Then Continue For

            ' The attribute names DatabaseVersion and XmlDatabaseVersion, compared without regard
            ' to case, are skipped. For the rest, the text "True" or "False" becomes a Boolean
            ' attribute, other numeric text becomes an integer attribute, and anything else stays
            ' a string. The integer is taken from the NumValue column, not parsed from TextValue.
            ' For example, TextValue "12" calls SetIntegerAttribute(Name, NumValue), and "Yes"
            ' calls SetStringAttribute.
            If info.TextValue = "True" Then
                DestinationStore.SetBooleanAttribute(info.Name, True)
            ElseIf info.TextValue = "False" Then
                DestinationStore.SetBooleanAttribute(info.Name, False)
            ElseIf IsNumeric(info.TextValue) Then
                DestinationStore.SetIntegerAttribute(info.Name, info.NumValue)
            Else
                DestinationStore.SetStringAttribute(info.Name, info.TextValue)
            End If
        Next

        ' Properties and ignored modules are fetched from the database through their adapters,
        ' while the attributes above came from the in-memory GeneralAttributes table.
        For Each row As PdbSqlCompact.PropertiesRow In mAdapterProperties.GetData
            Dim stringid As Integer, resourcename As String
            ' A null StringID is passed on as -1 and a null ResourceName as an empty string. For
            ' example, a row with no StringID and no ResourceName reaches AddProperty as
            ' (Component, Name, -1, Selected, "", Hidden).
            If row.IsStringIDNull Then
                stringid = -1
            Else
                stringid = row.StringID
            End If
            If row.IsResourceNameNull Then
                resourcename = ""
            Else
                resourcename = row.ResourceName
            End If
            DestinationStore.AddProperty(row.Component, row.Name, stringid, _
                row.Selected, resourcename, row.Hidden)
        Next

        For Each row As PdbSqlCompact.IgnoredModulesRow In mAdapterIgnoredModules.GetData
            ' Each stored module is passed with True, which marks it ignored in the destination.
            DestinationStore.IgnoreModule(row.ModuleName, True)
        Next

        DestinationStore.BulkUpdate = False
    End Sub

    Private Function ITranslationStore_GetLanguage(ByVal IetfTag As String) As ILanguage Implements ITranslationStore.GetLanguage
        ' Queries the database by tag rather than the in-memory Languages table. No rows gives
        ' Nothing. More than one row logs the duplicate tag and still returns the first, so
        ' callers always get a single language or Nothing.
        Dim lang As PdbSqlCompact.LanguagesDataTable = mAdapterLanguages.GetDataByIetfTag(IetfTag)
        Select Case lang.Count
            Case 0
                Return Nothing
            Case 1
                Return lang.Rows(0)
            Case Else
                Log("Multiple languages with same Ietf tag {0}", IetfTag)
                Return lang.Rows(0)
        End Select
    End Function

    Private Function ITranslationStore_TranslationsForID(ByVal Id As Integer) _
        As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForID
        ' Fetches the text rows for one string ID from the database. Select with no filter returns
        ' every row of that fetched table as an array, and that array is returned as the
        ' collection.
        Dim data As PdbSqlCompact.GeneralTextsDataTable = _
             mAdapterGeneralTexts.GetDataByStringID(Id)

        Return data.Select
    End Function

    Private Function ITranslationStore_TranslationsForLang(ByVal IetfTag As String, Optional ByVal Sort As ITranslationStore.SortTranslations = ITranslationStore.SortTranslations.stNone) As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForLang
        ' The rows are copied into a List so they can be sorted. Only stStringIDAscending sorts,
        ' using CompareTranslationByStringID; any other value keeps the order the adapter
        ' returned. List.Sort is not stable, so rows with equal keys may change order.
        Dim x As New List(Of ITranslation)(mAdapterGeneralTexts.GetDataByIetfTag(IetfTag))
        If Sort = ITranslationStore.SortTranslations.stStringIDAscending Then x.Sort(AddressOf CompareTranslationByStringID)
        Return x
    End Function

    Private Function ITranslationStore_TranslationsMapForID(ByVal Id As Integer) As Dictionary(Of String, ITranslation) Implements ITranslationStore.TranslationsMapForID
        ' Builds a map keyed by IetfTag from TranslationsForID(Id). Dictionary.Add throws
        ' ArgumentException if two translations share a tag, so one duplicate tag makes the whole
        ' call fail. For example, rows for ID 7 tagged en-US and de-DE give a map with two
        ' entries.
        ITranslationStore_TranslationsMapForID = New Dictionary(Of String, ITranslation)
        For Each translation As ITranslation In TranslationsForID(Id)
            ITranslationStore_TranslationsMapForID.Add(translation.IetfTag, translation)
        Next
    End Function
End Class
