Imports System.Data.OleDb
Imports MultiLangCommon
Imports MultiLangServices
Imports MultiLangProjectDatabase.MdbTranslationStoreTableAdapters

Partial Public Class MdbTranslationStore
    Implements ITranslationStore, IProjectInfo

#Region "ITranslationStore interface"

    Private Async Function AddLanguageAsync(IetfTag As String, LCID As Integer, Name As String, ColumnNumber As Integer) As Task(Of ILanguage) Implements ITranslationStore.AddLanguageAsync
        ' An existing row found by LCID, or else by IETF tag, is returned unchanged. A new row is
        ' added only when neither matches.
        Dim lg As LanguagesRow = Languages.FindByLanguageID(LCID)

        If lg IsNot Nothing Then
            _log.Log("Not adding language with existing LCID={0}", LCID)
        Else
            'Also search for ietf tag
            Dim Rows() As LanguagesRow = CType(mLanguagesTable.Select(String.Format("IetfLanguageTag = '{0}'", Replace(IetfTag, "'", "''"))), LanguagesRow())
            If Rows.Length > 0 Then
                lg = Rows(0)
                _log.Log("Not adding language with existing IetfTag={0}", IetfTag)
            End If
        End If

        If lg Is Nothing Then
            _log.Log("Adding language to project database. LCID={0}, IetfTag={1}, Name={2}", LCID, IetfTag, Name)
            lg = Languages.AddLanguagesRow(LCID, Name, IetfTag, ColumnNumber)
            ' Outside bulk mode the new row is saved at once. The RowChanged handlers ignore
            ' additions in the Access database, so nothing else would write it.
            If mStorageMode = enumStorageMode.AccessDatabase Then
                If mBulkUpdateTS_Counter = 0 Then mAdapterLanguages.Update(lg)
            Else
                Await InternalWriteXmlIfNotBulkUpdateAsync()
            End If
        End If

        Return lg
    End Function

    Private Async Function AddTranslationAsync(ID As Integer, IetfTag As String, Text As String, TranslationStatus As ITranslation.enumTranslationStatus,
                                               OldText As Ref(Of String), Status As Ref(Of ITranslationStore.AddTranslationStatus),
                                               OldTranslationStatus As Ref(Of ITranslation.enumTranslationStatus)) As Task(Of ITranslation) Implements ITranslationStore.AddTranslationAsync
        Dim Translation As GeneralTextsRow = Nothing
        Dim StringID As GeneralIdsRow = Nothing
        Dim Language As ILanguage = GetLanguage(IetfTag)

        ' With an unknown language only OldTranslationStatus is reset. Status and OldText keep the
        ' caller's values, and Nothing is returned.
        OldTranslationStatus.Value = ITranslation.enumTranslationStatus.tsUnknown

        If Language Is Nothing Then
            _log.Log("Language IetfTag={0} not found in Languages DataTable. Cannot add translation.", IetfTag)
        Else
            Translation = mGeneralTextsTable.FindByStringIDLanguageID(ID, Language.LCID)

            If Translation IsNot Nothing Then
                Dim T As ITranslation = Translation

                OldText.Value = T.Text
                OldTranslationStatus.Value = T.Status
                If OldText.Value = Text Then
                    _log.Log("Identical text")
                    Status.Value = ITranslationStore.AddTranslationStatus.IdenticalText
                Else
                    _log.Log("Text modified. Old: {0}, New: {1}", OldText.Value, Text)
                    Translation.LanguageText = Text
                    Translation.Status = CByte(TranslationStatus)
                    Status.Value = ITranslationStore.AddTranslationStatus.ModifiedText
                    Await SaveTextsAsync()
                End If
            Else
                StringID = GeneralIds.FindByStringID(ID)
                If StringID Is Nothing Then
                    _log.Log("StringID {0} not found in GeneralIDs DataTable. Cannot add translation.", ID)
                Else
                    _log.Log("Adding new translation")
                    Translation = GeneralTexts.AddGeneralTextsRow(StringID, CType(Language, LanguagesRow), Text, CByte(TranslationStatus))
                    Await SaveTextsAsync()
                End If
                ' OldText is empty for a new translation.
                Status.Value = ITranslationStore.AddTranslationStatus.NewTranslation
                OldText.Value = String.Empty
            End If
        End If

        Await SaveHashAttributeAsync()

        Return Translation
    End Function

    Private Async Function RemoveLanguageAsync(Language As ILanguage) As Task(Of Boolean) Implements ITranslationStore.RemoveLanguageAsync
        If mStorageMode = enumStorageMode.AccessDatabase Then
            ' Texts are deleted in the database by SQL and then dropped locally with Rows.Remove
            ' rather than Delete, so the adapter never tries to delete them again.
            Dim Cmd As New OleDbCommand("DELETE FROM GeneralTexts WHERE LanguageID = ?", mPdbAdoNetConnection)
            Cmd.Parameters.AddWithValue("@LanguageID", Language.LCID)
            Cmd.ExecuteNonQuery()
        End If

        For Each t As GeneralTextsRow In Me.mGeneralTextsTable.Select("LanguageID = " & Language.LCID)
            mGeneralTextsTable.Rows.Remove(t)
        Next

        ' The language row is marked deleted so the adapter Update sends a DELETE.
        Dim mRow As LanguagesRow = Me.mLanguagesTable.FindByLanguageID(Language.LCID)
        If mRow IsNot Nothing Then
            mRow.Delete()
            If mStorageMode = enumStorageMode.AccessDatabase Then
                If mBulkUpdateTS_Counter = 0 Then mAdapterLanguages.Update(mRow)
            Else
                Await InternalWriteXmlIfNotBulkUpdateAsync()
            End If
        End If

        Return True
    End Function

    Private Async Function RemoveStringIDAsync(StringId As IStringID) As Task(Of Boolean) Implements ITranslationStore.RemoveStringIDAsync
        ' A Nothing argument removes nothing, and the function still returns True.
        If StringId IsNot Nothing Then
            If mStorageMode = enumStorageMode.AccessDatabase Then
                Dim Cmd As New OleDbCommand("DELETE FROM GeneralTexts WHERE StringID = ?", mPdbAdoNetConnection)
                Cmd.Parameters.AddWithValue("@StringID", StringId.ID)
                Cmd.ExecuteNonQuery()
                ' Properties that point at the removed ID are unlinked and deselected instead of
                ' deleted.
                Cmd = New OleDbCommand("UPDATE Properties SET StringID = NULL, Selected=False WHERE (NOT StringID IS NULL) AND (StringID = ?)", mPdbAdoNetConnection)
                Cmd.Parameters.AddWithValue("@StringID", StringId.ID)
                Cmd.ExecuteNonQuery()
            End If

            For Each PropRow As PropertiesRow In Properties.Select("(NOT StringID IS NULL) AND (StringID = " & StringId.ID.ToString() & ")")
                PropRow.SetStringIDNull()
                PropRow.Selected = False
                ' Accepted locally in the Access database because the same change was made by SQL.
                If mStorageMode = enumStorageMode.AccessDatabase Then PropRow.AcceptChanges()
            Next

            For Each t As GeneralTextsRow In Me.mGeneralTextsTable.Select("StringID = " & StringId.ID)
                mGeneralTextsTable.Rows.Remove(t)
            Next

            Dim mRow As GeneralIdsRow = mGeneralIdsTable.FindByStringID(StringId.ID)
            If mRow IsNot Nothing Then
                mRow.Delete()
                If mStorageMode = enumStorageMode.AccessDatabase Then
                    If mBulkUpdateTS_Counter = 0 Then mAdapterGeneralIDs.Update(mRow)
                Else
                    Await InternalWriteXmlIfNotBulkUpdateAsync()
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks the StatusHash attribute and removes online and imported translations if it is changed.
    ''' </summary>
    Public Async Function CheckHashAttributeAsync() As Task Implements ITranslationStore.CheckHashAttributeAsync
        If Not LicenseService.IsLicensed Then
            If GenerateHash() <> GetStringAttribute("StatusHash", "") Then
                Await ErrorMessageService.ShowMessageAsync("Changes have been made to the translation status by editing the project database directly." & vbNewLine & vbNewLine &
                  "This is not allowed in the trial version, because it can be used to circumvent the limitations in this version." & vbNewLine & vbNewLine &
                  "All translations with the status ""imported localization"" or ""online translation"" will be removed.")
                For Each row As GeneralTextsRow In GeneralTexts.Select(String.Format("Status={0} OR Status={1}", 6, 5))
                    row.Delete()
                Next
                Await SaveTextsAsync()
                Await SaveHashAttributeAsync()
            End If
        End If
    End Function

#End Region

#Region "IProjectInfo interface"

    Private Async Function RemoveAttributeAsync(Name As String) As Task Implements IProjectInfo.RemoveAttributeAsync
        Dim oRow As GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If oRow IsNot Nothing Then
            oRow.Delete()
            Await SaveAttributesAsync()
        End If
    End Function

    Private Async Function IgnoreModuleAsync(ModuleName As String, Ignore As Boolean) As Task Implements IProjectInfo.IgnoreModuleAsync
        Dim oRow As IgnoredModulesRow = Me.IgnoredModules.FindByModuleName(ModuleName)
        If Ignore AndAlso oRow Is Nothing Then
            Me.IgnoredModules.AddIgnoredModulesRow(ModuleName)
        ElseIf Not Ignore AndAlso oRow IsNot Nothing Then
            oRow.Delete()
        Else
            Return
        End If
        Await SaveAttributesAsync()
    End Function

#End Region

#Region "XML file"

    ''' <summary>
    ''' Fix some constraint problems in the file.
    ''' </summary>
    Private Async Function FixConstraintsAsync() As Task
        ' Remove languages with the same ID
        Dim existingLanguageIds As New List(Of Integer)
        For Each row As LanguagesRow In Languages.Select()
            If existingLanguageIds.Contains(row.LanguageID) Then
                row.Delete()
            Else
                existingLanguageIds.Add(row.LanguageID)
            End If
        Next

        ' Remove general IDs with the same StringID
        Dim existingStringIds As New List(Of Integer)
        For Each row As GeneralIdsRow In GeneralIds.Select()
            If existingStringIds.Contains(row.StringID) Then
                row.Delete()
            Else
                existingStringIds.Add(row.StringID)
            End If
        Next

        ' Remove general texts with the same LanguageID and the same StringID. Import them into missing languages or into missing string IDs
        Dim existingLanguageIdsInTexts As New SortedList(Of Integer, List(Of Integer))
        For Each row As GeneralTextsRow In GeneralTexts.Select()
            Dim StringID As Integer = -1
            Dim LanguageID As Integer = -1
            Try
                StringID = row.StringID
            Catch ex As Exception
                row.Delete()
                StringID = -1
            End Try
            If StringID = -1 Then
                Continue For
            End If
            Try
                LanguageID = row.LanguageID
            Catch ex As Exception
                row.Delete()
                LanguageID = -1
            End Try
            If LanguageID = -1 Then
                Continue For
            End If

            If Languages.FindByLanguageID(LanguageID) Is Nothing Then
                Try
                    ' Added a language with the ID
                    Dim newCulture As Globalization.CultureInfo
                    newCulture = New Globalization.CultureInfo(LanguageID)
                    Languages.AddLanguagesRow(LanguageID, newCulture.DisplayName, newCulture.Name, Languages.Count)
                Catch ex As Exception
                    ' No valid language for the ID. Add a dummy.
                    Languages.AddLanguagesRow(LanguageID, "Unknown language", "x-" & LanguageID, Languages.Count)
                End Try
            End If

            If GeneralIds.FindByStringID(StringID) Is Nothing Then
                ' Added an ID
                Dim newRow As GeneralIdsRow = GeneralIds.AddGeneralIdsRow("", "")
                newRow.StringID = StringID
                newRow.SetCommentNull()
                newRow.SetResourceNameNull()
            End If

            If Not existingLanguageIdsInTexts.ContainsKey(LanguageID) Then
                existingLanguageIdsInTexts.Add(LanguageID, New List(Of Integer))
            End If
            Dim currentExistingLanguageIdsInTexts As List(Of Integer) = existingLanguageIdsInTexts(LanguageID)
            If currentExistingLanguageIdsInTexts.Contains(StringID) Then
                row.Delete()
            Else
                currentExistingLanguageIdsInTexts.Add(StringID)
            End If
            currentExistingLanguageIdsInTexts = Nothing
        Next

        ' Remove general attributes with the same name
        Dim existingNames As New List(Of String)
        For Each row As GeneralAttributesRow In GeneralAttributes.Select()
            If existingNames.Contains(row.Name) Then
                row.Delete()
            Else
                existingNames.Add(row.Name)
            End If
        Next

        ' Remove properties with the same component and name
        Dim uniqueProperties As New SortedList(Of String, List(Of String))
        For Each oRow As PropertiesRow In Properties.Select
            If Not uniqueProperties.ContainsKey(oRow.Component) Then
                uniqueProperties.Add(oRow.Component, New List(Of String))
            End If
            Dim lst = uniqueProperties(oRow.Component)
            ' The first row seen for a Component and Name pair is kept and later duplicates are
            ' deleted.
            If lst.Contains(oRow.Name) Then
                oRow.Delete()
            Else
                lst.Add(oRow.Name)
            End If
            lst = Nothing
        Next
        If HasChanges() Then
            Await InternalWriteXmlAsync()
        End If

        Try
            ' Make sure to enforce constraints again or live check of new edits will not work
            EnforceConstraints = True
        Catch ex As Exception
            ' Failed to unset bulk update and enforce constraints
            _log.Log("FAILED TO ENFORCE CONSTRAINTS IN FixConstraints()")
        End Try
    End Function

    Private Async Function CheckXmlDatabaseVersionAsync() As Task
        Dim currentXmlDatabaseVersion As Integer = GetIntegerAttribute("XmlDatabaseVersion", 0)
        _log.Log("Checking XML database version. Current version = " & currentXmlDatabaseVersion)
        If currentXmlDatabaseVersion < 1 Then
            ' Need to convert existing database.
            Await ConvertXmlDbFormat_0_to_1_Async()
        End If
        If currentXmlDatabaseVersion < 1 Then
            ' Save the version that the project database is now converted to.
            Await SetIntegerAttributeAsync("XmlDatabaseVersion", 1)
        End If
    End Function

    ''' <summary>
    ''' Convert database format version 0 to 1.
    ''' </summary>
    Private Async Function ConvertXmlDbFormat_0_to_1_Async() As Task
        ' Two things:
        '  - The new version does not store commas/line breaks as is in the database. Needs to use escapes using EscapeUtil.UnEscape()
        '  - Translations with StringID not found in the translations table is added to the projects translation database. This story will be lost. When saving, the version will be updated so it will not be run again.

        ' IDs that have an escape code not added to the store file before. Fix them
        ' Step 1 - make a list of such languages
        Dim doc As New System.Xml.XmlDocument
        doc.XmlResolver = Nothing
        doc.Load(mMdbFileName)
        Dim nsmgr As New System.Xml.XmlNamespaceManager(doc.NameTable)
        For Each XmlNode As System.Xml.XmlNode In doc.ChildNodes
            ProcessNamespaces(XmlNode, nsmgr)
        Next
        Dim nodes As System.Xml.XmlNodeList = doc.SelectNodes("/def:MdbTranslationStore/def:GeneralIds[def:ContainsEscape='true']/def:StringID", nsmgr)
        For Each node As System.Xml.XmlNode In nodes
            Dim StringID As Integer = Integer.Parse(node.InnerText)
            ' Step 2 - check each translation and add escape
            For Each translation As ITranslation In TranslationsForID(StringID)
                Dim oldText As New Ref(Of String)(Nothing) ' Don't care about the old text which could be inconsistent
                Dim addStatus As New Ref(Of ITranslationStore.AddTranslationStatus)
                Dim newStatus As New Ref(Of ITranslation.enumTranslationStatus)
                Dim newText As String = EscapeUtil.UnEscape(translation.Text, enumProgrammingLanguage.clVisualBasic, False)
                Await AddTranslationAsync(StringID, translation.IetfTag, newText, translation.Status, oldText, addStatus, newStatus)
            Next
        Next
    End Function

#End Region

#Region "Saving"

    Private Async Function SaveAttributeAsync(Name As String, TextVal As String, NumVal As Integer) As Task
        Dim oRow As GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If oRow Is Nothing Then
            Me.GeneralAttributes.AddGeneralAttributesRow(Name, TextVal, NumVal)
        Else
            oRow.TextValue = TextVal
            oRow.NumValue = NumVal
        End If
        Await SaveAttributesAsync()
    End Function

    ''' <summary>
    ''' Saves GeneralAttributes and IgnoredModules, unless a project-info bulk update is open.
    ''' </summary>
    Private Async Function SaveAttributesAsync() As Task
        If mBulkUpdatePI_Counter <> 0 Then Return
        If mStorageMode = enumStorageMode.AccessDatabase Then
            Using LConnection As New OleDbConnection(mConnectionString)
                LConnection.Open()
                Using LAdapter As New GeneralAttributesTableAdapter With {.Connection = LConnection}
                    LAdapter.Update(GeneralAttributes)
                End Using
                Using LAdapter As New IgnoredModulesTableAdapter With {.Connection = LConnection}
                    LAdapter.Update(IgnoredModules)
                End Using
            End Using
        Else
            Await InternalWriteXmlIfNotBulkUpdateAsync()
        End If
    End Function

    Private Async Function SaveHashAttributeAsync() As Task
        If Not LicenseService.IsLicensed Then
            Await SetStringAttributeAsync("StatusHash", GenerateHash())
        End If
    End Function

    Private Async Function SavePropertiesIfNotBulkUpdateAsync() As Task
        If mBulkUpdatePI_Counter = 0 Then Await SavePropertiesAsync()
    End Function

    ''' <summary>
    ''' Saves the translation tables, unless a translation-store bulk update is open.
    ''' </summary>
    Private Async Function SaveTextsAsync() As Task
        If mStorageMode = enumStorageMode.AccessDatabase Then
            If mBulkUpdateTS_Counter = 0 Then mAdapterGeneralTexts.Update(GeneralTexts)
        Else
            Await InternalWriteXmlIfNotBulkUpdateAsync()
        End If
    End Function

    Private Async Function InternalWriteXmlIfNotBulkUpdateAsync() As Task
        If mBulkUpdateTS_Counter = 0 AndAlso mBulkUpdatePI_Counter = 0 Then
            Await InternalWriteXmlAsync()
        End If
    End Function

#End Region

End Class
