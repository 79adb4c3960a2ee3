' Exposes a SQL Server Compact project database as a translation store and as project information,
' through typed table adapters and the dataset's own tables. Most reads run a fresh adapter query
' on each call, while the attribute and ignored-module lookups read the in-memory
' GeneralAttributes and IgnoredModules tables without filling them. Writes to comments, resource
' names and language column numbers go straight to the database through adapter commands, not
' through the dataset. CheckDatabaseVersion reads the stored schema version, applies each upgrade
' step in order and then records version 4. GenerateHash condenses two status counts into a short
' Base64 digest.
Imports System.Data.SqlServerCe

Imports MultiLangCommon
Imports MultiLangProjectDatabase.PdbSqlCompactTableAdapters


Partial Public Class PdbSqlCompact
    Inherits System.Data.DataSet
    Implements ITranslationStore, IProjectInfo


    ReadOnly Property ProjectStringIDs As ICollection(Of IStringID) Implements ITranslationStore.ProjectStringIDs
        Get
            Dim GeneralIdRows As GeneralIDsDataTable

            ' Each access queries the database again. Select with no filter returns every row, so
            ' an empty table gives an empty collection rather than Nothing.
            GeneralIdRows = mAdapterGeneralIDs.GetData()
            Return GeneralIdRows.Select()
        End Get
    End Property


    ReadOnly Property ProjectTranslations As ICollection(Of ITranslation) Implements ITranslationStore.ProjectTranslations
        Get
            Dim GeneralTextRows As GeneralTextsDataTable

            ' Same pattern as ProjectStringIDs: a fresh query each time, with all rows handed back
            ' as translations.
            GeneralTextRows = mAdapterGeneralTexts.GetData()
            Return GeneralTextRows.Select()
        End Get
    End Property


    Private Function GetGeneralIDsRowByStringID(ID As Integer) As GeneralIDsRow
        Dim idTable As GeneralIDsDataTable

        ' Only the first row is used if the query returns several, and Nothing is returned when
        ' there is no match.
        idTable = mAdapterGeneralIDs.GetDataByStringID(ID)
        If idTable.Count > 0 Then
            Return idTable.Rows(0)
        End If
        Return Nothing
    End Function


    Function GetStringID(Id As Integer) As IStringID Implements ITranslationStore.GetStringID
        ' Callers get Nothing for an unknown ID, because the row lookup returns Nothing in that
        ' case.
        Return Me.GetGeneralIDsRowByStringID(Id)
    End Function


    Sub SetComment(Id As Integer, Comment As String) Implements ITranslationStore.SetComment
        ' Both Nothing and an empty string clear the comment, so an empty comment is never stored
        ' as text.
        If String.IsNullOrEmpty(Comment) Then
            mAdapterGeneralIDs.ClearComment(Id)
        Else
            mAdapterGeneralIDs.UpdateComment(Comment, Id)
        End If
    End Sub


    Sub SetComment(StringID As IStringID, Comment As String) Implements ITranslationStore.SetComment
        ' A Nothing StringID is ignored and nothing is written. Otherwise this behaves like the
        ' integer overload, using StringID.ID.
        If StringID IsNot Nothing Then
            If String.IsNullOrEmpty(Comment) Then
                mAdapterGeneralIDs.ClearComment(StringID.ID)
            Else
                mAdapterGeneralIDs.UpdateComment(Comment, StringID.ID)
            End If
        End If
    End Sub


    Sub SetResourceName(Id As Integer, ResourceName As String) Implements ITranslationStore.SetResourceName
        ' As with comments, a Nothing or empty name clears the stored resource name instead of
        ' writing an empty string.
        If String.IsNullOrEmpty(ResourceName) Then
            mAdapterGeneralIDs.ClearResourceName(Id)
        Else
            mAdapterGeneralIDs.UpdateResourceName(ResourceName, Id)
        End If
    End Sub


    Sub SetResourceName(StringID As IStringID, ResourceName As String) Implements ITranslationStore.SetResourceName
        ' Does nothing when StringID is Nothing. Otherwise this matches the integer overload.
        If StringID IsNot Nothing Then
            If String.IsNullOrEmpty(ResourceName) Then
                mAdapterGeneralIDs.ClearResourceName(StringID.ID)
            Else
                mAdapterGeneralIDs.UpdateResourceName(ResourceName, StringID.ID)
            End If
        End If
    End Sub


    Sub SetColumnNumber(IetfTag As String, ColumnNumber As Integer) Implements ITranslationStore.SetColumnNumber
        ' The tag and number are passed to the adapter unchecked, so any validation happens in the
        ' database command.
        mAdapterLanguages.SetColumnNumberForIetfTag(IetfTag, ColumnNumber)
    End Sub


    Private Shared Function CompareTranslationByStringID(x As ITranslation, y As ITranslation) As Integer
        ' The sign gives the sort order. For example, IDs 3 and 7 give -4, so x sorts before y,
        ' and equal IDs give 0.
        Return x.ID - y.ID
    End Function


    Private Sub IProjectInfo_TryCheckOut(VisStudioDTE As EnvDTE.DTE) Implements IProjectInfo.TryCheckOut
        ' Explicit interface member that forwards to the class's own TryCheckOut with the same
        ' DTE.
        TryCheckOut(VisStudioDTE)
    End Sub


    Function FindProperty(Component As String, Name As String) As IControlProperty Implements IProjectInfo.FindProperty
        Dim tablePropertiesRow As PropertiesRow
        Dim tablePropertiesDataTable As PropertiesDataTable

        ' Runs a fresh query on both names. Only the first match is marked Detected and returned,
        ' and any further matches are left untouched.
        tablePropertiesDataTable = mAdapterProperties.GetDataByComponentNameAndPropertyName(Component, Name)
        If tablePropertiesDataTable.Count > 0 Then
            tablePropertiesRow = tablePropertiesDataTable.Rows(0)
            tablePropertiesRow.Detected = True
            Return tablePropertiesRow.Proxy
        Else
            Return Nothing
        End If
    End Function


    Function PropertiesForComponent(Component As String) As ICollection(Of IControlProperty) Implements IProjectInfo.PropertiesForComponent
        Dim result As List(Of IControlProperty)
        Dim propertiesRow As DataRow
        Dim tablePropertiesRow As PropertiesRow
        Dim tablePropertiesDataTable As PropertiesDataTable

        result = New List(Of IControlProperty)
        ' The result is a new list of row proxies, not the rows themselves. It is empty when the
        ' component has no properties.
        tablePropertiesDataTable = mAdapterProperties.GetDataByComponentName(Component)
        For Each propertiesRow In tablePropertiesDataTable.Rows
            tablePropertiesRow = propertiesRow
            result.Add(tablePropertiesRow.Proxy)
        Next
        Return result
    End Function


    Function PropertiesForStringID(StringID As Integer) As ICollection(Of IControlProperty) Implements IProjectInfo.PropertiesForStringID
        Dim result As List(Of IControlProperty)
        Dim propertiesRow As DataRow
        Dim tablePropertiesRow As PropertiesRow
        Dim tablePropertiesDataTable As PropertiesDataTable

        result = New List(Of IControlProperty)
        ' Same as PropertiesForComponent, but filtered by string ID instead of component name.
        tablePropertiesDataTable = mAdapterProperties.GetDataByStringID(StringID)
        For Each propertiesRow In tablePropertiesDataTable.Rows
            tablePropertiesRow = propertiesRow
            result.Add(tablePropertiesRow.Proxy)
        Next
        Return result
    End Function


    Function Components() As ICollection(Of String) Implements IProjectInfo.Components
        Dim result As HashSet(Of String)

        result = New HashSet(Of String)
        ' Fill reloads the dataset's Properties table before it is read. The HashSet keeps one
        ' entry per component, so three properties on one form give a single name.
        mAdapterProperties.Fill(Properties)
        For Each propertyRow As PropertiesRow In Properties
            result.Add(propertyRow.Component)
        Next
        Return result
    End Function


    Public Function GetBooleanAttribute(Name As String, Optional DefaultValue As Boolean = False) As Boolean Implements IProjectInfo.GetBooleanAttribute
        Dim AttributeRow As GeneralAttributesRow

        ' A missing row returns DefaultValue, but a row whose NumValue is NULL returns False
        ' whatever default was passed. Any nonzero number counts as True, so 2 gives True.
        AttributeRow = GeneralAttributes.FindByName(Name)
        If AttributeRow Is Nothing Then
            _log.Log("Attribute {0} not present.", Name)
            Return DefaultValue
        Else
            If AttributeRow.IsNumValueNull() Then
                _log.Log("Attribute {0} is NULL.", Name)
                Return False
            Else
                ' Assigning to the function name sets the return value, which is then logged and
                ' returned when the function ends.
                GetBooleanAttribute = (AttributeRow.NumValue <> 0)
                _log.Log("Attribute {0} = {1}", Name, GetBooleanAttribute)
            End If
        End If
    End Function


    Public Function GetIntegerAttribute(Name As String, Optional DefaultValue As Integer = 0) As Integer Implements IProjectInfo.GetIntegerAttribute
        Dim AttributeRow As GeneralAttributesRow

        ' Follows the same rules as GetBooleanAttribute: DefaultValue only for a missing row and 0
        ' for a NULL value.
        AttributeRow = GeneralAttributes.FindByName(Name)
        If AttributeRow Is Nothing Then
            _log.Log("Attribute {0} not present.", Name)
            Return DefaultValue
        Else
            If AttributeRow.IsNumValueNull() Then
                _log.Log("Attribute {0} is NULL.", Name)
                Return 0
            Else
                GetIntegerAttribute = AttributeRow.NumValue
                _log.Log("Attribute {0} = {1}", Name, GetIntegerAttribute)
            End If
        End If
    End Function


    Public Function GetStringAttribute(Name As String, Optional DefaultValue As String = "") As String Implements IProjectInfo.GetStringAttribute
        Dim AttributeRow As GeneralAttributesRow

        ' A missing row returns DefaultValue, while a NULL TextValue returns an empty string, even
        ' when a different default was supplied.
        AttributeRow = GeneralAttributes.FindByName(Name)
        If AttributeRow Is Nothing Then
            _log.Log("Attribute {0} not present.", Name)
            Return DefaultValue
        Else
            If AttributeRow.IsTextValueNull() Then
                _log.Log("Attribute {0} is NULL.", Name)
                Return ""
            Else
                GetStringAttribute = AttributeRow.TextValue
                _log.Log("Attribute {0} = {1}", Name, GetStringAttribute)
            End If
        End If
    End Function


    ''' <summary>
    ''' Check if a given component is a member of the IgnoredModules table.
    ''' <see cref="MultiLangCommon.IProjectInfo.IsIgnoredModule" />
    ''' </summary>
    Public Function IsIgnoredModule(ModuleName As String) As Boolean Implements IProjectInfo.IsIgnoredModule
        Dim result As IgnoredModulesRow

        ' Looks only at the in-memory IgnoredModules table, using its key lookup on ModuleName.
        result = IgnoredModules.FindByModuleName(ModuleName)
        If result Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function


    Public Function IgnoredModuleNames() As ICollection(Of String) Implements IProjectInfo.IgnoredModuleNames
        Dim result As HashSet(Of String)

        result = New HashSet(Of String)
        ' Reads the in-memory IgnoredModules table. The set removes any repeated names.
        For Each ignoreModuleRow As IgnoredModulesRow In IgnoredModules
            result.Add(ignoreModuleRow.ModuleName)
        Next
        Return result
    End Function


    Private Sub CheckDatabaseVersion()
        Dim reader As SqlCeDataReader
        Dim command As SqlCeCommand
        Dim updateCommand As SqlCeCommand
        Dim current_version As Integer
        Dim versionFound As Boolean
        Dim sql As String

        ' With no version row the version stays 0, so every upgrade step runs.
        current_version = 0
        reader = Nothing

        ' Get the current version
        command = New SqlCeCommand("SELECT NumValue FROM GeneralAttributes WHERE NAME='DatabaseVersion'", mPdbAdoNetConnection)
        Try
            reader = command.ExecuteReader()
            ' Whether a row was found decides later between UPDATE and INSERT, so a second version
            ' row is never inserted.
            versionFound = reader.Read()
            If versionFound Then
                current_version = reader.Item("NumValue")
            End If
        Finally
            If reader IsNot Nothing Then
                reader.Close()
            End If
            command.Dispose()
        End Try
        _log.Log("Checking database version. Current version = " & current_version)

        ' Check various upgrade needs of the current database version
        If current_version < 3 Then
            ' The steps build on each other: version 2 runs both, version 3 runs only the 3-to-4
            ' step, and 4 or higher runs neither. Each step checks the schema itself, so running
            ' it again changes nothing.
            ConvertDbFormat_2_to_3()
        End If

        If current_version < 4 Then
            ConvertDbFormat_3_to_4()
        End If

        ' Database is up to date
        If versionFound Then
            ' The version is written on every call, as 4 in both NumValue and its text form, so
            ' any stored value ends up as 4.
            sql = String.Format("UPDATE GeneralAttributes SET NumValue={0}, TextValue='{0}' WHERE NAME='DatabaseVersion'", 4)
        Else
            sql = String.Format("INSERT INTO GeneralAttributes ( Name, TextValue, NumValue ) Values ( 'DatabaseVersion', '{0}', {0} )", 4)
        End If
        updateCommand = New SqlCeCommand(sql, mPdbAdoNetConnection)
        Try
            updateCommand.ExecuteNonQuery()
        Finally
            updateCommand.Dispose()
        End Try
    End Sub


    Private Sub ConvertDbFormat_2_to_3()
        Dim FieldExists As Integer
        Dim AddColumnCommand As SqlCeCommand
        Dim CheckForColumnNumberCommand As SqlCeCommand

        FieldExists = 0

        ' Create the 'Language.ColumnNumber' column if necessary
        _log.Log("ConvertDbFormat_2_to_3")
        CheckForColumnNumberCommand = New SqlCeCommand("SELECT Count(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'Languages' AND COLUMN_NAME = 'ColumnNumber'", mPdbAdoNetConnection)
        ' The count is 0 when the column is missing. Adding the column only in that case lets the
        ' step run more than once without failing.
        FieldExists = CheckForColumnNumberCommand.ExecuteScalar()
        If FieldExists = 0 Then
            AddColumnCommand = New SqlCeCommand("ALTER TABLE [Languages] ADD [ColumnNumber] int", mPdbAdoNetConnection)
            AddColumnCommand.ExecuteNonQuery()
        End If
    End Sub


    Private Sub ConvertDbFormat_3_to_4()
        Dim FieldLength As Integer
        Dim checkForTextValueLength As SqlCeCommand
        Dim ModifyTextValueFieldCommand As SqlCeCommand

        _log.Log("ConvertDbFormat_3_to_4")
        checkForTextValueLength = New SqlCeCommand("SELECT CHARACTER_MAXIMUM_LENGTH FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'GeneralAttributes' AND COLUMN_NAME = 'TextValue'", mPdbAdoNetConnection)
        ' The column is widened when its declared length is below 4000. For example, a length of
        ' 255 triggers the ALTER, while 4000 leaves the column as it is.
        FieldLength = checkForTextValueLength.ExecuteScalar()
        If FieldLength < 4000 Then
            ModifyTextValueFieldCommand = New SqlCeCommand("ALTER TABLE [GeneralAttributes] ALTER COLUMN [TextValue] nvarchar(4000)", mPdbAdoNetConnection)
            ModifyTextValueFieldCommand.ExecuteNonQuery()
        End If
    End Sub


    ''' <summary>
    ''' Builds a value from the counts of imported-localization and online-translation texts only. Each count adds 4 bytes, so 8
    ''' bytes go into SHA-1, and the 20-byte digest becomes a 28-character Base64 string. A change
    ''' to texts in any other status leaves the result unchanged.
    ''' </summary>
    Private Function GenerateHash() As String
        Dim reviewedCount As Integer
        Dim newCount As Integer
        Dim hash As System.Security.Cryptography.SHA1Managed
        Dim stream As List(Of Byte)

        ' The adapter returns nullable counts, and .Value unwraps them.
        reviewedCount = mAdapterGeneralTexts.GetCountForStatus(ITranslation.enumTranslationStatus.tsImportedLocalization).Value
        newCount = mAdapterGeneralTexts.GetCountForStatus(ITranslation.enumTranslationStatus.tsOnlineTranslation).Value
        stream = New List(Of Byte)
        ' Order matters: counts 5 then 2 give different bytes from 2 then 5, and so a different
        ' digest. BitConverter uses the machine's byte order.
        stream.AddRange(BitConverter.GetBytes(reviewedCount))
        stream.AddRange(BitConverter.GetBytes(newCount))
        hash = New System.Security.Cryptography.SHA1Managed()
        Return Convert.ToBase64String(hash.ComputeHash(stream.ToArray()))
    End Function


End Class
