Partial Public Class GdbSqlite

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub GeneralAttributesRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralAttributesRowChangeEvent)

    Partial Public Class GeneralAttributesDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddGeneralAttributesRow(ByVal Name As String, ByVal TextValue As String, ByVal NumValue As Integer) As GeneralAttributesRow
            Dim rowGeneralAttributesRow As GeneralAttributesRow = CType(Me.NewRow,GeneralAttributesRow)
            Dim columnValuesArray() As Object = New Object() {Name, TextValue, NumValue}
            rowGeneralAttributesRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowGeneralAttributesRow)
            Return rowGeneralAttributesRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function FindByName(ByVal Name As String) As GeneralAttributesRow
            Return CType(Me.Rows.Find(New Object() {Name}),GeneralAttributesRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As GeneralAttributesDataTable = CType(MyBase.Clone,GeneralAttributesDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New GeneralAttributesDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnName = MyBase.Columns("Name")
            Me.columnTextValue = MyBase.Columns("TextValue")
            Me.columnNumValue = MyBase.Columns("NumValue")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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
            Me.columnName.MaxLength = 255
            Me.columnTextValue.MaxLength = 255
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New GeneralAttributesRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(GeneralAttributesRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.GeneralAttributesRowChangedEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowChanged(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.GeneralAttributesRowChangingEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowChanging(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.GeneralAttributesRowDeletedEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowDeleted(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.GeneralAttributesRowDeletingEvent) Is Nothing) Then
                RaiseEvent GeneralAttributesRowDeleting(Me, New GeneralAttributesRowChangeEvent(CType(e.Row,GeneralAttributesRow), e.Action))
            End If
        End Sub
    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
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

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class WordsDataTable
        Inherits Global.System.Data.TypedTableBase(Of WordsRow)
        Implements IGdbWords

        Private columnWordID As Global.System.Data.DataColumn

        Private columnNeutralLanguageID As Global.System.Data.DataColumn

        Private columnWordText As Global.System.Data.DataColumn

        Private columnIgnored As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "Words"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property WordIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWordID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NeutralLanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNeutralLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property WordTextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWordText
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IgnoredColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIgnored
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As WordsRow
            Get
                Return CType(Me.Rows(index),WordsRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddWordsRow(ByVal row As WordsRow)
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddWordsRow(ByVal NeutralLanguageID As Integer, ByVal WordText As String, ByVal Ignored As Boolean) As WordsRow
            Dim rowWordsRow As WordsRow = CType(Me.NewRow,WordsRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, NeutralLanguageID, WordText, Ignored}
            rowWordsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowWordsRow)
            Return rowWordsRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As WordsDataTable = CType(MyBase.Clone,WordsDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New WordsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnWordID = MyBase.Columns("WordID")
            Me.columnNeutralLanguageID = MyBase.Columns("NeutralLanguageID")
            Me.columnWordText = MyBase.Columns("WordText")
            Me.columnIgnored = MyBase.Columns("Ignored")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnWordID = New Global.System.Data.DataColumn("WordID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWordID)
            Me.columnNeutralLanguageID = New Global.System.Data.DataColumn("NeutralLanguageID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNeutralLanguageID)
            Me.columnWordText = New Global.System.Data.DataColumn("WordText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWordText)
            Me.columnIgnored = New Global.System.Data.DataColumn("Ignored", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIgnored)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnWordID}, true))
            Me.columnWordID.AutoIncrement = true
            Me.columnWordID.AutoIncrementSeed = -1
            Me.columnWordID.AutoIncrementStep = -1
            Me.columnWordID.AllowDBNull = false
            Me.columnWordID.Unique = true
            Me.columnNeutralLanguageID.AllowDBNull = false
            Me.columnWordText.AllowDBNull = false
            Me.columnWordText.MaxLength = 255
            Me.columnIgnored.AllowDBNull = false
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New WordsRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(WordsRow)
        End Function

        Private ReadOnly Property IGdbWords_Count() As Integer Implements IGdbWords.Count
            Get
                Return Me.Count
            End Get
        End Property

        Private ReadOnly Property IGdbWords_Item(ByVal index As Integer) As IGdbWordsRow Implements IGdbWords.Item
            Get
                Return Me.Item(index)
            End Get
        End Property

        Private ReadOnly Property IGdbWords_Rows() As Global.System.Data.DataRowCollection Implements IGdbWords.Rows
            Get
                Return Me.Rows
            End Get
        End Property

        Private Sub IGdbWords_Clear() Implements IGdbWords.Clear
            Me.Clear
        End Sub

        Private Function IGdbWords_Select(ByVal filterExpression As String) As IGdbWordsRow() Implements IGdbWords.Select
            Return CType(Me.Select(filterExpression),WordsRow())
        End Function
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class GeneralIdsDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralIdsRow)
        Implements IGdbGeneralIds

        Private columnStringID As Global.System.Data.DataColumn

        Private columnOriginalLanguage As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "GeneralIds"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property StringIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStringID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property OriginalLanguageColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOriginalLanguage
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralIdsRow
            Get
                Return CType(Me.Rows(index),GeneralIdsRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddGeneralIdsRow(ByVal OriginalLanguage As Integer) As GeneralIdsRow
            Dim rowGeneralIdsRow As GeneralIdsRow = CType(Me.NewRow,GeneralIdsRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, OriginalLanguage}
            rowGeneralIdsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowGeneralIdsRow)
            Return rowGeneralIdsRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function FindByStringID(ByVal StringID As Integer) As GeneralIdsRow
            Return CType(Me.Rows.Find(New Object() {StringID}),GeneralIdsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As GeneralIdsDataTable = CType(MyBase.Clone,GeneralIdsDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New GeneralIdsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnOriginalLanguage = MyBase.Columns("OriginalLanguage")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnStringID = New Global.System.Data.DataColumn("StringID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStringID)
            Me.columnOriginalLanguage = New Global.System.Data.DataColumn("OriginalLanguage", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOriginalLanguage)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnStringID}, true))
            Me.columnStringID.AutoIncrement = true
            Me.columnStringID.AutoIncrementSeed = -1
            Me.columnStringID.AutoIncrementStep = -1
            Me.columnStringID.AllowDBNull = false
            Me.columnStringID.Unique = true
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New GeneralIdsRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(GeneralIdsRow)
        End Function

        Private ReadOnly Property IGdbGeneralIds_Count() As Integer Implements IGdbGeneralIds.Count
            Get
                Return Me.Count
            End Get
        End Property

        Private ReadOnly Property IGdbGeneralIds_Item(ByVal index As Integer) As IGdbGeneralIdsRow Implements IGdbGeneralIds.Item
            Get
                Return Me.Item(index)
            End Get
        End Property

        Private ReadOnly Property IGdbGeneralIds_Rows() As Global.System.Data.DataRowCollection Implements IGdbGeneralIds.Rows
            Get
                Return Me.Rows
            End Get
        End Property

        Private Sub IGdbGeneralIds_Clear() Implements IGdbGeneralIds.Clear
            Me.Clear
        End Sub

        Private Function IGdbGeneralIds_Select(ByVal filterExpression As String) As IGdbGeneralIdsRow() Implements IGdbGeneralIds.Select
            Return CType(Me.Select(filterExpression),GeneralIdsRow())
        End Function

        Private Function IGdbGeneralIds_FindByStringID(ByVal StringID As Integer) As IGdbGeneralIdsRow Implements IGdbGeneralIds.FindByStringID
            Return Me.FindByStringID(StringID)
        End Function
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class GeneralTextsDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralTextsRow)
        Implements IGdbGeneralTexts

        Private columnTextID As Global.System.Data.DataColumn

        Private columnStringID As Global.System.Data.DataColumn

        Private columnLanguageID As Global.System.Data.DataColumn

        Private columnLanguageText As Global.System.Data.DataColumn

        Private columnAcceleratorPosition As Global.System.Data.DataColumn

        Private columnPreferredTranslation As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "GeneralTexts"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property TextIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTextID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property StringIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStringID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LanguageTextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageText
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property AcceleratorPositionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAcceleratorPosition
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property PreferredTranslationColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPreferredTranslation
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralTextsRow
            Get
                Return CType(Me.Rows(index),GeneralTextsRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddGeneralTextsRow(ByVal row As GeneralTextsRow)
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddGeneralTextsRow(ByVal parentGeneralIdsRowByStringID As GeneralIdsRow, ByVal parentLanguagesRowByLanguageID As LanguagesRow, ByVal LanguageText As String, ByVal AcceleratorPosition As Integer, ByVal PreferredTranslation As Boolean) As GeneralTextsRow
            Dim rowGeneralTextsRow As GeneralTextsRow = CType(Me.NewRow,GeneralTextsRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, Nothing, Nothing, LanguageText, AcceleratorPosition, PreferredTranslation}
            If (Not (parentGeneralIdsRowByStringID) Is Nothing) Then
                columnValuesArray(1) = parentGeneralIdsRowByStringID(0)
            End If
            If (Not (parentLanguagesRowByLanguageID) Is Nothing) Then
                columnValuesArray(2) = parentLanguagesRowByLanguageID(0)
            End If
            rowGeneralTextsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowGeneralTextsRow)
            Return rowGeneralTextsRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function FindByTextID(ByVal TextID As Integer) As GeneralTextsRow
            Return CType(Me.Rows.Find(New Object() {TextID}),GeneralTextsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As GeneralTextsDataTable = CType(MyBase.Clone,GeneralTextsDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New GeneralTextsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnTextID = MyBase.Columns("TextID")
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnLanguageID = MyBase.Columns("LanguageID")
            Me.columnLanguageText = MyBase.Columns("LanguageText")
            Me.columnAcceleratorPosition = MyBase.Columns("AcceleratorPosition")
            Me.columnPreferredTranslation = MyBase.Columns("PreferredTranslation")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnTextID = New Global.System.Data.DataColumn("TextID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTextID)
            Me.columnStringID = New Global.System.Data.DataColumn("StringID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStringID)
            Me.columnLanguageID = New Global.System.Data.DataColumn("LanguageID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLanguageID)
            Me.columnLanguageText = New Global.System.Data.DataColumn("LanguageText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLanguageText)
            Me.columnAcceleratorPosition = New Global.System.Data.DataColumn("AcceleratorPosition", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAcceleratorPosition)
            Me.columnPreferredTranslation = New Global.System.Data.DataColumn("PreferredTranslation", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPreferredTranslation)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnTextID}, true))
            Me.columnTextID.AutoIncrement = true
            Me.columnTextID.AutoIncrementSeed = -1
            Me.columnTextID.AutoIncrementStep = -1
            Me.columnTextID.AllowDBNull = false
            Me.columnTextID.Unique = true
            Me.columnStringID.AllowDBNull = false
            Me.columnLanguageID.AllowDBNull = false
            Me.columnLanguageText.AllowDBNull = false
            Me.columnLanguageText.MaxLength = 4000
            Me.columnPreferredTranslation.AllowDBNull = false
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New GeneralTextsRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(GeneralTextsRow)
        End Function

        Private ReadOnly Property IGdbGeneralTexts_Count() As Integer Implements IGdbGeneralTexts.Count
            Get
                Return Me.Count
            End Get
        End Property

        Private ReadOnly Property IGdbGeneralTexts_Item(ByVal index As Integer) As IGdbGeneralTextsRow Implements IGdbGeneralTexts.Item
            Get
                Return Me.Item(index)
            End Get
        End Property

        Private ReadOnly Property IGdbGeneralTexts_Rows() As Global.System.Data.DataRowCollection Implements IGdbGeneralTexts.Rows
            Get
                Return Me.Rows
            End Get
        End Property

        Private Sub IGdbGeneralTexts_Clear() Implements IGdbGeneralTexts.Clear
            Me.Clear
        End Sub

        Private Function IGdbGeneralTexts_Select(ByVal filterExpression As String) As IGdbGeneralTextsRow() Implements IGdbGeneralTexts.Select
            Return CType(Me.Select(filterExpression),GeneralTextsRow())
        End Function

        Private ReadOnly Property IGdbGeneralTexts_MaxTextLength() As Integer Implements IGdbGeneralTexts.MaxTextLength
            Get
                Return Me.LanguageTextColumn.MaxLength
            End Get
        End Property

        Private Function IGdbGeneralTexts_AddGeneralTextsRow(ByVal parentGeneralIdsRow As IGdbGeneralIdsRow, ByVal parentLanguagesRow As IGdbLanguagesRow, ByVal LanguageText As String, ByVal AcceleratorPosition As Integer, ByVal PreferredTranslation As Boolean) As IGdbGeneralTextsRow Implements IGdbGeneralTexts.AddGeneralTextsRow
            Return Me.AddGeneralTextsRow(CType(parentGeneralIdsRow,GeneralIdsRow), CType(parentLanguagesRow,LanguagesRow), LanguageText, AcceleratorPosition, PreferredTranslation)
        End Function

        Private Function IGdbGeneralTexts_FindByTextID(ByVal TextID As Integer) As IGdbGeneralTextsRow Implements IGdbGeneralTexts.FindByTextID
            Return Me.FindByTextID(TextID)
        End Function
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class LanguagesDataTable
        Inherits Global.System.Data.TypedTableBase(Of LanguagesRow)
        Implements IGdbLanguages

        Private columnLanguageID As Global.System.Data.DataColumn

        Private columnLanguageName As Global.System.Data.DataColumn

        Private columnNeutralID As Global.System.Data.DataColumn

        Private columnColumnNumber As Global.System.Data.DataColumn

        Private columnPreferredFont As Global.System.Data.DataColumn

        Private columnPreferredSize As Global.System.Data.DataColumn

        Private columnIetfLanguageTag As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "Languages"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LanguageNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NeutralIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNeutralID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ColumnNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnColumnNumber
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property PreferredFontColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPreferredFont
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property PreferredSizeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPreferredSize
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IetfLanguageTagColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIetfLanguageTag
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As LanguagesRow
            Get
                Return CType(Me.Rows(index),LanguagesRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddLanguagesRow(ByVal row As LanguagesRow)
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddLanguagesRow(ByVal LanguageID As Integer, ByVal LanguageName As String, ByVal NeutralID As Integer, ByVal ColumnNumber As Integer, ByVal PreferredFont As String, ByVal PreferredSize As Integer, ByVal IetfLanguageTag As String) As LanguagesRow
            Dim rowLanguagesRow As LanguagesRow = CType(Me.NewRow,LanguagesRow)
            Dim columnValuesArray() As Object = New Object() {LanguageID, LanguageName, NeutralID, ColumnNumber, PreferredFont, PreferredSize, IetfLanguageTag}
            rowLanguagesRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowLanguagesRow)
            Return rowLanguagesRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function FindByLanguageID(ByVal LanguageID As Integer) As LanguagesRow
            Return CType(Me.Rows.Find(New Object() {LanguageID}),LanguagesRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As LanguagesDataTable = CType(MyBase.Clone,LanguagesDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New LanguagesDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnLanguageID = MyBase.Columns("LanguageID")
            Me.columnLanguageName = MyBase.Columns("LanguageName")
            Me.columnNeutralID = MyBase.Columns("NeutralID")
            Me.columnColumnNumber = MyBase.Columns("ColumnNumber")
            Me.columnPreferredFont = MyBase.Columns("PreferredFont")
            Me.columnPreferredSize = MyBase.Columns("PreferredSize")
            Me.columnIetfLanguageTag = MyBase.Columns("IetfLanguageTag")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnLanguageID = New Global.System.Data.DataColumn("LanguageID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLanguageID)
            Me.columnLanguageName = New Global.System.Data.DataColumn("LanguageName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLanguageName)
            Me.columnNeutralID = New Global.System.Data.DataColumn("NeutralID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNeutralID)
            Me.columnColumnNumber = New Global.System.Data.DataColumn("ColumnNumber", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumnNumber)
            Me.columnPreferredFont = New Global.System.Data.DataColumn("PreferredFont", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPreferredFont)
            Me.columnPreferredSize = New Global.System.Data.DataColumn("PreferredSize", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPreferredSize)
            Me.columnIetfLanguageTag = New Global.System.Data.DataColumn("IetfLanguageTag", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIetfLanguageTag)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnLanguageID}, true))
            Me.columnLanguageID.AllowDBNull = false
            Me.columnLanguageID.Unique = true
            Me.columnLanguageName.AllowDBNull = false
            Me.columnLanguageName.MaxLength = 50
            Me.columnNeutralID.AllowDBNull = false
            Me.columnPreferredFont.MaxLength = 50
            Me.columnIetfLanguageTag.AllowDBNull = false
            Me.columnIetfLanguageTag.Unique = true
            Me.columnIetfLanguageTag.MaxLength = 50
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New LanguagesRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(LanguagesRow)
        End Function

        Private ReadOnly Property IGdbLanguages_Count() As Integer Implements IGdbLanguages.Count
            Get
                Return Me.Count
            End Get
        End Property

        Private ReadOnly Property IGdbLanguages_Item(ByVal index As Integer) As IGdbLanguagesRow Implements IGdbLanguages.Item
            Get
                Return Me.Item(index)
            End Get
        End Property

        Private ReadOnly Property IGdbLanguages_Rows() As Global.System.Data.DataRowCollection Implements IGdbLanguages.Rows
            Get
                Return Me.Rows
            End Get
        End Property

        Private Sub IGdbLanguages_Clear() Implements IGdbLanguages.Clear
            Me.Clear
        End Sub

        Private Function IGdbLanguages_Select(ByVal filterExpression As String) As IGdbLanguagesRow() Implements IGdbLanguages.Select
            Return CType(Me.Select(filterExpression),LanguagesRow())
        End Function

        Private Const RegKeyGdb As String = "Software\Solritec\GlobalDatabase"

        Private Function IGdbLanguages_AddLanguagesRow(ByVal LanguageID As Integer, ByVal LanguageName As String, ByVal NeutralID As Integer, ByVal ColumnNumber As Integer, ByVal PreferredFont As String, ByVal PreferredSize As Integer, ByVal IetfLanguageTag As String) As IGdbLanguagesRow Implements IGdbLanguages.AddLanguagesRow
            Return Me.AddLanguagesRow(LanguageID, LanguageName, NeutralID, ColumnNumber, PreferredFont, PreferredSize, IetfLanguageTag)
        End Function

        Private Function IGdbLanguages_FindByLanguageID(ByVal LanguageID As Integer) As IGdbLanguagesRow Implements IGdbLanguages.FindByLanguageID
            Return Me.FindByLanguageID(LanguageID)
        End Function

        Private Function IGdbLanguages_FindByIetfTag(ByVal IetfTag As String) As IGdbLanguagesRow Implements IGdbLanguages.FindByIetfTag
            Return Me.FindByIetfTag(IetfTag)
        End Function

        Public Function FindByIetfTag(ByVal IetfTag As String) As LanguagesRow
            For Each lang As LanguagesRow In Me.Rows
                If (String.Compare(lang.IetfLanguageTag, IetfTag, True) = 0) Then
                    Return lang
                End If
            Next
            Return Nothing
        End Function

        Public Sub RestoreSelected() Implements IGdbLanguages.RestoreSelected
            ' The Selected flags live in the registry, one value per IETF tag.
            Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegKeyGdb)
                For Each lang As LanguagesRow In Me.Rows
                    lang.Selected = CBool(regKey.GetValue(lang.IetfLanguageTag, 0))
                Next
            End Using
        End Sub

        Public Sub SaveSelected() Implements IGdbLanguages.SaveSelected
            Using regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegKeyGdb)
                For Each lang As LanguagesRow In Me.Rows
                    regKey.SetValue(lang.IetfLanguageTag, If(lang.Selected, 1, 0))
                Next
            End Using
        End Sub
    End Class

    Partial Public Class LanguagesRow

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IetfLanguageTag() As String
            Get
                Return CType(Me(Me.tableLanguages.IetfLanguageTagColumn),String)
            End Get
            Set
                Me(Me.tableLanguages.IetfLanguageTagColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsColumnNumberNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.ColumnNumberColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetColumnNumberNull()
            Me(Me.tableLanguages.ColumnNumberColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsPreferredFontNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.PreferredFontColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetPreferredFontNull()
            Me(Me.tableLanguages.PreferredFontColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsPreferredSizeNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.PreferredSizeColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetPreferredSizeNull()
            Me(Me.tableLanguages.PreferredSizeColumn) = Global.System.Convert.DBNull
        End Sub

        Private Property IGdbLanguagesRow_LanguageID() As Integer Implements IGdbLanguagesRow.LanguageID
            Get
                Return Me.LanguageID
            End Get
            Set
                Me.LanguageID = value
            End Set
        End Property

        Private Property IGdbLanguagesRow_LanguageName() As String Implements IGdbLanguagesRow.LanguageName
            Get
                Return Me.LanguageName
            End Get
            Set
                Me.LanguageName = value
            End Set
        End Property

        Private Property IGdbLanguagesRow_NeutralID() As Integer Implements IGdbLanguagesRow.NeutralID
            Get
                Return Me.NeutralID
            End Get
            Set
                Me.NeutralID = value
            End Set
        End Property

        Private Property IGdbLanguagesRow_ColumnNumber() As Integer Implements IGdbLanguagesRow.ColumnNumber
            Get
                Return Me.ColumnNumber
            End Get
            Set
                Me.ColumnNumber = value
            End Set
        End Property

        Private Property IGdbLanguagesRow_PreferredFont() As String Implements IGdbLanguagesRow.PreferredFont
            Get
                Return Me.PreferredFont
            End Get
            Set
                Me.PreferredFont = value
            End Set
        End Property

        Private Property IGdbLanguagesRow_PreferredSize() As Integer Implements IGdbLanguagesRow.PreferredSize
            Get
                Return Me.PreferredSize
            End Get
            Set
                Me.PreferredSize = value
            End Set
        End Property

        Private Property IGdbLanguagesRow_IetfLanguageTag() As String Implements IGdbLanguagesRow.IetfLanguageTag
            Get
                Return Me.IetfLanguageTag
            End Get
            Set
                Me.IetfLanguageTag = value
            End Set
        End Property

        Private Function IGdbLanguagesRow_IsColumnNumberNull() As Boolean Implements IGdbLanguagesRow.IsColumnNumberNull
            Return Me.IsColumnNumberNull
        End Function

        Private Sub IGdbLanguagesRow_SetColumnNumberNull() Implements IGdbLanguagesRow.SetColumnNumberNull
            Me.SetColumnNumberNull
        End Sub

        Private Function IGdbLanguagesRow_IsPreferredFontNull() As Boolean Implements IGdbLanguagesRow.IsPreferredFontNull
            Return Me.IsPreferredFontNull
        End Function

        Private Sub IGdbLanguagesRow_SetPreferredFontNull() Implements IGdbLanguagesRow.SetPreferredFontNull
            Me.SetPreferredFontNull
        End Sub

        Private Function IGdbLanguagesRow_IsPreferredSizeNull() As Boolean Implements IGdbLanguagesRow.IsPreferredSizeNull
            Return Me.IsPreferredSizeNull
        End Function

        Private Sub IGdbLanguagesRow_SetPreferredSizeNull() Implements IGdbLanguagesRow.SetPreferredSizeNull
            Me.SetPreferredSizeNull
        End Sub

        ''' <summary>The language is ticked in the global database views; kept per user in the registry, not in the database.</summary>
        Public Property Selected() As Boolean
            Get
                Return mSelected
            End Get
            Set
                mSelected = value
            End Set
        End Property

        Private Property IGdbLanguagesRow_Selected() As Boolean Implements IGdbLanguagesRow.Selected
            Get
                Return Me.Selected
            End Get
            Set
                Me.Selected = value
            End Set
        End Property
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class WordMapDataTable
        Inherits Global.System.Data.TypedTableBase(Of WordMapRow)

        Private columnWordID As Global.System.Data.DataColumn

        Private columnTextID As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "WordMap"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property WordIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWordID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property TextIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTextID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As WordMapRow
            Get
                Return CType(Me.Rows(index),WordMapRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddWordMapRow(ByVal WordID As Integer, ByVal TextID As Integer) As WordMapRow
            Dim rowWordMapRow As WordMapRow = CType(Me.NewRow,WordMapRow)
            Dim columnValuesArray() As Object = New Object() {WordID, TextID}
            rowWordMapRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowWordMapRow)
            Return rowWordMapRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As WordMapDataTable = CType(MyBase.Clone,WordMapDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New WordMapDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnWordID = MyBase.Columns("WordID")
            Me.columnTextID = MyBase.Columns("TextID")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnWordID = New Global.System.Data.DataColumn("WordID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnWordID)
            Me.columnTextID = New Global.System.Data.DataColumn("TextID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTextID)
            Me.columnWordID.AllowDBNull = false
            Me.columnTextID.AllowDBNull = false
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New WordMapRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(WordMapRow)
        End Function
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class WordMapRow
        Inherits Global.System.Data.DataRow

        Private tableWordMap As WordMapDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableWordMap = CType(Me.Table,WordMapDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property WordID() As Integer
            Get
                Return CType(Me(Me.tableWordMap.WordIDColumn),Integer)
            End Get
            Set
                Me(Me.tableWordMap.WordIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property TextID() As Integer
            Get
                Return CType(Me(Me.tableWordMap.TextIDColumn),Integer)
            End Get
            Set
                Me(Me.tableWordMap.TextIDColumn) = value
            End Set
        End Property
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class GeneralTextsNeutralDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralTextsNeutralRow)
        Implements IGdbGeneralTextsNeutral

        Private columnTextID As Global.System.Data.DataColumn

        Private columnStringID As Global.System.Data.DataColumn

        Private columnLanguageID As Global.System.Data.DataColumn

        Private columnLanguageText As Global.System.Data.DataColumn

        Private columnAcceleratorPosition As Global.System.Data.DataColumn

        Private columnPreferredTranslation As Global.System.Data.DataColumn

        Private columnNeutralID As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "GeneralTextsNeutral"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property TextIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTextID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property StringIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStringID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LanguageTextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageText
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property AcceleratorPositionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAcceleratorPosition
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property PreferredTranslationColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPreferredTranslation
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NeutralIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNeutralID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralTextsNeutralRow
            Get
                Return CType(Me.Rows(index),GeneralTextsNeutralRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddGeneralTextsNeutralRow(ByVal TextID As Integer, ByVal StringID As Integer, ByVal LanguageID As Integer, ByVal LanguageText As String, ByVal AcceleratorPosition As Integer, ByVal PreferredTranslation As Boolean, ByVal NeutralID As Integer) As GeneralTextsNeutralRow
            Dim rowGeneralTextsNeutralRow As GeneralTextsNeutralRow = CType(Me.NewRow,GeneralTextsNeutralRow)
            Dim columnValuesArray() As Object = New Object() {TextID, StringID, LanguageID, LanguageText, AcceleratorPosition, PreferredTranslation, NeutralID}
            rowGeneralTextsNeutralRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowGeneralTextsNeutralRow)
            Return rowGeneralTextsNeutralRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As GeneralTextsNeutralDataTable = CType(MyBase.Clone,GeneralTextsNeutralDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New GeneralTextsNeutralDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnTextID = MyBase.Columns("TextID")
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnLanguageID = MyBase.Columns("LanguageID")
            Me.columnLanguageText = MyBase.Columns("LanguageText")
            Me.columnAcceleratorPosition = MyBase.Columns("AcceleratorPosition")
            Me.columnPreferredTranslation = MyBase.Columns("PreferredTranslation")
            Me.columnNeutralID = MyBase.Columns("NeutralID")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnTextID = New Global.System.Data.DataColumn("TextID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTextID)
            Me.columnStringID = New Global.System.Data.DataColumn("StringID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStringID)
            Me.columnLanguageID = New Global.System.Data.DataColumn("LanguageID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLanguageID)
            Me.columnLanguageText = New Global.System.Data.DataColumn("LanguageText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLanguageText)
            Me.columnAcceleratorPosition = New Global.System.Data.DataColumn("AcceleratorPosition", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAcceleratorPosition)
            Me.columnPreferredTranslation = New Global.System.Data.DataColumn("PreferredTranslation", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPreferredTranslation)
            Me.columnNeutralID = New Global.System.Data.DataColumn("NeutralID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNeutralID)
            Me.columnLanguageText.MaxLength = 4000
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New GeneralTextsNeutralRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(GeneralTextsNeutralRow)
        End Function

        Private ReadOnly Property IGdbGeneralTextsNeutral_Count() As Integer Implements IGdbGeneralTextsNeutral.Count
            Get
                Return Me.Count
            End Get
        End Property

        Private ReadOnly Property IGdbGeneralTextsNeutral_Item(ByVal index As Integer) As IGdbGeneralTextsNeutralRow Implements IGdbGeneralTextsNeutral.Item
            Get
                Return Me.Item(index)
            End Get
        End Property

        Private ReadOnly Property IGdbGeneralTextsNeutral_Rows() As Global.System.Data.DataRowCollection Implements IGdbGeneralTextsNeutral.Rows
            Get
                Return Me.Rows
            End Get
        End Property

        Private Sub IGdbGeneralTextsNeutral_Clear() Implements IGdbGeneralTextsNeutral.Clear
            Me.Clear
        End Sub

        Private Function IGdbGeneralTextsNeutral_Select(ByVal filterExpression As String) As IGdbGeneralTextsNeutralRow() Implements IGdbGeneralTextsNeutral.Select
            Return CType(Me.Select(filterExpression),GeneralTextsNeutralRow())
        End Function
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GeneralTextsNeutralRow
        Inherits Global.System.Data.DataRow
        Implements IGdbGeneralTextsNeutralRow

        Private tableGeneralTextsNeutral As GeneralTextsNeutralDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralTextsNeutral = CType(Me.Table,GeneralTextsNeutralDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property TextID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.TextIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TextID' in table 'GeneralTextsNeutral' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.TextIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property StringID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.StringIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'StringID' in table 'GeneralTextsNeutral' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.StringIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property LanguageID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.LanguageIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LanguageID' in table 'GeneralTextsNeutral' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.LanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property LanguageText() As String
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.LanguageTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LanguageText' in table 'GeneralTextsNeutral' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.LanguageTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property AcceleratorPosition() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AcceleratorPosition' in table 'GeneralTextsNeutral' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property PreferredTranslation() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.PreferredTranslationColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredTranslation' in table 'GeneralTextsNeutral' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.PreferredTranslationColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property NeutralID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.NeutralIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NeutralID' in table 'GeneralTextsNeutral' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.NeutralIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsStringIDNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.StringIDColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetStringIDNull()
            Me(Me.tableGeneralTextsNeutral.StringIDColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsAcceleratorPositionNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetAcceleratorPositionNull()
            Me(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn) = Global.System.Convert.DBNull
        End Sub

        Private Property IGdbGeneralTextsNeutralRow_TextID() As Integer Implements IGdbGeneralTextsNeutralRow.TextID
            Get
                Return Me.TextID
            End Get
            Set
                Me.TextID = value
            End Set
        End Property

        Private Property IGdbGeneralTextsNeutralRow_StringID() As Integer Implements IGdbGeneralTextsNeutralRow.StringID
            Get
                Return Me.StringID
            End Get
            Set
                Me.StringID = value
            End Set
        End Property

        Private Property IGdbGeneralTextsNeutralRow_LanguageID() As Integer Implements IGdbGeneralTextsNeutralRow.LanguageID
            Get
                Return Me.LanguageID
            End Get
            Set
                Me.LanguageID = value
            End Set
        End Property

        Private Property IGdbGeneralTextsNeutralRow_LanguageText() As String Implements IGdbGeneralTextsNeutralRow.LanguageText
            Get
                Return Me.LanguageText
            End Get
            Set
                Me.LanguageText = value
            End Set
        End Property

        Private Property IGdbGeneralTextsNeutralRow_AcceleratorPosition() As Integer Implements IGdbGeneralTextsNeutralRow.AcceleratorPosition
            Get
                Return Me.AcceleratorPosition
            End Get
            Set
                Me.AcceleratorPosition = value
            End Set
        End Property

        Private Property IGdbGeneralTextsNeutralRow_PreferredTranslation() As Boolean Implements IGdbGeneralTextsNeutralRow.PreferredTranslation
            Get
                Return Me.PreferredTranslation
            End Get
            Set
                Me.PreferredTranslation = value
            End Set
        End Property

        Private Property IGdbGeneralTextsNeutralRow_NeutralID() As Integer Implements IGdbGeneralTextsNeutralRow.NeutralID
            Get
                Return Me.NeutralID
            End Get
            Set
                Me.NeutralID = value
            End Set
        End Property

        Private Function IGdbGeneralTextsNeutralRow_IsAcceleratorPositionNull() As Boolean Implements IGdbGeneralTextsNeutralRow.IsAcceleratorPositionNull
            Return Me.IsAcceleratorPositionNull
        End Function

        Private Sub IGdbGeneralTextsNeutralRow_SetAcceleratorPositionNull() Implements IGdbGeneralTextsNeutralRow.SetAcceleratorPositionNull
            Me.SetAcceleratorPositionNull
        End Sub

        Private ReadOnly Property IGdbGeneralTextsNeutralRow_TextWithAccelerator() As String Implements IGdbGeneralTextsNeutralRow.TextWithAccelerator
            Get
                If (Me.IsAcceleratorPositionNull) Then
                    Return Me.LanguageText
                End If
                Return modGlobalDbUtil.InsertAccelerator(Me.LanguageText, Me.AcceleratorPosition)
            End Get
        End Property
    End Class

    Partial Public Class TranslationMemoryDataTable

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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "TranslationMemory"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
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

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property TextIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTextID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property StringIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStringID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property WordIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWordID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property WordTextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnWordText
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NewLanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNewLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property OldLanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOldLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NewLanguageNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNewLanguageName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property OldLanguageNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOldLanguageName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property OriginalTextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOriginalText
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property TargetTextColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTargetText
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As TranslationMemoryRow
            Get
                Return CType(Me.Rows(index),TranslationMemoryRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddTranslationMemoryRow(ByVal TextID As Integer, ByVal StringID As Integer, ByVal WordID As Integer, ByVal WordText As String, ByVal NewLanguageID As Integer, ByVal OldLanguageID As Integer, ByVal NewLanguageName As String, ByVal OldLanguageName As String, ByVal OriginalText As String, ByVal TargetText As String) As TranslationMemoryRow
            Dim rowTranslationMemoryRow As TranslationMemoryRow = CType(Me.NewRow,TranslationMemoryRow)
            Dim columnValuesArray() As Object = New Object() {TextID, StringID, WordID, WordText, NewLanguageID, OldLanguageID, NewLanguageName, OldLanguageName, OriginalText, TargetText}
            rowTranslationMemoryRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowTranslationMemoryRow)
            Return rowTranslationMemoryRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As TranslationMemoryDataTable = CType(MyBase.Clone,TranslationMemoryDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New TranslationMemoryDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnTextID = MyBase.Columns("TextID")
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnWordID = MyBase.Columns("WordID")
            Me.columnWordText = MyBase.Columns("WordText")
            Me.columnNewLanguageID = MyBase.Columns("NewLanguageID")
            Me.columnOldLanguageID = MyBase.Columns("OldLanguageID")
            Me.columnNewLanguageName = MyBase.Columns("NewLanguageName")
            Me.columnOldLanguageName = MyBase.Columns("OldLanguageName")
            Me.columnOriginalText = MyBase.Columns("OriginalText")
            Me.columnTargetText = MyBase.Columns("TargetText")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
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
            Me.columnWordText.MaxLength = 255
            Me.columnNewLanguageName.MaxLength = 50
            Me.columnOldLanguageName.MaxLength = 50
            Me.columnOriginalText.MaxLength = 4000
            Me.columnTargetText.MaxLength = 4000
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New TranslationMemoryRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(TranslationMemoryRow)
        End Function
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class TranslationMemoryRow
        Inherits Global.System.Data.DataRow
        Implements IGdbTranslationMemoryRow

        Private tableTranslationMemory As TranslationMemoryDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableTranslationMemory = CType(Me.Table,TranslationMemoryDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property TextID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.TextIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TextID' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.TextIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property StringID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.StringIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'StringID' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.StringIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property WordID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.WordIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WordID' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.WordIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property WordText() As String
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.WordTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WordText' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.WordTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property NewLanguageID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.NewLanguageIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NewLanguageID' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.NewLanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property OldLanguageID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.OldLanguageIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OldLanguageID' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.OldLanguageIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property NewLanguageName() As String
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.NewLanguageNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NewLanguageName' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.NewLanguageNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property OldLanguageName() As String
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.OldLanguageNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OldLanguageName' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.OldLanguageNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property OriginalText() As String
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.OriginalTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OriginalText' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.OriginalTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property TargetText() As String
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.TargetTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TargetText' in table 'TranslationMemory' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.TargetTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsStringIDNull() As Boolean
            Return Me.IsNull(Me.tableTranslationMemory.StringIDColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetStringIDNull()
            Me(Me.tableTranslationMemory.StringIDColumn) = Global.System.Convert.DBNull
        End Sub

        Private ReadOnly Property IGdbTranslationMemoryRow_TextID() As Integer Implements IGdbTranslationMemoryRow.TextID
            Get
                Return Me.TextID
            End Get
        End Property

        Private ReadOnly Property IGdbTranslationMemoryRow_StringID() As Integer Implements IGdbTranslationMemoryRow.StringID
            Get
                Return Me.StringID
            End Get
        End Property

        Private ReadOnly Property IGdbTranslationMemoryRow_WordID() As Integer Implements IGdbTranslationMemoryRow.WordID
            Get
                Return Me.WordID
            End Get
        End Property

        Private ReadOnly Property IGdbTranslationMemoryRow_WordText() As String Implements IGdbTranslationMemoryRow.WordText
            Get
                Return Me.WordText
            End Get
        End Property

        Private ReadOnly Property IGdbTranslationMemoryRow_OriginalText() As String Implements IGdbTranslationMemoryRow.OriginalText
            Get
                Return Me.OriginalText
            End Get
        End Property

        Private ReadOnly Property IGdbTranslationMemoryRow_TargetText() As String Implements IGdbTranslationMemoryRow.TargetText
            Get
                Return Me.TargetText
            End Get
        End Property
    End Class
End Class
