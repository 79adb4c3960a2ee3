' Upgrades the OLE DB project database one format version at a time, holds two helpers, and
' defines the typed GeneralIds table. Each ConvertDbFormat step uses the shared, already open
' mPdbAdoNetConnection and logs its name first. Most steps read the schema through
' GetOleDbSchemaTable and skip work that is already done, so running them again is harmless; the
' two ALTER COLUMN steps carry no such check. ProcessNamespaces prepares an XmlNamespaceManager
' for XPath queries. GenerateHash reduces the project's translation statuses to a short Base64
' digest. GeneralIdsDataTable binds its three typed column fields either in InitClass or, after
' cloning or deserialization, in InitVars.
Imports System.Xml
Imports MultiLangServices
Imports MultiLangBase
Imports MultiLangCommon
Imports System.Security.Cryptography

Partial Public Class MdbTranslationStore
    Inherits DataSet
    Implements ITranslationStore, IProjectInfo

    ''' <summary>
    ''' Unescapes the stored text of every GeneralTexts row whose GeneralIDs entry has a nonzero
    ''' ContainsEscape flag, writes those rows back, and only then drops the flag column. The order
    ''' matters: once the column is dropped, the rows that need unescaping can no longer be told
    ''' apart from the others.
    ''' </summary>
    Private Sub ConvertDbFormat_18_to_19()
        Me._log.Log("ConvertDbFormat_18_to_19")
        ' The restriction array holds catalog, schema, table and column. A nonzero row count means
        ' ContainsEscape still exists, so a database that was already converted skips the whole
        ' step.
        If mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "GeneralIds", "ContainsEscape"}).Rows.Count > 0 Then
            Dim cmdFindEscapedStrings = New Data.OleDb.OleDbCommand("SELECT * FROM GeneralTexts WHERE StringID IN ( SELECT StringID FROM GeneralIDs WHERE ContainsEscape <> 0 )", Me.mPdbAdoNetConnection)

            Dim adapterTmp As System.Data.OleDb.OleDbDataAdapter = New Data.OleDb.OleDbDataAdapter(cmdFindEscapedStrings)

            Dim tabelTmp As GeneralTextsDataTable = New GeneralTextsDataTable
            adapterTmp.Fill(tabelTmp)

            Dim row As GeneralTextsRow
            For Each row In tabelTmp.Rows
                ' The text is unescaped using Visual Basic escaping rules and replaces the stored
                ' value in the in-memory row, which marks that row as changed for the later
                ' Update.
                row.LanguageText = EscapeUtil.UnEscape(row.LanguageText, enumProgrammingLanguage.clVisualBasic, False)
                ' A null Status is stored as 0 on every row that is written back.
                If row.IsStatusNull Then
                    row.Status = 0
                End If
            Next

            ' This replaces the shared mAdapterGeneralTexts field with a new adapter bound to the
            ' upgrade connection. Update writes the rows changed by the loop above.
            mAdapterGeneralTexts = New MdbTranslationStoreTableAdapters.GeneralTextsTableAdapter
            mAdapterGeneralTexts.Connection = mPdbAdoNetConnection
            mAdapterGeneralTexts.Update(tabelTmp)

            ' The column is dropped only after the text has been saved, because the filter query
            ' above depends on it.
            Dim command As New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralIDs DROP COLUMN ContainsEscape", Me.mPdbAdoNetConnection)
            command.ExecuteNonQuery()
            ' The command is detached from the shared connection before it is disposed, and the
            ' connection stays open for the steps that follow.
            command.Connection = Nothing
            command.Dispose()
        End If
    End Sub

    Private Sub ConvertDbFormat_19_to_20()
        Me._log.Log("ConvertDbFormat_19_to_20")
        ' The column is dropped only if the schema still lists AddedByUser for GeneralIds, so a
        ' second run does nothing.
        If mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "GeneralIds", "AddedByUser"}).Rows.Count > 0 Then
            Dim command As New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralIDs DROP COLUMN AddedByUser", Me.mPdbAdoNetConnection)
            command.ExecuteNonQuery()
            command.Connection = Nothing
            command.Dispose()
        End If
    End Sub

    Private Sub ConvertDbFormat_20_to_21()
        Me._log.Log("ConvertDbFormat_20_to_21")
        ' The restrictions are catalog, schema, table name and table type. Zero rows means
        ' IgnoredModules does not exist yet. The UNIQUE constraint allows each module name to
        ' appear at most once.
        If mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, "IgnoredModules", "TABLE"}).Rows.Count = 0 Then
            Dim command As New System.Data.OleDb.OleDbCommand("CREATE TABLE IgnoredModules ( ModuleName TEXT(255) NOT NULL UNIQUE )", Me.mPdbAdoNetConnection)
            command.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Fills IetfLanguageTag for every Languages row where it is null, then adds a unique index on
    ''' that column. LanguageID is read as a culture identifier; for example, 1031 yields
    ''' CultureInfo(1031).Name, "de-DE".
    ''' </summary>
    Private Sub ConvertDbFormat_21_to_22()
        Me._log.Log("ConvertDbFormat_21_to_22")
        ' This counter numbers the private fallback tags within a single run. It starts at 1 and
        ' grows only when a culture lookup fails.
        Dim cultureIdCounter As Integer = 1
        Dim cmdGetLanguages = New Data.OleDb.OleDbCommand("SELECT * FROM Languages", Me.mPdbAdoNetConnection)
        Dim adapterLanguages As System.Data.OleDb.OleDbDataAdapter = New Data.OleDb.OleDbDataAdapter(cmdGetLanguages)

        ' An untyped DataTable is used, so the rows are read by column name and need no typed
        ' schema.
        Dim tabelLanguages As DataTable = New DataTable
        adapterLanguages.Fill(tabelLanguages)

        For Each row As DataRow In tabelLanguages.Rows
            If IsDBNull(row("IetfLanguageTag")) Then

                Dim cultureId As Integer = CInt(row("LanguageID"))
                Dim ietfLanguageTag As String
                Try
                    ' The CultureInfo constructor throws for identifiers the runtime does not
                    ' know. The catch then assigns a fallback tag, so two unknown IDs become x-ML1
                    ' and x-ML2.
                    Dim cultureInfo As New System.Globalization.CultureInfo(cultureId)
                    ietfLanguageTag = cultureInfo.Name
                Catch ex As System.Exception
                    ietfLanguageTag = "x-ML" & cultureIdCounter
                    cultureIdCounter += 1
                End Try
                ' OLE DB binds ? placeholders by position, not by name. The two parameters must
                ' therefore be added in the same order as the ? marks; the @ names only label
                ' them.
                Dim cmdUpdateIetfColumn As System.Data.OleDb.OleDbCommand =
                        New Data.OleDb.OleDbCommand("UPDATE Languages SET IetfLanguageTag = ? WHERE LanguageID = ?", Me.mPdbAdoNetConnection)
                cmdUpdateIetfColumn.Parameters.AddWithValue("@IetfLanguageTag", ietfLanguageTag)
                cmdUpdateIetfColumn.Parameters.AddWithValue("@LanguageID", cultureId)
                cmdUpdateIetfColumn.ExecuteNonQuery()
            End If
        Next

        ' The seven restrictions are table catalog, schema, name, column, and constraint catalog,
        ' schema, name. The index is created only if no constraint named UniqueIetfLanguageTag
        ' already covers Languages.IetfLanguageTag.
        If mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Constraint_Column_Usage,
               New Object() {Nothing, Nothing, "Languages", "IetfLanguageTag", Nothing, Nothing, "UniqueIetfLanguageTag"}).Rows.Count = 0 Then

            Dim createIndexCommand As System.Data.OleDb.OleDbCommand =
                                   New Data.OleDb.OleDbCommand("CREATE UNIQUE INDEX UniqueIetfLanguageTag ON Languages(IetfLanguageTag)", Me.mPdbAdoNetConnection)
            ' The index is created after the loop has filled the null tags. CREATE UNIQUE INDEX
            ' fails if any tag value is duplicated.
            createIndexCommand.ExecuteNonQuery()
        End If
    End Sub

    Private Sub ConvertDbFormat_23_to_24()
        Me._log.Log("ConvertDbFormat_23_to_24")
        ' ColumnNumber is added only when it is missing. It is a nullable INTEGER, so existing
        ' rows get null.
        If mPdbAdoNetConnection.GetOleDbSchemaTable(System.Data.OleDb.OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "Languages", "ColumnNumber"}).Rows.Count = 0 Then
            Dim command As New System.Data.OleDb.OleDbCommand("ALTER TABLE Languages ADD COLUMN ColumnNumber INTEGER", Me.mPdbAdoNetConnection)
            command.ExecuteNonQuery()
            command.Connection = Nothing
            command.Dispose()
        End If
    End Sub

    Private Sub ConvertDbFormat_24_to_25()
        Me._log.Log("ConvertDbFormat_24_to_25")
        ' This step has no schema check: the ALTER runs every time the method is called, setting
        ' Component to Text(255).
        Dim command As New System.Data.OleDb.OleDbCommand("ALTER TABLE Properties ALTER COLUMN Component Text(255)", Me.mPdbAdoNetConnection)
        command.ExecuteNonQuery()
        command.Connection = Nothing
        command.Dispose()
    End Sub

    Private Sub ConvertDbFormat_25_to_26()
        Me._log.Log("ConvertDbFormat_25_to_26")
        ' Changes TextValue to MEMO so that attribute values are not limited to the short TEXT
        ' length. As in the previous step, there is no existence check.
        Dim command As New System.Data.OleDb.OleDbCommand("ALTER TABLE GeneralAttributes ALTER COLUMN TextValue MEMO", Me.mPdbAdoNetConnection)
        command.ExecuteNonQuery()
        command.Connection = Nothing
        command.Dispose()
    End Sub

    ''' <summary>
    ''' Registers every namespace declared on RootNode so XPath expressions can use it. A
    ''' declaration such as xmlns:x="urn:b" is registered as x. A default declaration such as
    ''' xmlns="urn:a" is registered under the prefix def, because XPath has no default namespace, so
    ''' queries must write def:Element. Only the root's own attributes are read, so declarations on
    ''' descendant nodes are not registered. Nodes without attributes, such as the document node,
    ''' register nothing.
    ''' </summary>
    Friend Shared Sub ProcessNamespaces(ByVal RootNode As XmlNode, ByVal xn As XmlNamespaceManager)
        If (Not RootNode.Attributes Is Nothing) Then
            For Each attr As XmlAttribute In RootNode.Attributes
                If attr.Prefix = "xmlns" Then
                    xn.AddNamespace(attr.LocalName, attr.Value)
                ElseIf attr.Prefix.IsNullOrEmpty() AndAlso attr.LocalName = "xmlns" Then
                    xn.AddNamespace("def", attr.Value)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Counts translations with status tsImportedLocalization and with status tsOnlineTranslation;
    ''' every other status is ignored. The digest is the Base64 SHA-1 of the two counts, so it
    ''' changes only when a count changes, not when different translations swap between statuses.
    ''' </summary>
    Private Function GenerateHash() As String
        Dim ImportedLocalizationsCount As Integer = 0
        Dim OnlineTranslationsCount As Integer = 0
        For Each translation In Me.ProjectTranslations
            Select Case translation.Status
                Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                    OnlineTranslationsCount += 1
                Case ITranslation.enumTranslationStatus.tsImportedLocalization
                    ImportedLocalizationsCount += 1
            End Select
        Next

        ' Each Int32 contributes four bytes in the machine's byte order, and the imported count
        ' comes first. For example, 3 imported and 5 online translations give 03 00 00 00 05 00 00
        ' 00 on a little-endian machine. Swapping the order would change every digest.
        Dim bytes As New List(Of Byte)

        bytes.AddRange(BitConverter.GetBytes(ImportedLocalizationsCount))
        bytes.AddRange(BitConverter.GetBytes(OnlineTranslationsCount))

        Dim sha1 As New SHA1Managed

        ' SHA-1 yields 20 bytes, which Base64 encodes as 28 characters.
        Dim bytesHashed() As Byte = sha1.ComputeHash(bytes.ToArray())
        Return Convert.ToBase64String(bytesHashed)
    End Function

    <Global.System.Serializable(), _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")> _
    Partial Public Class GeneralIdsDataTable
        Inherits TypedTableBase(Of GeneralIdsRow)

        ''' <summary>
        ''' The typed accessors read these cached column references instead of looking columns up by
        ''' name. InitClass sets them on a new table, and InitVars must set them again after Clone
        ''' or deserialization, or they stay Nothing.
        ''' </summary>
        Private columnStringID As DataColumn

        Private columnComment As DataColumn

        Private columnResourceName As DataColumn

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Sub New()
            MyBase.New()
            Me.TableName = "GeneralIds"
            ' BeginInit and EndInit bracket the creation of the columns and constraint so that the
            ' table is finished initializing as a whole.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Friend Sub New(ByVal table As DataTable)
            ' Copies only table-level settings from table, not its columns or rows. CaseSensitive,
            ' Locale and Namespace are copied only where they differ from the owning DataSet's
            ' values. table.DataSet must not be Nothing, because it is dereferenced here.
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores the columns from the serialized data, and InitVars
            ' then rebinds the cached fields to them.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public ReadOnly Property StringIDColumn() As DataColumn
            Get
                Return Me.columnStringID
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public ReadOnly Property CommentColumn() As DataColumn
            Get
                Return Me.columnComment
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public ReadOnly Property ResourceNameColumn() As DataColumn
            Get
                Return Me.columnResourceName
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"), _
         System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralIdsRow
            Get
                ' Rows(index) throws for an index outside 0 to Count - 1. The cast succeeds
                ' because NewRowFromBuilder creates GeneralIdsRow objects.
                Return CType(Me.Rows(index), GeneralIdsRow)
            End Get
        End Property

        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Event GeneralIdsRowChanging As GeneralIdsRowChangeEventHandler

        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Event GeneralIdsRowChanged As GeneralIdsRowChangeEventHandler

        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Event GeneralIdsRowDeleting As GeneralIdsRowChangeEventHandler

        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Event GeneralIdsRowDeleted As GeneralIdsRowChangeEventHandler

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Overloads Sub AddGeneralIdsRow(ByVal row As GeneralIdsRow)
            Me.Rows.Add(row)
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Overloads Function AddGeneralIdsRow(ByVal Comment As String, ByVal ResourceName As String) As GeneralIdsRow
            ' The values must follow the column order set in InitClass: StringID, Comment,
            ' ResourceName. StringID is passed as Nothing, so the auto-increment value is kept.
            ' Values count down from -1, so unsaved rows get -1, -2 and so on.
            Dim rowGeneralIdsRow As GeneralIdsRow = CType(Me.NewRow, GeneralIdsRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, Comment, ResourceName}
            rowGeneralIdsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowGeneralIdsRow)
            Return rowGeneralIdsRow
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Function FindByStringID(ByVal StringID As Integer) As GeneralIdsRow
            ' Rows.Find searches the primary key, which is StringID as set by Constraint1, and
            ' returns Nothing when no row matches.
            Return CType(Me.Rows.Find(New Object() {StringID}), GeneralIdsRow)
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Overrides Function Clone() As DataTable
            ' The base Clone copies the schema into a new instance from CreateInstance. InitVars
            ' then points the cached fields at the clone's own columns.
            Dim cln As GeneralIdsDataTable = CType(MyBase.Clone, GeneralIdsDataTable)
            cln.InitVars()
            Return cln
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Overrides Function CreateInstance() As DataTable
            Return New GeneralIdsDataTable()
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Friend Sub InitVars()
            ' Columns are matched by name. If a column is missing from the table, its field
            ' becomes Nothing.
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnComment = MyBase.Columns("Comment")
            Me.columnResourceName = MyBase.Columns("ResourceName")
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Private Sub InitClass()
            Me.columnStringID = New DataColumn("StringID", GetType(System.Int32), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStringID)
            Me.columnComment = New DataColumn("Comment", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnComment)
            Me.columnResourceName = New DataColumn("ResourceName", GetType(System.String), Nothing, System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnResourceName)
            ' The True argument makes StringID the primary key, which FindByStringID relies on.
            Me.Constraints.Add(New UniqueConstraint("Constraint1", New DataColumn() {Me.columnStringID}, True))
            Me.columnStringID.AutoIncrement = True
            Me.columnStringID.AutoIncrementSeed = -1
            Me.columnStringID.AutoIncrementStep = -1
            ' StringID must have a value; AllowDBNull and Unique together keep every row's key
            ' present and distinct.
            Me.columnStringID.AllowDBNull = False
            Me.columnStringID.Unique = True
            Me.columnComment.MaxLength = 536870910
            ' Assigning a ResourceName longer than 255 characters throws instead of truncating the
            ' value.
            Me.columnResourceName.MaxLength = 255
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Function NewGeneralIdsRow() As GeneralIdsRow
            Return CType(Me.NewRow, GeneralIdsRow)
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            ' Because this override builds a GeneralIdsRow, NewRow returns the typed row, which
            ' makes the casts in NewGeneralIdsRow and Item valid.
            Return New GeneralIdsRow(builder)
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Overrides Function GetRowType() As System.Type
            Return GetType(GeneralIdsRow)
        End Function

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Overrides Sub OnRowChanged(ByVal e As DataRowChangeEventArgs)
            ' The base notification runs first. The typed event is raised only when it has
            ' subscribers, and it wraps the row together with the action that caused the change.
            MyBase.OnRowChanged(e)
            If (Not (Me.GeneralIdsRowChangedEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowChanged(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Overrides Sub OnRowChanging(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.GeneralIdsRowChangingEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowChanging(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Overrides Sub OnRowDeleted(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.GeneralIdsRowDeletedEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowDeleted(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Protected Overrides Sub OnRowDeleting(ByVal e As DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.GeneralIdsRowDeletingEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowDeleting(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
        Public Sub RemoveGeneralIdsRow(ByVal row As GeneralIdsRow)
            ' Rows.Remove detaches the row completely instead of marking it as deleted, so an
            ' adapter update will not delete it from the database.
            Me.Rows.Remove(row)
        End Sub
    End Class
End Class
