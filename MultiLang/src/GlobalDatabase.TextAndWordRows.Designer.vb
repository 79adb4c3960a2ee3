Option Strict Off
Option Explicit On

Partial Public Class GlobalDatabase
    Inherits Global.System.Data.DataSet
    
    Partial Public Class GeneralTextsRow
        Inherits Global.System.Data.DataRow
        Implements IGdbGeneralTextsRow
        
        Private tableGeneralTexts As GeneralTextsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GeneralTextsNeutralRow() As GeneralTextsNeutralRow
            Get
                Return CType(Me.GetParentRow(Me.Table.ParentRelations("LanguagesGeneralTexts1")),GeneralTextsNeutralRow)
            End Get
            Set
                Me.SetParentRow(value, Me.Table.ParentRelations("LanguagesGeneralTexts1"))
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
            Dim cn As OleDb.OleDbConnection = CType(modGlobal.gdb, GlobalDatabase).mConnection
            Using cmd As New OleDb.OleDbCommand("DELETE FROM WordMap WHERE TextID = ?", cn)
                cmd.Parameters.AddWithValue("@TextID", TextID)
                cmd.ExecuteNonQuery()
            End Using
            Me.Delete()
        End Sub
        
        Private Property IGdbGeneralTextsRow_TextID() As Integer Implements IGdbGeneralTextsRow.TextID
            Get
                Return Me.TextID
            End Get
            Set
                Me.TextID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_StringID() As Integer Implements IGdbGeneralTextsRow.StringID
            Get
                Return Me.StringID
            End Get
            Set
                Me.StringID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_LanguageID() As Integer Implements IGdbGeneralTextsRow.LanguageID
            Get
                Return Me.LanguageID
            End Get
            Set
                Me.LanguageID = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_LanguageText() As String Implements IGdbGeneralTextsRow.LanguageText
            Get
                Return Me.LanguageText
            End Get
            Set
                Me.LanguageText = value
            End Set
        End Property
        
        Private ReadOnly Property IGdbGeneralTextsRow_TextWithAccelerator() As String Implements IGdbGeneralTextsRow.TextWithAccelerator
            Get
                If Me.IsAcceleratorPositionNull() = True Then
                    Return LanguageText
                Else
                    Return InsertAccelerator(LanguageText, AcceleratorPosition)
                End If
            End Get
        End Property
        
        Private Property IGdbGeneralTextsRow_AcceleratorPosition() As Integer Implements IGdbGeneralTextsRow.AcceleratorPosition
            Get
                Return Me.AcceleratorPosition
            End Get
            Set
                Me.AcceleratorPosition = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_PreferredTranslation() As Boolean Implements IGdbGeneralTextsRow.PreferredTranslation
            Get
                Return Me.PreferredTranslation
            End Get
            Set
                Me.PreferredTranslation = value
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_GeneralIdsRow() As IGdbGeneralIdsRow Implements IGdbGeneralTextsRow.GeneralIdsRow
            Get
                Return Me.GeneralIdsRow
            End Get
            Set
                Me.GeneralIdsRow = CType(value,GeneralIdsRow)
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_LanguagesRow() As IGdbLanguagesRow Implements IGdbGeneralTextsRow.LanguagesRow
            Get
                Return Me.LanguagesRow
            End Get
            Set
                Me.LanguagesRow = CType(value,LanguagesRow)
            End Set
        End Property
        
        Private Property IGdbGeneralTextsRow_GeneralTextsNeutralRow() As IGdbGeneralTextsNeutralRow Implements IGdbGeneralTextsRow.GeneralTextsNeutralRow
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
    Partial Public Class WordsRow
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
                Return Me.WordID
            End Get
            Set
                Me.WordID = value
            End Set
        End Property
        
        Private Property IGdbWordsRow_NeutralLanguageID() As Integer Implements IGdbWordsRow.NeutralLanguageID
            Get
                Return Me.NeutralLanguageID
            End Get
            Set
                Me.NeutralLanguageID = value
            End Set
        End Property
        
        Private Property IGdbWordsRow_WordText() As String Implements IGdbWordsRow.WordText
            Get
                Return Me.WordText
            End Get
            Set
                Me.WordText = value
            End Set
        End Property
        
        Private Property IGdbWordsRow_Ignored() As Boolean Implements IGdbWordsRow.Ignored
            Get
                Return Me.Ignored
            End Get
            Set
                Me.Ignored = value
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class WordMapRow
        Inherits Global.System.Data.DataRow
        
        Private tableWordMap As WordMapDataTable
        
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
                Try 
                    Return CType(Me(Me.tableWordMap.WordIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'WordID' in table 'WordMap' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableWordMap.WordIDColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TextID() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableWordMap.TextIDColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TextID' in table 'WordMap' is DBNull.", e)
                End Try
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
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsWordIDNull() As Boolean
            Return Me.IsNull(Me.tableWordMap.WordIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetWordIDNull()
            Me(Me.tableWordMap.WordIDColumn) = Global.System.Convert.DBNull
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function IsTextIDNull() As Boolean
            Return Me.IsNull(Me.tableWordMap.TextIDColumn)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub SetTextIDNull()
            Me(Me.tableWordMap.TextIDColumn) = Global.System.Convert.DBNull
        End Sub
    End Class
    
    '''<summary>
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class GeneralTextsNeutralRow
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
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AcceleratorPosition' in table 'GeneralTextsNeutral' is DB"& _ 
                            "Null.", e)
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
                    Throw New Global.System.Data.StrongTypingException("The value for column 'PreferredTranslation' in table 'GeneralTextsNeutral' is DB"& _ 
                            "Null.", e)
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
            If (Me.Table.ChildRelations("LanguagesGeneralIds1") Is Nothing) Then
                Return New GeneralIdsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("LanguagesGeneralIds1")),GeneralIdsRow())
            End If
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function GetGeneralTextsRows() As GeneralTextsRow()
            If (Me.Table.ChildRelations("LanguagesGeneralTexts1") Is Nothing) Then
                Return New GeneralTextsRow(-1) {}
            Else
                Return CType(MyBase.GetChildRows(Me.Table.ChildRelations("LanguagesGeneralTexts1")),GeneralTextsRow())
            End If
        End Function
        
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
        
        Private ReadOnly Property IGdbGeneralTextsNeutralRow_TextWithAccelerator() As String Implements IGdbGeneralTextsNeutralRow.TextWithAccelerator
            Get
                If Me.IsAcceleratorPositionNull() = True Then
                    Return LanguageText
                Else
                    Return InsertAccelerator(LanguageText, AcceleratorPosition)
                End If
            End Get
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
    
End Class
