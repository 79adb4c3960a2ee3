Option Strict Off
Option Explicit On

Partial Public Class GdbSqlCompact
    Inherits Global.System.Data.DataSet
    
    Partial Public Class TranslationMemoryDataTable
        Inherits Global.System.Data.TypedTableBase(Of TranslationMemoryRow)
        Implements IGdbTranslationMemory
        
        Private ReadOnly Property IGdbTranslationMemory_Count As Integer Implements IGdbTranslationMemory.Count
            Get
                Return Me.Count
            End Get
        End Property
        
        Private ReadOnly Property IGdbTranslationMemory_Item(index As Integer) As IGdbTranslationMemoryRow Implements IGdbTranslationMemory.Item
            Get
                Return Me(index)
            End Get
        End Property
        
        Private ReadOnly Property IGdbTranslationMemory_Rows As Global.System.Data.DataRowCollection Implements IGdbTranslationMemory.Rows
            Get
                Return Me.Rows
            End Get
        End Property
        
        Private Sub IGdbTranslationMemory_Clear() Implements IGdbTranslationMemory.Clear
            Me.Clear()
        End Sub
        
        Private Function IGdbTranslationMemory_Select(filterExpression As String) As IGdbTranslationMemoryRow() Implements IGdbTranslationMemory.Select
            Return DirectCast(CObj(Me.Select(filterExpression)), IGdbTranslationMemoryRow())
        End Function
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GeneralAttributesRow
        Inherits Global.System.Data.DataRow
        
        Private tableGeneralAttributes As GeneralAttributesDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralAttributes = CType(Me.Table,GeneralAttributesDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Name() As String
            Get
                Return CType(Me(Me.tableGeneralAttributes.NameColumn),String)
            End Get
            Set
                Me(Me.tableGeneralAttributes.NameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TextValue() As String
            Get
                Try 
                    Return CType(Me(Me.tableGeneralAttributes.TextValueColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TextValue' in table 'GeneralAttributes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralAttributes.TextValueColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NumValue() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralAttributes.NumValueColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NumValue' in table 'GeneralAttributes' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralAttributes.NumValueColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTextValueNull() As Boolean
            Return Me.IsNull(Me.tableGeneralAttributes.TextValueColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTextValueNull()
            Me(Me.tableGeneralAttributes.TextValueColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsNumValueNull() As Boolean
            Return Me.IsNull(Me.tableGeneralAttributes.NumValueColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetNumValueNull()
            Me(Me.tableGeneralAttributes.NumValueColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GeneralIdsRow
        Inherits Global.System.Data.DataRow
        Implements IGdbGeneralIdsRow
        
        Private tableGeneralIds As GeneralIdsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralIds = CType(Me.Table,GeneralIdsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property StringID() As Integer
            Get
                Return CType(Me(Me.tableGeneralIds.StringIDColumn),Integer)
            End Get
            Set
                Me(Me.tableGeneralIds.StringIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property OriginalLanguage() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralIds.OriginalLanguageColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OriginalLanguage' in table 'GeneralIds' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralIds.OriginalLanguageColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LanguagesRow() As LanguagesRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralIds_Languages")),LanguagesRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralIds_Languages"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GeneralTextsNeutralRow() As GeneralTextsNeutralRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralIds_Languages1")),GeneralTextsNeutralRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralIds_Languages1"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsOriginalLanguageNull() As Boolean
            Return Me.IsNull(Me.tableGeneralIds.OriginalLanguageColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetOriginalLanguageNull()
            Me(Me.tableGeneralIds.OriginalLanguageColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            If (Me.Table.ChildRelations("FK_GeneralTexts_GeneralIds") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_GeneralTexts_GeneralIds")),GeneralTextsRow())
            End If
        End Function
        
        Private Property IGdbGeneralIdsRow_StringID As Integer Implements IGdbGeneralIdsRow.StringID
            Get
                Return Me.StringID
            End Get
            Set
                Me.StringID = value
            End Set
        End Property
        
        Private Property IGdbGeneralIdsRow_OriginalLanguage As Integer Implements IGdbGeneralIdsRow.OriginalLanguage
            Get
                Return Me.OriginalLanguage
            End Get
            Set
                Me.OriginalLanguage = value
            End Set
        End Property
        
        Private Property IGdbGeneralIdsRow_GeneralTextsNeutralRow As IGdbGeneralTextsNeutralRow Implements IGdbGeneralIdsRow.GeneralTextsNeutralRow
            Get
                Return Me.GeneralTextsNeutralRow
            End Get
            Set
                Me.GeneralTextsNeutralRow = CType(value,GeneralTextsNeutralRow)
            End Set
        End Property
        
        Private Property IGdbGeneralIdsRow_LanguagesRow As IGdbLanguagesRow Implements IGdbGeneralIdsRow.LanguagesRow
            Get
                Return Me.LanguagesRow
            End Get
            Set
                Me.LanguagesRow = CType(value,LanguagesRow)
            End Set
        End Property
        
        Private Function IGdbGeneralIdsRow_IsOriginalLanguageNull() As Boolean Implements IGdbGeneralIdsRow.IsOriginalLanguageNull
            Return Me.IsOriginalLanguageNull
        End Function
        
        Private Sub IGdbGeneralIdsRow_SetOriginalLanguageNull() Implements IGdbGeneralIdsRow.SetOriginalLanguageNull
            Me.SetOriginalLanguageNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GeneralTextsRow
        Inherits Global.System.Data.DataRow
        Implements IGdbGeneralTextsRow
        
        Private tableGeneralTexts As GeneralTextsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralTexts = CType(Me.Table,GeneralTextsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TextID() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.TextIDColumn),Integer)
            End Get
            Set
                Me(Me.tableGeneralTexts.TextIDColumn) = value
            End Set
        End Property
        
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
        Public Property LanguageID() As Integer
            Get
                Return CType(Me(Me.tableGeneralTexts.LanguageIDColumn),Integer)
            End Get
            Set
                Me(Me.tableGeneralTexts.LanguageIDColumn) = value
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
        Public Property AcceleratorPosition() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTexts.AcceleratorPositionColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AcceleratorPosition' in table 'GeneralTexts' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTexts.AcceleratorPositionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PreferredTranslation() As Boolean
            Get
                Return CType(Me(Me.tableGeneralTexts.PreferredTranslationColumn),Boolean)
            End Get
            Set
                Me(Me.tableGeneralTexts.PreferredTranslationColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GeneralIdsRow() As GeneralIdsRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralTexts_GeneralIds")),GeneralIdsRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralTexts_GeneralIds"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LanguagesRow() As LanguagesRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralTexts_Languages")),LanguagesRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralTexts_Languages"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GeneralTextsNeutralRow() As GeneralTextsNeutralRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_GeneralTexts_Languages1")),GeneralTextsNeutralRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_GeneralTexts_Languages1"))
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsAcceleratorPositionNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTexts.AcceleratorPositionColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetAcceleratorPositionNull()
            Me(Me.tableGeneralTexts.AcceleratorPositionColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetWordMapRows() As WordMapRow()
            If (Me.Table.ChildRelations("FK_WordMap_GeneralTexts") Is Nothing) Then
                Return New WordMapRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_WordMap_GeneralTexts")),WordMapRow())
            End If
        End Function
        
        Public Sub DeleteMe()
            Dim lConn As SqlServerCe.SqlCeConnection = DirectCast(gdb, GdbSqlCompact).mConnection
            Using cmdUpdate As SqlServerCe.SqlCeCommand = New SqlServerCe.SqlCeCommand("DELETE FROM WordMap WHERE TextID = " & CStr(TextID), lConn)
                cmdUpdate.ExecuteNonQuery()
            End Using
            Me.Delete
        End Sub
        
        Private Property IGdbGeneralTextsRow_TextID As Integer Implements IGdbGeneralTextsRow.TextID
            Get
                Return Me.TextID
            End Get
            Set
                Me.TextID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_StringID As Integer Implements IGdbGeneralTextsRow.StringID
            Get
                Return Me.StringID
            End Get
            Set
                Me.StringID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_LanguageID As Integer Implements IGdbGeneralTextsRow.LanguageID
            Get
                Return Me.LanguageID
            End Get
            Set
                Me.LanguageID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_LanguageText As String Implements IGdbGeneralTextsRow.LanguageText
            Get
                Return Me.LanguageText
            End Get
            Set
                Me.LanguageText = value
            End Set
        End Property
        
        Private ReadOnly Property IGdbGeneralTextsRow_TextWithAccelerator As String Implements IGdbGeneralTextsRow.TextWithAccelerator
            Get
                If Me.IsAcceleratorPositionNull Then
                    Return Me.LanguageText
                Else
                    Return modGlobalDbUtil.InsertAccelerator(Me.LanguageText, Me.AcceleratorPosition)
                End If
            End Get
        End Property
        
        Private Property IGdbGeneralTextsRow_AcceleratorPosition As Integer Implements IGdbGeneralTextsRow.AcceleratorPosition
            Get
                Return Me.AcceleratorPosition
            End Get
            Set
                Me.AcceleratorPosition = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_PreferredTranslation As Boolean Implements IGdbGeneralTextsRow.PreferredTranslation
            Get
                Return Me.PreferredTranslation
            End Get
            Set
                Me.PreferredTranslation = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_GeneralIdsRow As IGdbGeneralIdsRow Implements IGdbGeneralTextsRow.GeneralIdsRow
            Get
                Return Me.GeneralIdsRow
            End Get
            Set
                Me.GeneralIdsRow = CType(value,GeneralIdsRow)
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_LanguagesRow As IGdbLanguagesRow Implements IGdbGeneralTextsRow.LanguagesRow
            Get
                Return Me.LanguagesRow
            End Get
            Set
                Me.LanguagesRow = CType(value,LanguagesRow)
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_GeneralTextsNeutralRow As IGdbGeneralTextsNeutralRow Implements IGdbGeneralTextsRow.GeneralTextsNeutralRow
            Get
                Return Me.GeneralTextsNeutralRow
            End Get
            Set
                Me.GeneralTextsNeutralRow = CType(value,GeneralTextsNeutralRow)
            End Set
        End Property
        
        Private Function IGdbGeneralTextsRow_IsAcceleratorPositionNull() As Boolean Implements IGdbGeneralTextsRow.IsAcceleratorPositionNull
            Return Me.IsAcceleratorPositionNull
        End Function
        
        Private Sub IGdbGeneralTextsRow_SetAcceleratorPositionNull() Implements IGdbGeneralTextsRow.SetAcceleratorPositionNull
            Me.SetAcceleratorPositionNull
        End Sub
        
        Private Sub IGdbGeneralTextsRow_DeleteMe() Implements IGdbGeneralTextsRow.DeleteMe
            Me.DeleteMe
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class LanguagesRow
        Inherits Global.System.Data.DataRow
        Implements IGdbLanguagesRow
        
        Private tableLanguages As LanguagesDataTable
        
        Private mSelected As Boolean = False
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableLanguages = CType(Me.Table,LanguagesDataTable)
        End Sub
        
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
        Public Property NeutralID() As Integer
            Get
                Return CType(Me(Me.tableLanguages.NeutralIDColumn),Integer)
            End Get
            Set
                Me(Me.tableLanguages.NeutralIDColumn) = value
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
        Public Property PreferredFont() As String
            Get
                Try 
                    Return CType(Me(Me.tableLanguages.PreferredFontColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredFont' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLanguages.PreferredFontColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PreferredSize() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableLanguages.PreferredSizeColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredSize' in table 'Languages' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableLanguages.PreferredSizeColumn) = value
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
        Public Function IsPreferredFontNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.PreferredFontColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPreferredFontNull()
            Me(Me.tableLanguages.PreferredFontColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPreferredSizeNull() As Boolean
            Return Me.IsNull(Me.tableLanguages.PreferredSizeColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPreferredSizeNull()
            Me(Me.tableLanguages.PreferredSizeColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralIdsRows() As GeneralIdsRow()
            If (Me.Table.ChildRelations("FK_GeneralIds_Languages") Is Nothing) Then
                Return New GeneralIdsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_GeneralIds_Languages")),GeneralIdsRow())
            End If
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            If (Me.Table.ChildRelations("FK_GeneralTexts_Languages") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_GeneralTexts_Languages")),GeneralTextsRow())
            End If
        End Function
        
        Private Property IGdbLanguagesRow_ColumnNumber As Integer Implements IGdbLanguagesRow.ColumnNumber
            Get
                Return ColumnNumber
            End Get
            Set
                ColumnNumber = value
            End Set
        End Property
        
        Private Property IGdbLanguagesRow_IetfLanguageTag As String Implements IGdbLanguagesRow.IetfLanguageTag
            Get
                Return IetfLanguageTag
            End Get
            Set
                IetfLanguageTag = value
            End Set
        End Property
        
        Private Property IGdbLanguagesRow_LanguageID As Integer Implements IGdbLanguagesRow.LanguageID
            Get
                Return LanguageID
            End Get
            Set
                LanguageID = value
            End Set
        End Property
        
        Private Property IGdbLanguagesRow_LanguageName As String Implements IGdbLanguagesRow.LanguageName
            Get
                Return LanguageName
            End Get
            Set
                LanguageName = value
            End Set
        End Property
        
        Private Property IGdbLanguagesRow_NeutralID As Integer Implements IGdbLanguagesRow.NeutralID
            Get
                Return NeutralID
            End Get
            Set
                NeutralID = value
            End Set
        End Property
        
        Private Property IGdbLanguagesRow_PreferredFont As String Implements IGdbLanguagesRow.PreferredFont
            Get
                Return PreferredFont
            End Get
            Set
                PreferredFont = value
            End Set
        End Property
        
        Private Property IGdbLanguagesRow_PreferredSize As Integer Implements IGdbLanguagesRow.PreferredSize
            Get
                Return PreferredSize
            End Get
            Set
                PreferredSize = value
            End Set
        End Property
        
        Private Function IGdbLanguagesRow_IsColumnNumberNull() As Boolean Implements IGdbLanguagesRow.IsColumnNumberNull
            Return IsColumnNumberNull()
        End Function
        
        Private Function IGdbLanguagesRow_IsPreferredFontNull() As Boolean Implements IGdbLanguagesRow.IsPreferredFontNull
            Return IsPreferredFontNull()
        End Function
        
        Private Function IGdbLanguagesRow_IsPreferredSizeNull() As Boolean Implements IGdbLanguagesRow.IsPreferredSizeNull
            Return IsPreferredSizeNull()
        End Function
        
        Private Sub IGdbLanguagesRow_SetColumnNumberNull() Implements IGdbLanguagesRow.SetColumnNumberNull
            SetColumnNumberNull
        End Sub
        
        Private Sub IGdbLanguagesRow_SetPreferredFontNull() Implements IGdbLanguagesRow.SetPreferredFontNull
            SetPreferredFontNull
        End Sub
        
        Private Sub IGdbLanguagesRow_SetPreferredSizeNull() Implements IGdbLanguagesRow.SetPreferredSizeNull
            SetPreferredSizeNull
        End Sub
        
        Private Property IGdbLanguagesRow_Selected As Boolean Implements IGdbLanguagesRow.Selected
            Get
                Return Selected
            End Get
            Set
                Selected = value
            End Set
        End Property
        
        Public Property Selected As Boolean
            Get
                Return mSelected
            End Get
            Set
                mSelected = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class WordMapRow
        Inherits Global.System.Data.DataRow
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableWordMap = CType(Me.Table,WordMapDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WordID() As Integer
            Get
                Return CType(Me(Me.tableWordMap.WordIDColumn),Integer)
            End Get
            Set
                Me(Me.tableWordMap.WordIDColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
