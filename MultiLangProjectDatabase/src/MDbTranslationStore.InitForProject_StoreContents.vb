' Holds the row-change event argument classes for two typed tables, project initialisation for the
' store, and copying of its contents into another store. Initialisation resets the bulk-update
' state and runs the shared setup. In AccessDatabase mode it then fills the typed tables through
' table adapters on one connection, caches the table references, and writes or checks the version
' attribute. The two StoreContentsAsync methods read this class's tables and replay them into a
' destination through its public add and set calls, between IncrementBulkUpdate and
' DecrementBulkUpdateAsync.
Imports System.ComponentModel.Design
Imports System.Data.SqlServerCe
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports Microsoft.VisualStudio.Shell
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangServices

Partial Public Class MdbTranslationStore
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore, IProjectInfo

    ''' <summary>
    ''' Event data for a change to a GeneralAttributesRow, holding the affected row and the
    ''' DataRowAction; both are fixed by the constructor and exposed read-only.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class GeneralAttributesRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As GeneralAttributesRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As GeneralAttributesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As GeneralAttributesRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Event data for a change to an IgnoredModulesRow, with the same row-plus-action shape as
    ''' GeneralAttributesRowChangeEvent.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Class IgnoredModulesRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As IgnoredModulesRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New(ByVal row As IgnoredModulesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Row() As IgnoredModulesRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The result is whatever CommonInitForProjectAsync returned, unless any later step throws, in
    ''' which case it is False and an error dialog is shown.
    ''' </summary>
    Private Async Function ITranslationStore_InitForProjectAsync(Project As Project, CreateNewStore As Boolean, AdditionalInfo As String) As Task(Of Boolean) Implements ITranslationStore.InitForProjectAsync
        Dim Success As Boolean
        Dim CaughtException As Exception = Nothing

        Try
            ' Reset so that a store initialised again does not begin inside a leftover bulk
            ' update.
            mBulkUpdateTS_Counter = 0
            mBulkUpdateTS_ClearedFirstTime = False

            ' Must run before the lines that follow, which read mStorageMode and
            ' mPdbAdoNetConnection.
            Success = Await CommonInitForProjectAsync(Project, CreateNewStore, AdditionalInfo)

            If mStorageMode = enumStorageMode.AccessDatabase Then

                mAdapterGeneralIDs = New MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.GeneralIdsTableAdapter
                mAdapterLanguages = New MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.LanguagesTableAdapter
                mAdapterGeneralTexts = New MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.GeneralTextsTableAdapter

                ' All three adapters share the store's single database connection.
                mAdapterGeneralIDs.Connection = mPdbAdoNetConnection
                mAdapterLanguages.Connection = mPdbAdoNetConnection
                mAdapterGeneralTexts.Connection = mPdbAdoNetConnection

                ' With ClearBeforeFill off, Fill adds the fetched rows to any rows already in the
                ' tables instead of emptying them first.
                mAdapterGeneralIDs.ClearBeforeFill = False
                mAdapterLanguages.ClearBeforeFill = False
                mAdapterGeneralTexts.ClearBeforeFill = False

                mAdapterGeneralIDs.Fill(Me.GeneralIds)
                mAdapterLanguages.Fill(Me.Languages)
                mAdapterGeneralTexts.Fill(Me.GeneralTexts)

                ' The Properties adapter is only needed for this one load, so it is local rather
                ' than kept in a field like the other three.
                Dim AdapterAttributes As New MultiLangProjectDatabase.MdbTranslationStoreTableAdapters.PropertiesTableAdapter With {.Connection = mPdbAdoNetConnection, .ClearBeforeFill = False}
                AdapterAttributes.Fill(Me.Properties)
                AdapterAttributes.Connection = Nothing ' Deny use of command with wrong datatable type (i.e. this class)
                AdapterAttributes.Dispose()
            End If

            ' These references are taken in every storage mode, after any Access fill, so the
            ' cached fields point at the loaded tables.
            mGeneralIdsTable = Me.GeneralIds
            mGeneralTextsTable = Me.GeneralTexts
            mLanguagesTable = Me.Languages

            ' In AccessDatabase mode there is no version handling here. Other modes write version 1
            ' for a new store or check the version of an existing one.
            If mStorageMode = enumStorageMode.AccessDatabase Then
            ElseIf CreateNewStore Then
                ' A new store in a non-Access mode starts at version 1.
                Await SetIntegerAttributeAsync("XmlDatabaseVersion", 1)

            Else
                Await CheckXmlDatabaseVersionAsync()
            End If

            If CreateNewStore Then
                ' stores the first hash code, so that changes can be detected later
                Await SaveHashAttributeAsync()
            End If

        Catch ex As Exception
            ' The exception is kept and the dialog shown after the Try block, because Visual Basic
            ' does not allow Await inside a Catch block.
            CaughtException = ex
            Success = False
        End Try

        If CaughtException IsNot Nothing Then
            Await ErrorMessageService.ShowErrorDialogAsync(CaughtException, "Error initialising translation store")
        End If

        Return Success

    End Function ' ITranslationStore_InitForProjectAsync

    ''' <summary>
    ''' Replays languages, then string IDs, then translations into the destination, so the IDs and
    ''' language tags a translation names have already been sent before that translation is added.
    ''' </summary>
    Private Async Function ITranslationStore_StoreContentsAsync(DestinationStore As ITranslationStore) As Task Implements ITranslationStore.StoreContentsAsync
        Dim Language As ILanguage
        Dim StringID As IStringID
        Dim Translation As ITranslation

        ' Marks the start of a bulk update on the destination; the matching
        ' DecrementBulkUpdateAsync is awaited at the end.
        DestinationStore.IncrementBulkUpdate()

        For Each Language In Me.ProjectLanguages
            Await DestinationStore.AddLanguageAsync(Language.IetfTag, Language.LCID, Language.Name, Language.ColumnNumber)
        Next

        For Each StringID In Me.ProjectStringIDs
            Await DestinationStore.NewStringIDAsync(StringID.ID, StringID.Comment, StringID.ResourceName)
        Next

        For Each Translation In Me.ProjectTranslations
            ' The three Ref arguments are fresh holders whose outputs are never read, so the
            ' result and status reported for each added translation are discarded.
            Await DestinationStore.AddTranslationAsync(Translation.ID, Translation.IetfTag, Translation.Text,
                                                       Translation.Status, New Ref(Of String)(Nothing),
                                                       New Ref(Of ITranslationStore.AddTranslationStatus),
                                                       New Ref(Of ITranslation.enumTranslationStatus))
        Next


        Await DestinationStore.DecrementBulkUpdateAsync()

    End Function

    ''' <summary>
    ''' Copies general attributes, properties and ignored modules into the destination, all inside
    ''' one bulk update.
    ''' </summary>
    Private Async Function IProjectInfo_StoreContentsAsync(DestinationStore As IProjectInfo) As Task Implements IProjectInfo.StoreContentsAsync
        Dim GeneralAttribute As MdbTranslationStore.GeneralAttributesRow
        Dim PropertyAttribute As MdbTranslationStore.PropertiesRow
        Dim IgnoredModuleAttribute As MdbTranslationStore.IgnoredModulesRow
        Dim iType As Integer
        Dim sName As String

        DestinationStore.IncrementBulkUpdate()

        For Each GeneralAttribute In Me.GeneralAttributes

            ' The comparison ignores case, so "databaseversion" or "XMLDATABASEVERSION" are also
            ' skipped.
            If String.Compare(GeneralAttribute.Name, "DatabaseVersion", True) = 0 _
                 OrElse String.Compare(GeneralAttribute.Name, "XmlDatabaseVersion", True) = 0 Then
                ' internal usage of database version, don't transfer(!)
            ElseIf GeneralAttribute.TextValue = "True" Then
                Await DestinationStore.SetBooleanAttributeAsync(GeneralAttribute.Name, True)
            ElseIf GeneralAttribute.TextValue = "False" Then
                Await DestinationStore.SetBooleanAttributeAsync(GeneralAttribute.Name, False)
            ElseIf IsNumeric(GeneralAttribute.TextValue) Then
                Await DestinationStore.SetIntegerAttributeAsync(GeneralAttribute.Name, CType(GeneralAttribute.NumValue, Integer))
            Else
                Await DestinationStore.SetStringAttributeAsync(GeneralAttribute.Name, GeneralAttribute.TextValue)
            End If
        Next

        For Each PropertyAttribute In Me.Properties
            ' A null StringID is passed on as -1, and a null ResourceName below as an empty
            ' string, since AddPropertyAsync takes plain values.
            If PropertyAttribute.IsStringIDNull Then
                iType = -1
            Else
                iType = PropertyAttribute.StringID
            End If

            If PropertyAttribute.IsResourceNameNull Then
                sName = ""
            Else
                sName = PropertyAttribute.ResourceName
            End If

            Await DestinationStore.AddPropertyAsync(PropertyAttribute.Component, PropertyAttribute.Name, iType,
                                                    PropertyAttribute.Selected, sName, PropertyAttribute.Hidden)
        Next

        For Each IgnoredModuleAttribute In Me.IgnoredModules

            ' Each stored module is passed with True, so the destination ends up marking every
            ' module that this store lists as ignored.
            Await DestinationStore.IgnoreModuleAsync(IgnoredModuleAttribute.ModuleName, True)

        Next

        ' Closes the bulk update opened at the start of this method.
        Await DestinationStore.DecrementBulkUpdateAsync()
    End Function
End Class
