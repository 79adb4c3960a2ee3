' Typed ADO.NET row and table classes for a multilingual text store held in the GdbSqlite DataSet.
' Each row class reads and writes its columns through the column objects of its owning table,
' which it caches in its constructor, and follows named DataRelations to reach parent rows or
' child rows such as word-map entries. Nullable columns throw StrongTypingException when read
' while DBNull, so callers pair such reads with the matching IsXxxNull check. Private members
' re-expose the same data through the IGdb* interfaces, and their setters cast back to the
' concrete row types. GeneralTextsRow.DeleteMe goes to the database directly: it removes word-map
' records through a shared SQLite connection and then marks the row deleted in the DataSet.
Option Strict Off
Option Explicit On

Partial Public Class GdbSqlite
    Inherits Global.System.Data.DataSet
    Implements IGlobalDatabase

    Partial Public Class TranslationMemoryDataTable
        Inherits Global.System.Data.TypedTableBase(Of TranslationMemoryRow)
        Implements IGdbTranslationMemory

        ''' <summary>
        ''' Removes the row from the collection outright. DataRowCollection.Remove leaves no row in
        ''' the Deleted state behind. Unlike calling Delete on the row, the removal is therefore not
        ''' a pending change that GetChanges or an adapter update would ever see.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Sub RemoveTranslationMemoryRow(row As TranslationMemoryRow)
            Me.Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Describes this table to XML schema consumers as a complex type. Its content is any
        ''' number of XML Schema elements followed by a diffgram, and it is tagged with fixed
        ''' namespace and tableTypeName attributes. The method also adds the owning DataSet's schema
        ''' to xs, unless a byte comparison finds an equal schema already registered there.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Shared Function GetTypedTableSchema(xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            ' A throwaway GdbSqlite instance supplies the DataSet namespace and serializable
            ' schema. The result therefore depends only on the DataSet definition and not on any
            ' table instance, which lets the method be Shared.
            Dim ds As GdbSqlite = New GdbSqlite()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            ' MinOccurs 0 together with MaxOccurs Decimal.MaxValue is how the XmlSchemaParticle
            ' API expresses an unbounded repeat. Lax processing validates the matched elements
            ' only where a schema for them is known.
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            ' The diffgram wildcard sets MinOccurs to 1 and leaves MaxOccurs at its default of 1.
            ' Exactly one diffgram element is therefore expected after the schema elements.
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            ' The fixed attribute values let a reader tie the type back to this DataSet's
            ' namespace and to this table class name.
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "TranslationMemoryDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            ' When xs already holds schemas for the same target namespace, each one is compared
            ' with the DataSet schema before anything is added. A match returns the type and
            ' leaves xs untouched.
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    ' dsSchema is serialized once into s1, and that copy is reused for every
                    ' candidate. Only s2 is rewritten on each pass of the loop.
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current, Global.System.Xml.Schema.XmlSchema)
                        ' Truncating s2 to zero before writing keeps bytes from a longer earlier
                        ' candidate from trailing after a shorter one.
                        s2.SetLength(0)
                        schema.Write(s2)
                        ' The byte loop runs only when the lengths match. For example, a
                        ' 4,000-byte s1 against a 3,998-byte candidate moves straight on to the
                        ' next schema.
                        If (s1.Length = s2.Length) Then
                            ' Both positions are reset to 0 because the Write calls left each
                            ' stream positioned at its end.
                            s1.Position = 0
                            s2.Position = 0

                            ' ReadByte advances both streams in step. The loop stops at the end of
                            ' s1 or at the first pair of bytes that differ.
                            Do While ((s1.Position <> s1.Length) _
                                        AndAlso (s1.ReadByte = s2.ReadByte))


                            Loop
                            ' Reaching the end of s1 is taken as a match. The type is returned
                            ' without adding dsSchema.
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If

                    Loop
                Finally
                    ' Closing in Finally releases both streams whether the method returns early on
                    ' a match, falls through to the add, or throws while writing a schema.
                    If (Not (s1) Is Nothing) Then
                        s1.Close()
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close()
                    End If
                End Try
            End If
            ' Reached when xs had no schema for the namespace or none was judged equal. The
            ' DataSet schema is added before the type is returned.
            xs.Add(dsSchema)
            Return type
        End Function

        ''' <summary>
        ''' The IGdbTranslationMemory members are implemented privately and forward to the table's
        ''' own members. The typed API and the interface view therefore read and change the same
        ''' rows.
        ''' </summary>
        Private ReadOnly Property IGdbTranslationMemory_Count() As Integer Implements IGdbTranslationMemory.Count
            Get
                Return Me.Count
            End Get
        End Property

        ''' <summary>
        ''' No range check is made here; the index goes unchanged to the table's typed Item.
        ''' </summary>
        Private ReadOnly Property IGdbTranslationMemory_Item(index As Integer) As IGdbTranslationMemoryRow Implements IGdbTranslationMemory.Item
            Get
                Return Me.Item(index)
            End Get
        End Property

        ''' <summary>
        ''' Exposes the live DataRowCollection, so rows added or removed through the interface
        ''' change this table directly.
        ''' </summary>
        Private ReadOnly Property IGdbTranslationMemory_Rows() As DataRowCollection Implements IGdbTranslationMemory.Rows
            Get
                Return Me.Rows
            End Get
        End Property

        ''' <summary>
        ''' DataTable.Clear drops every row without leaving Deleted rows, so a later scan for
        ''' changes finds no deletions for the cleared rows.
        ''' </summary>
        Private Sub IGdbTranslationMemory_Clear() Implements IGdbTranslationMemory.Clear
            Me.Clear()
        End Sub

        ''' <summary>
        ''' Select returns a DataRow array. The CType succeeds only when that array's element type
        ''' implements IGdbTranslationMemoryRow, and a malformed filterExpression throws from Select
        ''' itself.
        ''' </summary>
        Private Function IGdbTranslationMemory_Select(filterExpression As String) As IGdbTranslationMemoryRow() Implements IGdbTranslationMemory.Select
            Return CType(Me.Select(filterExpression), IGdbTranslationMemoryRow())
        End Function
    End Class

    ''' <summary>
    ''' Row type for name/value records. TextValue and NumValue may be DBNull and have Is/Set null
    ''' helpers, while Name has neither.
    ''' </summary>
    Public Class GeneralAttributesRow
        Inherits Global.System.Data.DataRow

        ''' <summary>
        ''' The owning table, cast once in the constructor, so each accessor indexes the row by that
        ''' table's column objects without casting again.
        ''' </summary>
        Private tableGeneralAttributes As GeneralAttributesDataTable

        ''' <summary>
        ''' The constructor is Friend and takes a DataRowBuilder, so rows are produced through the
        ''' table's row-creation path rather than constructed by callers.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Friend Sub New(rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralAttributes = CType(Me.Table, GeneralAttributesDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property Name() As String
            Get
                ' Name has no DBNull handling. A DBNull Name makes this CType throw
                ' InvalidCastException rather than StrongTypingException.
                Return CType(Me(Me.tableGeneralAttributes.NameColumn), String)
            End Get
            Set(value As String)
                Me(Me.tableGeneralAttributes.NameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property TextValue() As String
            Get
                ' CType of DBNull to String throws InvalidCastException, which is caught and
                ' rethrown as a StrongTypingException naming the column. Check IsTextValueNull
                ' before reading.
                Try
                    Return CType(Me(Me.tableGeneralAttributes.TextValueColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TextValue' in table 'GeneralAttributes' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableGeneralAttributes.TextValueColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property NumValue() As Integer
            Get
                Try
                    ' A DBNull NumValue also surfaces as an invalid cast and is reported the same
                    ' way, so IsNumValueNull should guard reads.
                    Return CType(Me(Me.tableGeneralAttributes.NumValueColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NumValue' in table 'GeneralAttributes' is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                Me(Me.tableGeneralAttributes.NumValueColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Function IsTextValueNull() As Boolean
            Return Me.IsNull(Me.tableGeneralAttributes.TextValueColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Sub SetTextValueNull()
            ' Writes DBNull rather than Nothing, so IsTextValueNull reports True afterwards and
            ' the TextValue getter throws until a value is set again.
            Me(Me.tableGeneralAttributes.TextValueColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Function IsNumValueNull() As Boolean
            Return Me.IsNull(Me.tableGeneralAttributes.NumValueColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Sub SetNumValueNull()
            ' After this call, IsNumValueNull returns True and NumValue cannot be read until it is
            ' reassigned.
            Me(Me.tableGeneralAttributes.NumValueColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    ''' <summary>
    ''' Row type for a word entry holding an ID, a neutral language ID, the word text and an ignored
    ''' flag. Its word-map children are reached through a named relation.
    ''' </summary>
    Public Class WordsRow
        Inherits DataRow
        Implements IGdbWordsRow

        Private tableWords As WordsDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Friend Sub New(rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            ' The owning table is cached so the four column accessors below reach their columns
            ' without a cast per call.
            Me.tableWords = CType(Me.Table, WordsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property WordID() As Integer
            Get
                Return CType(Me(Me.tableWords.WordIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableWords.WordIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property NeutralLanguageID() As Integer
            Get
                Return CType(Me(Me.tableWords.NeutralLanguageIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableWords.NeutralLanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property WordText() As String
            Get
                Return CType(Me(Me.tableWords.WordTextColumn), String)
            End Get
            Set(value As String)
                Me(Me.tableWords.WordTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property Ignored() As Boolean
            Get
                Return CType(Me(Me.tableWords.IgnoredColumn), Boolean)
            End Get
            Set(value As Boolean)
                Me(Me.tableWords.IgnoredColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Function GetWordMapRows() As WordMapRow()
            ' Looking the relation up by name yields Nothing when the DataSet defines no such
            ' relation. In that case a zero-length array (upper bound -1) is returned instead of
            ' throwing, so callers can loop over the result without a Nothing check.
            If (Me.Table.ChildRelations("FK_WordMap_0_0") Is Nothing) Then
                Return New WordMapRow(-1) {}
            Else
                ' GetChildRows returns the child-table rows whose foreign key equals this row's
                ' key. The cast to WordMapRow() relies on that array's element type.
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_WordMap_0_0")), WordMapRow())
            End If
        End Function

        ''' <summary>
        ''' The private interface members forward to the typed properties, so IGdbWordsRow callers
        ''' see the same values and get the same exceptions as the typed API.
        ''' </summary>
        Private Property IGdbWordsRow_WordID() As Integer Implements IGdbWordsRow.WordID
            Get
                Return Me.WordID
            End Get
            Set(value As Integer)
                Me.WordID = value
            End Set
        End Property

        Private Property IGdbWordsRow_NeutralLanguageID() As Integer Implements IGdbWordsRow.NeutralLanguageID
            Get
                Return Me.NeutralLanguageID
            End Get
            Set(value As Integer)
                Me.NeutralLanguageID = value
            End Set
        End Property

        Private Property IGdbWordsRow_WordText() As String Implements IGdbWordsRow.WordText
            Get
                Return Me.WordText
            End Get
            Set(value As String)
                Me.WordText = value
            End Set
        End Property

        Private Property IGdbWordsRow_Ignored() As Boolean Implements IGdbWordsRow.Ignored
            Get
                Return Me.Ignored
            End Get
            Set(value As Boolean)
                Me.Ignored = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Row type for a string identifier, with an optional original language. It links to a language
    ''' row and to a neutral-text row through two separate parent relations, and it owns text rows
    ''' as children.
    ''' </summary>
    Public Class GeneralIdsRow
        Inherits DataRow
        Implements IGdbGeneralIdsRow

        Private tableGeneralIds As GeneralIdsDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Friend Sub New(rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralIds = CType(Me.Table, GeneralIdsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property StringID() As Integer
            Get
                Return CType(Me(Me.tableGeneralIds.StringIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableGeneralIds.StringIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property OriginalLanguage() As Integer
            Get
                ' Uses the same DBNull-to-StrongTypingException conversion as the other nullable
                ' columns, because OriginalLanguage may be left unset.
                Try
                    Return CType(Me(Me.tableGeneralIds.OriginalLanguageColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OriginalLanguage' in table 'GeneralIds' is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                Me(Me.tableGeneralIds.OriginalLanguageColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property LanguagesRow() As LanguagesRow
            Get
                ' GetParentRow returns Nothing when the foreign-key values match no row in the
                ' parent table or are DBNull, so callers must allow for a missing language.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralIds_0_0")), LanguagesRow)
            End Get
            Set(value As LanguagesRow)
                ' SetParentRow copies the parent's key values into this row's foreign-key columns,
                ' and the parent must belong to the relation's parent table. Passing Nothing sets
                ' those columns to DBNull.
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralIds_0_0"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property GeneralTextsNeutralRow() As GeneralTextsNeutralRow
            Get
                ' This second parent link runs from the same table to the neutral-text table and
                ' is resolved by its own relation name. It is independent of the language link
                ' above.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralIds_0_01")), GeneralTextsNeutralRow)
            End Get
            Set(value As GeneralTextsNeutralRow)
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralIds_0_01"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Function IsOriginalLanguageNull() As Boolean
            Return Me.IsNull(Me.tableGeneralIds.OriginalLanguageColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Sub SetOriginalLanguageNull()
            ' After this call, the OriginalLanguage getter throws StrongTypingException until a
            ' language is assigned again.
            Me(Me.tableGeneralIds.OriginalLanguageColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            ' Uses the same empty-array fallback as GetWordMapRows when the relation is absent.
            If (Me.Table.ChildRelations("FK_GeneralTexts_1_0") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                ' FK_GeneralTexts_1_0 is the same relation GeneralTextsRow.GeneralIdsRow uses as a
                ' parent link, so the two navigate one link from opposite ends.
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_GeneralTexts_1_0")), GeneralTextsRow())
            End If
        End Function

        Private Property IGdbGeneralIdsRow_StringID() As Integer Implements IGdbGeneralIdsRow.StringID
            Get
                Return Me.StringID
            End Get
            Set(value As Integer)
                Me.StringID = value
            End Set
        End Property

        ''' <summary>
        ''' The getter throws StrongTypingException when the column is DBNull. Interface callers
        ''' should check IsOriginalLanguageNull first.
        ''' </summary>
        Private Property IGdbGeneralIdsRow_OriginalLanguage() As Integer Implements IGdbGeneralIdsRow.OriginalLanguage
            Get
                Return Me.OriginalLanguage
            End Get
            Set(value As Integer)
                Me.OriginalLanguage = value
            End Set
        End Property

        ''' <summary>
        ''' The setter casts back to the concrete GeneralTextsNeutralRow, so any other
        ''' implementation of the interface throws InvalidCastException. Nothing passes through the
        ''' cast and clears the link.
        ''' </summary>
        Private Property IGdbGeneralIdsRow_GeneralTextsNeutralRow() As IGdbGeneralTextsNeutralRow Implements IGdbGeneralIdsRow.GeneralTextsNeutralRow
            Get
                Return Me.GeneralTextsNeutralRow
            End Get
            Set(value As IGdbGeneralTextsNeutralRow)
                Me.GeneralTextsNeutralRow = CType(value, GeneralTextsNeutralRow)
            End Set
        End Property

        ''' <summary>
        ''' The same cast rule holds for the language link: only a LanguagesRow or Nothing is
        ''' accepted.
        ''' </summary>
        Private Property IGdbGeneralIdsRow_LanguagesRow() As IGdbLanguagesRow Implements IGdbGeneralIdsRow.LanguagesRow
            Get
                Return Me.LanguagesRow
            End Get
            Set(value As IGdbLanguagesRow)
                Me.LanguagesRow = CType(value, LanguagesRow)
            End Set
        End Property

        Private Function IGdbGeneralIdsRow_IsOriginalLanguageNull() As Boolean Implements IGdbGeneralIdsRow.IsOriginalLanguageNull
            Return Me.IsOriginalLanguageNull
        End Function

        Private Sub IGdbGeneralIdsRow_SetOriginalLanguageNull() Implements IGdbGeneralIdsRow.SetOriginalLanguageNull
            Me.SetOriginalLanguageNull()
        End Sub
    End Class

    ''' <summary>
    ''' Row type for the text of one string in one language, with an optional accelerator position
    ''' and a preferred-translation flag. It links to its language, its string ID row and its
    ''' neutral text, and it owns word-map children.
    ''' </summary>
    Public Class GeneralTextsRow
        Inherits DataRow
        Implements IGdbGeneralTextsRow

        Private tableGeneralTexts As GeneralTextsDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Friend Sub New(rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralTexts = CType(Me.Table, GeneralTextsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property TextID() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.TextIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableGeneralTexts.TextIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property StringID() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.StringIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableGeneralTexts.StringIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property LanguageID() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.LanguageIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableGeneralTexts.LanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property LanguageText() As String
            Get
                Return CType(Me(Me.tableGeneralTexts.LanguageTextColumn), String)
            End Get
            Set(value As String)
                Me(Me.tableGeneralTexts.LanguageTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property AcceleratorPosition() As Integer
            Get
                Try
                    ' The accelerator position may be DBNull, so this read raises
                    ' StrongTypingException in that case. TextWithAccelerator checks for null
                    ' before reading it.
                    Return CType(Me(Me.tableGeneralTexts.AcceleratorPositionColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AcceleratorPosition' in table 'GeneralTexts' is DBNu" &
                            "ll.", e)
                End Try
            End Get
            Set(value As Integer)
                Me(Me.tableGeneralTexts.AcceleratorPositionColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property PreferredTranslation() As Boolean
            Get
                Return CType(Me(Me.tableGeneralTexts.PreferredTranslationColumn), Boolean)
            End Get
            Set(value As Boolean)
                Me(Me.tableGeneralTexts.PreferredTranslationColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property LanguagesRow() As LanguagesRow
            Get
                ' Each of the three parent properties uses its own relation name, so setting one
                ' link leaves the other two untouched.
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralTexts_0_0")), LanguagesRow)
            End Get
            Set(value As LanguagesRow)
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralTexts_0_0"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property GeneralIdsRow() As GeneralIdsRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralTexts_1_0")), GeneralIdsRow)
            End Get
            Set(value As GeneralIdsRow)
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralTexts_1_0"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property GeneralTextsNeutralRow() As GeneralTextsNeutralRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralTexts_0_01")), GeneralTextsNeutralRow)
            End Get
            Set(value As GeneralTextsNeutralRow)
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralTexts_0_01"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Function IsAcceleratorPositionNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTexts.AcceleratorPositionColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Sub SetAcceleratorPositionNull()
            Me(Me.tableGeneralTexts.AcceleratorPositionColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Function GetWordMapRows() As WordMapRow()
            ' WordMapRow children are reached here through a relation distinct from the one
            ' WordsRow.GetWordMapRows uses.
            If (Me.Table.ChildRelations("FK_WordMap_1_0") Is Nothing) Then
                Return New WordMapRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_WordMap_1_0")), WordMapRow())
            End If
        End Function

        ''' <summary>
        ''' Deletes this text's word-map records directly in the database through the shared
        ''' connection, then marks the row itself deleted in the DataSet.
        ''' </summary>
        Public Sub DeleteMe()
            ' Requires modGlobal.gdb to be a GdbSqlite. Any other object makes this cast throw
            ' InvalidCastException before anything is deleted.
            Dim lConnection = CType(modGlobal.gdb, GdbSqlite).mConnection
            ' TextID is bound as a parameter instead of being spliced into the SQL text. The Using
            ' block disposes the command even if execution throws.
            Using lDeleteCommand As New Global.System.Data.SQLite.SQLiteCommand("DELETE FROM WordMap" & " WHERE TextID = @TextID", lConnection)
            lDeleteCommand.Parameters.AddWithValue("@TextID", TextID)
            lDeleteCommand.ExecuteNonQuery()
            End Using
            ' Delete comes last because a row marked Deleted no longer exposes current values such
            ' as TextID. For a row still in the Added state, Delete removes it from the table at
            ' once. If ExecuteNonQuery throws, this line is not reached and the row keeps its
            ' state.
            Delete()
        End Sub

        Private Property IGdbGeneralTextsRow_TextID() As Integer Implements IGdbGeneralTextsRow.TextID
            Get
                Return Me.TextID
            End Get
            Set(value As Integer)
                Me.TextID = value
            End Set
        End Property

        Private Property IGdbGeneralTextsRow_StringID() As Integer Implements IGdbGeneralTextsRow.StringID
            Get
                Return Me.StringID
            End Get
            Set(value As Integer)
                Me.StringID = value
            End Set
        End Property

        Private Property IGdbGeneralTextsRow_LanguageID() As Integer Implements IGdbGeneralTextsRow.LanguageID
            Get
                Return Me.LanguageID
            End Get
            Set(value As Integer)
                Me.LanguageID = value
            End Set
        End Property

        Private Property IGdbGeneralTextsRow_LanguageText() As String Implements IGdbGeneralTextsRow.LanguageText
            Get
                Return Me.LanguageText
            End Get
            Set(value As String)
                Me.LanguageText = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the plain text when no accelerator position is stored, which also avoids the
        ''' StrongTypingException the AcceleratorPosition getter would raise on DBNull. Otherwise
        ''' the text and the position go to modGlobalDbUtil.InsertAccelerator.
        ''' </summary>
        Private ReadOnly Property IGdbGeneralTextsRow_TextWithAccelerator() As String Implements IGdbGeneralTextsRow.TextWithAccelerator
            Get
                If (Me.IsAcceleratorPositionNull) Then
                    Return Me.LanguageText
                End If
                Dim aAcceleratorPosition As Integer = Me.AcceleratorPosition
                Return modGlobalDbUtil.InsertAccelerator(Me.LanguageText, aAcceleratorPosition)
            End Get
        End Property

        Private Property IGdbGeneralTextsRow_AcceleratorPosition() As Integer Implements IGdbGeneralTextsRow.AcceleratorPosition
            Get
                Return Me.AcceleratorPosition
            End Get
            Set(value As Integer)
                Me.AcceleratorPosition = value
            End Set
        End Property

        Private Property IGdbGeneralTextsRow_PreferredTranslation() As Boolean Implements IGdbGeneralTextsRow.PreferredTranslation
            Get
                Return Me.PreferredTranslation
            End Get
            Set(value As Boolean)
                Me.PreferredTranslation = value
            End Set
        End Property

        Private Property IGdbGeneralTextsRow_GeneralIdsRow() As IGdbGeneralIdsRow Implements IGdbGeneralTextsRow.GeneralIdsRow
            Get
                Return Me.GeneralIdsRow
            End Get
            Set(value As IGdbGeneralIdsRow)
                ' The value must be a GeneralIdsRow or Nothing, because the cast rejects other
                ' IGdbGeneralIdsRow implementations.
                Me.GeneralIdsRow = CType(value, GeneralIdsRow)
            End Set
        End Property

        Private Property IGdbGeneralTextsRow_LanguagesRow() As IGdbLanguagesRow Implements IGdbGeneralTextsRow.LanguagesRow
            Get
                Return Me.LanguagesRow
            End Get
            Set(value As IGdbLanguagesRow)
                Me.LanguagesRow = CType(value, LanguagesRow)
            End Set
        End Property

        Private Property IGdbGeneralTextsRow_GeneralTextsNeutralRow() As IGdbGeneralTextsNeutralRow Implements IGdbGeneralTextsRow.GeneralTextsNeutralRow
            Get
                Return Me.GeneralTextsNeutralRow
            End Get
            Set(value As IGdbGeneralTextsNeutralRow)
                Me.GeneralTextsNeutralRow = CType(value, GeneralTextsNeutralRow)
            End Set
        End Property

        Private Function IGdbGeneralTextsRow_IsAcceleratorPositionNull() As Boolean Implements IGdbGeneralTextsRow.IsAcceleratorPositionNull
            Return Me.IsAcceleratorPositionNull
        End Function

        Private Sub IGdbGeneralTextsRow_SetAcceleratorPositionNull() Implements IGdbGeneralTextsRow.SetAcceleratorPositionNull
            Me.SetAcceleratorPositionNull()
        End Sub

        ''' <summary>
        ''' Interface callers get the same database-then-DataSet deletion and the same dependence on
        ''' modGlobal.gdb as DeleteMe.
        ''' </summary>
        Private Sub IGdbGeneralTextsRow_DeleteMe() Implements IGdbGeneralTextsRow.DeleteMe
            Me.DeleteMe()
        End Sub
    End Class

    Partial Public Class LanguagesRow
        Inherits DataRow
        Implements IGdbLanguagesRow

        ''' <summary>
        ''' The owning table, cast once in the constructor, so the column accessors below need no
        ''' further casts.
        ''' </summary>
        Private tableLanguages As LanguagesDataTable

        ''' <summary>
        ''' A per-object flag that starts False. It is not a DataColumn, so it takes no part in
        ''' change tracking, Select filters or DataSet serialization, and another row object for the
        ''' same data starts False again.
        ''' </summary>
        Private mSelected As Boolean = False

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Friend Sub New(rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableLanguages = CType(Me.Table, LanguagesDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property LanguageID() As Integer
            Get
                Return CType(Me(Me.tableLanguages.LanguageIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableLanguages.LanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property LanguageName() As String
            Get
                ' LanguageName has no DBNull handling, so a DBNull value throws
                ' InvalidCastException directly.
                Return CType(Me(Me.tableLanguages.LanguageNameColumn), String)
            End Get
            Set(value As String)
                Me(Me.tableLanguages.LanguageNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property NeutralID() As Integer
            Get
                Return CType(Me(Me.tableLanguages.NeutralIDColumn), Integer)
            End Get
            Set(value As Integer)
                Me(Me.tableLanguages.NeutralIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property ColumnNumber() As Integer
            Get
                ' ColumnNumber may be DBNull, and reading it then raises StrongTypingException
                ' naming the Languages table.
                Try
                    Return CType(Me(Me.tableLanguages.ColumnNumberColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ColumnNumber' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                Me(Me.tableLanguages.ColumnNumberColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property PreferredFont() As String
            Get
                ' PreferredFont follows the same rule, so a language without a stored font throws
                ' here instead of returning Nothing.
                Try
                    Return CType(Me(Me.tableLanguages.PreferredFontColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredFont' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set(value As String)
                Me(Me.tableLanguages.PreferredFontColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
        Public Property PreferredSize() As Integer
            Get
                ' PreferredSize is converted the same way, so a DBNull size is reported as
                ' StrongTypingException rather than read as 0.
                Try
                    Return CType(Me(Me.tableLanguages.PreferredSizeColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredSize' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set(value As Integer)
                Me(Me.tableLanguages.PreferredSizeColumn) = value
            End Set
        End Property
    End Class
End Class
