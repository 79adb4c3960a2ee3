Option Strict Off
Option Explicit On

Partial Public Class PdbSqlCompact

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub GeneralAttributesRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralAttributesRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub IgnoredModulesRowChangeEventHandler(ByVal sender As Object, ByVal e As IgnoredModulesRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub LanguagesRowChangeEventHandler(ByVal sender As Object, ByVal e As LanguagesRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub GeneralTextsRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralTextsRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub PropertiesRowChangeEventHandler(ByVal sender As Object, ByVal e As PropertiesRowChangeEvent)
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Delegate Sub GeneralIDsRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralIDsRowChangeEvent)
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GeneralIDsRow
        Inherits Global.System.Data.DataRow
        Implements IStringID
        
        Private tableGeneralIDs As GeneralIDsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralIDs = CType(Me.Table,GeneralIDsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property StringID() As Integer
            Get
                Return CType(Me(Me.tableGeneralIDs.StringIDColumn),Integer)
            End Get
            Set
                Me(Me.tableGeneralIDs.StringIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Comment() As String
            Get
                Try 
                    Return CType(Me(Me.tableGeneralIDs.CommentColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Comment' in table 'GeneralIDs' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralIDs.CommentColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ResourceName() As String
            Get
                Try 
                    Return CType(Me(Me.tableGeneralIDs.ResourceNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ResourceName' in table 'GeneralIDs' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralIDs.ResourceNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsCommentNull() As Boolean
            Return Me.IsNull(Me.tableGeneralIDs.CommentColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetCommentNull()
            Me(Me.tableGeneralIDs.CommentColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsResourceNameNull() As Boolean
            Return Me.IsNull(Me.tableGeneralIDs.ResourceNameColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetResourceNameNull()
            Me(Me.tableGeneralIDs.ResourceNameColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            If (Me.Table.ChildRelations("GeneralTextsStringID") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("GeneralTextsStringID")),GeneralTextsRow())
            End If
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetPropertiesRows() As PropertiesRow()
            If (Me.Table.ChildRelations("GeneralIDs_Properties") Is Nothing) Then
                Return New PropertiesRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("GeneralIDs_Properties")),PropertiesRow())
            End If
        End Function
        
        Private ReadOnly Property IStringID_ID() As Integer Implements IStringID.ID
            Get
                Return Me.StringID
            End Get
        End Property
        
        Private ReadOnly Property IStringID_Comment() As String Implements IStringID.Comment
            Get
                If (Me.IsCommentNull = true) Then
                    Return String.Empty
                Else
                    Return Me.Comment
                End If
            End Get
        End Property
        
        Private ReadOnly Property IStringID_ResourceName() As String Implements IStringID.ResourceName
            Get
                If (Me.IsResourceNameNull = true) Then
                    Return String.Empty
                Else
                    Return Me.ResourceName
                End If
            End Get
        End Property
    End Class

    
    Partial Public Class LanguagesRow
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LanguageID() As Integer
            Get
                Return CType(Me(Me.tableLanguages.LanguageIDColumn),Integer)
            End Get
            Set
                Me(Me.tableLanguages.LanguageIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LanguageName() As String
            Get
                Return CType(Me(Me.tableLanguages.LanguageNameColumn),String)
            End Get
            Set
                Me(Me.tableLanguages.LanguageNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property IetfLanguageTag() As String
            Get
                Return CType(Me(Me.tableLanguages.IetfLanguageTagColumn),String)
            End Get
            Set
                Me(Me.tableLanguages.IetfLanguageTagColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ColumnNumber() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableLanguages.ColumnNumberColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ColumnNumber' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLanguages.ColumnNumberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsColumnNumberNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.ColumnNumberColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetColumnNumberNull()
            Me(Me.tableLanguages.ColumnNumberColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            If (Me.Table.ChildRelations("GeneralTextsIetfLanguageTag") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("GeneralTextsIetfLanguageTag")),GeneralTextsRow())
            End If
        End Function
        
        Private ReadOnly Property ILanguage_LCID() As Integer Implements ILanguage.LCID
            Get
                Return Me.LanguageID
            End Get
        End Property
        
        Private ReadOnly Property ILanguage_IetfTag() As String Implements ILanguage.IetfTag
            Get
                Return Me.IetfLanguageTag
            End Get
        End Property
        
        Private ReadOnly Property ILanguage_Name() As String Implements ILanguage.Name
            Get
                Return Me.LanguageName
            End Get
        End Property
        
        Private ReadOnly Property ILanguage_ColumnNumber() As Integer Implements ILanguage.ColumnNumber
            Get
                If (Me.IsColumnNumberNull = true) Then
                    Return 100
                Else
                    Return Me.ColumnNumber
                End If
            End Get
        End Property
    End Class

    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GeneralTextsRow
        Inherits Global.System.Data.DataRow
        Implements ITranslation
        
        Private tableGeneralTexts As GeneralTextsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralTexts = CType(Me.Table,GeneralTextsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property StringID() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.StringIDColumn),Integer)
            End Get
            Set
                Me(Me.tableGeneralTexts.StringIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property IetfLanguageTag() As String
            Get
                Return CType(Me(Me.tableGeneralTexts.IetfLanguageTagColumn),String)
            End Get
            Set
                Me(Me.tableGeneralTexts.IetfLanguageTagColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LanguageText() As String
            Get
                Return CType(Me(Me.tableGeneralTexts.LanguageTextColumn),String)
            End Get
            Set
                Me(Me.tableGeneralTexts.LanguageTextColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Status() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.StatusColumn),Integer)
            End Get
            Set
                Me(Me.tableGeneralTexts.StatusColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GeneralIDsRow() As GeneralIDsRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("GeneralTextsStringID")),GeneralIDsRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("GeneralTextsStringID"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LanguagesRow() As LanguagesRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("GeneralTextsIetfLanguageTag")),LanguagesRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("GeneralTextsIetfLanguageTag"))
            End Set
        End Property
        
        Private ReadOnly Property ITranslation_ID() As Integer Implements ITranslation.ID
            Get
                Return Me.StringID
            End Get
        End Property
        
        Private ReadOnly Property ITranslation_IetfTag() As String Implements ITranslation.IetfTag
            Get
                Return Me.IetfLanguageTag
            End Get
        End Property
        
        Private ReadOnly Property ITranslation_Text() As String Implements ITranslation.Text
            Get
                Return Me.LanguageText
            End Get
        End Property
        
        Private ReadOnly Property ITranslation_Status() As ITranslation.enumTranslationStatus Implements ITranslation.Status
            Get
                Return CType(Me.Status, ITranslation.enumTranslationStatus)
            End Get
        End Property
    End Class

    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class PropertiesRow
        Inherits Global.System.Data.DataRow
        
        Private tableProperties As PropertiesDataTable
        
        ''' <summary>
        ''' Set when the property is found in the current scan of its component; not stored.
        ''' </summary>
        Public Detected As Boolean
        
        Private mProxy As PropertyProxy
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableProperties = CType(Me.Table,PropertiesDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Component() As String
            Get
                Return CType(Me(Me.tableProperties.ComponentColumn),String)
            End Get
            Set
                Me(Me.tableProperties.ComponentColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Name() As String
            Get
                Return CType(Me(Me.tableProperties.NameColumn),String)
            End Get
            Set
                Me(Me.tableProperties.NameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property StringID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableProperties.StringIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'StringID' in table 'Properties' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableProperties.StringIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Selected() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableProperties.SelectedColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Selected' in table 'Properties' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableProperties.SelectedColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ResourceName() As String
            Get
                Try 
                    Return CType(Me(Me.tableProperties.ResourceNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ResourceName' in table 'Properties' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableProperties.ResourceNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Hidden() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableProperties.HiddenColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Hidden' in table 'Properties' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableProperties.HiddenColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsStringIDNull() As Boolean
            Return Me.IsNull(Me.tableProperties.StringIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetStringIDNull()
            Me(Me.tableProperties.StringIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsSelectedNull() As Boolean
            Return Me.IsNull(Me.tableProperties.SelectedColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetSelectedNull()
            Me(Me.tableProperties.SelectedColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsResourceNameNull() As Boolean
            Return Me.IsNull(Me.tableProperties.ResourceNameColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetResourceNameNull()
            Me(Me.tableProperties.ResourceNameColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsHiddenNull() As Boolean
            Return Me.IsNull(Me.tableProperties.HiddenColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetHiddenNull()
            Me(Me.tableProperties.HiddenColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GeneralIDsRow() As GeneralIDsRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("GeneralIDs_Properties")),GeneralIDsRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("GeneralIDs_Properties"))
            End Set
        End Property
        
        ''' <summary>
        ''' The IControlProperty handed out for this row; it keeps the row it was read from.
        ''' </summary>
        Public Property Proxy() As PropertyProxy
            Get
                If (Me.mProxy Is Nothing) Then
                    Me.mProxy = New PropertyProxy(Me)
                Else
                    Me.mProxy.PropertyRow = Me
                End If
                Return Me.mProxy
            End Get
            Set
                Me.mProxy = value
                If (Not (value) Is Nothing) Then
                    value.PropertyRow = Me
                End If
            End Set
        End Property
    End Class

    
    ''' <summary>
    ''' A control property read from the database; the row it stands for is replaced when the
    ''' property is read again or renamed.
    ''' </summary>
    Public Class PropertyProxy
        Implements IControlProperty
        
        Public PropertyRow As PropertiesRow
        
        Public Sub New(ByVal row As PropertiesRow)
            MyBase.New
            Me.PropertyRow = row
        End Sub
        
        Private ReadOnly Property IControlProperty_Name() As String Implements IControlProperty.Name
            Get
                Return Me.PropertyRow.Name
            End Get
        End Property
        
        Private ReadOnly Property IControlProperty_StringID() As Integer Implements IControlProperty.StringID
            Get
                If (Me.PropertyRow.IsStringIDNull = true) Then
                    Return -1
                Else
                    Return Me.PropertyRow.StringID
                End If
            End Get
        End Property
        
        Private ReadOnly Property IControlProperty_Selected() As Boolean Implements IControlProperty.Selected
            Get
                If (Me.PropertyRow.IsSelectedNull = true) Then
                    Return False
                Else
                    Return Me.PropertyRow.Selected
                End If
            End Get
        End Property
        
        Private ReadOnly Property IControlProperty_ResourceName() As String Implements IControlProperty.ResourceName
            Get
                If (Me.PropertyRow.IsResourceNameNull = true) Then
                    Return String.Empty
                Else
                    Return Me.PropertyRow.ResourceName
                End If
            End Get
        End Property
        
        Private ReadOnly Property IControlProperty_Hidden() As Boolean Implements IControlProperty.Hidden
            Get
                If (Me.PropertyRow.IsHiddenNull = true) Then
                    Return False
                Else
                    Return Me.PropertyRow.Hidden
                End If
            End Get
        End Property
    End Class

    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class GeneralAttributesRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As GeneralAttributesRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As GeneralAttributesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As GeneralAttributesRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class IgnoredModulesRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As IgnoredModulesRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As IgnoredModulesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As IgnoredModulesRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class LanguagesRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As LanguagesRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As LanguagesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As LanguagesRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class GeneralTextsRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As GeneralTextsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As GeneralTextsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As GeneralTextsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class PropertiesRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As PropertiesRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As PropertiesRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As PropertiesRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
    
    '''<summary>
    '''Row event argument class
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Class GeneralIDsRowChangeEvent
        Inherits Global.System.EventArgs
        
        Private eventRow As GeneralIDsRow
        
        Private eventAction As Global.System.Data.DataRowAction
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New(ByVal row As GeneralIDsRow, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New
            Me.eventRow = row
            Me.eventAction = action
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Row() As GeneralIDsRow
            Get
                Return Me.eventRow
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
