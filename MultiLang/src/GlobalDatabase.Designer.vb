Imports System.Text.RegularExpressions

'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("GlobalDatabase"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class GlobalDatabase
    Inherits Global.System.Data.DataSet
    Implements IGlobalDatabase

    Private tableLanguages As LanguagesDataTable

    Private tableGeneralIds As GeneralIdsDataTable

    Private tableGeneralTexts As GeneralTextsDataTable

    Private tableWords As WordsDataTable

    Private tableWordMap As WordMapDataTable

    Private tableGeneralTextsNeutral As GeneralTextsNeutralDataTable

    Private tableGeneralAttributes As GeneralAttributesDataTable

    Private tableTranslationMemory As TranslationMemoryDataTable

    Private relationLanguagesGeneralIds As Global.System.Data.DataRelation

    Private relationGeneralIdsGeneralTexts As Global.System.Data.DataRelation

    Private relationLanguagesGeneralTexts As Global.System.Data.DataRelation

    Private relationFK_WordMap_GeneralTexts As Global.System.Data.DataRelation

    Private relationFK_WordMap_Words As Global.System.Data.DataRelation

    Private relationLanguagesGeneralIds1 As Global.System.Data.DataRelation

    Private relationLanguagesGeneralTexts1 As Global.System.Data.DataRelation

    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Sub New()
        MyBase.New()
        Me.BeginInit()
        Me.InitClass()
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, False)
        If (Me.IsBinarySerialized(info, context) = True) Then
            Me.InitVars(False)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)), String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("Languages")) Is Nothing) Then
                MyBase.Tables.Add(New LanguagesDataTable(ds.Tables("Languages")))
            End If
            If (Not (ds.Tables("GeneralIds")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralIdsDataTable(ds.Tables("GeneralIds")))
            End If
            If (Not (ds.Tables("GeneralTexts")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralTextsDataTable(ds.Tables("GeneralTexts")))
            End If
            If (Not (ds.Tables("Words")) Is Nothing) Then
                MyBase.Tables.Add(New WordsDataTable(ds.Tables("Words")))
            End If
            If (Not (ds.Tables("WordMap")) Is Nothing) Then
                MyBase.Tables.Add(New WordMapDataTable(ds.Tables("WordMap")))
            End If
            If (Not (ds.Tables("GeneralTextsNeutral")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralTextsNeutralDataTable(ds.Tables("GeneralTextsNeutral")))
            End If
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            If (Not (ds.Tables("TranslationMemory")) Is Nothing) Then
                MyBase.Tables.Add(New TranslationMemoryDataTable(ds.Tables("TranslationMemory")))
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
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Languages() As LanguagesDataTable
        Get
            Return Me.tableLanguages
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralIds() As GeneralIdsDataTable
        Get
            Return Me.tableGeneralIds
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralTexts() As GeneralTextsDataTable
        Get
            Return Me.tableGeneralTexts
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Words() As WordsDataTable
        Get
            Return Me.tableWords
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property WordMap() As WordMapDataTable
        Get
            Return Me.tableWordMap
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralTextsNeutral() As GeneralTextsNeutralDataTable
        Get
            Return Me.tableGeneralTextsNeutral
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralAttributes() As GeneralAttributesDataTable
        Get
            Return Me.tableGeneralAttributes
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property TranslationMemory() As TranslationMemoryDataTable
        Get
            Return Me.tableTranslationMemory
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.BrowsableAttribute(True), _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set(ByVal value As Global.System.Data.SchemaSerializationMode)
            Me._schemaSerializationMode = value
        End Set
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As GlobalDatabase = CType(MyBase.Clone, GlobalDatabase)
        cln.InitVars()
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset()
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Languages")) Is Nothing) Then
                MyBase.Tables.Add(New LanguagesDataTable(ds.Tables("Languages")))
            End If
            If (Not (ds.Tables("GeneralIds")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralIdsDataTable(ds.Tables("GeneralIds")))
            End If
            If (Not (ds.Tables("GeneralTexts")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralTextsDataTable(ds.Tables("GeneralTexts")))
            End If
            If (Not (ds.Tables("Words")) Is Nothing) Then
                MyBase.Tables.Add(New WordsDataTable(ds.Tables("Words")))
            End If
            If (Not (ds.Tables("WordMap")) Is Nothing) Then
                MyBase.Tables.Add(New WordMapDataTable(ds.Tables("WordMap")))
            End If
            If (Not (ds.Tables("GeneralTextsNeutral")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralTextsNeutralDataTable(ds.Tables("GeneralTextsNeutral")))
            End If
            If (Not (ds.Tables("GeneralAttributes")) Is Nothing) Then
                MyBase.Tables.Add(New GeneralAttributesDataTable(ds.Tables("GeneralAttributes")))
            End If
            If (Not (ds.Tables("TranslationMemory")) Is Nothing) Then
                MyBase.Tables.Add(New TranslationMemoryDataTable(ds.Tables("TranslationMemory")))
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
            Me.ReadXml(reader)
            Me.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Friend Overloads Sub InitVars()
        Me.InitVars(True)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableLanguages = CType(MyBase.Tables("Languages"), LanguagesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableLanguages) Is Nothing) Then
                Me.tableLanguages.InitVars()
            End If
        End If
        Me.tableGeneralIds = CType(MyBase.Tables("GeneralIds"), GeneralIdsDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralIds) Is Nothing) Then
                Me.tableGeneralIds.InitVars()
            End If
        End If
        Me.tableGeneralTexts = CType(MyBase.Tables("GeneralTexts"), GeneralTextsDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralTexts) Is Nothing) Then
                Me.tableGeneralTexts.InitVars()
            End If
        End If
        Me.tableWords = CType(MyBase.Tables("Words"), WordsDataTable)
        If (initTable = True) Then
            If (Not (Me.tableWords) Is Nothing) Then
                Me.tableWords.InitVars()
            End If
        End If
        Me.tableWordMap = CType(MyBase.Tables("WordMap"), WordMapDataTable)
        If (initTable = True) Then
            If (Not (Me.tableWordMap) Is Nothing) Then
                Me.tableWordMap.InitVars()
            End If
        End If
        Me.tableGeneralTextsNeutral = CType(MyBase.Tables("GeneralTextsNeutral"), GeneralTextsNeutralDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralTextsNeutral) Is Nothing) Then
                Me.tableGeneralTextsNeutral.InitVars()
            End If
        End If
        Me.tableGeneralAttributes = CType(MyBase.Tables("GeneralAttributes"), GeneralAttributesDataTable)
        If (initTable = True) Then
            If (Not (Me.tableGeneralAttributes) Is Nothing) Then
                Me.tableGeneralAttributes.InitVars()
            End If
        End If
        Me.tableTranslationMemory = CType(MyBase.Tables("TranslationMemory"), TranslationMemoryDataTable)
        If (initTable = True) Then
            If (Not (Me.tableTranslationMemory) Is Nothing) Then
                Me.tableTranslationMemory.InitVars()
            End If
        End If
        Me.relationLanguagesGeneralIds = Me.Relations("LanguagesGeneralIds")
        Me.relationGeneralIdsGeneralTexts = Me.Relations("GeneralIdsGeneralTexts")
        Me.relationLanguagesGeneralTexts = Me.Relations("LanguagesGeneralTexts")
        Me.relationFK_WordMap_GeneralTexts = Me.Relations("FK_WordMap_GeneralTexts")
        Me.relationFK_WordMap_Words = Me.Relations("FK_WordMap_Words")
        Me.relationLanguagesGeneralIds1 = Me.Relations("LanguagesGeneralIds1")
        Me.relationLanguagesGeneralTexts1 = Me.Relations("LanguagesGeneralTexts1")
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Sub InitClass()
        Me.DataSetName = "GlobalDatabase"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/GlobalDatabase.xsd"
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableLanguages = New LanguagesDataTable()
        MyBase.Tables.Add(Me.tableLanguages)
        Me.tableGeneralIds = New GeneralIdsDataTable()
        MyBase.Tables.Add(Me.tableGeneralIds)
        Me.tableGeneralTexts = New GeneralTextsDataTable()
        MyBase.Tables.Add(Me.tableGeneralTexts)
        Me.tableWords = New WordsDataTable()
        MyBase.Tables.Add(Me.tableWords)
        Me.tableWordMap = New WordMapDataTable()
        MyBase.Tables.Add(Me.tableWordMap)
        Me.tableGeneralTextsNeutral = New GeneralTextsNeutralDataTable()
        MyBase.Tables.Add(Me.tableGeneralTextsNeutral)
        Me.tableGeneralAttributes = New GeneralAttributesDataTable()
        MyBase.Tables.Add(Me.tableGeneralAttributes)
        Me.tableTranslationMemory = New TranslationMemoryDataTable()
        MyBase.Tables.Add(Me.tableTranslationMemory)
        Me.relationLanguagesGeneralIds = New Global.System.Data.DataRelation("LanguagesGeneralIds", New Global.System.Data.DataColumn() {Me.tableLanguages.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralIds.OriginalLanguageColumn}, False)
        Me.Relations.Add(Me.relationLanguagesGeneralIds)
        Me.relationGeneralIdsGeneralTexts = New Global.System.Data.DataRelation("GeneralIdsGeneralTexts", New Global.System.Data.DataColumn() {Me.tableGeneralIds.StringIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.StringIDColumn}, False)
        Me.Relations.Add(Me.relationGeneralIdsGeneralTexts)
        Me.relationLanguagesGeneralTexts = New Global.System.Data.DataRelation("LanguagesGeneralTexts", New Global.System.Data.DataColumn() {Me.tableLanguages.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.LanguageIDColumn}, False)
        Me.Relations.Add(Me.relationLanguagesGeneralTexts)
        Me.relationFK_WordMap_GeneralTexts = New Global.System.Data.DataRelation("FK_WordMap_GeneralTexts", New Global.System.Data.DataColumn() {Me.tableGeneralTexts.TextIDColumn}, New Global.System.Data.DataColumn() {Me.tableWordMap.TextIDColumn}, False)
        Me.Relations.Add(Me.relationFK_WordMap_GeneralTexts)
        Me.relationFK_WordMap_Words = New Global.System.Data.DataRelation("FK_WordMap_Words", New Global.System.Data.DataColumn() {Me.tableWords.WordIDColumn}, New Global.System.Data.DataColumn() {Me.tableWordMap.WordIDColumn}, False)
        Me.Relations.Add(Me.relationFK_WordMap_Words)
        Me.relationLanguagesGeneralIds1 = New Global.System.Data.DataRelation("LanguagesGeneralIds1", New Global.System.Data.DataColumn() {Me.tableGeneralTextsNeutral.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralIds.OriginalLanguageColumn}, False)
        Me.Relations.Add(Me.relationLanguagesGeneralIds1)
        Me.relationLanguagesGeneralTexts1 = New Global.System.Data.DataRelation("LanguagesGeneralTexts1", New Global.System.Data.DataColumn() {Me.tableGeneralTextsNeutral.LanguageIDColumn}, New Global.System.Data.DataColumn() {Me.tableGeneralTexts.LanguageIDColumn}, False)
        Me.Relations.Add(Me.relationLanguagesGeneralTexts1)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeLanguages() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeGeneralIds() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeGeneralTexts() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeWords() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeWordMap() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeGeneralTextsNeutral() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeGeneralAttributes() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Function ShouldSerializeTranslationMemory() As Boolean
        Return False
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As GlobalDatabase = New GlobalDatabase()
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
                    schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                    s2.SetLength(0)
                    schema.Write(s2)
                    If (s1.Length = s2.Length) Then
                        s1.Position = 0
                        s2.Position = 0

                        Do While ((s1.Position <> s1.Length) _
                                    AndAlso (s1.ReadByte = s2.ReadByte))


                        Loop
                        If (s1.Position = s1.Length) Then
                            Return type
                        End If
                    End If

                Loop
            Finally
                If (Not (s1) Is Nothing) Then
                    s1.Close()
                End If
                If (Not (s2) Is Nothing) Then
                    s2.Close()
                End If
            End Try
        End If
        xs.Add(dsSchema)
        Return type
    End Function

    Private mConnectionString As String = ""

    Private mConnection As System.Data.OleDb.OleDbConnection = Nothing

    Private mAdapterLanguages As GlobalDatabaseTableAdapters.LanguagesTableAdapter

    Private mAdapterGeneralTexts As GlobalDatabaseTableAdapters.GeneralTextsTableAdapter

    Private mAdapterGeneralTextsNeutral As GlobalDatabaseTableAdapters.GeneralTextsNeutralTableAdapter

    Private mAdapterGeneralIds As GlobalDatabaseTableAdapters.GeneralIdsTableAdapter

    Private mAdapterWords As GlobalDatabaseTableAdapters.WordsTableAdapter

    Private mAdapterWordMap As GlobalDatabaseTableAdapters.WordMapTableAdapter

    Private mAdapterGeneralAttributes As GlobalDatabaseTableAdapters.GeneralAttributesTableAdapter

    Private ReadOnly Property IGlobalDatabase_GeneralIds() As IGdbGeneralIds Implements IGlobalDatabase.GeneralIds
        Get
            Return GeneralIds
        End Get
    End Property

    Private ReadOnly Property IGlobalDatabase_GeneralTexts() As IGdbGeneralTexts Implements IGlobalDatabase.GeneralTexts
        Get
            Return GeneralTexts
        End Get
    End Property

    Private ReadOnly Property IGlobalDatabase_GeneralTextsNeutral() As IGdbGeneralTextsNeutral Implements IGlobalDatabase.GeneralTextsNeutral
        Get
            Return GeneralTextsNeutral
        End Get
    End Property

    Private ReadOnly Property IGlobalDatabase_Languages() As IGdbLanguages Implements IGlobalDatabase.Languages
        Get
            Return Languages
        End Get
    End Property

    Private ReadOnly Property IGlobalDatabase_Words() As IGdbWords Implements IGlobalDatabase.Words
        Get
            Return Words
        End Get
    End Property

    Private ReadOnly Property IGlobalDatabase_TranslationMemory() As IGdbTranslationMemory Implements IGlobalDatabase.TranslationMemory
        Get
            Return TranslationMemory
        End Get
    End Property

    Private Sub IGlobalDatabase_Open(ByVal ConnectionString As String) Implements IGlobalDatabase.Open
        mConnectionString = ConnectionString
        Dim logConnectionString As String = mConnectionString
        logConnectionString = Regex.Replace(logConnectionString, "pwd=.*?(?:;|$)", "pwd=XXXX;", RegexOptions.IgnoreCase)
        logConnectionString = Regex.Replace(logConnectionString, "Password=.*?(?:;|$)", "Password=XXXX;", RegexOptions.IgnoreCase)
        modGlobal.Log("Opening GDB with connection string {0}", New Object() {logConnectionString})
        mConnection = New System.Data.OleDb.OleDbConnection(mConnectionString)
        mConnection.Open()
        If mConnection.State = ConnectionState.Open Then
            modGlobal.Log("GDB open (OleDbConnection)")
            Dim makeWordIndex As Boolean = False
            CheckGlobalDatabaseVersion(mConnection, makeWordIndex)
            GlobalDatabaseDoctor()
            InitGdb(mConnection)
            If makeWordIndex Then
                Using frm As New frmMakeWordIndex()
                    frm.ShowDialog(modGlobal.controlToolWindow)
                End Using
            End If
        Else
            mConnection.Dispose()
            mConnection = Nothing
        End If
    End Sub

    Private Sub IGlobalDatabase_Close() Implements IGlobalDatabase.Close
        If mConnection IsNot Nothing Then
            If mConnection.State <> ConnectionState.Closed Then
                mConnection.Close()
            End If
            mConnection.Dispose()
            mConnection = Nothing
        End If
    End Sub

    Private ReadOnly Property IGlobalDatabase_State() As ConnectionState Implements IGlobalDatabase.State
        Get
            Dim connState As ConnectionState
            If mConnection Is Nothing Then
                connState = ConnectionState.Closed
            Else
                connState = mConnection.State
            End If
            Return connState
        End Get
    End Property

    Private ReadOnly Property IGlobalDatabase_ConnectionString() As String Implements IGlobalDatabase.ConnectionString
        Get
            Return mConnectionString
        End Get
    End Property

    Private Function IGlobalDatabase_GeneralIds_Fill() As Integer Implements IGlobalDatabase.GeneralIds_Fill
        Return AdapterGeneralIds.Fill(GeneralIds)
    End Function

    Private Function IGlobalDatabase_GeneralIds_FillByStringID(ByVal StringID As Integer) As Integer Implements IGlobalDatabase.GeneralIds_FillByStringID
        Return AdapterGeneralIds.FillByStringID(GeneralIds, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralIds_GetDataByStringID(ByVal StringID As Integer) As IGdbGeneralIds Implements IGlobalDatabase.GeneralIds_GetDataByStringID
        Return AdapterGeneralIds.GetDataByStringID(StringID)
    End Function

    Private Function IGlobalDatabase_Languages_Fill() As Integer Implements IGlobalDatabase.Languages_Fill
        Return AdapterLanguages.Fill(Languages)
    End Function

    Private Function IGlobalDatabase_Languages_Update(ByVal LangRow As IGdbLanguagesRow) As Integer Implements IGlobalDatabase.Languages_Update
        Return AdapterLanguages.Update(CType(LangRow, LanguagesRow))
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Fill() As Integer Implements IGlobalDatabase.GeneralTexts_Fill
        Return AdapterGeneralTexts.Fill(GeneralTexts)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByLanguageIDAndText(ByVal LanguageID As Integer, ByVal LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageIDAndText
        Return AdapterGeneralTexts.FillByLanguageIDAndText(GeneralTexts, LanguageID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByStringIDAndLanguageID(ByVal StringID As Integer, ByVal LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDAndLanguageID
        Return AdapterGeneralTexts.FillByStringIDAndLanguageID(GeneralTexts, StringID, LanguageID)
    End Function
End Class
