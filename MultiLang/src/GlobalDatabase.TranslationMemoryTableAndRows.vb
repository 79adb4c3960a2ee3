' Defines part of a typed ADO.NET DataSet for translation data: the TranslationMemory table's
' columns, row events and XML schema hook, plus typed rows for the Languages, GeneralIds and
' GeneralTexts tables. Each row class caches its owning typed table in its constructor and reads
' and writes cells through that table's column objects. Parent and child navigation uses named
' DataRelations looked up on the DataSet at each call. Private IGdb interface members forward to
' the public typed members, and Option Strict Off lets their setters narrow interface values to
' concrete row types at run time.
Option Strict Off
Option Explicit On

Partial Public Class GlobalDatabase
    Inherits Global.System.Data.DataSet

    Partial Public Class TranslationMemoryDataTable
        Inherits Global.System.Data.TypedTableBase(Of TranslationMemoryRow)
        Implements IGdbTranslationMemory

        ''' <summary>
        ''' The column objects are kept in fields so that typed accessors can index rows by
        ''' DataColumn instead of looking columns up by name. They are assigned in InitClass and
        ''' stay Nothing until it has run.
        ''' </summary>
        Private columnTextID As Global.System.Data.DataColumn

        Private columnStringID As Global.System.Data.DataColumn

        Private columnWordID As Global.System.Data.DataColumn

        Private columnWordText As Global.System.Data.DataColumn

        Private columnNewLanguageID As Global.System.Data.DataColumn

        Private columnOldLanguageID As Global.System.Data.DataColumn

        Private columnNewLanguageName As Global.System.Data.DataColumn

        Private columnOldLanguageName As Global.System.Data.DataColumn

        Private columnOriginalText As Global.System.Data.DataColumn

        Private columnTargetText As Global.System.Data.DataColumn

        Public Event TranslationMemoryRowChanging As TranslationMemoryRowChangeEventHandler

        Public Event TranslationMemoryRowChanged As TranslationMemoryRowChangeEventHandler

        Public Event TranslationMemoryRowDeleting As TranslationMemoryRowChangeEventHandler

        Public Event TranslationMemoryRowDeleted As TranslationMemoryRowChangeEventHandler

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Private Sub InitClass()
            ' Columns are added in this fixed order, which fixes their ordinal positions, so any
            ' code that reads the table by column index depends on it. MappingType.Element makes
            ' each column an XML element when the DataSet is written or read as XML.
            Me.columnTextID = New Global.System.Data.DataColumn("TextID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTextID)
            Me.columnStringID = New Global.System.Data.DataColumn("StringID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStringID)
            Me.columnWordID = New Global.System.Data.DataColumn("WordID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWordID)
            Me.columnWordText = New Global.System.Data.DataColumn("WordText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWordText)
            Me.columnNewLanguageID = New Global.System.Data.DataColumn("NewLanguageID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNewLanguageID)
            Me.columnOldLanguageID = New Global.System.Data.DataColumn("OldLanguageID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOldLanguageID)
            Me.columnNewLanguageName = New Global.System.Data.DataColumn("NewLanguageName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNewLanguageName)
            Me.columnOldLanguageName = New Global.System.Data.DataColumn("OldLanguageName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOldLanguageName)
            Me.columnOriginalText = New Global.System.Data.DataColumn("OriginalText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOriginalText)
            Me.columnTargetText = New Global.System.Data.DataColumn("TargetText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTargetText)
            ' TextID and WordID count downward from -1 (-1, -2, -3, ...). Rows added locally
            ' therefore get negative keys, which can never equal a zero or positive key already
            ' loaded into the same column.
            Me.columnTextID.AutoIncrement = True
            Me.columnTextID.AutoIncrementSeed = -1
            Me.columnTextID.AutoIncrementStep = -1
            Me.columnWordID.AutoIncrement = True
            Me.columnWordID.AutoIncrementSeed = -1
            Me.columnWordID.AutoIncrementStep = -1
            ' MaxLength makes an assignment of a longer string fail with an ArgumentException. For
            ' example, a 256-character WordText is rejected while a 255-character one is stored.
            Me.columnWordText.MaxLength = 255
            Me.columnNewLanguageName.MaxLength = 50
            Me.columnOldLanguageName.MaxLength = 50
            ' ReadOnly stops OriginalText and TargetText from changing once a row belongs to the
            ' table, and assigning to them then throws ReadOnlyException. Their values must
            ' therefore be set before the row is added to Rows, or arrive when data is loaded.
            Me.columnOriginalText.ReadOnly = True
            Me.columnOriginalText.MaxLength = 4000
            Me.columnTargetText.ReadOnly = True
            Me.columnTargetText.MaxLength = 4000
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function NewTranslationMemoryRow() As TranslationMemoryRow
            ' NewRow builds the object through NewRowFromBuilder below, so the cast cannot fail.
            ' The row is detached and joins the table only when it is added to Rows.
            Return CType(Me.NewRow, TranslationMemoryRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            ' DataTable calls this whenever it needs a row object, both for NewRow and while
            ' loading data. That is how every row in this table becomes a TranslationMemoryRow.
            Return New TranslationMemoryRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function GetRowType() As Global.System.Type
            ' The base table uses this type when it allocates row arrays, such as the result of
            ' Select. Select_ below casts that array and relies on its element type being
            ' TranslationMemoryRow.
            Return GetType(TranslationMemoryRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base call runs first, so handlers of the untyped RowChanged event see the change
            ' before the typed event fires. The typed event is raised only when at least one
            ' handler is attached, so no event object is built otherwise.
            MyBase.OnRowChanged(e)
            If (Not (Me.TranslationMemoryRowChangedEvent) Is Nothing) Then
                RaiseEvent TranslationMemoryRowChanged(Me, New TranslationMemoryRowChangeEvent(CType(e.Row, TranslationMemoryRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' This follows the same pattern as OnRowChanged, but before the change is applied. An
            ' exception thrown by a handler here propagates to the code that changed the row.
            MyBase.OnRowChanging(e)
            If (Not (Me.TranslationMemoryRowChangingEvent) Is Nothing) Then
                RaiseEvent TranslationMemoryRowChanging(Me, New TranslationMemoryRowChangeEvent(CType(e.Row, TranslationMemoryRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' This runs after a deletion. A handler reading fields of a deleted row must ask for
            ' DataRowVersion.Original, because the row's current values can no longer be read.
            MyBase.OnRowDeleted(e)
            If (Not (Me.TranslationMemoryRowDeletedEvent) Is Nothing) Then
                RaiseEvent TranslationMemoryRowDeleted(Me, New TranslationMemoryRowChangeEvent(CType(e.Row, TranslationMemoryRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' This runs before the deletion completes, while the row's fields can still be read
            ' normally.
            MyBase.OnRowDeleting(e)
            If (Not (Me.TranslationMemoryRowDeletingEvent) Is Nothing) Then
                RaiseEvent TranslationMemoryRowDeleting(Me, New TranslationMemoryRowChangeEvent(CType(e.Row, TranslationMemoryRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub RemoveTranslationMemoryRow(ByVal row As TranslationMemoryRow)
            ' Rows.Remove detaches the row at once instead of marking it Deleted, so no deletion
            ' remains recorded in the table afterwards. Use the row's Delete method when the
            ' deletion must be kept as a change.
            Me.Rows.Remove(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            ' This builds the XML Schema type that describes this table when it is serialized on
            ' its own. The type holds a sequence of two wildcards plus fixed attributes recording
            ' the DataSet namespace and this table's type name. As a side effect, the DataSet's
            ' own schema is added to xs.
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' A new GlobalDatabase is created only to read its Namespace and its serializable
            ' schema.
            Dim ds As GlobalDatabase = New GlobalDatabase()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            ' The first wildcard admits zero or more elements from the XML Schema namespace, where
            ' Decimal.MaxValue stands for unbounded. Lax processing validates those elements only
            ' where a matching declaration is known.
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            ' The second wildcard requires exactly one element from the diffgram namespace, the
            ' XML format in which a DataSet writes rows together with their change state.
            ' MaxOccurs keeps its default of 1.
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
            attribute2.FixedValue = "TranslationMemoryDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            ' The block below checks whether xs already holds a copy of this schema under the same
            ' target namespace. If it finds one, the method returns before the Add at the end.
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' Schemas are compared as serialized bytes. dsSchema is written once into s1,
                    ' and each registered schema is rewritten into s2, which SetLength(0) empties
                    ' before every write.
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' The byte walk runs only when the two lengths are equal. For example,
                        ' 2048 bytes against 2050 bytes skips straight to the next registered
                        ' schema.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0

                            ' The loop body is empty because ReadByte in the condition advances
                            ' both streams. They move one byte per test while the bytes agree and
                            ' s1 has bytes left.
                            Do While ((s1.Position <> s1.Length) _
                                        AndAlso (s1.ReadByte = s2.ReadByte))


                            Loop
                            ' If s1's position reaches its end, the schemas count as a match, and
                            ' the type is returned without changing xs. The Finally block still
                            ' closes both streams on this early return.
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
            ' This is reached when xs had no schema under the target namespace, or none of those
            ' passed the comparison. The DataSet schema is then registered before the type is
            ' returned.
            xs.Add(dsSchema)
            Return type
        End Function

        ''' <summary>
        ''' The IGdbTranslationMemory members are private, so callers reach them only through the
        ''' interface. Each one forwards to the table's own member with the same meaning.
        ''' </summary>
        Private ReadOnly Property Count_() As Integer Implements IGdbTranslationMemory.Count
            Get
                Return Me.Count
            End Get
        End Property

        Private ReadOnly Property Item_(ByVal index As Integer) As IGdbTranslationMemoryRow Implements IGdbTranslationMemory.Item
            Get
                ' The row from the table's indexer is returned as the interface type, which relies
                ' on the row class implementing IGdbTranslationMemoryRow.
                Return Me(index)
            End Get
        End Property

        Private ReadOnly Property Rows_() As Global.System.Data.DataRowCollection Implements IGdbTranslationMemory.Rows
            Get
                ' This exposes the live DataRowCollection. Adding or removing through it changes
                ' this table directly and raises the typed row events above.
                Return Me.Rows
            End Get
        End Property

        Private Sub Clear_() Implements IGdbTranslationMemory.Clear
            ' DataTable.Clear removes all rows at once instead of marking each one Deleted, so no
            ' per-row deletion is recorded.
            Me.Clear()
        End Sub

        Private Function Select_(ByVal filterExpression As String) As IGdbTranslationMemoryRow() Implements IGdbTranslationMemory.Select
            ' Select uses DataTable filter syntax, for example "NewLanguageID = 3". No match gives
            ' a zero-length array, and a malformed expression throws. The array cast relies on the
            ' array being allocated with the row type reported by GetRowType.
            Return CType(Me.Select(filterExpression), IGdbTranslationMemoryRow())
        End Function

    End Class

    ''' <summary>
    ''' This is the typed row for the Languages table. Besides its columns, it carries a Selected
    ''' flag that is not part of the row's data.
    ''' </summary>
    Public Class LanguagesRow
        Inherits Global.System.Data.DataRow
        Implements IGdbLanguagesRow

        ''' <summary>
        ''' This is set once in the constructor from Me.Table, and every typed accessor indexes
        ''' through it. The row must therefore belong to a LanguagesDataTable.
        ''' </summary>
        Private tableLanguages As LanguagesDataTable

        ''' <summary>
        ''' This is a plain field, not a column. Changes to it do not alter RowState, are not undone
        ''' by RejectChanges, raise no row events, are invisible to Select filters and are not
        ''' written when the DataSet is serialized.
        ''' </summary>
        Private mSelected As Boolean = False

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableLanguages = CType(Me.Table, LanguagesDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property LanguageID() As Integer
            Get
                ' There is no DBNull guard here: if LanguageID holds DBNull, the cast itself fails
                ' with a bare InvalidCastException. By contrast, the ColumnNumber getter wraps
                ' that exception.
                Return CType(Me(Me.tableLanguages.LanguageIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableLanguages.LanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property LanguageName() As String
            Get
                ' This read is unguarded, like LanguageID, so a DBNull LanguageName surfaces as
                ' InvalidCastException.
                Return CType(Me(Me.tableLanguages.LanguageNameColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.tableLanguages.LanguageNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property NeutralID() As Integer
            Get
                ' NeutralID is also read without a DBNull guard.
                Return CType(Me(Me.tableLanguages.NeutralIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableLanguages.NeutralIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property ColumnNumber() As Integer
            Get
                Try
                    ' A DBNull value makes the cast fail. The InvalidCastException is rethrown as
                    ' StrongTypingException with the original kept as its inner exception. Call
                    ' IsColumnNumberNull first when the value may be missing.
                    Return CType(Me(Me.tableLanguages.ColumnNumberColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ColumnNumber' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableLanguages.ColumnNumberColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property PreferredFont() As String
            Get
                Try
                    ' PreferredFont uses the same DBNull handling as ColumnNumber, so check
                    ' IsPreferredFontNull before reading it.
                    Return CType(Me(Me.tableLanguages.PreferredFontColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredFont' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As String)
                Me(Me.tableLanguages.PreferredFontColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property PreferredSize() As Integer
            Get
                Try
                    ' PreferredSize uses the same DBNull handling, so check IsPreferredSizeNull
                    ' before reading it.
                    Return CType(Me(Me.tableLanguages.PreferredSizeColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredSize' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableLanguages.PreferredSizeColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property IetfLanguageTag() As String
            Get
                ' IetfLanguageTag is unguarded, so a DBNull value surfaces as InvalidCastException
                ' rather than StrongTypingException.
                Return CType(Me(Me.tableLanguages.IetfLanguageTagColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.tableLanguages.IetfLanguageTagColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function IsColumnNumberNull() As Boolean
            ' This tests the stored value against DBNull without casting it, so it never throws
            ' the exception the getter does.
            Return Me.IsNull(Me.tableLanguages.ColumnNumberColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub SetColumnNumberNull()
            ' This stores a database null, which IsColumnNumberNull then reports as True. Like any
            ' assignment, it marks an unchanged row Modified and raises the row change events.
            Me(Me.tableLanguages.ColumnNumberColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function IsPreferredFontNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.PreferredFontColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub SetPreferredFontNull()
            ' This stores DBNull in PreferredFont, so the PreferredFont getter will throw
            ' StrongTypingException until a string is assigned.
            Me(Me.tableLanguages.PreferredFontColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function IsPreferredSizeNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.PreferredSizeColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub SetPreferredSizeNull()
            ' This stores DBNull in PreferredSize, so reading PreferredSize afterwards throws
            ' until a value is assigned.
            Me(Me.tableLanguages.PreferredSizeColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function GetGeneralIdsRows() As GeneralIdsRow()
            ' The relation is looked up by name on every call. If the DataSet has no relation with
            ' that name, a zero-length array (upper bound -1) is returned instead of an exception.
            If (Me.Table.ChildRelations("LanguagesGeneralIds") Is Nothing) Then
                Return New GeneralIdsRow(-1) {}
            Else
                ' GetChildRows returns the GeneralIds rows whose foreign key values match this
                ' row's key. The cast relies on the child table creating GeneralIdsRow arrays.
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("LanguagesGeneralIds")), GeneralIdsRow())
            End If
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            ' This uses the same name lookup and empty-array fallback, here for the GeneralTexts
            ' children reached through LanguagesGeneralTexts.
            If (Me.Table.ChildRelations("LanguagesGeneralTexts") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("LanguagesGeneralTexts")), GeneralTextsRow())
            End If
        End Function

        ''' <summary>
        ''' The interface implementations from here on are private and forward to the public typed
        ''' members. They share the same DBNull behaviour and exceptions.
        ''' </summary>
        Private Property ColumnNumber_() As Integer Implements IGdbLanguagesRow.ColumnNumber
            Get
                Return Me.ColumnNumber
            End Get
            Set(ByVal value As Integer)
                Me.ColumnNumber = value
            End Set
        End Property

        Private Property IetfLanguageTag_() As String Implements IGdbLanguagesRow.IetfLanguageTag
            Get
                Return Me.IetfLanguageTag
            End Get
            Set(ByVal value As String)
                Me.IetfLanguageTag = value
            End Set
        End Property

        Private Property LanguageID_() As Integer Implements IGdbLanguagesRow.LanguageID
            Get
                Return Me.LanguageID
            End Get
            Set(ByVal value As Integer)
                Me.LanguageID = value
            End Set
        End Property

        Private Property LanguageName_() As String Implements IGdbLanguagesRow.LanguageName
            Get
                Return Me.LanguageName
            End Get
            Set(ByVal value As String)
                Me.LanguageName = value
            End Set
        End Property

        Private Property NeutralID_() As Integer Implements IGdbLanguagesRow.NeutralID
            Get
                Return Me.NeutralID
            End Get
            Set(ByVal value As Integer)
                Me.NeutralID = value
            End Set
        End Property

        Private Property PreferredFont_() As String Implements IGdbLanguagesRow.PreferredFont
            Get
                Return Me.PreferredFont
            End Get
            Set(ByVal value As String)
                Me.PreferredFont = value
            End Set
        End Property

        Private Property PreferredSize_() As Integer Implements IGdbLanguagesRow.PreferredSize
            Get
                Return Me.PreferredSize
            End Get
            Set(ByVal value As Integer)
                Me.PreferredSize = value
            End Set
        End Property

        Private Function IsColumnNumberNull_() As Boolean Implements IGdbLanguagesRow.IsColumnNumberNull
            Return Me.IsColumnNumberNull
        End Function

        Private Function IsPreferredFontNull_() As Boolean Implements IGdbLanguagesRow.IsPreferredFontNull
            Return Me.IsPreferredFontNull
        End Function

        Private Function IsPreferredSizeNull_() As Boolean Implements IGdbLanguagesRow.IsPreferredSizeNull
            Return Me.IsPreferredSizeNull
        End Function

        Private Sub SetColumnNumberNull_() Implements IGdbLanguagesRow.SetColumnNumberNull
            Me.SetColumnNumberNull()
        End Sub

        Private Sub SetPreferredFontNull_() Implements IGdbLanguagesRow.SetPreferredFontNull
            Me.SetPreferredFontNull()
        End Sub

        Private Sub SetPreferredSizeNull_() Implements IGdbLanguagesRow.SetPreferredSizeNull
            Me.SetPreferredSizeNull()
        End Sub

        Private Property Selected_() As Boolean Implements IGdbLanguagesRow.Selected
            Get
                ' This forwards to Selected, so the interface sees the same untracked flag.
                Return Me.Selected
            End Get
            Set(ByVal value As Boolean)
                Me.Selected = value
            End Set
        End Property

        Public Property Selected() As Boolean
            Get
                ' Selected is backed only by mSelected, which starts False for every new row
                ' object.
                Return Me.mSelected
            End Get
            Set(ByVal value As Boolean)
                Me.mSelected = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' This is the typed row for GeneralIds. Each row can have two parents, a LanguagesRow and a
    ''' GeneralTextsNeutralRow, and it can have GeneralTexts children.
    ''' </summary>
    Public Class GeneralIdsRow
        Inherits Global.System.Data.DataRow
        Implements IGdbGeneralIdsRow

        ''' <summary>
        ''' This is cached in the constructor in the same way as tableLanguages, so the row must
        ''' belong to a GeneralIdsDataTable.
        ''' </summary>
        Private tableGeneralIds As GeneralIdsDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralIds = CType(Me.Table, GeneralIdsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property StringID() As Integer
            Get
                ' StringID is read without a DBNull guard.
                Return CType(Me(Me.tableGeneralIds.StringIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableGeneralIds.StringIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property OriginalLanguage() As Integer
            Get
                Try
                    ' A DBNull OriginalLanguage is reported as StrongTypingException, so call
                    ' IsOriginalLanguageNull before reading it.
                    Return CType(Me(Me.tableGeneralIds.OriginalLanguageColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OriginalLanguage' in table 'GeneralIds' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableGeneralIds.OriginalLanguageColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property LanguagesRow() As LanguagesRow
            Get
                ' The parent is found through the LanguagesGeneralIds relation. The result is
                ' Nothing when no Languages row has matching key values.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("LanguagesGeneralIds")), LanguagesRow)
            End Get
            Set(ByVal value As LanguagesRow)
                ' SetParentRow copies the parent's key values into this row's foreign key columns.
                ' Assigning therefore changes this row's data, and the value must belong to that
                ' relation's parent table.
                Me.SetParentRow(value, Me.Table.ParentRelations("LanguagesGeneralIds"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property GeneralTextsNeutralRow() As GeneralTextsNeutralRow
            Get
                ' This uses the separate relation LanguagesGeneralIds1, and its parent rows are
                ' cast to GeneralTextsNeutralRow.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("LanguagesGeneralIds1")), GeneralTextsNeutralRow)
            End Get
            Set(ByVal value As GeneralTextsNeutralRow)
                ' This also copies key values into this row. Because both relations write into
                ' this row, setting one parent can affect columns the other parent relation
                ' matches on, if they share columns.
                Me.SetParentRow(value, Me.Table.ParentRelations("LanguagesGeneralIds1"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function IsOriginalLanguageNull() As Boolean
            ' This tests OriginalLanguage for DBNull without casting it.
            Return Me.IsNull(Me.tableGeneralIds.OriginalLanguageColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub SetOriginalLanguageNull()
            ' This stores DBNull in OriginalLanguage, so the getter throws until a value is
            ' assigned again.
            Me(Me.tableGeneralIds.OriginalLanguageColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            ' If the GeneralIdsGeneralTexts relation is missing, a zero-length array is returned.
            ' Otherwise the matching GeneralTexts children are returned.
            If (Me.Table.ChildRelations("GeneralIdsGeneralTexts") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("GeneralIdsGeneralTexts")), GeneralTextsRow())
            End If
        End Function

        Private Property StringID_() As Integer Implements IGdbGeneralIdsRow.StringID
            Get
                Return Me.StringID
            End Get
            Set(ByVal value As Integer)
                Me.StringID = value
            End Set
        End Property

        Private Property OriginalLanguage_() As Integer Implements IGdbGeneralIdsRow.OriginalLanguage
            Get
                Return Me.OriginalLanguage
            End Get
            Set(ByVal value As Integer)
                Me.OriginalLanguage = value
            End Set
        End Property

        Private Property GeneralTextsNeutralRow_() As IGdbGeneralTextsNeutralRow Implements IGdbGeneralIdsRow.GeneralTextsNeutralRow
            Get
                Return Me.GeneralTextsNeutralRow
            End Get
            Set(ByVal Value As IGdbGeneralTextsNeutralRow)
                ' Under Option Strict Off, the interface value is narrowed to
                ' GeneralTextsNeutralRow at run time. Passing any other IGdbGeneralTextsNeutralRow
                ' implementation fails with InvalidCastException.
                Me.GeneralTextsNeutralRow = Value
            End Set
        End Property

        Private Property LanguagesRow_() As IGdbLanguagesRow Implements IGdbGeneralIdsRow.LanguagesRow
            Get
                Return Me.LanguagesRow
            End Get
            Set(ByVal Value As IGdbLanguagesRow)
                ' The same run-time narrowing applies here: only a LanguagesRow is accepted
                ' through the interface.
                Me.LanguagesRow = Value
            End Set
        End Property

        Private Function IsOriginalLanguageNull_() As Boolean Implements IGdbGeneralIdsRow.IsOriginalLanguageNull
            Return Me.IsOriginalLanguageNull
        End Function

        Private Sub SetOriginalLanguageNull_() Implements IGdbGeneralIdsRow.SetOriginalLanguageNull
            Me.SetOriginalLanguageNull()
        End Sub

    End Class

    Partial Public Class GeneralTextsRow
        Inherits Global.System.Data.DataRow
        Implements IGdbGeneralTextsRow

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' This caches the typed table as the other row classes do. Every accessor below
            ' indexes through it, so the row must belong to a GeneralTextsDataTable.
            Me.tableGeneralTexts = CType(Me.Table, GeneralTextsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property TextID() As Integer
            Get
                ' TextID is read without a DBNull guard.
                Return CType(Me(Me.tableGeneralTexts.TextIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableGeneralTexts.TextIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property StringID() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.StringIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableGeneralTexts.StringIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property LanguageID() As Integer
            Get
                ' LanguageID is unguarded, so a DBNull value surfaces as InvalidCastException.
                Return CType(Me(Me.tableGeneralTexts.LanguageIDColumn), Integer)
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableGeneralTexts.LanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property LanguageText() As String
            Get
                ' LanguageText is unguarded, so a DBNull value surfaces as InvalidCastException
                ' rather than StrongTypingException.
                Return CType(Me(Me.tableGeneralTexts.LanguageTextColumn), String)
            End Get
            Set(ByVal value As String)
                Me(Me.tableGeneralTexts.LanguageTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property AcceleratorPosition() As Integer
            Get
                Try
                    ' A DBNull AcceleratorPosition is reported as StrongTypingException rather
                    ' than a bare InvalidCastException.
                    Return CType(Me(Me.tableGeneralTexts.AcceleratorPositionColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AcceleratorPosition' in table 'GeneralTexts' is DBNull.", e)
                End Try
            End Get
            Set(ByVal value As Integer)
                Me(Me.tableGeneralTexts.AcceleratorPositionColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property PreferredTranslation() As Boolean
            Get
                ' PreferredTranslation has no DBNull guard, so a null flag fails the Boolean cast.
                Return CType(Me(Me.tableGeneralTexts.PreferredTranslationColumn), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me(Me.tableGeneralTexts.PreferredTranslationColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property GeneralIdsRow() As GeneralIdsRow
            Get
                ' This is the parent through GeneralIdsGeneralTexts. A text row has two parents,
                ' this GeneralIds row and a Languages row, and each is Nothing when no key match
                ' exists.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("GeneralIdsGeneralTexts")), GeneralIdsRow)
            End Get
            Set(ByVal value As GeneralIdsRow)
                Me.SetParentRow(value, Me.Table.ParentRelations("GeneralIdsGeneralTexts"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Property LanguagesRow() As LanguagesRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("LanguagesGeneralTexts")), LanguagesRow)
            End Get
            Set(ByVal value As LanguagesRow)
                ' SetParentRow copies the Languages row's key into this row's foreign key columns,
                ' so assigning a language changes this text row's data.
                Me.SetParentRow(value, Me.Table.ParentRelations("LanguagesGeneralTexts"))
            End Set
        End Property

    End Class

End Class
