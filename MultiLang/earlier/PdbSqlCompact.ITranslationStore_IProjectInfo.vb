' Implements the translation-store and project-info interfaces on a SQL Server Compact typed
' DataSet, working through table adapters. Translation, language and string ID calls run queries
' directly through the GeneralTexts, Languages and GeneralIDs adapters, and changes to translation
' text or status end with SaveHashAttribute. Control properties are read as rows that callers
' reach through proxies, and most property setters write each change back at once. General
' attributes and ignored modules live in in-memory tables that InitForProject fills, so
' InitForProject must run first. While BulkUpdate is on, edits to those tables stay in memory and
' are written when it is turned off.
Imports EnvDTE
Imports System.Data.SqlServerCe

Partial Public Class PdbSqlCompact
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore
    Implements IProjectInfo

#Region " ITranslationStore "

    Private Function TranslationsMapForLang(ByVal IetfTag As String) As System.Collections.Generic.Dictionary(Of Integer, ITranslation) Implements ITranslationStore.TranslationsMapForLang
        ' The map is keyed by string ID. Dictionary.Add throws an ArgumentException if the query
        ' returns two rows with the same ID for this tag.
        Dim result As New Dictionary(Of Integer, ITranslation)

        For Each trans As ITranslation In mAdapterGeneralTexts.GetDataByIetfTag(IetfTag)
            result.Add(trans.ID, trans)
        Next

        Return result
    End Function

    Private Function TranslationForIDAndLang(ByVal Id As Integer, ByVal IetfTag As String) As ITranslation Implements ITranslationStore.TranslationForIDAndLang
        ' The query filters on both the string ID and the tag, so at most the first row is used.
        ' An empty result gives Nothing, which callers such as AddTranslation treat as "no
        ' translation yet".
        Dim dt As PdbSqlCompact.GeneralTextsDataTable = mAdapterGeneralTexts.GetDataByStringIDIetfTag(Id, IetfTag)

        If dt.Count > 0 Then
            Return CType(dt.Rows(0), ITranslation)
        Else
            Return Nothing
        End If
    End Function

    Private Function CountForLang(ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForLang
        ' Each count runs its own query on the database rather than counting in-memory rows, and
        ' the scalar result is converted to Integer.
        Return CInt(mAdapterGeneralTexts.GetCountForIetfTag(IetfTag))
    End Function

    Private Function CountForNotLang(ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForNotLang
        Return CType(mAdapterGeneralTexts.GetCountNotForIetfTag(IetfTag), Integer)
    End Function

    Private Function CountForStatus(ByVal Status As ITranslation.enumTranslationStatus) As Integer Implements ITranslationStore.CountForStatus
        Return CType(mAdapterGeneralTexts.GetCountForStatus(Status), Integer)
    End Function

    Private Function CountForStatusAndNotLang(ByVal Status As ITranslation.enumTranslationStatus, ByVal IetfTag As String) As Integer Implements ITranslationStore.CountForStatusAndNotLang
        Return CType(mAdapterGeneralTexts.GetCountForStatusAndNotForIetfTag(Status, IetfTag), Integer)
    End Function

    Private Function CountForId(ByVal Id As Integer) As Integer Implements ITranslationStore.CountForId
        Return CType(mAdapterGeneralTexts.GetCountForStringID(Id), Integer)
    End Function

    Private Function FindExistingStringId(ByVal Text As String, ByVal OriginalLangIetfTag As String) As IStringID Implements ITranslationStore.FindExistingStringId
        ' FindExistingId returns -1 when nothing matches, and that becomes Nothing here. Otherwise
        ' the matching GeneralIDs row is returned as the IStringID.
        Dim Id As Integer = FindExistingId(Text, OriginalLangIetfTag)

        If Id = -1 Then
            Return Nothing
        Else
            Return GetStringID(Id)
        End If
    End Function

    Private Function FindExistingId(ByVal Text As String, ByVal OriginalLangIetfTag As String) As Integer Implements ITranslationStore.FindExistingId
        ' The query selects rows by tag and text. Each row is then checked again with the in-code
        ' string comparison, so a row is accepted only if that comparison holds too. The first
        ' such row wins.
        For Each trans As PdbSqlCompact.GeneralTextsRow In mAdapterGeneralTexts.GetDataByIetfTagAndText(OriginalLangIetfTag, Text).Select
            If trans.LanguageText = Text Then
                Return trans.StringID
            End If
        Next

        ' -1 is the "not found" value that FindExistingStringId tests for.
        Return -1
    End Function

    Private Function AddLanguage(ByVal IetfTag As String, ByVal LCID As Integer, ByVal Name As String, ByVal ColumnNumber As Integer) As ILanguage Implements ITranslationStore.AddLanguage
        Dim language As PdbSqlCompact.LanguagesRow = Nothing
        ' An existing language is looked up first by LCID and then by IETF tag. A match on either
        ' returns the stored row unchanged, so a differing Name or ColumnNumber is not applied to
        ' it.
        Dim dt As PdbSqlCompact.LanguagesDataTable = mAdapterLanguages.GetDataByLanguageID(LCID)
        If dt.Count > 0 Then
            Log("Not adding language with existing LCID={0}", LCID)
            language = CType(dt.Rows(0), PdbSqlCompact.LanguagesRow)
        Else
            dt = mAdapterLanguages.GetDataByIetfTag(IetfTag)
            If dt.Count > 0 Then
                Log("Not adding language with existing IetfTag={0}", IetfTag)
                language = CType(dt.Rows(0), PdbSqlCompact.LanguagesRow)
            Else
                Log("Adding language to project database. LCID={0}, IetfTag={1}, Name={2}", LCID, IetfTag, Name)
                mAdapterLanguages.InsertAllFields(LCID, Name, IetfTag, ColumnNumber)

                ' The row is read back by LCID after the insert, so the caller gets the row as the
                ' database stored it and not a locally built one.
                dt = mAdapterLanguages.GetDataByLanguageID(LCID)
                language = CType(dt.Rows(0), PdbSqlCompact.LanguagesRow)
            End If
        End If

        Return language
    End Function

    Private Function AddTranslation(ByVal ID As Integer, ByVal IetfTag As String, ByVal Text As String, ByVal TranslationStatus As ITranslation.enumTranslationStatus, ByRef OldText As String, ByRef Status As ITranslationStore.AddTranslationStatus, ByRef OldTranslationStatus As ITranslation.enumTranslationStatus) As ITranslation Implements ITranslationStore.AddTranslation
        ' Both the string ID row and the language must exist before anything is written. If either
        ' is missing, the method only logs, returns Nothing, and leaves OldText and Status as the
        ' caller passed them.
        Dim generalIDsRow As PdbSqlCompact.GeneralIDsRow = GetGeneralIDsRowByStringID(ID)

        Dim language As ILanguage = GetLanguage(IetfTag)
        Dim translationRow As PdbSqlCompact.GeneralTextsRow = Nothing

        ' This is set before any check, so OldTranslationStatus has a defined value on every path,
        ' including the early failures.
        OldTranslationStatus = ITranslation.enumTranslationStatus.tsUnknown ' in case no translation found for the StringID and IetfTag
        If language Is Nothing Then
            Log("Language IetfTag={0} not found in Languages DataTable. Cannot add translation.", IetfTag)
        ElseIf generalIDsRow Is Nothing Then
            Log("StringID {0} not found in GeneralIDs DataTable. Cannot add translation.", ID)
        Else
            translationRow = TranslationForIDAndLang(ID, IetfTag)
            If translationRow IsNot Nothing Then
                Dim Translation As ITranslation = translationRow
                OldText = Translation.Text
                OldTranslationStatus = Translation.Status

                ' When the text is identical, nothing is written, and the passed TranslationStatus
                ' is not applied either. Only a text change updates both the text and the status.
                If OldText = Text Then
                    Log("Identical text")
                    Status = ITranslationStore.AddTranslationStatus.IdenticalText
                Else
                    Log("Text modified. Old: {0}, New: {1}", OldText, Text)
                    translationRow.LanguageText = Text
                    translationRow.Status = TranslationStatus
                    mAdapterGeneralTexts.Update(translationRow)

                    Status = ITranslationStore.AddTranslationStatus.ModifiedText
                End If
            Else
                Log("Adding new translation")
                mAdapterGeneralTexts.AddTranslation(ID, IetfTag, Text, TranslationStatus)
                ' The new row is fetched back so the return value is the stored translation.
                ' OldText is set to empty so callers can tell it apart from a modification.
                translationRow = TranslationForIDAndLang(ID, IetfTag)
                Status = ITranslationStore.AddTranslationStatus.NewTranslation
                OldText = String.Empty
            End If
        End If

        ' SaveHashAttribute runs on every path, including the failure paths that changed nothing.
        SaveHashAttribute()
        Return translationRow
    End Function

    Private Sub SetTranslationStatus(ByVal Translation As ITranslation, ByVal Status As ITranslation.enumTranslationStatus) Implements ITranslationStore.SetTranslationStatus
        ' The status is updated by string ID and tag with a direct query, not through a loaded
        ' row, and the hash attribute is then refreshed as in AddTranslation.
        mAdapterGeneralTexts.UpdateStatus(Status, Translation.ID, Translation.IetfTag)
        SaveHashAttribute()
    End Sub

    Private ReadOnly Property AllLanguages() As System.Collections.IEnumerable Implements ITranslationStore.AllLanguages
        Get
            ' Each read loads the whole Languages table from the database again and returns its
            ' rows.
            Return mAdapterLanguages.GetData().Select()
        End Get
    End Property

    Private Property BulkUpdateTS() As Boolean Implements ITranslationStore.BulkUpdate
        Get
            ' This flag is stored separately from the IProjectInfo BulkUpdate flag
            ' (mBulkUpdatePI), so turning one on does not affect the other.
            Return mBulkUpdateTS
        End Get
        Set(ByVal value As Boolean)
            mBulkUpdateTS = value
        End Set
    End Property

    Private ReadOnly Property IsReadOnly() As Boolean Implements ITranslationStore.IsReadOnly
        Get
            ' SaveProperty checks this same read-only flag before writing.
            Return mPdbReadOnly
        End Get
    End Property

    Private Function NewStringID(ByVal Comment As String) As Integer Implements ITranslationStore.NewStringID
        ' The next ID is one above the current maximum, or 1 when the table is empty. For example,
        ' a stored maximum of 41 gives 42.
        Dim maxID As Integer = -1

        Dim result As Integer? = mAdapterGeneralIDs.MaxStringID()
        If result.HasValue Then
            maxID = result.Value + 1
        Else
            maxID = 1
        End If

        ' A null or empty comment inserts the ID alone, leaving the comment column unset.
        If String.IsNullOrEmpty(Comment) Then
            mAdapterGeneralIDs.InsertStringID(maxID)
        Else
            mAdapterGeneralIDs.InsertStringIDComment(maxID, Comment)
        End If

        Log("NewStringID {0}", maxID)
        Return maxID
    End Function

    Private Sub NewStringID(ByVal StringID As Integer) Implements ITranslationStore.NewStringID
        ' This forwards to the three-argument overload with no comment and no resource name, so an
        ' ID that already exists is left as it is.
        NewStringID(StringID, vbNullString, vbNullString)
    End Sub

    Public ReadOnly Property MaxStringID() As Integer Implements ITranslationStore.MaxStringID
        Get
            ' Returns 0 for an empty GeneralIDs table, while NewStringID starts numbering at 1 in
            ' that case.
            Dim result As Integer? = mAdapterGeneralIDs.MaxStringID()
            If result.HasValue Then
                Return result.Value
            Else
                Return 0
            End If
        End Get
    End Property

    Private Sub NewStringID(ByVal StringID As Integer, ByVal Comment As String, ByVal ResourceName As String) Implements ITranslationStore.NewStringID
        ' This does nothing when the ID already exists, so an existing comment or resource name is
        ' never overwritten here. Otherwise one of four inserts is chosen, depending on which of
        ' comment and resource name are non-empty.
        Dim generalIDsRow As PdbSqlCompact.GeneralIDsRow = GetGeneralIDsRowByStringID(StringID)
        If generalIDsRow Is Nothing Then
            If String.IsNullOrEmpty(Comment) Then
                If String.IsNullOrEmpty(ResourceName) Then
                    mAdapterGeneralIDs.InsertStringID(StringID)
                Else
                    mAdapterGeneralIDs.InsertStringIDResourceName(StringID, ResourceName)
                End If
            Else
                If String.IsNullOrEmpty(ResourceName) Then
                    mAdapterGeneralIDs.InsertStringIDComment(StringID, Comment)
                Else
                    mAdapterGeneralIDs.InsertStringIDCommentResourceName(StringID, Comment, ResourceName)
                End If
            End If
        End If
    End Sub

    Private ReadOnly Property ProjectLanguages() As System.Collections.Generic.ICollection(Of ILanguage) Implements ITranslationStore.ProjectLanguages
        Get
            ' Each read reloads the table from the database. The same holds for ProjectStringIDs
            ' and ProjectTranslations below.
            Return mAdapterLanguages.GetData().Select()
        End Get
    End Property

    Private ReadOnly Property ProjectStringIDs() As System.Collections.Generic.ICollection(Of IStringID) Implements ITranslationStore.ProjectStringIDs
        Get
            Return mAdapterGeneralIDs.GetData().Select()
        End Get
    End Property

    Private ReadOnly Property ProjectTranslations() As System.Collections.Generic.ICollection(Of ITranslation) Implements ITranslationStore.ProjectTranslations
        Get
            Return mAdapterGeneralTexts.GetData().Select()
        End Get
    End Property

    Private Function RemoveLanguage(ByVal Language As ILanguage) As Boolean Implements ITranslationStore.RemoveLanguage
        ' Translations for the tag are deleted before the language row itself, so no text row is
        ' left referring to a removed language. The method always returns True.
        mAdapterGeneralTexts.DeleteForIetfTag(Language.IetfTag)
        mAdapterLanguages.DeleteForIetfTag(Language.IetfTag)

        Return True
    End Function

    Private Function RemoveStringID(ByVal StringId As IStringID) As Boolean Implements ITranslationStore.RemoveStringID
        ' A Nothing argument is a no-op. Otherwise the translations are deleted first, then
        ' property references to the ID are cleared, and only then is the ID row removed. The
        ' method returns True either way.
        If StringId IsNot Nothing Then
            mAdapterGeneralTexts.DeleteForStringID(StringId.ID)
            mAdapterProperties.ClearStringID(StringId.ID)
            mAdapterGeneralIDs.DeleteForStringID(StringId.ID)
        End If

        Return True
    End Function

    Private Function GetGeneralIDsRowByStringID(ByVal ID As Integer) As PdbSqlCompact.GeneralIDsRow
        ' Returns the first row found for the ID, or Nothing. AddTranslation, NewStringID,
        ' GetStringID and AddProperty use it as an existence check.
        Dim dt As PdbSqlCompact.GeneralIDsDataTable = mAdapterGeneralIDs.GetDataByStringID(ID)
        If dt.Count > 0 Then
            Return CType(dt.Rows(0), PdbSqlCompact.GeneralIDsRow)
        Else
            Return Nothing
        End If
    End Function

    Private Function GetStringID(ByVal Id As Integer) As IStringID Implements ITranslationStore.GetStringID
        Return GetGeneralIDsRowByStringID(Id)
    End Function

    Private Sub SetComment(ByVal Id As Integer, ByVal Comment As String) Implements ITranslationStore.SetComment
        ' A null or empty comment clears the stored comment instead of writing an empty string.
        ' The IStringID overload below does the same, but ignores a Nothing StringID.
        If String.IsNullOrEmpty(Comment) Then
            mAdapterGeneralIDs.ClearComment(Id)
        Else
            mAdapterGeneralIDs.UpdateComment(Comment, Id)
        End If
    End Sub

    Private Sub SetComment(ByVal StringID As IStringID, ByVal Comment As String) Implements ITranslationStore.SetComment
        If StringID IsNot Nothing Then
            If String.IsNullOrEmpty(Comment) Then
                mAdapterGeneralIDs.ClearComment(StringID.ID)
            Else
                mAdapterGeneralIDs.UpdateComment(Comment, StringID.ID)
            End If
        End If
    End Sub

    Private Sub SetResourceName(ByVal Id As Integer, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        ' This follows the same rule as SetComment: an empty or null resource name clears the
        ' column.
        If String.IsNullOrEmpty(ResourceName) Then
            mAdapterGeneralIDs.ClearResourceName(Id)
        Else
            mAdapterGeneralIDs.UpdateResourceName(ResourceName, Id)
        End If
    End Sub

    Private Sub SetResourceName(ByVal StringID As IStringID, ByVal ResourceName As String) Implements ITranslationStore.SetResourceName
        If StringID IsNot Nothing Then
            If String.IsNullOrEmpty(ResourceName) Then
                mAdapterGeneralIDs.ClearResourceName(StringID.ID)
            Else
                mAdapterGeneralIDs.UpdateResourceName(ResourceName, StringID.ID)
            End If
        End If
    End Sub

    Private Function RemoveTranslation(ByVal Translation As ITranslation) As Boolean Implements ITranslationStore.RemoveTranslation
        ' Only the row for this translation's string ID and tag is deleted. The method always
        ' returns True.
        mAdapterGeneralTexts.DeleteForStringIDAndIetfTag(Translation.ID, Translation.IetfTag)

        Return True
    End Function

    Private Function Transfer(ByVal Destination As ILanguage, ByVal Source As ILanguage) As Boolean Implements ITranslationStore.Transfer
        ' The destination tag is passed first and the source tag second. All of the work is done
        ' by the adapter's SwitchLanguage query.
        mAdapterGeneralTexts.SwitchLanguage(Destination.IetfTag, Source.IetfTag)

        Return True
    End Function

    Private Sub SetColumnNumber(ByVal IetfTag As String, ByVal ColumnNumber As Integer) Implements ITranslationStore.SetColumnNumber
        ' This sets the column number only on the language row with this tag.
        mAdapterLanguages.SetColumnNumberForIetfTag(IetfTag, ColumnNumber)
    End Sub

#End Region

#Region " IProjectInfo "
    ''' <summary>
    ''' A comparer for sorting by string ID, ascending. For IDs 3 and 7 it returns -4, so 3 sorts
    ''' first, and equal IDs give 0.
    ''' </summary>
    Private Shared Function CompareTranslationByStringID(ByVal x As ITranslation, ByVal y As ITranslation) As Integer
        Return x.ID - y.ID
    End Function

    Private Property BulkUpdatePI() As Boolean Implements IProjectInfo.BulkUpdate
        Get
            Return mBulkUpdatePI
        End Get
        Set(ByVal value As Boolean)
            ' The setter acts only when the value actually changes. Turning bulk mode off writes
            ' every pending in-memory change to GeneralAttributes and IgnoredModules in one Update
            ' per table.
            If value <> mBulkUpdatePI Then
                mBulkUpdatePI = value
                If Not mBulkUpdatePI Then
                    Dim updatedCount As Integer = mAdapterAttributes.Update(Me.GeneralAttributes)
                    Log("Update GeneralAttributes table. {0} records updated.", updatedCount)
                    updatedCount = mAdapterIgnoredModules.Update(Me.IgnoredModules)
                    Log("Update IgnoredModules table. {0} records updated.", updatedCount)
                End If
            End If
        End Set
    End Property

    Private Function InitForProject(ByVal Project As Project, ByVal VisStudioDTE As DTE, ByVal CreateNewStore As System.Boolean, ByVal AdditionalInfo As String) As Boolean Implements IProjectInfo.InitForProject
        Try
            ' Bulk mode is set directly, not through the property, so no flush runs. It stays on
            ' after initialisation, so attribute and ignored-module edits remain in memory until a
            ' caller sets BulkUpdate to False.
            mBulkUpdatePI = True

            ' The result of the common initialisation is kept as the return value, but the adapter
            ' setup below runs whatever it returned.
            InitForProject = CommonInitForProject(Project, VisStudioDTE, CreateNewStore, AdditionalInfo)

            mAdapterAttributes = New PdbSqlCompactTableAdapters.GeneralAttributesTableAdapter
            mAdapterProperties = New PdbSqlCompactTableAdapters.PropertiesTableAdapter
            mAdapterIgnoredModules = New PdbSqlCompactTableAdapters.IgnoredModulesTableAdapter

            ' These adapters use mPdbAdoNetConnection, so they can only be wired up after
            ' CommonInitForProject has run.
            mAdapterAttributes.Connection = mPdbAdoNetConnection
            mAdapterProperties.Connection = mPdbAdoNetConnection
            mAdapterIgnoredModules.Connection = mPdbAdoNetConnection

            ' The attribute getters and the ignored-module methods read only these in-memory
            ' tables. Without this Fill they would see every attribute as absent.
            mAdapterAttributes.Fill(Me.GeneralAttributes)
            mAdapterIgnoredModules.Fill(Me.IgnoredModules)
        Catch ex As Exception
            ' Any exception during initialisation is shown to the user in an error form, and the
            ' method returns False instead of passing the exception on.
            Using frmError As New frmError
                frmError.ShowError(ex, "Error initialising project-info store")
            End Using
            Return False
        End Try
    End Function

    Private Function AddProperty(ByVal Component As String, ByVal Name As String, ByVal StringID As Integer, ByVal Selected As Boolean, ByVal ResourceName As String, ByVal Hidden As Boolean) As IControlProperty Implements IProjectInfo.AddProperty
        ' gIdRow is Nothing when the ID is unknown or -1. In that case a new row is created
        ' without a string ID link, and the StringID column is set to NULL further down.
        Dim gIdRow As PdbSqlCompact.GeneralIDsRow = GetGeneralIDsRowByStringID(StringID)
        Dim dt As PdbSqlCompact.PropertiesDataTable = mAdapterProperties.GetDataByComponentNameAndPropertyName(Component, Name)

        Dim propertiesRow As PdbSqlCompact.PropertiesRow = Nothing
        ' A property is identified by component plus property name. An existing row has its flags
        ' overwritten, while a missing one is added to the fetched table so that the Update below
        ' inserts it.
        If dt.Count = 0 Then
            propertiesRow = dt.AddPropertiesRow(Component, Name, gIdRow, Selected, ResourceName, Hidden)
        Else
            propertiesRow = CType(dt.Rows(0), PdbSqlCompact.PropertiesRow)
            propertiesRow.Selected = Selected
            propertiesRow.ResourceName = ResourceName
            propertiesRow.Hidden = Hidden
        End If

        ' -1 means "no string ID". An ID missing from GeneralIDs is logged and also stored as
        ' NULL, so the property never refers to a nonexistent ID.
        If StringID = -1 Then
            propertiesRow.SetStringIDNull()
        Else
            If mAdapterGeneralIDs.GetDataByStringID(StringID).Count = 0 Then
                Log("StringID {0} not found in GeneralIDs DataTable in function AddProperty().", StringID)
                propertiesRow.SetStringIDNull()
            Else
                propertiesRow.StringID = StringID
            End If
        End If

        ' An empty or null resource name is stored as NULL rather than as an empty string.
        If IsNullOrEmpty(ResourceName) Then
            propertiesRow.SetResourceNameNull()
        End If

        ' Every property added or re-added is marked as detected before the insert or update is
        ' written.
        propertiesRow.Detected = True

        mAdapterProperties.Update(propertiesRow)

        ' Callers get the row's proxy. SaveProperty and the Set methods below expect a
        ' PropertyProxy so they can reach the row again.
        Return propertiesRow.Proxy
    End Function

    Private Function FindProperty(ByVal Component As String, ByVal Name As String) As IControlProperty Implements IProjectInfo.FindProperty
        Dim dt As PdbSqlCompact.PropertiesDataTable = mAdapterProperties.GetDataByComponentNameAndPropertyName(Component, Name)

        If dt.Count > 0 Then
            Dim row As PdbSqlCompact.PropertiesRow = CType(dt.Rows(0), PdbSqlCompact.PropertiesRow)
            ' Detected is set only on the fetched row. No Update is issued here, so the flag
            ' reaches the database only if that row is saved later.
            row.Detected = True
            Return row.Proxy
        End If

        Return Nothing
    End Function

    '   ControlProperty may have been modified by AddProperty. If so, dump the changes to the database.
    Private Sub SaveProperty(ByVal ControlProperty As IControlProperty) Implements IProjectInfo.SaveProperty
        If mPdbReadOnly Then
            Log("Not storing StringID for property in read only database")
            Return
        End If

        ' Anything that is not a PropertyProxy is ignored, because only a proxy carries the row to
        ' update.
        Dim ppp As PdbSqlCompact.PropertyProxy = TryCast(ControlProperty, PdbSqlCompact.PropertyProxy)
        If ppp IsNot Nothing Then
            mAdapterProperties.Update(ppp.PropertyRow)
        End If
    End Sub

    Private Sub SaveProperties() Implements IProjectInfo.SaveProperties
    End Sub

    Private Sub RemoveProperties(ByVal Component As String, ByVal ControlName As String) Implements IProjectInfo.RemoveProperties
        ' This deletes every property of the control, matched with LIKE on the control name
        ' followed by a dot.
        Using cmd As New SqlCeCommand("DELETE FROM PROPERTIES WHERE Component = @Component AND Name LIKE @Name", mPdbAdoNetConnection)
            cmd.Parameters.AddWithValue("@Component", If(Component, String.Empty))
            ' Brackets escape the LIKE wildcards [, % and _ so the control name matches literally.
            ' For example, "btn_Ok" becomes "btn[_]Ok.%", which matches "btn_Ok.Text" but not
            ' "btnXOk.Text". A Nothing name becomes the pattern ".%".
            cmd.Parameters.AddWithValue("@Name", If(ControlName, String.Empty).Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & ".%")
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub RemoveSingleProperty(ByVal Component As String, ByVal ControlName As String) Implements IProjectInfo.RemoveSingleProperty
        ' Unlike RemoveProperties, this deletes only the row whose name equals the given name
        ' exactly. A Nothing component or name is treated as an empty string.
        Using cmd As New SqlCeCommand("DELETE FROM PROPERTIES WHERE Component = @Component AND Name = @Name", mPdbAdoNetConnection)
            cmd.Parameters.AddWithValue("@Component", If(Component, String.Empty))
            cmd.Parameters.AddWithValue("@Name", If(ControlName, String.Empty))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub RemoveComponent(ByVal Component As String) Implements IProjectInfo.RemoveComponent
        ' This removes all property rows of the component. A Nothing component matches only rows
        ' whose component is an empty string.
        Using cmd As New SqlCeCommand("DELETE FROM PROPERTIES WHERE Component = @Component", mPdbAdoNetConnection)
            cmd.Parameters.AddWithValue("@Component", If(Component, String.Empty))
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function PropertiesForComponent(ByVal Component As String) As System.Collections.Generic.ICollection(Of IControlProperty) Implements IProjectInfo.PropertiesForComponent
        Dim propertyItems As New List(Of IControlProperty)
        ' Each call queries the database afresh, and the result holds one proxy per row of the
        ' component.
        Dim dt As PdbSqlCompact.PropertiesDataTable = mAdapterProperties.GetDataByComponentName(Component)

        For Each propertiesRow As PdbSqlCompact.PropertiesRow In dt.Rows
            propertyItems.Add(propertiesRow.Proxy)
        Next

        Return propertyItems
    End Function

    Public Function Components() As System.Collections.Generic.ICollection(Of String) Implements IProjectInfo.Components
        Dim compNames As New Wintellect.PowerCollections.Set(Of String)

        ' The in-memory Properties table is refilled from the database on each call. The set then
        ' keeps each component name only once, however many properties it has.
        mAdapterProperties.Fill(Me.Properties)
        For Each propertiesRow As PdbSqlCompact.PropertiesRow In Me.Properties
            compNames.Add(propertiesRow.Component)
        Next

        Return compNames
    End Function

#Region " General Attributes "
    Private Function GetBooleanAttribute(ByVal Name As String, Optional ByVal DefaultValue As Boolean = False) As Boolean Implements IProjectInfo.GetBooleanAttribute
        ' The lookup uses the in-memory table, so in bulk mode it sees pending unsaved edits. A
        ' missing row returns DefaultValue, while a NULL value returns False and not DefaultValue.
        Dim row As PdbSqlCompact.GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If row Is Nothing Then
            Log("Attribute {0} not present.", Name)
            Return DefaultValue
        ElseIf row.IsNumValueNull Then
            Log("Attribute {0} is NULL.", Name)
            Return False
        Else
            ' Any non-zero NumValue counts as True. For example, 2 gives True and 0 gives False.
            Dim val As Boolean = row.NumValue <> 0
            Log("Attribute {0} = {1}", Name, val)
            Return val
        End If
    End Function

    Private Function GetIntegerAttribute(ByVal Name As String, Optional ByVal DefaultValue As Integer = 0) As Integer Implements IProjectInfo.GetIntegerAttribute
        ' The rules match GetBooleanAttribute: a missing attribute yields DefaultValue, but a NULL
        ' NumValue yields 0.
        Dim row As PdbSqlCompact.GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If row Is Nothing Then
            Log("Attribute {0} not present.", Name)
            Return DefaultValue
        ElseIf row.IsNumValueNull Then
            Log("Attribute {0} is NULL.", Name)
            Return 0
        Else
            Dim val As Integer = row.NumValue
            Log("Attribute {0} = {1}", Name, val)
            Return val
        End If
    End Function

    Private Function GetStringAttribute(ByVal Name As String, Optional ByVal DefaultValue As String = "") As String Implements IProjectInfo.GetStringAttribute
        ' A missing attribute yields DefaultValue, but a NULL TextValue yields an empty string.
        Dim row As PdbSqlCompact.GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If row Is Nothing Then
            Log("Attribute {0} not present.", Name)
            Return DefaultValue
        ElseIf row.IsTextValueNull Then
            Log("Attribute {0} is NULL.", Name)
            Return ""
        Else
            Dim val As String = row.TextValue
            Log("Attribute {0} = {1}", Name, val)
            Return val
        End If
    End Function

    ''' <summary>
    ''' Every attribute stores both a text and a numeric form, and the setters below choose both
    ''' values. The database is written only outside bulk mode; otherwise the change waits for
    ''' BulkUpdate to be turned off.
    ''' </summary>
    Private Sub SaveAttribute(ByVal Name As String, ByVal TextVal As String, ByVal NumVal As Integer)
        Dim row As PdbSqlCompact.GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If row Is Nothing Then
            '   Attribute not present, need to add it
            row = Me.GeneralAttributes.AddGeneralAttributesRow(Name, TextVal, NumVal)
        Else
            '   Attribute already present, change its value
            row.TextValue = TextVal
            row.NumValue = NumVal
        End If
        If Not mBulkUpdatePI Then
            mAdapterAttributes.Update(row)
        End If
    End Sub

    Private Sub SetBooleanAttribute(ByVal Name As String, ByVal NewValue As Boolean) Implements IProjectInfo.SetBooleanAttribute
        ' True is stored as "True" and 1, and False as "False" and 0. GetBooleanAttribute reads
        ' only the numeric column.
        SaveAttribute(Name, If(NewValue, "True", "False"), If(NewValue, 1, 0))
    End Sub

    Private Sub SetIntegerAttribute(ByVal Name As String, ByVal NewValue As Integer) Implements IProjectInfo.SetIntegerAttribute
        ' For example, 42 is stored as text "42" and number 42.
        SaveAttribute(Name, NewValue.ToString(), NewValue)
    End Sub

    Private Sub SetStringAttribute(ByVal Name As String, ByVal NewValue As String) Implements IProjectInfo.SetStringAttribute
        ' Strings always store NumValue 0, so reading a string attribute as an integer gives 0.
        SaveAttribute(Name, NewValue, 0)
    End Sub

    Private Sub RemoveAttribute(ByVal Name As String) Implements IProjectInfo.RemoveAttribute
        Dim row As PdbSqlCompact.GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If row IsNot Nothing Then
            ' Delete only marks the row. The following Update, or the bulk flush, turns the mark
            ' into a database DELETE. A missing attribute is ignored.
            row.Delete()
            If Not mBulkUpdatePI Then
                mAdapterAttributes.Update(row)
            End If
        End If
    End Sub
#End Region

#Region " Ignored modules "
    Private Function IsIgnoredModule(ByVal ModuleName As String) As Boolean Implements IProjectInfo.IsIgnoredModule
        ' The check uses only the in-memory IgnoredModules table filled at initialisation.
        If Me.IgnoredModules.FindByModuleName(ModuleName) Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub IgnoreModule(ByVal ModuleName As String, ByVal Ignore As Boolean) Implements IProjectInfo.IgnoreModule
        Dim row As PdbSqlCompact.IgnoredModulesRow = Me.IgnoredModules.FindByModuleName(ModuleName)
        Dim RowModified As Boolean = False
        ' A row is added or deleted only when the requested state differs from the current one.
        ' Otherwise no Update is issued.
        If Ignore AndAlso row Is Nothing Then
            '   Adding a record is necessary
            row = Me.IgnoredModules.AddIgnoredModulesRow(ModuleName)
            RowModified = True
        ElseIf (Not Ignore) AndAlso row IsNot Nothing Then
            '   Deleting a record is necessary
            row.Delete()
            RowModified = True
        End If
        If RowModified AndAlso Not mBulkUpdatePI Then
            mAdapterIgnoredModules.Update(row)
        End If
    End Sub

    Public Function IgnoredModuleNames() As System.Collections.Generic.ICollection(Of String) Implements IProjectInfo.IgnoredModules
        Dim moduleNames As New Wintellect.PowerCollections.Set(Of String)

        ' The set removes duplicate names and is built from the in-memory table.
        For Each ignoredRow As PdbSqlCompact.IgnoredModulesRow In Me.IgnoredModules
            moduleNames.Add(ignoredRow.ModuleName)
        Next

        Return moduleNames
    End Function
#End Region

    Private Sub SetStringID(ByVal ControlProperty As IControlProperty, ByVal StringID As Integer) Implements IProjectInfo.SetStringID
        Dim ppp As PdbSqlCompact.PropertyProxy = TryCast(ControlProperty, PdbSqlCompact.PropertyProxy)
        If ppp IsNot Nothing Then
            Dim ppR As PdbSqlCompact.PropertiesRow = ppp.PropertyRow
            ' -1 stores NULL, matching the convention in AddProperty. Unlike AddProperty, this
            ' does not check that the ID exists in GeneralIDs.
            If StringID = -1 Then
                ppR.SetStringIDNull()
            Else
                ppR.StringID = StringID
            End If
            mAdapterProperties.Update(ppR)
        End If
    End Sub

    Private Sub SetSelected(ByVal ControlProperty As IControlProperty, ByVal Selected As Boolean) Implements IProjectInfo.SetSelected
        Dim ppp As PdbSqlCompact.PropertyProxy = TryCast(ControlProperty, PdbSqlCompact.PropertyProxy)
        If ppp IsNot Nothing Then
            Dim ppR As PdbSqlCompact.PropertiesRow = ppp.PropertyRow
            ppR.Selected = Selected
            ' Only selecting affects Hidden. Deselecting leaves Hidden as it was.
            If Selected Then
                '   When the user selects a property he does not want to hide it at the same time
                ppR.Hidden = False
            End If
            mAdapterProperties.Update(ppR)
        End If
    End Sub

    Private Sub SetResourceName(ByVal ControlProperty As IControlProperty, ByVal ResourceName As String) Implements IProjectInfo.SetResourceName
        Dim ppp As PdbSqlCompact.PropertyProxy = TryCast(ControlProperty, PdbSqlCompact.PropertyProxy)
        If ppp IsNot Nothing Then
            Dim ppR As PdbSqlCompact.PropertiesRow = ppp.PropertyRow
            ' An empty or null name is stored as NULL, following the same rule as AddProperty.
            If String.IsNullOrEmpty(ResourceName) Then
                ppR.SetResourceNameNull()
            Else
                ppR.ResourceName = ResourceName
            End If
            mAdapterProperties.Update(ppR)
        End If
    End Sub

    Private Sub SetHidden(ByVal ControlProperty As IControlProperty, ByVal Hidden As Boolean) Implements IProjectInfo.SetHidden
        Dim ppp As PdbSqlCompact.PropertyProxy = TryCast(ControlProperty, PdbSqlCompact.PropertyProxy)
        If ppp IsNot Nothing Then
            Dim ppR As PdbSqlCompact.PropertiesRow = ppp.PropertyRow
            ppR.Hidden = Hidden
            ' Hiding also drops the selection and the string ID link. Unhiding restores neither of
            ' them.
            If Hidden Then
                '   When the user marks a property as hidden then that property should not be selected any more
                ppR.Selected = False
                ppR.SetStringIDNull()
            End If
            mAdapterProperties.Update(ppR)
        End If
    End Sub

    Private Sub SetName(ByVal ControlProperty As IControlProperty, ByVal Name As String) Implements IProjectInfo.SetName
        Dim ppp As PdbSqlCompact.PropertyProxy = TryCast(ControlProperty, PdbSqlCompact.PropertyProxy)
        If ppp IsNot Nothing Then
            '   Should not happen, but just in case check
            Dim ppR As PdbSqlCompact.PropertiesRow = ppp.PropertyRow

            ' Renaming moves the row. If no row exists under the new name, a copy is created. If
            ' one exists, the old row's non-NULL values are merged into it. For example,
            ' "btnOk.Text" renamed to "btnSave.Text" writes btnSave.Text and then deletes
            ' btnOk.Text.
            Dim dt As PdbSqlCompact.PropertiesDataTable = mAdapterProperties.GetDataByComponentNameAndPropertyName(ppR.Component, Name)
            Dim propertiesRow As PdbSqlCompact.PropertiesRow = Nothing
            If dt.Count = 0 Then
                ' The row factory needs concrete values, so placeholders are passed for NULL
                ' fields and then reset to NULL below. This keeps unset columns unset on the copy.
                propertiesRow = dt.AddPropertiesRow(ppR.Component, Name, ppR.GeneralIDsRow, If(ppR.IsSelectedNull, False, ppR.Selected), If(ppR.IsResourceNameNull, Nothing, ppR.ResourceName), If(ppR.IsHiddenNull, False, ppR.Hidden))
                If ppR.IsSelectedNull Then propertiesRow.SetSelectedNull()
                If ppR.IsResourceNameNull Then propertiesRow.SetResourceNameNull()
                If ppR.IsHiddenNull Then propertiesRow.SetHiddenNull()
                propertiesRow.Detected = ppR.Detected
            Else
                propertiesRow = CType(dt.Rows(0), PdbSqlCompact.PropertiesRow)
                If Not ppR.IsSelectedNull Then
                    propertiesRow.Selected = ppR.Selected
                End If
                If Not ppR.IsResourceNameNull Then
                    propertiesRow.ResourceName = ppR.ResourceName
                End If
                If Not ppR.IsHiddenNull Then
                    propertiesRow.Hidden = ppR.Hidden
                End If
                If Not ppR.IsStringIDNull Then
                    propertiesRow.StringID = ppR.StringID
                End If
                ' Only non-NULL values overwrite the existing row, so NULL fields in the old row
                ' never erase data already stored under the new name.
                propertiesRow.Detected = ppR.Detected
            End If

            ' The new-name row is written before the old one is deleted, so the property stays in
            ' the database throughout.
            mAdapterProperties.Update(propertiesRow)

            If propertiesRow.Name <> ppR.Name Then
                RemoveSingleProperty(ppR.Component, ppR.Name)   '   <- Remove old-name occurence
            End If

            ' The caller's proxy is rebound to the new row, so later Set calls on it update the
            ' renamed property.
            propertiesRow.Proxy = ppp
        End If
    End Sub
#End Region

#Region " Extra methods "

    Public Sub RenameComponent(ByVal OldName As String, ByVal NewName As String)
        ' Each property of the old component is copied under the new component name with NULL
        ' fields preserved, written, and then the old row is removed.
        For Each propR As PdbSqlCompact.PropertiesRow In mAdapterProperties.GetDataByComponentName(OldName).Select
            ' Any row already under the new component with this name is removed first, so the copy
            ' replaces it instead of clashing with it.
            RemoveSingleProperty(NewName, propR.Name)
            Dim newProP As PdbSqlCompact.PropertiesRow = CType(Properties.NewRow(), PdbSqlCompact.PropertiesRow)
            newProP.Component = NewName
            newProP.Name = propR.Name
            newProP.Detected = propR.Detected
            If propR.IsHiddenNull Then
                newProP.SetHiddenNull()
            Else
                newProP.Hidden = propR.Hidden
            End If
            If propR.IsResourceNameNull Then
                newProP.SetResourceNameNull()
            Else
                newProP.ResourceName = propR.ResourceName
            End If
            If propR.IsSelectedNull Then
                newProP.SetSelectedNull()
            Else
                newProP.Selected = propR.Selected
            End If
            If propR.IsStringIDNull Then
                newProP.SetStringIDNull()
            Else
                newProP.StringID = propR.StringID
            End If

            Properties.Rows.Add(newProP)
            mAdapterProperties.Update(newProP)
            ' The old row is not deleted when the names differ only in case, for example "Form1"
            ' to "FORM1". This keeps a case-insensitive DELETE from also removing the copy just
            ' written.
            If String.Compare(OldName, NewName, True) <> 0 Then RemoveSingleProperty(OldName, propR.Name)

            ' The proxy moves to the copy, so holders of the old proxy now work on the renamed
            ' row.
            If propR.Proxy IsNot Nothing Then
                newProP.Proxy = propR.Proxy
            End If
        Next
    End Sub

    Public Sub RenameControl(ByVal Component As String, ByVal OldName As String, ByVal NewName As String)
        ' The trailing dot keeps a rename of "btn" from touching properties of "btnOk".
        Dim oldPrefix As String = OldName & "."
        For Each propR As PdbSqlCompact.PropertiesRow In mAdapterProperties.GetDataByComponentName(Component)
            Dim oldPropName As String = propR.Name
            If oldPropName.StartsWith(oldPrefix) Then
                Dim dotPos As Integer = oldPropName.IndexOf("."c)
                If dotPos > 0 Then
                    ' Everything from the first dot onward is kept. For example, with OldName
                    ' "btnOk" and NewName "btnSave", "btnOk.Text" has its dot at 5 and becomes
                    ' "btnSave.Text".
                    Dim newPropName As String = NewName & oldPropName.Substring(dotPos)
                    RemoveSingleProperty(Component, newPropName)
                    Dim newProP As PdbSqlCompact.PropertiesRow = CType(Properties.NewRow(), PdbSqlCompact.PropertiesRow)
                    newProP.Component = propR.Component
                    newProP.Name = newPropName
                    newProP.Detected = propR.Detected
                    If propR.IsHiddenNull Then
                        newProP.SetHiddenNull()
                    Else
                        newProP.Hidden = propR.Hidden
                    End If
                    If propR.IsResourceNameNull Then
                        newProP.SetResourceNameNull()
                    Else
                        newProP.ResourceName = propR.ResourceName
                    End If
                    If propR.IsSelectedNull Then
                        newProP.SetSelectedNull()
                    Else
                        newProP.Selected = propR.Selected
                    End If
                    If propR.IsStringIDNull Then
                        newProP.SetStringIDNull()
                    Else
                        newProP.StringID = propR.StringID
                    End If

                    Properties.Rows.Add(newProP)
                    mAdapterProperties.Update(newProP)
                    ' As in RenameComponent, the old row is kept when the names differ only in
                    ' case. Unlike RenameComponent, proxies are not moved to the new rows here.
                    If String.Compare(oldPropName, newPropName, True) <> 0 Then RemoveSingleProperty(Component, propR.Name)
                End If
            End If
        Next
    End Sub
#End Region

End Class
