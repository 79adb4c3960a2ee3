Imports MultiLangCommon
Imports MultiLangServices

Partial Public Class PdbXml_TranslationStore
    Inherits DataSet
    Implements ITranslationStore

    ''' <summary>
    ''' Writes data to the XML file.
    ''' </summary>
    Private Async Function InternalWriteXmlAsync() As Task
        Dim writeException As Exception = Nothing
        Try
            WriteXml(mXmlFileName)
        Catch ex As Exception
            writeException = ex
        End Try
        If TypeOf writeException Is UnauthorizedAccessException Then
            Await ErrorMessageService.ShowMessageAsync(String.Format("{1}{0}{2}", ControlChars.NewLine, writeException.GetType.ToString, writeException.Message))
        ElseIf writeException IsNot Nothing Then
            Await ErrorMessageService.ShowErrorDialogAsync(writeException, "Error saving XML project database")
        End If
    End Function

    ''' <summary>
    ''' Writes data to the XML file.
    ''' </summary>
    Private Async Function InternalWriteXmlIfNotBulkUpdateAsync() As Task
        If mBulkUpdateTS_Counter = 0 Then Await InternalWriteXmlAsync()
    End Function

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
        doc.Load(mXmlFileName)
        Dim nsmgr As New System.Xml.XmlNamespaceManager(doc.NameTable)
        For Each XmlNode As System.Xml.XmlNode In doc.ChildNodes
            MdbTranslationStore.ProcessNamespaces(XmlNode, nsmgr)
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

#Region "DRM protection against playing around directly with the XML database"

    ''' <summary>
    ''' Creates a StatusHash attribute with a hash of all the statuses used for DRM protection to avoid tempering with direct database editing.
    ''' </summary>
    Private Async Function SaveHashAttributeAsync() As Task
        If Not LicenseService.IsLicensed Then
            Await SetStringAttributeAsync("StatusHash", GenerateHash())
        End If
    End Function

    ''' <summary>
    ''' Checks the StatusHash attribute and removes online and callout translations if it is changed.
    ''' </summary>
    Public Async Function CheckHashAttributeAsync() As Task Implements ITranslationStore.CheckHashAttributeAsync
        If Not LicenseService.IsLicensed Then
            Dim currentHash As String = GenerateHash()
            Dim previousHash As String = GetStringAttribute("StatusHash", "")
            If currentHash <> previousHash Then
                Await ErrorMessageService.ShowMessageAsync("Changes have been made to the translation status by editing the project database directly." & vbNewLine & vbNewLine &
                  "This is not allowed in the trial version, because it can be used to circumvent the limitations in this version." & vbNewLine & vbNewLine &
                  "All translations with the status ""imported localization"" or ""online translation"" will be removed.")
                For Each row As GeneralTextsRow In GeneralTexts.Select(String.Format("Status={0} OR Status={1}", 6, 5))
                    row.Delete()
                Next
                Await InternalWriteXmlIfNotBulkUpdateAsync() ' Save to mXmlFileName
                Await SaveHashAttributeAsync() ' Save a new hash attribute to mXmlFileName
            End If
        End If
    End Function
#End Region

End Class
