'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlRootAttribute("ControlsScanResultsCache"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class ControlsScanResultsCache
    Inherits Global.System.Data.DataSet
    
    Private tableControlsScanResults As ControlsScanResultsDataTable
    
    Private tableSelectedComponents As SelectedComponentsDataTable
    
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
    Public ReadOnly Property ControlsScanResults() As ControlsScanResultsDataTable
        Get
            Return Me.tableControlsScanResults
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false)>  _
    Public ReadOnly Property SelectedComponents() As SelectedComponentsDataTable
        Get
            Return Me.tableSelectedComponents
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As ControlsScanResultsCache = CType(MyBase.Clone,ControlsScanResultsCache)
        cln.InitVars
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Friend Sub InitVars()
        Me.tableControlsScanResults = CType(MyBase.Tables("ControlsScanResults"),ControlsScanResultsDataTable)
        If (Not (Me.tableControlsScanResults) Is Nothing) Then
            Me.tableControlsScanResults.InitVars
        End If
        Me.tableSelectedComponents = CType(MyBase.Tables("SelectedComponents"),SelectedComponentsDataTable)
        If (Not (Me.tableSelectedComponents) Is Nothing) Then
            Me.tableSelectedComponents.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "ControlsScanResultsCache"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/ControlsScanResultsCache.xsd"
        Me.EnforceConstraints = true
        Me.tableControlsScanResults = New ControlsScanResultsDataTable()
        MyBase.Tables.Add(Me.tableControlsScanResults)
        Me.tableSelectedComponents = New SelectedComponentsDataTable()
        MyBase.Tables.Add(Me.tableSelectedComponents)
    End Sub
    

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class ControlsScanResultsDataTable
        Inherits Global.System.Data.TypedTableBase(Of ControlsScanResultsRow)

        Private columnControlsScanID As Global.System.Data.DataColumn

        Private columnComponent As Global.System.Data.DataColumn

        Private columnFullName As Global.System.Data.DataColumn

        Private columnShortName As Global.System.Data.DataColumn

        Private columnControlType As Global.System.Data.DataColumn

        Private columnProgID As Global.System.Data.DataColumn

        Private columnOriginalText As Global.System.Data.DataColumn

        Private columnSortKey As Global.System.Data.DataColumn

        Private columnNodeType As Global.System.Data.DataColumn

        Private columnExpanded As Global.System.Data.DataColumn

        Private columnItemLevel As Global.System.Data.DataColumn

        Private columnArrayIndexOrCount As Global.System.Data.DataColumn

        Private columnCompilerName As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "ControlsScanResults"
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
        Public ReadOnly Property ControlsScanIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnControlsScanID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ComponentColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnComponent
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property FullNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnFullName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ShortNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnShortName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ControlTypeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnControlType
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ProgIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnProgID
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
        Public ReadOnly Property SortKeyColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSortKey
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NodeTypeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNodeType
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ExpandedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnExpanded
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ItemLevelColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnItemLevel
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ArrayIndexOrCountColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnArrayIndexOrCount
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property CompilerNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCompilerName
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As ControlsScanResultsRow
            Get
                Return CType(Me.Rows(index),ControlsScanResultsRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddControlsScanResultsRow(ByVal row As ControlsScanResultsRow)
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddControlsScanResultsRow(ByVal ControlsScanID As Integer, ByVal Component As String, ByVal FullName As String, ByVal ShortName As String, ByVal ControlType As String, ByVal ProgID As String, ByVal OriginalText As String, ByVal SortKey As String, ByVal NodeType As Integer, ByVal Expanded As Boolean, ByVal ItemLevel As Integer, ByVal ArrayIndexOrCount As Integer, ByVal CompilerName As String) As ControlsScanResultsRow
            Dim rowControlsScanResultsRow As ControlsScanResultsRow = CType(Me.NewRow,ControlsScanResultsRow)
            Dim columnValuesArray() As Object = New Object() {ControlsScanID, Component, FullName, ShortName, ControlType, ProgID, OriginalText, SortKey, NodeType, Expanded, ItemLevel, ArrayIndexOrCount, CompilerName}
            rowControlsScanResultsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowControlsScanResultsRow)
            Return rowControlsScanResultsRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function FindByControlsScanID(ByVal ControlsScanID As Integer) As ControlsScanResultsRow
            Return CType(Me.Rows.Find(New Object() {ControlsScanID}),ControlsScanResultsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As ControlsScanResultsDataTable = CType(MyBase.Clone,ControlsScanResultsDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New ControlsScanResultsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnControlsScanID = MyBase.Columns("ControlsScanID")
            Me.columnComponent = MyBase.Columns("Component")
            Me.columnFullName = MyBase.Columns("FullName")
            Me.columnShortName = MyBase.Columns("ShortName")
            Me.columnControlType = MyBase.Columns("ControlType")
            Me.columnProgID = MyBase.Columns("ProgID")
            Me.columnOriginalText = MyBase.Columns("OriginalText")
            Me.columnSortKey = MyBase.Columns("SortKey")
            Me.columnNodeType = MyBase.Columns("NodeType")
            Me.columnExpanded = MyBase.Columns("Expanded")
            Me.columnItemLevel = MyBase.Columns("ItemLevel")
            Me.columnArrayIndexOrCount = MyBase.Columns("ArrayIndexOrCount")
            Me.columnCompilerName = MyBase.Columns("CompilerName")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnControlsScanID = New Global.System.Data.DataColumn("ControlsScanID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnControlsScanID)
            Me.columnComponent = New Global.System.Data.DataColumn("Component", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnComponent)
            Me.columnFullName = New Global.System.Data.DataColumn("FullName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFullName)
            Me.columnShortName = New Global.System.Data.DataColumn("ShortName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnShortName)
            Me.columnControlType = New Global.System.Data.DataColumn("ControlType", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnControlType)
            Me.columnProgID = New Global.System.Data.DataColumn("ProgID", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProgID)
            Me.columnOriginalText = New Global.System.Data.DataColumn("OriginalText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOriginalText)
            Me.columnSortKey = New Global.System.Data.DataColumn("SortKey", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSortKey)
            Me.columnNodeType = New Global.System.Data.DataColumn("NodeType", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNodeType)
            Me.columnExpanded = New Global.System.Data.DataColumn("Expanded", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnExpanded)
            Me.columnItemLevel = New Global.System.Data.DataColumn("ItemLevel", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnItemLevel)
            Me.columnArrayIndexOrCount = New Global.System.Data.DataColumn("ArrayIndexOrCount", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnArrayIndexOrCount)
            Me.columnCompilerName = New Global.System.Data.DataColumn("CompilerName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCompilerName)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnControlsScanID}, true))
            Me.columnControlsScanID.AllowDBNull = false
            Me.columnControlsScanID.Unique = true
            Me.columnComponent.AllowDBNull = false
            Me.columnNodeType.AllowDBNull = false
            Me.columnExpanded.AllowDBNull = false
            Me.columnItemLevel.AllowDBNull = false
            Me.columnArrayIndexOrCount.AllowDBNull = false
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New ControlsScanResultsRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(ControlsScanResultsRow)
        End Function
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class ControlsScanResultsRow
        Inherits Global.System.Data.DataRow

        Private tableControlsScanResults As ControlsScanResultsDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableControlsScanResults = CType(Me.Table,ControlsScanResultsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ControlsScanID() As Integer
            Get
                Return CType(Me(Me.tableControlsScanResults.ControlsScanIDColumn),Integer)
            End Get
            Set
                Me(Me.tableControlsScanResults.ControlsScanIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property Component() As String
            Get
                Return CType(Me(Me.tableControlsScanResults.ComponentColumn),String)
            End Get
            Set
                Me(Me.tableControlsScanResults.ComponentColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property FullName() As String
            Get
                Try 
                    Return CType(Me(Me.tableControlsScanResults.FullNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FullName' in table 'ControlsScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableControlsScanResults.FullNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ShortName() As String
            Get
                Try 
                    Return CType(Me(Me.tableControlsScanResults.ShortNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ShortName' in table 'ControlsScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableControlsScanResults.ShortNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ControlType() As String
            Get
                Try 
                    Return CType(Me(Me.tableControlsScanResults.ControlTypeColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ControlType' in table 'ControlsScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableControlsScanResults.ControlTypeColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ProgID() As String
            Get
                Try 
                    Return CType(Me(Me.tableControlsScanResults.ProgIDColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProgID' in table 'ControlsScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableControlsScanResults.ProgIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property OriginalText() As String
            Get
                Try 
                    Return CType(Me(Me.tableControlsScanResults.OriginalTextColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OriginalText' in table 'ControlsScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableControlsScanResults.OriginalTextColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property SortKey() As String
            Get
                Try 
                    Return CType(Me(Me.tableControlsScanResults.SortKeyColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SortKey' in table 'ControlsScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableControlsScanResults.SortKeyColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property NodeType() As Integer
            Get
                Return CType(Me(Me.tableControlsScanResults.NodeTypeColumn),Integer)
            End Get
            Set
                Me(Me.tableControlsScanResults.NodeTypeColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property Expanded() As Boolean
            Get
                Return CType(Me(Me.tableControlsScanResults.ExpandedColumn),Boolean)
            End Get
            Set
                Me(Me.tableControlsScanResults.ExpandedColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ItemLevel() As Integer
            Get
                Return CType(Me(Me.tableControlsScanResults.ItemLevelColumn),Integer)
            End Get
            Set
                Me(Me.tableControlsScanResults.ItemLevelColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property ArrayIndexOrCount() As Integer
            Get
                Return CType(Me(Me.tableControlsScanResults.ArrayIndexOrCountColumn),Integer)
            End Get
            Set
                Me(Me.tableControlsScanResults.ArrayIndexOrCountColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property CompilerName() As String
            Get
                Try 
                    Return CType(Me(Me.tableControlsScanResults.CompilerNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'CompilerName' in table 'ControlsScanResults' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableControlsScanResults.CompilerNameColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function IsCompilerNameNull() As Boolean
            Return Me.IsNull(Me.tableControlsScanResults.CompilerNameColumn)
        End Function
    End Class

    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable()>  _
    Partial Public Class SelectedComponentsDataTable
        Inherits Global.System.Data.TypedTableBase(Of SelectedComponentsRow)

        Private columnComponent As Global.System.Data.DataColumn

        Private columnIsSelected As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "SelectedComponents"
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
        Public ReadOnly Property ComponentColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnComponent
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IsSelectedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIsSelected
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As SelectedComponentsRow
            Get
                Return CType(Me.Rows(index),SelectedComponentsRow)
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddSelectedComponentsRow(ByVal row As SelectedComponentsRow)
            Me.Rows.Add(row)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddSelectedComponentsRow(ByVal Component As String, ByVal IsSelected As Boolean) As SelectedComponentsRow
            Dim rowSelectedComponentsRow As SelectedComponentsRow = CType(Me.NewRow,SelectedComponentsRow)
            Dim columnValuesArray() As Object = New Object() {Component, IsSelected}
            rowSelectedComponentsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowSelectedComponentsRow)
            Return rowSelectedComponentsRow
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function FindByComponent(ByVal Component As String) As SelectedComponentsRow
            Return CType(Me.Rows.Find(New Object() {Component}),SelectedComponentsRow)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As SelectedComponentsDataTable = CType(MyBase.Clone,SelectedComponentsDataTable)
            cln.InitVars
            Return cln
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New SelectedComponentsDataTable()
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnComponent = MyBase.Columns("Component")
            Me.columnIsSelected = MyBase.Columns("IsSelected")
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnComponent = New Global.System.Data.DataColumn("Component", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnComponent)
            Me.columnIsSelected = New Global.System.Data.DataColumn("IsSelected", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIsSelected)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnComponent}, true))
            Me.columnComponent.AllowDBNull = false
            Me.columnComponent.Unique = true
            Me.columnIsSelected.AllowDBNull = false
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New SelectedComponentsRow(builder)
        End Function

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(SelectedComponentsRow)
        End Function
    End Class

    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class SelectedComponentsRow
        Inherits Global.System.Data.DataRow

        Private tableSelectedComponents As SelectedComponentsDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableSelectedComponents = CType(Me.Table,SelectedComponentsDataTable)
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property Component() As String
            Get
                Return CType(Me(Me.tableSelectedComponents.ComponentColumn),String)
            End Get
            Set
                Me(Me.tableSelectedComponents.ComponentColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Property IsSelected() As Boolean
            Get
                Return CType(Me(Me.tableSelectedComponents.IsSelectedColumn),Boolean)
            End Get
            Set
                Me(Me.tableSelectedComponents.IsSelectedColumn) = value
            End Set
        End Property
    End Class
End Class
