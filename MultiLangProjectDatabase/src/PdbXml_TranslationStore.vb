' A typed ADO.NET DataSet holding four tables (GeneralIds, Languages, GeneralTexts,
' GeneralAttributes), with two relations that tie each GeneralTexts row to a language and a string
' ID, and it serves that data through ITranslationStore. The constructors and the XML read path
' either build the schema with InitClass or rebuild it from a serialized schema, and InitVars then
' binds the typed table and relation fields to whatever tables the base collection holds;
' SchemaChanged re-runs InitVars after removals. The query members first resolve an IETF tag to a
' language row, then filter text rows by that language's LCID using DataTable.Select expressions.
' Read-only state comes from the XML file's attributes, checked once after a checkout attempt, and
' Dispose releases the adapters and event-bound tables before the base DataSet.
Option Strict Off
Option Explicit On

Imports MultiLangBase
Imports MultiLangServices
Imports EnvDTE

<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(True),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("PdbXml_TranslationStore"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class PdbXml_TranslationStore
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore

    ''' <summary>
    ''' Typed references into the base Tables collection; InitClass sets them, and InitVars
    ''' re-fetches them by table name after deserialization, cloning or table removal.
    ''' </summary>
    Private tableGeneralIds As GeneralIdsDataTable

    Private tableLanguages As LanguagesDataTable

    Private tableGeneralTexts As GeneralTextsDataTable

    Private tableGeneralAttributes As GeneralAttributesDataTable

    ''' <summary>
    ''' Both relations are created in InitClass and looked up again by name in InitVars, so they are
    ''' Nothing if a deserialized schema lacks them.
    ''' </summary>
    Private relationLanguagesGeneralTexts As Global.System.Data.DataRelation

    Private relationGeneralIdsGeneralTexts As Global.System.Data.DataRelation

    ''' <summary>
    ''' The serialization constructor and ReadXmlSerializable check this mode to choose between
    ''' rebuilding typed tables from an embedded schema and reading the schema or XML straight into
    ''' this set.
    ''' </summary>
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    ''' <summary>
    ''' File path handed to the checkout call in TryCheckOut and then checked there for its ReadOnly
    ''' attribute.
    ''' </summary>
    Private mXmlFileName As String

    '--- Lockdown & read only handling ------------------------
    Private mPdbReadOnly As Boolean = False       'TRUE if Xml storage is read only
    Private mCheckOutAttempted As Boolean = False 'TRUE after a file checkout was attempted (only once)

    '--- corresponding DB table adapters -----------
    Private mAdapterGeneralIDs As MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.GeneralIdsTableAdapter
    ''' <summary>
    ''' Dispose clears each adapter's Connection before disposing it, then sets the field to
    ''' Nothing.
    ''' </summary>
    Private mAdapterLanguages As MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.LanguagesTableAdapter
    Private mAdapterGeneralTexts As MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.GeneralTextsTableAdapter

    ''' <summary>
    ''' Declared WithEvents, so any Handles-clause handlers follow whichever instance is assigned;
    ''' the query members read mLanguagesTable and mGeneralTextsTable, not the typed tableX fields.
    ''' </summary>
    Private WithEvents mGeneralIdsTable As GeneralIdsDataTable
    Private WithEvents mGeneralTextsTable As GeneralTextsDataTable
    Private WithEvents mLanguagesTable As LanguagesDataTable

    ''' <summary>
    ''' BulkUpdate reports True for any count above zero, not only for 1.
    ''' </summary>
    Private mBulkUpdateTS_Counter As Integer = 0
    Private mAddingRowInternal As Boolean = False

    ''' <summary>
    ''' Used by GetLanguage and FindExistingStringId to log duplicate or missing languages instead
    ''' of throwing.
    ''' </summary>
    Private _log As MultiLangServices.LoggingService = MultiLangServices.LoggingService.GetService()

    ''' <summary>
    ''' Builds the schema between BeginInit and EndInit, then hooks SchemaChanged to both the Tables
    ''' and Relations collections so that later removals rebind the typed fields.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Sub New()
        MyBase.New
        ' InitClass runs inside the ISupportInitialize pair, so the DataSet holds back its
        ' initialization work until all tables, constraints and relations exist.
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub

    ''' <summary>
    ''' Passing False to the base constructor leaves schema building to this constructor, which
    ''' takes one of two paths depending on how the data was serialized.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        ' On the binary path the method returns early: InitVars(False) only rebinds the
        ' dataset-level fields without running each table's own InitVars, and the schema handlers
        ' are attached; the XML-schema code below does not run.
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        ' The XML path always needs the schema string stored under "XmlSchema" before any data can
        ' be loaded.
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        ' With IncludeSchema the schema goes into a scratch DataSet, each known table is wrapped
        ' in its typed class, and any table missing from the schema is skipped, which leaves its
        ' field Nothing after InitVars.
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("GeneralIds")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralIdsDataTable(ds.Tables("GeneralIds")))
            End If
            If (Not (ds.Tables("Languages")) Is Nothing) Then
                MyBase.Tables.Add(New LanguagesDataTable(ds.Tables("Languages")))
            End If
            If (Not (ds.Tables("GeneralTexts")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralTextsDataTable(ds.Tables("GeneralTexts")))
            End If
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            ' Merge with preserveChanges False and MissingSchemaAction.Add copies whatever schema
            ' items the scratch set has and this one lacks, such as relations and extra tables.
            Me.Merge(ds, False, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            ' Without an embedded schema the XML schema is read directly into this set, without
            ' typed wrapping.
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        ' Row data is loaded only after the schema exists on either path; calling this earlier
        ' would leave no tables to receive the rows.
        Me.GetSerializationData(info, context)
        ' The handlers are attached only after the schema is complete; SchemaChanged reacts only
        ' to removals in any case.
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    ''' <summary>
    ''' Returns the field bound by InitClass or InitVars, which can be Nothing after deserializing a
    ''' schema that lacked the table; the other three table properties work the same way.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.Browsable(False),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property GeneralIds() As GeneralIdsDataTable
        Get
            Return Me.tableGeneralIds
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.Browsable(False),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Languages() As LanguagesDataTable
        Get
            Return Me.tableLanguages
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.Browsable(False),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property GeneralTexts() As GeneralTextsDataTable
        Get
            Return Me.tableGeneralTexts
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.Browsable(False),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property GeneralAttributes() As GeneralAttributesDataTable
        Get
            Return Me.tableGeneralAttributes
        End Get
    End Property

    ''' <summary>
    ''' The value is kept in a private field, defaults to IncludeSchema, and Clone copies it to the
    ''' new instance.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.BrowsableAttribute(True),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = Value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base collections only to hide them from designer serialization, and returns the
    ''' same base objects.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the typed schema on this instance with the same InitClass as the default
    ''' constructor, but attaches no SchemaChanged handlers.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub

    ''' <summary>
    ''' InitVars binds the clone's typed fields to the clone's own tables and relations, and the
    ''' mode is copied so a non-default setting carries over to the clone.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As PdbXml_TranslationStore = CType(MyBase.Clone, PdbXml_TranslationStore)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    ''' <summary>
    ''' Returning False keeps designer serialization from writing out the Tables and Relations
    ''' collections.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' XML read path: with an embedded schema, the current content is reset and everything is
    ''' rebuilt from a scratch DataSet; otherwise the XML is read into the existing typed tables.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            ' Reset empties this set first, so the tables added below do not collide with ones of
            ' the same name.
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ' The scratch DataSet reads both the schema and the rows, so the Merge below brings
            ' over the data as well as any missing schema items.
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
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, False, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            ' The existing typed tables receive the rows, and InitVars then rebinds the fields to
            ' them.
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub

    ''' <summary>
    ''' Writes this set's schema to a memory stream and parses it back into an XmlSchema object;
    ''' rewinding to position 0 is required, since otherwise the read would start at the end of the
    ''' stream.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Friend Overloads Sub InitVars()
        ' The parameterless form always runs each table's own InitVars as well.
        Me.InitVars(True)
    End Sub

    ''' <summary>
    ''' Each field is fetched by table name; a missing name gives Nothing, and CType throws
    ''' InvalidCastException if a table of that name is not the typed class.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableGeneralIds = CType(MyBase.Tables("GeneralIds"), GeneralIdsDataTable)
        ' Only when initTable is True does each non-null table rebind its own column fields
        ' through its InitVars.
        If (initTable = True) Then
            If (Not (Me.tableGeneralIds) Is Nothing) Then
                Me.tableGeneralIds.InitVars
            End If
        End If
        Me.tableLanguages = CType(MyBase.Tables("Languages"), LanguagesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableLanguages) Is Nothing) Then
                Me.tableLanguages.InitVars
            End If
        End If
        Me.tableGeneralTexts = CType(MyBase.Tables("GeneralTexts"), GeneralTextsDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralTexts) Is Nothing) Then
                Me.tableGeneralTexts.InitVars
            End If
        End If
        Me.tableGeneralAttributes = CType(MyBase.Tables("GeneralAttributes"), GeneralAttributesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralAttributes) Is Nothing) Then
                Me.tableGeneralAttributes.InitVars
            End If
        End If
        Me.relationLanguagesGeneralTexts = Me.Relations("LanguagesGeneralTexts")
        Me.relationGeneralIdsGeneralTexts = Me.Relations("GeneralIdsGeneralTexts")
    End Sub

    ''' <summary>
    ''' The order matters: all four tables are added before the constraints and relations that
    ''' reference their columns.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "PdbXml_TranslationStore"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PdbXml_TranslationStore.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableGeneralIds = New GeneralIdsDataTable()
        MyBase.Tables.Add(Me.tableGeneralIds)
        Me.tableLanguages = New LanguagesDataTable()
        MyBase.Tables.Add(Me.tableLanguages)
        Me.tableGeneralTexts = New GeneralTextsDataTable()
        MyBase.Tables.Add(Me.tableGeneralTexts)
        Me.tableGeneralAttributes = New GeneralAttributesDataTable()
        MyBase.Tables.Add(Me.tableGeneralAttributes)
        Dim fkc As Global.System.Data.ForeignKeyConstraint
        ' While EnforceConstraints is True, a GeneralTexts row with LanguageID 7 can exist only if
        ' a Languages row with LanguageID 7 exists; the same holds for StringID against
        ' GeneralIds.
        fkc = New Global.System.Data.ForeignKeyConstraint("LanguagesGeneralTexts", New Global.System.Data.DataColumn() {Me.tableLanguages.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.LanguageIDColumn})
        Me.tableGeneralTexts.Constraints.Add(fkc)
        ' With the rules set to None, AcceptChanges/RejectChanges and parent key updates or
        ' deletes are not carried over to GeneralTexts rows.
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.None
        fkc.UpdateRule = Global.System.Data.Rule.None
        fkc = New Global.System.Data.ForeignKeyConstraint("GeneralIdsGeneralTexts", New Global.System.Data.DataColumn() {Me.tableGeneralIds.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.StringIDColumn})
        Me.tableGeneralTexts.Constraints.Add(fkc)
        fkc.AcceptRejectRule = Global.System.Data.AcceptRejectRule.None
        fkc.DeleteRule = Global.System.Data.Rule.None
        fkc.UpdateRule = Global.System.Data.Rule.None
        ' The relations are created with createConstraints False because the matching foreign keys
        ' were added just above.
        Me.relationLanguagesGeneralTexts = New Global.System.Data.DataRelation("LanguagesGeneralTexts", New Global.System.Data.DataColumn() {Me.tableLanguages.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.LanguageIDColumn}, False)
        Me.Relations.Add(Me.relationLanguagesGeneralTexts)
        Me.relationGeneralIdsGeneralTexts = New Global.System.Data.DataRelation("GeneralIdsGeneralTexts", New Global.System.Data.DataColumn() {Me.tableGeneralIds.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.StringIDColumn}, False)
        Me.Relations.Add(Me.relationGeneralIdsGeneralTexts)
    End Sub

    ''' <summary>
    ''' Returning False keeps the designer from persisting this table; the other three
    ''' ShouldSerialize functions below do the same for their tables.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializeGeneralIds() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializeLanguages() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializeGeneralTexts() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Function ShouldSerializeGeneralAttributes() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Only removals trigger rebinding; a newly added table is bound to its field only on the next
    ''' InitVars call.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub

    ''' <summary>
    ''' XmlSchemaProvider hook: it returns a complex type that allows any element in this set's
    ''' namespace, and it adds the set's schema to xs unless a byte-identical schema for that
    ''' namespace is already there.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As PdbXml_TranslationStore = New PdbXml_TranslationStore()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
        type.Particle = sequence
        Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
        ' If the namespace is already present, each schema stored for it is serialized and
        ' compared byte for byte with this set's schema.
        If xs.Contains(dsSchema.TargetNamespace) Then
            Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
            Try
                Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                dsSchema.Write(s1)
                Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                Do While schemas.MoveNext
                    schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                    ' Truncating s2 before each candidate keeps bytes from a longer, earlier
                    ' schema out of the comparison.
                    s2.SetLength(0)
                    schema.Write(s2)
                    ' Schemas of different length cannot match, so the byte loop runs only when
                    ' both are the same length.
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0
                        ' The loop stops at the first pair of differing bytes; for two 500-byte
                        ' schemas that differ at byte 10, s1.Position ends at 11, not 500, so the
                        ' next candidate is tried.
                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))
                        Loop
                        ' Reaching the end of s1 means every byte matched, so the existing schema
                        ' is reused and xs is left as it is.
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
        ' Reached only when the namespace is absent or no stored schema matched exactly.
        xs.Add(dsSchema)
        Return type
    End Function

#Region "Cleanup"
    ''' <summary>
    ''' Each adapter and table is released and set to Nothing, and the null checks skip fields that
    ''' are already Nothing, before the base DataSet is disposed last.
    ''' </summary>
    Private Sub ITranslationStore_Dispose() Implements ITranslationStore.Dispose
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

        ' Setting a WithEvents field to Nothing also detaches any Handles-clause handlers from the
        ' disposed table.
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
        MyBase.Dispose()
    End Sub
#End Region

#Region "Open & Checkout & SaveAs"
    ''' <summary>
    ''' False until TryCheckOut has run and found the ReadOnly attribute on the file.
    ''' </summary>
    Private ReadOnly Property IsReadOnly As Boolean Implements ITranslationStore.IsReadOnly
        Get
            Return mPdbReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Runs at most once per instance; the flag is set only after CheckOutFile returns, so if that
    ''' call throws, a later call tries again.
    ''' </summary>
    Private Sub TryCheckOut(VisStudioDTE As DTE) Implements ITranslationStore.TryCheckOut
        If mCheckOutAttempted Then Exit Sub
        modDteUtil.CheckOutFile(VisStudioDTE, mXmlFileName)

        'Check actual file attributes and set mPdbReadOnly accordingly
        mCheckOutAttempted = True
        ' The attribute is read after the checkout, so a file that stays read-only, for example
        ' because the checkout did not happen, still reports True; a missing file makes
        ' GetAttributes throw.
        mPdbReadOnly = (System.IO.File.GetAttributes(mXmlFileName) And System.IO.FileAttributes.ReadOnly) <> 0
    End Sub

#End Region

#Region "Queries"
    '-------- Functions to access subsets of database (in the various classes) -------------
    Private Function GetLanguage(IetfTag As String) As ILanguage Implements ITranslationStore.GetLanguage
        ' Single quotes are doubled for the filter expression, so the tag x'y becomes 'x''y'; no
        ' match returns Nothing, and several matches are logged, with the first one returned.
        Dim Langs As LanguagesRow() = CType(mLanguagesTable.Select(String.Format("IetfLanguageTag = '{0}'", Replace(IetfTag, "'", "''"))), LanguagesRow())
        Select Case Langs.Length
            Case 0
                GetLanguage = Nothing
            Case 1
                GetLanguage = Langs(0)
            Case Else
                _log.Log("Multiple languages with same Ietf tag {0}", IetfTag)
                GetLanguage = Langs(0)
        End Select
    End Function
    Private Function TranslationsForID(Id As Integer) As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForID
        ' The integer Id goes into the filter unquoted; StringID is the foreign key into
        ' GeneralIds.
        Return CType(mGeneralTextsTable.Select(String.Format("StringID={0}", Id)), ICollection(Of ITranslation))
    End Function
    Private Function TranslationsForLCID(LCID As Integer) As ICollection(Of ITranslation)
        ' LanguageID holds the LCID, which is the value callers pass in after resolving a tag.
        Return CType(mGeneralTextsTable.Select(String.Format("LanguageID={0}", LCID)), ICollection(Of ITranslation))
    End Function
    ''' <summary>
    ''' An unknown tag yields an empty list rather than Nothing, so callers can count or iterate the
    ''' result directly.
    ''' </summary>
    Private Function TranslationsForIetfTag(IetfTag As String) As ICollection(Of ITranslation)
        'For converting IetfTag to LCID
        Dim Lang As ILanguage = GetLanguage(IetfTag)

        If Lang IsNot Nothing Then
            TranslationsForIetfTag = TranslationsForLCID(Lang.LCID)
        Else
            TranslationsForIetfTag = New List(Of ITranslation)
        End If
    End Function
    ''' <summary>
    ''' Always returns a new list, which is empty for an unknown tag; only stStringIDAscending
    ''' sorts, using the comparer shared with MdbTranslationStore, and any other value keeps the
    ''' order from Select.
    ''' </summary>
    Private Function TranslationsForLang(IetfTag As String, Optional Sort As ITranslationStore.SortTranslations = ITranslationStore.SortTranslations.stNone) As ICollection(Of ITranslation) Implements ITranslationStore.TranslationsForLang
        'For converting IetfTag to LCID
        Dim Lang As ILanguage = GetLanguage(IetfTag)
        Dim Result As New List(Of ITranslation)

        If Lang IsNot Nothing Then
            Result.AddRange(TranslationsForLCID(Lang.LCID))
            If Sort = ITranslationStore.SortTranslations.stStringIDAscending Then
                Result.Sort(AddressOf MdbTranslationStore.CompareTranslationByStringID)
            End If
        End If
        Return Result
    End Function
    ''' <summary>
    ''' Keyed by each row's IetfTag; Dictionary.Add throws ArgumentException if two rows for the
    ''' same ID report the same tag.
    ''' </summary>
    Private Function TranslationsMapForID(Id As Integer) As System.Collections.Generic.Dictionary(Of String, ITranslation) Implements ITranslationStore.TranslationsMapForID
        Dim Result As New Dictionary(Of String, ITranslation)
        For Each TransRow As ITranslation In TranslationsForID(Id)
            Result.Add(TransRow.IetfTag, TransRow)
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Keyed by each row's ID, with the same rule on duplicate keys; an unknown tag gives an empty
    ''' dictionary.
    ''' </summary>
    Private Function TranslationsMapForLang(IetfTag As String) As Dictionary(Of Integer, ITranslation) Implements ITranslationStore.TranslationsMapForLang
        Dim Result As New Dictionary(Of Integer, ITranslation)
        For Each TransRow As ITranslation In TranslationsForIetfTag(IetfTag)
            Result.Add(TransRow.ID, TransRow)
        Next
        Return Result
    End Function
    ''' <summary>
    ''' An unknown tag returns Nothing; otherwise the row is looked up by the composite key of
    ''' string ID and LCID.
    ''' </summary>
    Private Function TranslationForIDAndLang(Id As Integer, IetfTag As String) As ITranslation Implements ITranslationStore.TranslationForIDAndLang
        'For converting IetfTag to LCID
        Dim Lang As ILanguage = GetLanguage(IetfTag)
        If Lang Is Nothing Then
            Return Nothing
        Else
            Return mGeneralTextsTable.FindByStringIDLanguageID(Id, Lang.LCID)
        End If
    End Function
    Private Function CountForLang(IetfTag As String) As Integer Implements ITranslationStore.CountForLang
        ' An unknown tag counts as 0, because TranslationsForIetfTag returns an empty list.
        Return TranslationsForIetfTag(IetfTag).Count
    End Function
    Private Function CountForNotLang(IetfTag As String) As Integer Implements ITranslationStore.CountForNotLang
        'For converting IetfTag to LCID
        Dim Lang As ILanguage = GetLanguage(IetfTag)

        ' An unknown language means every text row counts as not in that language, so with 10 rows
        ' the result is 10.
        If Lang Is Nothing Then
            Return mGeneralTextsTable.Count
        Else
            Return mGeneralTextsTable.Select(String.Format("LanguageID<>{0}", Lang.LCID)).Length
        End If
    End Function
    Private Function CountForStatus(Status As ITranslation.enumTranslationStatus) As Integer Implements ITranslationStore.CountForStatus
        ' The enum is converted to its integer value, because Status is compared numerically in
        ' the filter.
        Return mGeneralTextsTable.Select(String.Format("Status = {0}", CInt(Status))).Length
    End Function
    Private Function CountForStatusAndNotLang(Status As ITranslation.enumTranslationStatus, IetfTag As String) As Integer Implements ITranslationStore.CountForStatusAndNotLang
        'For converting IetfTag to LCID
        Dim Lang As ILanguage = GetLanguage(IetfTag)
        ' With an unknown tag there is nothing to exclude, so this falls back to the plain status
        ' count.
        If Lang Is Nothing Then
            Return CountForStatus(Status)
        Else
            Return mGeneralTextsTable.Select(String.Format("(Status={0}) AND (LanguageID<>{1})", CInt(Status), Lang.LCID)).Length
        End If
    End Function
    Private Function CountForId(Id As Integer) As Integer Implements ITranslationStore.CountForId
        Return TranslationsForID(Id).Count
    End Function
    ''' <summary>
    ''' Resolves the source language, selects rows in that language with the same text, and returns
    ''' the GeneralIds parent row of the first exact match, or Nothing.
    ''' </summary>
    Private Function FindExistingStringId(Text As String, OriginalLangIetfTag As String) As IStringID Implements ITranslationStore.FindExistingStringId
        'Replace single ' quotes with doubled '' ones for queries
        Dim Filter As String = Replace(Text, "'", "''")

        Dim Lang As ILanguage = GetLanguage(OriginalLangIetfTag)
        If Lang Is Nothing Then
            _log.Log("Language IetfTag={0} not found in function FindExistingId().", OriginalLangIetfTag)
            Return Nothing
        End If
        ' The escaped filter turns it's into 'it''s', so text that contains quotes still parses as
        ' a filter expression.
        Dim TextRows As GeneralTextsRow() = CType(mGeneralTextsTable.Select(String.Format("LanguageID = {0} AND LanguageText = '{1}'", Lang.LCID, Filter)), GeneralTextsRow())

        ' Each candidate is compared again with VB's = operator, because Select compares strings
        ' according to the table's CaseSensitive setting and may match more loosely.
        For Each TextRow As GeneralTextsRow In TextRows
            If TextRow.LanguageText = Text Then
                Return TextRow.GeneralIdsRow
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns -1 when the language is unknown or no matching text exists; otherwise it returns the
    ''' ID of the matching GeneralIds row.
    ''' </summary>
    Private Function FindExistingId(Text As String, OriginalLangIetfTag As String) As Integer Implements ITranslationStore.FindExistingId
        Dim ExistingStringId As IStringID = FindExistingStringId(Text, OriginalLangIetfTag)
        If ExistingStringId Is Nothing Then
            Return -1
        Else
            Return ExistingStringId.ID
        End If
    End Function
    ''' <summary>
    ''' Returns the typed Languages table, which callers enumerate row by row.
    ''' </summary>
    Private ReadOnly Property AllLanguages As System.Collections.IEnumerable Implements ITranslationStore.AllLanguages
        Get
            Return Languages
        End Get
    End Property
    Private ReadOnly Property BulkUpdate As Boolean Implements ITranslationStore.BulkUpdate
        Get
            Return mBulkUpdateTS_Counter > 0
        End Get
    End Property
#End Region

End Class
