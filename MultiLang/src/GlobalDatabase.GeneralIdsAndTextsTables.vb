' Defines two typed tables inside the GlobalDatabase DataSet. One holds string identifiers, each
' tied to an original language. The other holds per-language texts for those identifiers, with an
' accelerator position and a preferred-translation flag. Rows are created through NewRow, which
' makes NewRowFromBuilder return the typed row classes; they are then filled through ItemArray in
' column order and appended to Rows, which fires the overridden change hooks that forward to the
' typed events. Column fields are bound by InitClass when a table is built and rebound by InitVars
' after cloning or deserialization, and GetTypedTableSchema supplies the XML schema used for
' serialization.
Option Strict Off
Option Explicit On

Partial Public Class GlobalDatabase
    Inherits Global.System.Data.DataSet
    Implements IGlobalDatabase

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    Partial Public Class GeneralIdsDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralIdsRow)
        Implements IGdbGeneralIds

        ''' <summary>
        ''' Raised from OnRowDeleting while the row still holds its values, so handlers can read
        ''' them before the deletion takes effect.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event GeneralIdsRowDeleting As GeneralIdsRowChangeEventHandler

        ''' <summary>
        ''' Raised from OnRowDeleted, when the row is already in the Deleted state, so reading its
        ''' current values in a handler throws.
        ''' </summary>
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event GeneralIdsRowDeleted As GeneralIdsRowChangeEventHandler

        ''' <summary>
        ''' The row must come from this table's NewRow or NewGeneralIdsRow; Rows.Add throws for a
        ''' row that belongs to another table or is already added.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Overloads Sub AddGeneralIdsRow(ByVal row As GeneralIdsRow)
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Overloads Function AddGeneralIdsRow(ByVal parentLanguagesRowByLanguagesGeneralIds As LanguagesRow) As GeneralIdsRow
            Dim rowGeneralIdsRow As GeneralIdsRow = CType(Me.NewRow, GeneralIdsRow)
            ' Slot 0 is StringID and slot 1 is OriginalLanguage. A Nothing entry in ItemArray
            ' leaves that column unchanged, so StringID keeps the auto-increment value NewRow
            ' already gave it.
            Dim columnValuesArray() As Object = New Object() {Nothing, Nothing}
            If (Not (parentLanguagesRowByLanguagesGeneralIds) Is Nothing) Then
                ' Copies the first column of the language row; when no parent is given,
                ' OriginalLanguage stays null, which is allowed because only StringID is marked
                ' non-null.
                columnValuesArray(1) = parentLanguagesRowByLanguagesGeneralIds(0)
            End If
            rowGeneralIdsRow.ItemArray = columnValuesArray
            ' Constraint checks run here, so a conflicting value throws on Add and the row is
            ' never appended, though it was already created.
            Me.Rows.Add(rowGeneralIdsRow)
            Return rowGeneralIdsRow
        End Function

        ''' <summary>
        ''' Rows.Find searches on the primary key set in InitClass and returns Nothing when no row
        ''' has that StringID; in a fresh table, FindByStringID(-1) returns the first added row.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function FindByStringID(ByVal StringID As Integer) As GeneralIdsRow
            Return CType(Me.Rows.Find(New Object() {StringID}), GeneralIdsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            ' The base Clone copies the schema only, with no rows; InitVars then rebinds the
            ' column fields by name so the typed properties point at the clone's own columns
            ' rather than this table's.
            Dim cln As GeneralIdsDataTable = CType(MyBase.Clone, GeneralIdsDataTable)
            cln.InitVars()
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            ' The base Clone and Copy call this to get an instance of the typed subclass, which is
            ' what lets the cast in Clone succeed.
            Return New GeneralIdsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub InitVars()
            ' Looks columns up by name; a name that isn't in Columns leaves the field Nothing
            ' instead of throwing.
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnOriginalLanguage = MyBase.Columns("OriginalLanguage")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Private Sub InitClass()
            Me.columnStringID = New Global.System.Data.DataColumn("StringID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStringID)
            Me.columnOriginalLanguage = New Global.System.Data.DataColumn("OriginalLanguage", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOriginalLanguage)
            ' The last argument makes this unique constraint the table's primary key, which
            ' Rows.Find in FindByStringID depends on.
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnStringID}, True))
            Me.columnStringID.AutoIncrement = True
            ' Seed and step of -1 give new rows the keys -1, -2, -3 and so on, keeping locally
            ' added keys apart from the non-negative keys found in loaded data.
            Me.columnStringID.AutoIncrementSeed = -1
            Me.columnStringID.AutoIncrementStep = -1
            Me.columnStringID.AllowDBNull = False
            Me.columnStringID.Unique = True
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function NewGeneralIdsRow() As GeneralIdsRow
            ' Returns a detached row whose StringID has already been drawn from the
            ' auto-increment, so each call uses up a number even if the row is never added; the
            ' row joins the table only through AddGeneralIdsRow.
            Return CType(Me.NewRow, GeneralIdsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            ' NewRow calls this, so every row of the table is a GeneralIdsRow, and the casts in
            ' NewGeneralIdsRow and AddGeneralIdsRow rely on that.
            Return New GeneralIdsRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function GetRowType() As Global.System.Type
            ' DataTable uses this type to allocate row arrays, so Select returns an array whose
            ' elements are typed as GeneralIdsRow; the array cast in Select_ depends on that.
            Return GetType(GeneralIdsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' The base call runs first, so plain RowChanged handlers fire before the typed event,
            ' and the typed event is raised only when a handler is attached.
            MyBase.OnRowChanged(e)
            If (Not (Me.GeneralIdsRowChangedEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowChanged(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Same order as OnRowChanged; a handler that throws here stops the pending change
            ' before it is applied.
            MyBase.OnRowChanging(e)
            If (Not (Me.GeneralIdsRowChangingEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowChanging(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Base handlers run first; e.Action is Delete and the wrapped row is already marked
            ' Deleted.
            MyBase.OnRowDeleted(e)
            If (Not (Me.GeneralIdsRowDeletedEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowDeleted(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            ' Runs before the row is marked Deleted, so this is the last point at which handlers
            ' can read its values.
            MyBase.OnRowDeleting(e)
            If (Not (Me.GeneralIdsRowDeletingEvent) Is Nothing) Then
                RaiseEvent GeneralIdsRowDeleting(Me, New GeneralIdsRowChangeEvent(CType(e.Row, GeneralIdsRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub RemoveGeneralIdsRow(ByVal row As GeneralIdsRow)
            ' Rows.Remove takes the row out of the table at once instead of marking it Deleted, so
            ' no pending deletion stays behind for a later update.
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Used as the XML schema provider: it describes the table as a sequence of any-content
        ''' elements plus two fixed attributes, and registers the data set schema in the given set.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' A new GlobalDatabase is built only to read its Namespace and its serializable
            ' schema.
            Dim ds As GlobalDatabase = New GlobalDatabase()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            ' Decimal.MaxValue stands for an unbounded occurrence count, so any number of XML
            ' Schema elements may appear, including none.
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            ' The diffgram element must appear at least once; MaxOccurs keeps its default of one.
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "GeneralIdsDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' When the set already holds schemas under the same target namespace, each is
            ' serialized and compared byte by byte with this schema; an identical copy means
            ' nothing is added.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                        ' Truncating s2 before each write keeps bytes from the previous candidate
                        ' from mixing into the comparison.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' Schemas that serialize to different lengths can't match, so they are
                        ' skipped without a byte comparison.
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0

                            ' Advances both streams together and stops at the first differing byte
                            ' or at the end of s1.
                            Do While ((s1.Position <> s1.Length) _
                                        AndAlso (s1.ReadByte = s2.ReadByte))


                            Loop
                            ' Reaching the end of s1 with equal lengths means every byte matched,
                            ' so the existing schema is kept and the type is returned without
                            ' adding a duplicate.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If

                    Loop
                Finally
                    ' The Finally block closes both streams on every exit, including the early
                    ' Return inside the loop.
                    If (Not (s1) Is Nothing) Then
                        s1.Close()
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close()
                    End If
                End Try
            End If
            ' Reached when the namespace is absent from the set or no byte-identical schema was
            ' found.
            xs.Add(dsSchema)
            Return type
        End Function

        Private ReadOnly Property IGdbGeneralIds_Count As Integer Implements IGdbGeneralIds.Count
            Get
                ' Rows.Count includes rows marked Deleted that haven't been accepted yet.
                Return Me.Count
            End Get
        End Property

        Private ReadOnly Property IGdbGeneralIds_Item(ByVal index As Integer) As IGdbGeneralIdsRow Implements IGdbGeneralIds.Item
            Get
                ' Uses the default typed Item, which throws for an index outside 0 to Count - 1.
                Return Me(index)
            End Get
        End Property

        Private ReadOnly Property Rows_ As Global.System.Data.DataRowCollection Implements IGdbGeneralIds.Rows
            Get
                ' Exposes the raw collection: rows added through it still have to be rows created
                ' by this table.
                Return Me.Rows
            End Get
        End Property

        Private Sub Clear_() Implements IGdbGeneralIds.Clear
            ' Removes every row outright, without marking them Deleted.
            Me.Clear()
        End Sub

        Private Function Select_(ByVal filterExpression As String) As IGdbGeneralIdsRow() Implements IGdbGeneralIds.Select
            ' The cast works because the array's runtime element type comes from GetRowType and
            ' GeneralIdsRow implements IGdbGeneralIdsRow; a filter that matches no row yields an
            ' empty array.
            Return CType(Me.Select(filterExpression), IGdbGeneralIdsRow())
        End Function

        Private Function FindByStringID_(ByVal StringID As Integer) As IGdbGeneralIdsRow Implements IGdbGeneralIds.FindByStringID
            ' Returns Nothing for an unknown StringID, as FindByStringID does.
            Return Me.FindByStringID(StringID)
        End Function
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class GeneralTextsDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralTextsRow)
        Implements IGdbGeneralTexts

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub New()
            MyBase.New()
            ' Sets the table name before InitClass, and BeginInit and EndInit bracket the schema
            ' setup.
            Me.TableName = "GeneralTexts"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Copies table-level settings from an untyped table and adds no columns. CaseSensitive,
        ''' Locale and Namespace are copied only when they differ from those of the table's DataSet,
        ''' so otherwise they keep following the DataSet; the table must belong to a DataSet, since
        ''' table.DataSet is read directly.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' Locales are compared by their names, so two equal cultures count as the same.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores schema and data from the serialized form; InitVars
            ' must follow so the column fields refer to the restored columns.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property TextIDColumn() As Global.System.Data.DataColumn
            Get
                ' The column accessors return the fields bound by InitClass or InitVars, and hold
                ' Nothing until one of them has run.
                Return Me.columnTextID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property StringIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStringID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property LanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property LanguageTextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageText
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property AcceleratorPositionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAcceleratorPosition
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property PreferredTranslationColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPreferredTranslation
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), Global.System.ComponentModel.Browsable(false)> _
        Public ReadOnly Property Count() As Integer
            Get
                ' Counts every row in the collection, including those marked Deleted but not yet
                ' accepted.
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralTextsRow
            Get
                ' Throws for an out-of-range index and may return a row in the Deleted state.
                Return CType(Me.Rows(index), GeneralTextsRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Overloads Sub AddGeneralTextsRow(ByVal row As GeneralTextsRow)
            ' The row must have been created by this table's NewRow; it is checked against the
            ' table's constraints as it is added.
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Overloads Function AddGeneralTextsRow(ByVal parentGeneralIdsRowByGeneralIdsGeneralTexts As GeneralIdsRow, ByVal parentLanguagesRowByLanguagesGeneralTexts As LanguagesRow, ByVal LanguageText As String, ByVal AcceleratorPosition As Integer, ByVal PreferredTranslation As Boolean) As GeneralTextsRow
            Dim rowGeneralTextsRow As GeneralTextsRow = CType(Me.NewRow, GeneralTextsRow)
            ' Slot order is TextID, StringID, LanguageID, LanguageText, AcceleratorPosition,
            ' PreferredTranslation, matching the column order read in InitVars. The Nothing in
            ' slot 0 leaves the TextID that NewRow gave the row.
            Dim columnValuesArray() As Object = New Object() {Nothing, Nothing, Nothing, LanguageText, AcceleratorPosition, PreferredTranslation}
            If (Not (parentGeneralIdsRowByGeneralIdsGeneralTexts) Is Nothing) Then
                ' Index 0 of an ids row is StringID, the first column InitClass adds there. For
                ' example, a parent with StringID -3 gives this text StringID -3, and a missing
                ' parent leaves the column null.
                columnValuesArray(1) = parentGeneralIdsRowByGeneralIdsGeneralTexts(0)
            End If
            If (Not (parentLanguagesRowByLanguagesGeneralTexts) Is Nothing) Then
                ' Takes the first column of the language row as LanguageID; a missing parent
                ' leaves LanguageID null.
                columnValuesArray(2) = parentLanguagesRowByLanguagesGeneralTexts(0)
            End If
            rowGeneralTextsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowGeneralTextsRow)
            Return rowGeneralTextsRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Function FindByTextID(ByVal TextID As Integer) As GeneralTextsRow
            ' Searches the table's primary key and returns Nothing when no row has that TextID.
            Return CType(Me.Rows.Find(New Object() {TextID}), GeneralTextsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As GeneralTextsDataTable = CType(MyBase.Clone, GeneralTextsDataTable)
            ' As with the ids table, the clone holds no rows, and InitVars rebinds the column
            ' fields to the clone's own columns.
            cln.InitVars()
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            ' Lets the base Clone and Copy produce the typed subclass that Clone casts to.
            Return New GeneralTextsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub InitVars()
            ' Each name must match a column defined for the table; a name that doesn't match
            ' leaves its field Nothing, and the matching column property then returns Nothing.
            Me.columnTextID = MyBase.Columns("TextID")
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnLanguageID = MyBase.Columns("LanguageID")
            Me.columnLanguageText = MyBase.Columns("LanguageText")
            Me.columnAcceleratorPosition = MyBase.Columns("AcceleratorPosition")
            Me.columnPreferredTranslation = MyBase.Columns("PreferredTranslation")
        End Sub

    End Class

End Class
