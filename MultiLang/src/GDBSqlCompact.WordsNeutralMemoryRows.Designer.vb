Option Strict Off
Option Explicit On

Partial Public Class GdbSqlCompact
    Inherits Global.System.Data.DataSet
    
    Partial Public Class WordMapRow
        Inherits Global.System.Data.DataRow

        Private tableWordMap As WordMapDataTable

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TextID() As Integer
            Get
                Return CType(Me(Me.tableWordMap.TextIDColumn),Integer)
            End Get
            Set
                Me(Me.tableWordMap.TextIDColumn) = value
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GeneralTextsRow() As GeneralTextsRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_WordMap_GeneralTexts")),GeneralTextsRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_WordMap_GeneralTexts"))
            End Set
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WordsRow() As WordsRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("FK_WordMap_Words")),WordsRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("FK_WordMap_Words"))
            End Set
        End Property
        
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class WordsRow
        Inherits Global.System.Data.DataRow
        Implements IGdbWordsRow
        
        Private tableWords As WordsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableWords = CType(Me.Table,WordsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WordID() As Integer
            Get
                Return CType(Me(Me.tableWords.WordIDColumn),Integer)
            End Get
            Set
                Me(Me.tableWords.WordIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NeutralLanguageID() As Integer
            Get
                Return CType(Me(Me.tableWords.NeutralLanguageIDColumn),Integer)
            End Get
            Set
                Me(Me.tableWords.NeutralLanguageIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property WordText() As String
            Get
                Return CType(Me(Me.tableWords.WordTextColumn),String)
            End Get
            Set
                Me(Me.tableWords.WordTextColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Ignored() As Boolean
            Get
                Return CType(Me(Me.tableWords.IgnoredColumn),Boolean)
            End Get
            Set
                Me(Me.tableWords.IgnoredColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetWordMapRows() As WordMapRow()
            If (Me.Table.ChildRelations("FK_WordMap_Words") Is Nothing) Then
                Return New WordMapRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_WordMap_Words")),WordMapRow())
            End If
        End Function
        
        Private Property IGdbWordsRow_WordID() As Integer Implements IGdbWordsRow.WordID
            Get
                Return WordID
            End Get
            Set
                WordID = value
            End Set
        End Property
        
        Private Property IGdbWordsRow_NeutralLanguageID() As Integer Implements IGdbWordsRow.NeutralLanguageID
            Get
                Return NeutralLanguageID
            End Get
            Set
                NeutralLanguageID = value
            End Set
        End Property
        
        Private Property IGdbWordsRow_WordText() As String Implements IGdbWordsRow.WordText
            Get
                Return WordText
            End Get
            Set
                WordText = value
            End Set
        End Property
        
        Private Property IGdbWordsRow_Ignored() As Boolean Implements IGdbWordsRow.Ignored
            Get
                Return Ignored
            End Get
            Set
                Ignored = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Public Class GeneralTextsNeutralRow
        Inherits Global.System.Data.DataRow
        Implements IGdbGeneralTextsNeutralRow
        
        Private tableGeneralTextsNeutral As GeneralTextsNeutralDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableGeneralTextsNeutral = CType(Me.Table,GeneralTextsNeutralDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property AcceleratorPosition() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AcceleratorPosition' in table 'GeneralTextsNeutral' is"& _ 
                            " DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property PreferredTranslation() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableGeneralTextsNeutral.PreferredTranslationColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredTranslation' in table 'GeneralTextsNeutral' is "& _ 
                            "DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableGeneralTextsNeutral.PreferredTranslationColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTextIDNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.TextIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTextIDNull()
            Me(Me.tableGeneralTextsNeutral.TextIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsStringIDNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.StringIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetStringIDNull()
            Me(Me.tableGeneralTextsNeutral.StringIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsLanguageIDNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.LanguageIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetLanguageIDNull()
            Me(Me.tableGeneralTextsNeutral.LanguageIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsLanguageTextNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.LanguageTextColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetLanguageTextNull()
            Me(Me.tableGeneralTextsNeutral.LanguageTextColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsAcceleratorPositionNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetAcceleratorPositionNull()
            Me(Me.tableGeneralTextsNeutral.AcceleratorPositionColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsPreferredTranslationNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.PreferredTranslationColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetPreferredTranslationNull()
            Me(Me.tableGeneralTextsNeutral.PreferredTranslationColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsNeutralIDNull() As Boolean
            Return Me.IsNull(Me.tableGeneralTextsNeutral.NeutralIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetNeutralIDNull()
            Me(Me.tableGeneralTextsNeutral.NeutralIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralIdsRows() As GeneralIdsRow()
            If (Me.Table.ChildRelations("FK_GeneralIds_Languages1") Is Nothing) Then
                Return New GeneralIdsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_GeneralIds_Languages1")),GeneralIdsRow())
            End If
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            If (Me.Table.ChildRelations("FK_GeneralTexts_Languages1") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("FK_GeneralTexts_Languages1")),GeneralTextsRow())
            End If
        End Function
        
        Private Property IGdbGeneralTextsNeutralRow_TextID() As Integer Implements IGdbGeneralTextsNeutralRow.TextID
            Get
                Return TextID
            End Get
            Set
                TextID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsNeutralRow_StringID() As Integer Implements IGdbGeneralTextsNeutralRow.StringID
            Get
                Return StringID
            End Get
            Set
                StringID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsNeutralRow_LanguageID() As Integer Implements IGdbGeneralTextsNeutralRow.LanguageID
            Get
                Return LanguageID
            End Get
            Set
                LanguageID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsNeutralRow_LanguageText() As String Implements IGdbGeneralTextsNeutralRow.LanguageText
            Get
                Return LanguageText
            End Get
            Set
                LanguageText = value
            End Set
        End Property
        
        Private ReadOnly Property IGdbGeneralTextsNeutralRow_TextWithAccelerator() As String Implements IGdbGeneralTextsNeutralRow.TextWithAccelerator
            Get
                If Me.IsAcceleratorPositionNull Then Return Me.LanguageText
                Return InsertAccelerator(Me.LanguageText, Me.AcceleratorPosition)
            End Get
        End Property
        
        Private Property IGdbGeneralTextsNeutralRow_AcceleratorPosition() As Integer Implements IGdbGeneralTextsNeutralRow.AcceleratorPosition
            Get
                Return AcceleratorPosition
            End Get
            Set
                AcceleratorPosition = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsNeutralRow_PreferredTranslation() As Boolean Implements IGdbGeneralTextsNeutralRow.PreferredTranslation
            Get
                Return PreferredTranslation
            End Get
            Set
                PreferredTranslation = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsNeutralRow_NeutralID() As Integer Implements IGdbGeneralTextsNeutralRow.NeutralID
            Get
                Return NeutralID
            End Get
            Set
                NeutralID = value
            End Set
        End Property
        
        Private Function IGdbGeneralTextsNeutralRow_IsAcceleratorPositionNull() As Boolean Implements IGdbGeneralTextsNeutralRow.IsAcceleratorPositionNull
            Return IsAcceleratorPositionNull
        End Function
        
        Private Sub IGdbGeneralTextsNeutralRow_SetAcceleratorPositionNull() Implements IGdbGeneralTextsNeutralRow.SetAcceleratorPositionNull
            Call SetAcceleratorPositionNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class TranslationMemoryRow
        Inherits Global.System.Data.DataRow
        Implements IGdbTranslationMemoryRow
        
        Private tableTranslationMemory As TranslationMemoryDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableTranslationMemory = CType(Me.Table,TranslationMemoryDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property NewLanguageName() As String
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.NewLanguageNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'NewLanguageName' in table 'TranslationMemory' is DBNull."& _ 
                            "", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.NewLanguageNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property OldLanguageName() As String
            Get
                Try 
                    Return CType(Me(Me.tableTranslationMemory.OldLanguageNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'OldLanguageName' in table 'TranslationMemory' is DBNull."& _ 
                            "", e)
                End Try
            End Get
            Set
                Me(Me.tableTranslationMemory.OldLanguageNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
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
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTextIDNull() As Boolean
            Return Me.IsNull(Me.tableTranslationMemory.TextIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTextIDNull()
            Me(Me.tableTranslationMemory.TextIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsStringIDNull() As Boolean
            Return Me.IsNull(Me.tableTranslationMemory.StringIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetStringIDNull()
            Me(Me.tableTranslationMemory.StringIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsWordIDNull() As Boolean
            Return Me.IsNull(Me.tableTranslationMemory.WordIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetWordIDNull()
            Me(Me.tableTranslationMemory.WordIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsWordTextNull() As Boolean
            Return Me.IsNull(Me.tableTranslationMemory.WordTextColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetWordTextNull()
            Me(Me.tableTranslationMemory.WordTextColumn) = Global.System.Convert.DBNull
        End Sub
        
    End Class
    
End Class
