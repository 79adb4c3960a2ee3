' Sets up the SQL Server Compact project database behind the PdbSqlCompact dataset and defines the
' typed table for its GeneralAttributes name/value rows. CommonInitForProject picks or creates the
' .sdf file, adds it to the Visual Studio project and opens a shared connection. For writable
' files it then runs CheckDatabaseVersion, which upgrades the schema and stamps the version row.
' GeneralAttributes also holds the StatusHash row, which SaveHashAttribute writes and
' CheckHashAttribute compares against the counts of translations with two statuses, removing those
' translations on a mismatch when unlicensed. GeneralAttributesDataTable keeps Name as a unique
' primary key, so rows can be looked up by attribute name.
Option Strict Off
Option Explicit On

Imports System.Data.SqlServerCe
Imports System.IO
Imports System.Security.Cryptography

Partial Public Class PdbSqlCompact
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore
    Implements IProjectInfo

    ''' <summary>
    ''' Returns True once the instance has an open connection to the .sdf file named by
    ''' AdditionalInfo. It returns False when a repeat call names a different file, when a new store
    ''' cannot be made from the template, or when any exception is caught. CreateNewStore is only a
    ''' request: an existing file is reused, and a missing file forces creation.
    ''' </summary>
    Private Function CommonInitForProject(ByVal Project As EnvDTE.Project, ByVal VisStudioDTE As EnvDTE.DTE, _
                                          ByVal CreateNewStore As Boolean, ByVal AdditionalInfo As String) As Boolean
        Try
            Dim DlgRes As DialogResult = DialogResult.OK
            Dim bRes = False

            ' A repeat call reopens nothing and succeeds only if the path matches the one already
            ' opened, because IProjectInfo and ITranslationStore share this one database.
            If mInitialised = True Then
                ' Check whether user wanted the same sdf file
                If mSdfFileName <> AdditionalInfo Then
                    clsMessage.ShowMessage($"Inconsistent file name provided for IProjectInfo {AdditionalInfo} and ITranslationStore {mSdfFileName}",
                                 MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                Else
                    bRes = True
                End If
                Return bRes
            End If

            ' The name is stored before any file work, so the branches below and CheckOutFile all
            ' act on this path.
            mSdfFileName = AdditionalInfo

            ' Create Database
            If Not CreateNewStore AndAlso Not File.Exists(mSdfFileName) Then
                ' Example: with CreateNewStore False and no file at the path, the code switches to
                ' the creation branch, so a project whose database file is gone gets a new one
                ' from the template.
                CreateNewStore = True
            End If

            If CreateNewStore = True Then
                ' CreateDirectory does nothing when the folder already exists, and for a new
                ' subfolder it lets File.Copy below succeed.
                System.IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(mSdfFileName))
                ' An existing file takes priority over the template: it is kept as is and still
                ' added to the project.
                If File.Exists(mSdfFileName) Then
                    Log("Project database file " + mSdfFileName + " already exists. This file will be added to the project.")
                    clsMessage.ShowMessage(MLString.ml_string(228, "Project Database File") + vbCrLf + mSdfFileName + vbCrLf +
                                MLString.ml_string(229, "already exists.") + vbCrLf +
                                MLString.ml_string(230, "This file will be used."),
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    DlgRes = DialogResult.OK
                ElseIf Not File.Exists(AddInSettings.SdfTemplate) Then
                    Log("Template database does not exist: " + AddInSettings.SdfTemplate)
                    ' Only this branch sets Cancel, so the file is neither copied nor added and
                    ' the method returns False.
                    clsMessage.ShowMessage(MLString.ml_string(215, "Project Database Template") + vbCrLf + AddInSettings.SdfTemplate + vbCrLf +
                                MLString.ml_string(231, "does not exist.") + vbCrLf +
                                MLString.ml_string(232, "The path to this file can be configured in the setup dialog."),
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    ' With Cancel, nothing is added to the project and False is returned below.
                    DlgRes = DialogResult.Cancel
                Else
                    Log("Copying template database")
                    Log("From: " + AddInSettings.SdfTemplate)
                    Log("To:   " + mSdfFileName)
                    ' File.Copy is called without the overwrite flag and is reached only when the
                    ' target was found missing above.
                    System.IO.File.Copy(AddInSettings.SdfTemplate, mSdfFileName)
                    DlgRes = DialogResult.OK
                End If

                ' Both the reuse path and the copy path add the file, but only inside the creation
                ' branch, so an existing store opened normally is not added again.
                If DlgRes = DialogResult.OK Then
                    Log("Adding file to project: " + mSdfFileName)
                    Project.ProjectItems.AddFromFile(mSdfFileName)
                End If
            End If
            ' When no store was created, DlgRes keeps its initial OK, so this return only fires in
            ' the missing-template case.
            If DlgRes <> DialogResult.OK Then Return False

            ' CheckOutFile runs before the read-only test, so any change it makes to the file's
            ' attributes is seen by the check that follows.
            CheckOutFile(mSdfFileName)

            ' Masking with FileAttributes.ReadOnly isolates that one flag; for example, a file
            ' with both Archive and ReadOnly set gives a non-zero result and True.
            mPdbReadOnly = (File.GetAttributes(mSdfFileName) And FileAttributes.ReadOnly) <> 0
            If mPdbReadOnly Then
                Log("Project database is read-only")
                clsMessage.ShowMessage(MLString.ml_string(377, "Project database is read only.") + vbCrLf + MLString.ml_string(378, "Please remove the write protection and then select the project again."),
                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' A read-only file still opens through a read-only connection string, and the
                ' method still returns True after the user is told; only the version upgrade below
                ' is skipped.
                mConnectionString = MakeReadOnlySQLCompactConnectionString(mSdfFileName)
            Else
                mConnectionString = MakeSQLCompactConnectionString(mSdfFileName)
            End If
            ' This connection stays open in mPdbAdoNetConnection, and CheckDatabaseVersion and
            ' ConvertDbFormat_2_to_3 run their commands on it.
            mPdbAdoNetConnection = New SqlCeConnection(mConnectionString)
            mPdbAdoNetConnection.Open()

            ' The flag is set before the version check, so an exception there is caught below and
            ' returns False while the instance stays marked initialised.
            mInitialised = True
            If Not mPdbReadOnly Then
                ' The upgrade alters the schema and writes the GeneralAttributes table, which a
                ' read-only connection could not do.
                Call CheckDatabaseVersion()
            End If

            bRes = True
            Return bRes
        Catch ex As Exception
            ' Any exception, whether from the file copy, the project update, opening the
            ' connection or the upgrade, is shown in the error form instead of propagating, and
            ' the caller only sees False.
            Dim frmEr As New frmError
            frmEr.ShowError(ex, "Unhandled reading dataset")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the DatabaseVersion row, runs the conversion when the version is older, then writes
    ''' the version back as 3. It uses UPDATE or INSERT depending on whether the row existed. A
    ''' missing row counts as version 0, so a store without that row is converted and gets a new
    ''' row.
    ''' </summary>
    Private Sub CheckDatabaseVersion()
        Dim DatabaseVersion As Integer = 0

        Dim cmd As New SqlCeCommand("SELECT NumValue FROM GeneralAttributes WHERE NAME='DatabaseVersion'", mPdbAdoNetConnection)
        Dim DataReader = cmd.ExecuteReader
        ' VersionAvailable records whether the row exists and later decides between UPDATE and
        ' INSERT; it is kept in a variable because the reader is closed before that point.
        Dim VersionAvailable = DataReader.Read
        If VersionAvailable Then
            DatabaseVersion = CInt(DataReader.Item("NumValue"))
        End If
        ' The reader and its command are closed before any further command runs on the same
        ' connection.
        DataReader.Close()
        cmd.Dispose()
        Log("Checking database version. Current version = " & CStr(DatabaseVersion))

        ' Example: a stored value of 2, or a missing row read as 0, runs the 2-to-3 conversion; a
        ' value of 3 skips it.
        If DatabaseVersion < 3 Then
            ConvertDbFormat_2_to_3()
        End If

        ' Database version should now be the most current one. Save it to the database
        Dim cmdString As String
        ' The version goes into both columns, as NumValue 3 and TextValue '3'.
        If VersionAvailable Then
            cmdString = String.Format("UPDATE GeneralAttributes SET NumValue={0}, TextValue='{0}' WHERE NAME='DatabaseVersion'", 3)
        Else
            cmdString = String.Format("INSERT INTO GeneralAttributes ( Name, TextValue, NumValue ) Values ( 'DatabaseVersion', '{0}', {0} )", 3)
        End If

        cmd = New SqlCeCommand(cmdString, mPdbAdoNetConnection)
        cmd.ExecuteNonQuery()
        cmd.Dispose()

    End Sub

    ''' <summary>
    ''' Adds the int column ColumnNumber to Languages when INFORMATION_SCHEMA shows it is missing.
    ''' Because of that existence check, running the conversion on a store that already has the
    ''' column changes nothing.
    ''' </summary>
    Private Sub ConvertDbFormat_2_to_3()

        Log("ConvertDbFormat_2_to_3")

        ' Check for the ColumnNumber column in the Languages table
        Dim command = New SqlCeCommand("SELECT Count(*) FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = 'Languages' AND COLUMN_NAME = 'ColumnNumber'", mPdbAdoNetConnection)
        Dim result = command.ExecuteScalar()
        ' With Option Strict Off, the Object returned by ExecuteScalar is compared to 0 through
        ' late-bound conversion; a count of 0 means the column is absent.
        If result = 0 Then
            command = New SqlCeCommand("ALTER TABLE [Languages] ADD [ColumnNumber] int", mPdbAdoNetConnection)
            command.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Derives a status fingerprint from just two numbers: the count of ManualChecked rows and the
    ''' count of ImportedLocalization rows. Each Integer becomes 4 bytes through BitConverter,
    ''' giving an 8-byte input, and the 20-byte SHA-1 digest encodes to a 28-character Base64
    ''' string. Example: counts 5 and 2 hash the bytes of 5 followed by those of 2, so the order of
    ''' the two counts matters.
    ''' </summary>
    Private Function GenerateHash() As String
        Dim ApprovedCount As Integer = mAdapterGeneralTexts.GetCountForStatus(GeneralTextRowV9.eStatus.ManualChecked).Value
        Dim ImportedCount As Integer = mAdapterGeneralTexts.GetCountForStatus(GeneralTextRowV9.eStatus.ImportedLocalization).Value
        Dim HashInput As New List(Of Byte)
        HashInput.AddRange(BitConverter.GetBytes(ApprovedCount))
        HashInput.AddRange(BitConverter.GetBytes(ImportedCount))
        Dim sha1 = New SHA1Managed()
        Dim HashStr As String = Convert.ToBase64String(sha1.ComputeHash(HashInput.ToArray))
        Return HashStr
    End Function

    ''' <summary>
    ''' Stores the current fingerprint as the StatusHash string attribute, and only for an
    ''' unlicensed installation; licensed installations never write it.
    ''' </summary>
    Private Sub SaveHashAttribute()
        If Not IsLicensed Then
            SetStringAttribute("StatusHash", GenerateHash())
        End If
    End Sub


    ''' <summary>
    ''' For an unlicensed installation, recomputes the fingerprint and compares it with the stored
    ''' StatusHash. On a mismatch the user is told, rows with both counted statuses are deleted, and
    ''' the hash is saved again to match the new state. Licensed installations skip the whole check.
    ''' </summary>
    Public Sub CheckHashAttribute()
        If Not IsLicensed Then
            Dim NewHash As String = GenerateHash()

            ' A missing attribute returns the given default, which differs from any Base64 hash,
            ' so a store without StatusHash is handled as a mismatch.
            Dim OldHash = GetStringAttribute("StatusHash", "")

            If NewHash <> OldHash Then
                clsMessage.ShowMessage(MLString.ml_string(1280, "Changes have been made to the translation status by editing the project database directly.") & vbCrLf & vbCrLf &
                              MLString.ml_string(1281, "This is not allowed in the trial version, because it can be used to circumvent the limitations in this version.") & vbCrLf & vbCrLf &
                              MLString.ml_string(1282, "All translations with the status ""imported localization"" or ""online translation"" will be removed."),
                            MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

                ' Both statuses counted by GenerateHash are deleted, so the hash saved next
                ' reflects the counts after the deletion.
                mAdapterGeneralTexts.DeleteForStatus(GeneralTextRowV9.eStatus.ImportedLocalization)
                mAdapterGeneralTexts.DeleteForStatus(GeneralTextRowV9.eStatus.ManualChecked)

                ' Saving here means a later call on unchanged data computes the same hash and does
                ' not repeat the deletion.
                SaveHashAttribute()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Typed DataTable for GeneralAttributes, a name/value store with the columns Name, TextValue
    ''' and NumValue. Name is non-null, unique, at most 50 characters and the primary key, which
    ''' lets FindByName look rows up; TextValue is also capped at 50 characters. InitClass sets the
    ''' column fields on construction, and InitVars rebinds them after cloning or deserialization.
    ''' </summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Public Class GeneralAttributesDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralAttributesRow)
        
        ''' <summary>
        ''' Cached reference to the Name column, set by InitClass or InitVars and returned by
        ''' NameColumn.
        ''' </summary>
        Private columnName As Global.System.Data.DataColumn
        
        Private columnTextValue As Global.System.Data.DataColumn
        
        Private columnNumValue As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "GeneralAttributes"
            ' BeginInit and EndInit bracket InitClass, so the columns and the constraint are added
            ' as one initialization.
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        ''' <summary>
        ''' Builds an empty typed table that copies naming and sizing settings from another table.
        ''' CaseSensitive, Locale and Namespace are copied only where they differ from the owning
        ''' DataSet, so matching values keep following the DataSet. The source table must belong to
        ''' a DataSet because table.DataSet is read, and no columns are created here.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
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
        
        ''' <summary>
        ''' The base constructor restores the columns from the serialized data, and because
        ''' InitClass does not run on this path, InitVars then points the column fields at them.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property NameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnName
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TextValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTextValue
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property NumValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNumValue
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        ''' <summary>
        ''' Casts the indexed row to the typed row; an index outside 0 to Count - 1 throws from the
        ''' Rows collection.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Default Public ReadOnly Property Item(ByVal index As Integer) As GeneralAttributesRow
            Get
                Return CType(Me.Rows(index),GeneralAttributesRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event GeneralAttributesRowChanging As GeneralAttributesRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event GeneralAttributesRowChanged As GeneralAttributesRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event GeneralAttributesRowDeleting As GeneralAttributesRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event GeneralAttributesRowDeleted As GeneralAttributesRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddGeneralAttributesRow(ByVal row As GeneralAttributesRow)
            Me.Rows.Add(row)
        End Sub
        
        ''' <summary>
        ''' Creates and appends a row from three values whose array order must match the column
        ''' order set in InitClass: Name, TextValue, NumValue. A duplicate Name fails the unique
        ''' constraint on Rows.Add.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddGeneralAttributesRow(ByVal Name As String, ByVal TextValue As String, ByVal NumValue As Integer) As GeneralAttributesRow
            Dim rowGeneralAttributesRow As GeneralAttributesRow = CType(Me.NewRow,GeneralAttributesRow)
            Dim columnValuesArray() As Object = New Object() {Name, TextValue, NumValue}
            rowGeneralAttributesRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowGeneralAttributesRow)
            Return rowGeneralAttributesRow
        End Function
        
        ''' <summary>
        ''' Looks the row up by the primary key set in InitClass and returns Nothing when no row has
        ''' that Name.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function FindByName(ByVal Name As String) As GeneralAttributesRow
            Return CType(Me.Rows.Find(New Object() {Name}),GeneralAttributesRow)
        End Function
        
        ''' <summary>
        ''' The base clone builds the new table through CreateInstance and copies the schema but not
        ''' this class's fields, so InitVars rebinds them to the cloned columns.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As GeneralAttributesDataTable = CType(MyBase.Clone,GeneralAttributesDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New GeneralAttributesDataTable()
        End Function
        
        ''' <summary>
        ''' Columns are fetched by name, so these names must stay in step with those created in
        ''' InitClass.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnName = MyBase.Columns("Name")
            Me.columnTextValue = MyBase.Columns("TextValue")
            Me.columnNumValue = MyBase.Columns("NumValue")
        End Sub
        
        ''' <summary>
        ''' Adds the three columns in order, then the key. The True argument of UniqueConstraint
        ''' makes Name the primary key, which Rows.Find in FindByName requires.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnName = New Global.System.Data.DataColumn("Name", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnName)
            Me.columnTextValue = New Global.System.Data.DataColumn("TextValue", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTextValue)
            Me.columnNumValue = New Global.System.Data.DataColumn("NumValue", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNumValue)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnName}, true))
            Me.columnName.AllowDBNull = false
            Me.columnName.Unique = true
            Me.columnName.MaxLength = 50
            Me.columnTextValue.MaxLength = 50
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewGeneralAttributesRow() As GeneralAttributesRow
            Return CType(Me.NewRow,GeneralAttributesRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New GeneralAttributesRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(GeneralAttributesRow)
        End Function
        
        ''' <summary>
        ''' Each of these overrides first lets the base raise the untyped DataTable event, then
        ''' raises the typed event with the row and action, but only when a handler is attached.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.GeneralAttributesRowChangedEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowChanged(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.GeneralAttributesRowChangingEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowChanging(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.GeneralAttributesRowDeletedEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowDeleted(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.GeneralAttributesRowDeletingEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowDeleting(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveGeneralAttributesRow(ByVal row As GeneralAttributesRow)
            Me.Rows.Remove(row)
        End Sub
        
        ''' <summary>
        ''' Supplies the XML schema type for this table: a sequence of any number of XML Schema
        ''' elements followed by one required diffgram element, plus fixed namespace and
        ''' tableTypeName attributes. The dataset schema is added to xs unless xs already holds a
        ''' byte-for-byte identical schema for its target namespace; in that case the type is
        ''' returned without adding anything.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' A new PdbSqlCompact is created only to read its namespace and its serializable
            ' schema.
            Dim ds As PdbSqlCompact = New PdbSqlCompact()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            ' Decimal.MaxValue as MaxOccurs stands for an unbounded count of elements.
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "GeneralAttributesDataTable"
            type.Attributes.Add(attribute2)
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
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        ' s2 is emptied for each candidate, so only that schema's bytes are
                        ' compared against s1.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Schemas of different length cannot match; for equal lengths the loop
                        ' reads byte pairs until it finds a difference or reaches the end of s1.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            ' Reaching the end of s1 means every byte matched, so the existing
                            ' schema is reused and nothing is added.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    ' Both streams are closed on every exit, including the early return on a
                    ' match.
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            ' Reached when xs has no schema for the namespace or none of them matched byte for
            ' byte.
            xs.Add(dsSchema)
            Return type
        End Function
    End Class

End Class
