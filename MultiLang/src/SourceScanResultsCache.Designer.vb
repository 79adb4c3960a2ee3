'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlRootAttribute("SourceScanResultsCache"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class SourceScanResultsCache
    Inherits Global.System.Data.DataSet
    
    Private tableSourceScanResults As SourceScanResultsDataTable
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false)>  _
    Public ReadOnly Property SourceScanResults() As SourceScanResultsDataTable
        Get
            Return Me.tableSourceScanResults
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As SourceScanResultsCache = CType(MyBase.Clone,SourceScanResultsCache)
        cln.InitVars
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Friend Sub InitVars()
        Me.tableSourceScanResults = CType(MyBase.Tables("SourceScanResults"),SourceScanResultsDataTable)
        If (Not (Me.tableSourceScanResults) Is Nothing) Then
            Me.tableSourceScanResults.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "SourceScanResultsCache"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/SourceScanResultsCache.xsd"
        Me.EnforceConstraints = true
        Me.tableSourceScanResults = New SourceScanResultsDataTable()
        MyBase.Tables.Add(Me.tableSourceScanResults)
    End Sub
    

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class SourceScanResultsDataTable
        Inherits Global.System.Data.TypedTableBase(Of SourceScanResultsRow)

        Private columnSourceScanID As Global.System.Data.DataColumn

        Private columnModuleName As Global.System.Data.DataColumn

        Private columnLineNumber As Global.System.Data.DataColumn

        Private columnColumnNumber As Global.System.Data.DataColumn

        Private columnStringID As Global.System.Data.DataColumn

        Private columnOriginalText As Global.System.Data.DataColumn

        Private columnIsHidden As Global.System.Data.DataColumn

        Private columnIndexOnLine As Global.System.Data.DataColumn

        Private columnStartOfStatement As Global.System.Data.DataColumn

        Private columnOuterEndLine As Global.System.Data.DataColumn

        Private columnIsVerbatim As Global.System.Data.DataColumn

        Private columnIsHiddenBlock As Global.System.Data.DataColumn

        Private columnCodeElement As Global.System.Data.DataColumn

        Private columnRelativeLineNumber As Global.System.Data.DataColumn

        Private columnNamedResource As Global.System.Data.DataColumn

        Private columnIsHiddenString As Global.System.Data.DataColumn

        Private columnIsInterpolatedString As Global.System.Data.DataColumn

        Private columnClassName As Global.System.Data.DataColumn

        Private columnIsController As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "SourceScanResults"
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
        Public ReadOnly Property SourceScanIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSourceScanID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ModuleNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnModuleName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LineNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLineNumber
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
        Public ReadOnly Property StringIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStringID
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
        Public ReadOnly Property IsHiddenColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsHidden
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IndexOnLineColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIndexOnLine
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property StartOfStatementColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnStartOfStatement
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property OuterEndLineColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOuterEndLine
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IsVerbatimColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsVerbatim
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IsHiddenBlockColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsHiddenBlock
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property CodeElementColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCodeElement
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property RelativeLineNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnRelativeLineNumber
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NamedResourceColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNamedResource
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IsHiddenStringColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsHiddenString
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IsInterpolatedStringColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsInterpolatedString
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ClassNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnClassName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IsControllerColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsController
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As SourceScanResultsRow
            Get
                Return CType(Me.Rows(index),SourceScanResultsRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddSourceScanResultsRow(ByVal row As SourceScanResultsRow)
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddSourceScanResultsRow(ByVal SourceScanID As Integer, ByVal ModuleName As String, ByVal LineNumber As Integer, ByVal ColumnNumber As Integer, ByVal StringID As Integer, ByVal OriginalText As String, ByVal IsHidden As Boolean, ByVal IndexOnLine As Integer, ByVal StartOfStatement As Integer, ByVal OuterEndLine As Integer, ByVal IsVerbatim As Boolean, ByVal IsHiddenBlock As Boolean, ByVal CodeElement As String, ByVal RelativeLineNumber As Integer, ByVal NamedResource As String, ByVal IsHiddenString As Boolean, ByVal IsInterpolatedString As Boolean, ByVal ClassName As String, ByVal IsController As Boolean) As SourceScanResultsRow
            Dim rowSourceScanResultsRow As SourceScanResultsRow = CType(Me.NewRow,SourceScanResultsRow)
            Dim columnValuesArray() As Object = New Object() {SourceScanID, ModuleName, LineNumber, ColumnNumber, StringID, OriginalText, IsHidden, IndexOnLine, StartOfStatement, OuterEndLine, IsVerbatim, IsHiddenBlock, CodeElement, RelativeLineNumber, NamedResource, IsHiddenString, IsInterpolatedString, ClassName, IsController}
            rowSourceScanResultsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowSourceScanResultsRow)
            Return rowSourceScanResultsRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function FindBySourceScanID(ByVal SourceScanID As Integer) As SourceScanResultsRow
            Return CType(Me.Rows.Find(New Object() {SourceScanID}),SourceScanResultsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As SourceScanResultsDataTable = CType(MyBase.Clone,SourceScanResultsDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New SourceScanResultsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnSourceScanID = MyBase.Columns("SourceScanID")
            Me.columnModuleName = MyBase.Columns("ModuleName")
            Me.columnLineNumber = MyBase.Columns("LineNumber")
            Me.columnColumnNumber = MyBase.Columns("ColumnNumber")
            Me.columnStringID = MyBase.Columns("StringID")
            Me.columnOriginalText = MyBase.Columns("OriginalText")
            Me.columnIsHidden = MyBase.Columns("IsHidden")
            Me.columnIndexOnLine = MyBase.Columns("IndexOnLine")
            Me.columnStartOfStatement = MyBase.Columns("StartOfStatement")
            Me.columnOuterEndLine = MyBase.Columns("OuterEndLine")
            Me.columnIsVerbatim = MyBase.Columns("IsVerbatim")
            Me.columnIsHiddenBlock = MyBase.Columns("IsHiddenBlock")
            Me.columnCodeElement = MyBase.Columns("CodeElement")
            Me.columnRelativeLineNumber = MyBase.Columns("RelativeLineNumber")
            Me.columnNamedResource = MyBase.Columns("NamedResource")
            Me.columnIsHiddenString = MyBase.Columns("IsHiddenString")
            Me.columnIsInterpolatedString = MyBase.Columns("IsInterpolatedString")
            Me.columnClassName = MyBase.Columns("ClassName")
            Me.columnIsController = MyBase.Columns("IsController")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnSourceScanID = New Global.System.Data.DataColumn("SourceScanID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSourceScanID)
            Me.columnModuleName = New Global.System.Data.DataColumn("ModuleName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnModuleName)
            Me.columnLineNumber = New Global.System.Data.DataColumn("LineNumber", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLineNumber)
            Me.columnColumnNumber = New Global.System.Data.DataColumn("ColumnNumber", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumnNumber)
            Me.columnStringID = New Global.System.Data.DataColumn("StringID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStringID)
            Me.columnOriginalText = New Global.System.Data.DataColumn("OriginalText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOriginalText)
            Me.columnIsHidden = New Global.System.Data.DataColumn("IsHidden", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsHidden)
            Me.columnIndexOnLine = New Global.System.Data.DataColumn("IndexOnLine", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIndexOnLine)
            Me.columnStartOfStatement = New Global.System.Data.DataColumn("StartOfStatement", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStartOfStatement)
            Me.columnOuterEndLine = New Global.System.Data.DataColumn("OuterEndLine", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOuterEndLine)
            Me.columnIsVerbatim = New Global.System.Data.DataColumn("IsVerbatim", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsVerbatim)
            Me.columnIsHiddenBlock = New Global.System.Data.DataColumn("IsHiddenBlock", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsHiddenBlock)
            Me.columnCodeElement = New Global.System.Data.DataColumn("CodeElement", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCodeElement)
            Me.columnRelativeLineNumber = New Global.System.Data.DataColumn("RelativeLineNumber", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRelativeLineNumber)
            Me.columnNamedResource = New Global.System.Data.DataColumn("NamedResource", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNamedResource)
            Me.columnIsHiddenString = New Global.System.Data.DataColumn("IsHiddenString", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsHiddenString)
            Me.columnIsInterpolatedString = New Global.System.Data.DataColumn("IsInterpolatedString", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsInterpolatedString)
            Me.columnClassName = New Global.System.Data.DataColumn("ClassName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnClassName)
            Me.columnIsController = New Global.System.Data.DataColumn("IsController", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsController)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnSourceScanID}, true))
            Me.columnSourceScanID.AllowDBNull = false
            Me.columnSourceScanID.Unique = true
            Me.columnModuleName.AllowDBNull = false
            Me.columnLineNumber.AllowDBNull = false
            Me.columnColumnNumber.AllowDBNull = false
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New SourceScanResultsRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(SourceScanResultsRow)
        End Function
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class SourceScanResultsRow
        Inherits Global.System.Data.DataRow

        Private tableSourceScanResults As SourceScanResultsDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableSourceScanResults = CType(Me.Table,SourceScanResultsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SourceScanID() As Integer
            Get
                Return CType(Me(Me.tableSourceScanResults.SourceScanIDColumn),Integer)
            End Get
            Set
                Me(Me.tableSourceScanResults.SourceScanIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ModuleName() As String
            Get
                Return CType(Me(Me.tableSourceScanResults.ModuleNameColumn),String)
            End Get
            Set
                Me(Me.tableSourceScanResults.ModuleNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property LineNumber() As Integer
            Get
                Return CType(Me(Me.tableSourceScanResults.LineNumberColumn),Integer)
            End Get
            Set
                Me(Me.tableSourceScanResults.LineNumberColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ColumnNumber() As Integer
            Get
                Return CType(Me(Me.tableSourceScanResults.ColumnNumberColumn),Integer)
            End Get
            Set
                Me(Me.tableSourceScanResults.ColumnNumberColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property StringID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.StringIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'StringID' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.StringIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property OriginalText() As String
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.OriginalTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OriginalText' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.OriginalTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IsHidden() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.IsHiddenColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IsHidden' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.IsHiddenColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IndexOnLine() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.IndexOnLineColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IndexOnLine' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.IndexOnLineColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property StartOfStatement() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.StartOfStatementColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'StartOfStatement' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.StartOfStatementColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property OuterEndLine() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.OuterEndLineColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OuterEndLine' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.OuterEndLineColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IsVerbatim() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.IsVerbatimColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IsVerbatim' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.IsVerbatimColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IsHiddenBlock() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.IsHiddenBlockColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IsHiddenBlock' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.IsHiddenBlockColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property CodeElement() As String
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.CodeElementColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CodeElement' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.CodeElementColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property RelativeLineNumber() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.RelativeLineNumberColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'RelativeLineNumber' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.RelativeLineNumberColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property NamedResource() As String
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.NamedResourceColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NamedResource' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.NamedResourceColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IsHiddenString() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.IsHiddenStringColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IsHiddenString' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.IsHiddenStringColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IsInterpolatedString() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.IsInterpolatedStringColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IsInterpolatedString' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.IsInterpolatedStringColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ClassName() As String
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.ClassNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ClassName' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.ClassNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IsController() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableSourceScanResults.IsControllerColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'IsController' in table 'SourceScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableSourceScanResults.IsControllerColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsStringIDNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.StringIDColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetStringIDNull()
            Me(Me.tableSourceScanResults.StringIDColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsIsHiddenNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.IsHiddenColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsIsVerbatimNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.IsVerbatimColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsCodeElementNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.CodeElementColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsRelativeLineNumberNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.RelativeLineNumberColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsNamedResourceNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.NamedResourceColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub SetNamedResourceNull()
            Me(Me.tableSourceScanResults.NamedResourceColumn) = Global.System.Convert.DBNull
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsIsHiddenStringNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.IsHiddenStringColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsIsInterpolatedStringNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.IsInterpolatedStringColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsClassNameNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.ClassNameColumn)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsIsControllerNull() As Boolean
            Return Me.IsNull(Me.tableSourceScanResults.IsControllerColumn)
        End Function
    End Class
End Class
