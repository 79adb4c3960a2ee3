Option Strict Off
Option Explicit On

Imports MultiLangBase.ExtensionMethodsBase

Partial Public Class GdbSqlCompact
    Inherits Global.System.Data.DataSet

    Implements IGlobalDatabase



#Region "IGlobalDatabase Handler"


    Private Function IGlobalDatabase_GeneralIds_FillByStringID(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralIds_FillByStringID
        Return Me.AdapterGeneralIds.FillByStringID(Me.GeneralIds, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralIds_GetDataByStringID(StringID As Integer) As IGdbGeneralIds Implements IGlobalDatabase.GeneralIds_GetDataByStringID
        Return Me.AdapterGeneralIds.GetDataByStringID(StringID)
    End Function

    Private Function IGlobalDatabase_Languages_Fill() As Integer Implements IGlobalDatabase.Languages_Fill
        Return Me.AdapterLanguages.Fill(Me.Languages)
    End Function

    Private Function IGlobalDatabase_Languages_Update(LangRow As IGdbLanguagesRow) As Integer Implements IGlobalDatabase.Languages_Update
        Return Me.AdapterLanguages.Update(CType(LangRow, LanguagesRow))
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Fill() As Integer Implements IGlobalDatabase.GeneralTexts_Fill
        Return Me.AdapterGeneralTexts.Fill(Me.GeneralTexts)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByLanguageIDAndText(LanguageID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageIDAndText
        Return Me.AdapterGeneralTexts.FillByLanguageIDAndText(Me.GeneralTexts, LanguageID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByStringIDAndLanguageID(StringID As Integer, LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDAndLanguageID
        Return Me.AdapterGeneralTexts.FillByStringIDAndLanguageID(Me.GeneralTexts, StringID, LanguageID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDAndLanguageIDAndText
        Return Me.AdapterGeneralTexts.FillByStringIDAndLanguageIDAndText(Me.GeneralTexts, LanguageText, StringID, LanguageID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByLanguageIDPreferredOnlyOrdered(LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageIDPreferredOnlyOrdered
        Return Me.AdapterGeneralTexts.FillByLanguageIDPreferredOnlyOrdered(Me.GeneralTexts, LanguageID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTexts_FillByNeutralIDAndText
        Return Me.AdapterGeneralTexts.FillByNeutralIDAndText(Me.GeneralTexts, NeutralID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByStringID(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringID
        Return Me.AdapterGeneralTexts.FillByStringID(Me.GeneralTexts, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByLanguageID(LanguageID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByLanguageID
        Return Me.AdapterGeneralTexts.FillByLanguageID(Me.GeneralTexts, LanguageID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_FillByStringIDOrdered(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByStringIDOrdered
        Return Me.AdapterGeneralTexts.FillByStringIDOrdered(Me.GeneralTexts, StringID)
    End Function


    Private Function IGlobalDatabase_GeneralTexts_FillByTextID(TextID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_FillByTextID
        Return Me.AdapterGeneralTexts.FillByTextID(Me.GeneralTexts, TextID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetDataByStringIDAndLanguageIDAndText(StringID As Integer, LanguageID As Integer, LanguageText As String) As IGdbGeneralTexts Implements IGlobalDatabase.GeneralTexts_GetDataByStringIDAndLanguageIDAndText
        Return Me.AdapterGeneralTexts.GetDataByStringIDAndLanguageIDAndText(LanguageText, StringID, LanguageID)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetDataByNeutralIDAndText(NeutralID As Integer,
                                                                            LanguageText As String) As IGdbGeneralTexts Implements IGlobalDatabase.GeneralTexts_GetDataByNeutralIDAndText
        Return Me.AdapterGeneralTexts.GetDataByNeutralIDAndText(NeutralID, LanguageText)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetCountForStringIDAndLanguageID(LanguageID As Integer, StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTexts_GetCountForStringIDAndLanguageID
        Return Me.AdapterGeneralTexts.GetCountForStringIDAndLanguageID(LanguageID, StringID).Value
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Update(TextRow As IGdbGeneralTextsRow) As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return Me.AdapterGeneralTexts.Update(CType(TextRow, GeneralTextsRow))
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Update(TextTab As IGdbGeneralTexts) As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return Me.AdapterGeneralTexts.Update(CType(TextTab, GeneralTextsDataTable))
    End Function

    Private Function IGlobalDatabase_GeneralTexts_Update() As Integer Implements IGlobalDatabase.GeneralTexts_Update
        Return Me.AdapterGeneralTexts.Update(Me.GeneralTexts)
    End Function

    Private Function IGlobalDatabase_GeneralTexts_GetMaxTextID() As Integer Implements IGlobalDatabase.GeneralTexts_GetMaxTextID
        Return Me.AdapterGeneralTexts.GetMaxTextID().Value
    End Function

    Private Function IGlobalDatabase_GeneralTextsNeutral_FillByStringID(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByStringID
        Return Me.AdapterGeneralTextsNeutral.FillByStringID(Me.GeneralTextsNeutral, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralTextsNeutral_FillByStringIDPreferredOnly(StringID As Integer) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByStringIDPreferredOnly
        Return Me.AdapterGeneralTextsNeutral.FillByStringIDPreferredOnly(Me.GeneralTextsNeutral, StringID)
    End Function

    Private Function IGlobalDatabase_GeneralTextsNeutral_FillByNeutralIDAndText(NeutralID As Integer, LanguageText As String) As Integer Implements IGlobalDatabase.GeneralTextsNeutral_FillByNeutralIDAndText
        Return Me.AdapterGeneralTextsNeutral.FillByNeutralIDAndText(Me.GeneralTextsNeutral, NeutralID, LanguageText)
    End Function

    Private Function IGlobalDatabase_Words_FillByNeutralIdAndWordList(NeutralId As Integer, WordList As HashSet(Of String)) As Integer Implements IGlobalDatabase.Words_FillByNeutralIdAndWordList
        Dim WordVals As String = ""
        For Each CurWord As String In WordList
            If WordVals.Length > 0 Then WordVals &= ","
            Dim RepWord As String = Replace(CurWord, "'", "''")
            WordVals &= "'" & RepWord & "'"
        Next
        Dim SelectCommandText =
            "SELECT WordID, NeutralLanguageID, WordText, Ignored" &
            "   FROM Words WHERE NeutralLanguageID = " & NeutralId &
            "   AND WordText IN ( " & WordVals & " )" &
            " ORDER BY WordText"
        Me.AdapterWords.Adapter.SelectCommand = New SqlServerCe.SqlCeCommand(SelectCommandText, Me.mConnection)
        Me.Words.Clear()
        Return Me.AdapterWords.Adapter.Fill(Me.Words)
    End Function

    Private Function IGlobalDatabase_Words_Update() As Integer Implements IGlobalDatabase.Words_Update
        Return Me.AdapterWords.Update(Me.Words)
    End Function

    Private Function IGlobalDatabase_TranslationMemory_FillByNeutralIDsAndWordList(
        OldNeutralId As Integer, NewNeutralId As Integer, WordIdList As HashSet(Of Integer)) As Integer Implements IGlobalDatabase.TranslationMemory_FillByNeutralIDsAndWordList

        Dim adap As New GdbSqlCompactTableAdapters.TranslationMemoryTableAdapter
        Dim CmdText = adap.SelectSqlString
        Dim RestCmdText As String
        Dim First As Boolean = True
        RestCmdText = " WHERE NL.NeutralID = " & NewNeutralId &
            " AND OL.NeutralID = " & OldNeutralId & " AND W.WordID IN ("
        For Each CurWordID As Integer In WordIdList
            If First Then
                First = False
            Else
                RestCmdText &= ","
            End If
            RestCmdText &= CurWordID.ToString
        Next
        RestCmdText &= ") ORDER BY W.WordText"
        adap.Adapter.SelectCommand.CommandText = CmdText & RestCmdText
        Me.TranslationMemory.Clear()
        adap.Connection = Me.mConnection
        Return adap.Adapter.Fill(Me.TranslationMemory)
    End Function


    Private Function IGlobalDatabase_AddCultureInfoToGlobalDb(NewCi As System.Globalization.CultureInfo) As IGdbLanguagesRow Implements IGlobalDatabase.AddCultureInfoToGlobalDb
        Return Me.AddCultureInfoToGlobalDb(NewCi)
    End Function

    Private Function IGlobalDatabase_NewStringId(OriginalLanguageID As Integer) As Integer Implements IGlobalDatabase.NewStringId
        Return Me.NewStringId(OriginalLanguageID)
    End Function

    Private Sub IGlobalDatabase_AddWordIndex(LanguageText As String, GdbNeutralId As Integer, ci As System.Globalization.CultureInfo, TextID As Integer) Implements IGlobalDatabase.AddWordIndex
        Me.AddWordIndex(LanguageText, GdbNeutralId, ci, TextID)
    End Sub

    Private Sub IGlobalDatabase_SaveString(ByRef StringID As Integer, ByRef TextID As Integer, LangRow As IGdbLanguagesRow, NewText As String) Implements IGlobalDatabase.SaveString
        Me.SaveString(StringID, TextID, CType(LangRow, LanguagesRow), NewText)
    End Sub

    Private Sub IGlobalDatabase_RemoveLanguage(lr As IGdbLanguagesRow) Implements IGlobalDatabase.RemoveLanguage
        Me.RemoveLanguage(CType(lr, LanguagesRow))
    End Sub

    Private Function IGlobalDatabase_GetUsedStringIDs() As List(Of Integer) Implements IGlobalDatabase.GetUsedStringIDs
        Dim res As New List(Of Integer)
        Dim cmd As New SqlServerCe.SqlCeCommand("SELECT DISTINCT StringID FROM GeneralTexts ORDER BY StringID", Me.mConnection)
        Dim rReader As SqlServerCe.SqlCeDataReader = cmd.ExecuteReader()
        Do While rReader.Read()
            res.Add(CInt(rReader("StringId")))
        Loop
        rReader.Close()
        cmd.Dispose()
        Return res
    End Function

#End Region

    Public Function InitGdb(gdbnet As SqlServerCe.SqlCeConnection) As Boolean
        Me.mConnection = gdbnet
        Me.mAdapterLanguages = New GdbSqlCompactTableAdapters.LanguagesTableAdapter
        Me.mAdapterLanguages.Connection = Me.mConnection
        Me.mAdapterLanguages.Fill(Me.Languages)
        Me.mAdapterGeneralTexts = New GdbSqlCompactTableAdapters.GeneralTextsTableAdapter
        Me.mAdapterGeneralTexts.Connection = Me.mConnection
        Me.mAdapterGeneralTextsNeutral =
            New GdbSqlCompactTableAdapters.GeneralTextsNeutralTableAdapter
        Me.mAdapterGeneralTextsNeutral.Connection = Me.mConnection
        Me.mAdapterGeneralIds = New GdbSqlCompactTableAdapters.GeneralIdsTableAdapter()
        Me.mAdapterGeneralIds.Connection = Me.mConnection
        Me.mAdapterWords = New GdbSqlCompactTableAdapters.WordsTableAdapter()
        Me.mAdapterWords.Connection = Me.mConnection
        Me.mAdapterWordMap = New GdbSqlCompactTableAdapters.WordMapTableAdapter()
        Me.mAdapterWordMap.Connection = Me.mConnection
        Me.mAdapterGeneralAttributes = New GdbSqlCompactTableAdapters.GeneralAttributesTableAdapter()
        Me.mAdapterGeneralAttributes.Connection = Me.mConnection
        Me.mAdapterGeneralAttributes.Fill(Me.GeneralAttributes)
        Me.Languages.RestoreSelected()
        Return True
    End Function

    Public ReadOnly Property AdapterLanguages As GdbSqlCompactTableAdapters.LanguagesTableAdapter
        Get
            Return Me.mAdapterLanguages
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralTexts As GdbSqlCompactTableAdapters.GeneralTextsTableAdapter
        Get
            Return Me.mAdapterGeneralTexts
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralTextsNeutral As GdbSqlCompactTableAdapters.GeneralTextsNeutralTableAdapter
        Get
            Return Me.mAdapterGeneralTextsNeutral
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralIds As GdbSqlCompactTableAdapters.GeneralIdsTableAdapter
        Get
            Return Me.mAdapterGeneralIds
        End Get
    End Property

    Public ReadOnly Property AdapterWords As GdbSqlCompactTableAdapters.WordsTableAdapter
        Get
            Return Me.mAdapterWords
        End Get
    End Property

    Public ReadOnly Property AdapterWordMap As GdbSqlCompactTableAdapters.WordMapTableAdapter
        Get
            Return Me.mAdapterWordMap
        End Get
    End Property

    Public ReadOnly Property AdapterGeneralAttributes As GdbSqlCompactTableAdapters.GeneralAttributesTableAdapter
        Get
            Return Me.mAdapterGeneralAttributes
        End Get
    End Property


    Public Function NewStringId(OriginalLanguageID As Integer) As Integer
        Me.mAdapterGeneralIds.InsertNewRecord(OriginalLanguageID)
        Return CType(Me.mAdapterGeneralIds.GetMaxStringID(), Integer)
    End Function

    Public Sub SaveString(ByRef StringID As Integer, ByRef TextID As Integer,
                          LangRow As LanguagesRow, NewText As String)
        If NewText.IsNullOrEmpty() Then
            If TextID <> -1 Then
                'Zuerst Wortindizes löschen, danach Texteinträge löschen
                Me.mAdapterWordMap.DeleteByTextID(TextID)
                Me.mAdapterGeneralTexts.DeleteByTextID(TextID)
            End If
        ElseIf NewText.Length <= Me.GeneralTexts.LanguageTextColumn.MaxLength Then
            If StringID = -1 Then StringID = NewStringId(LangRow.LanguageID)
            Dim Pos = NewText.IndexOf("&"c)
            Dim DbText As String
            If Pos < 0 Then
                DbText = NewText
            Else
                DbText = Replace(NewText, "&", "", 1, 1)
            End If
            Dim SelectedTextsRows As GeneralTextsDataTable = Me.mAdapterGeneralTexts.GetDataByTextID(TextID)
            Dim TextRow As GeneralTextsRow
            Dim IsNewText As Boolean = False
            Dim IsChanged As Boolean = True
            If SelectedTextsRows.Rows.Count = 0 Then
                Dim getr = Me.mAdapterGeneralIds.GetDataByStringID(StringID)
                Dim CountOtherPreferredIds = Me.mAdapterGeneralTexts.GetCountForStringIDAndLanguageID(LangRow.LanguageID, StringID)
                TextRow = SelectedTextsRows.AddGeneralTextsRow(DirectCast(getr.Rows(0), GeneralIdsRow),
                                                               LangRow, DbText, Pos,
                                                               CountOtherPreferredIds.Value = 0)
                IsNewText = True
            Else
                TextRow = CType(SelectedTextsRows.Rows(0), GeneralTextsRow)
                If TextRow.LanguageText = DbText Then
                    IsChanged = False
                Else
                    TextRow.LanguageText = DbText
                    TextRow.AcceleratorPosition = Pos
                End If
            End If
            If IsChanged Then
                If Pos < 0 Then TextRow.SetAcceleratorPositionNull()
                Me.mAdapterGeneralTexts.Update(TextRow)
                If IsNewText Then
                    TextID = Me.AdapterGeneralTexts.GetMaxTextID.Value
                End If

                Dim ci As Global.System.Globalization.CultureInfo
                Try
                    ci = New Global.System.Globalization.CultureInfo(LangRow.IetfLanguageTag)
                Catch ex As Exception
                    ci = Nothing
                End Try
                AddWordIndex(DbText, LangRow.NeutralID, ci, TextID)
            End If
        Else
            'Text to long to save
        End If
    End Sub

    Friend Sub AddWordIndex(LanguageText As String, GdbNeutralId As Integer, ci As Global.System.Globalization.CultureInfo, TextID As Integer)
        Dim WordId As Integer
        mAdapterWordMap.DeleteByTextID(TextID)
        LanguageText = modGlobalDbUtil.TrimAndRemoveDoubleSpaces(LanguageText, ci)
        Dim SplittedParts() As String = Split(LanguageText, " ")
        Dim WordSet As HashSet(Of String) = SplittedParts.ToHashSet
        Dim DoneWords As New HashSet(Of String)
        For Each CurWord As String In WordSet
            CurWord = RemoveLeadingAndTrailingPunctuation(CurWord)
            If CurWord.Length > 0 AndAlso Not modGlobal.IsNumeric(CurWord) AndAlso DoneWords.Add(CurWord) Then
                Dim Words = Me.AdapterWords.GetDataByWord(CurWord, GdbNeutralId)

                If Words.Rows.Count = 0 Then
                    If CurWord.Length > Words.WordTextColumn.MaxLength Then
                        WordId = -1
                    Else
                        Dim Wr = Words.AddWordsRow(GdbNeutralId, CurWord, False)
                        Me.AdapterWords.Update(Wr)
                        Dim cmd As New SqlServerCe.SqlCeCommand("SELECT @@IDENTITY", mConnection)
                        WordId = CType(cmd.ExecuteScalar(), Integer)
                    End If
                Else
                    WordId = CType(Words.Rows(0), WordsRow).WordID
                End If
                If WordId <> -1 Then
                    Me.AdapterWordMap.AddMapEntry(WordId, TextID)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes leading and trailing Whitespaces or punctuation characters
    ''' </summary>
    Function RemoveLeadingAndTrailingPunctuation(Word As String) As String
        Dim StartPos = 0
        Dim EndPos = Word.Length
        Do While StartPos < EndPos AndAlso
                (Char.IsWhiteSpace(Word(StartPos)) OrElse Char.IsPunctuation(Word(StartPos)))
            StartPos += 1
        Loop
        Do While StartPos < EndPos AndAlso
                (Char.IsWhiteSpace(Word(EndPos - 1)) OrElse Char.IsPunctuation(Word(EndPos - 1)))
            EndPos -= 1
        Loop
        Return Word.Substring(StartPos, EndPos - StartPos)
    End Function


    Friend Function AddCultureInfoToGlobalDb(NewCi As Global.System.Globalization.CultureInfo) As LanguagesRow
        Dim Index As Integer
        Dim LanguageID As Integer
        Dim NeutralID As Integer
        Dim IetfTag As String = NewCi.Name
        If String.IsNullOrEmpty(IetfTag) Then IetfTag = "xx"
        Dim DisplayName As String

        Dim LangRow = Me.Languages.FindByIetfTag(IetfTag)
        If LangRow Is Nothing AndAlso NewCi.LCID <> 4096 Then
            LangRow = Me.Languages.FindByLanguageID(NewCi.LCID)
        End If
        If LangRow Is Nothing Then
            Index = Me.Languages.Count
            DisplayName = NewCi.DisplayName
            LanguageID = NewCi.LCID
            If LanguageID = 4096 Then
                Dim maxid = mAdapterLanguages.GetMaxLanguageID().Value
                If maxid >= 131072 Then
                    LanguageID = maxid + 1
                Else
                    LanguageID = 131072
                End If
                If NewCi.IsNeutralCulture OrElse NewCi.Parent Is System.Globalization.CultureInfo.InvariantCulture OrElse
                    NewCi.Parent.LCID = 4096 Then
                    'Erstmal zweistellige Sprachennummern
                    NeutralID = LanguageID
                Else
                    'dreistellige Sprachennummer
                    NeutralID = NewCi.Parent.LCID
                End If
            Else
                NeutralID = LanguageID And &H3FF ' Bit 0..9 Sprach-Id
            End If
            modGlobal.Log("Add language to global database, ID={0}, IetfTag={1}, Name={2}, NeutralID={3}",
                          LanguageID, IetfTag, DisplayName, NeutralID)
            LangRow = Me.Languages.AddLanguagesRow(LanguageID, DisplayName, NeutralID, Index, "Arial", 8, IetfTag)
            Me.mAdapterLanguages.Update(LangRow)
        End If
        Return LangRow
    End Function

    Public Sub RemoveLanguage(lr As LanguagesRow)
        If lr IsNot Nothing Then
            Dim cmd As New SqlServerCe.SqlCeCommand("DELETE FROM WordMap WHERE TextID IN ( SELECT TextID FROM GeneralTexts WHERE LanguageID = " & lr.LanguageID & " )", mConnection)
            cmd.ExecuteNonQuery()
            cmd = New SqlServerCe.SqlCeCommand("DELETE FROM GeneralTexts WHERE LanguageID = " & lr.LanguageID, mConnection)
            cmd.ExecuteNonQuery()
            cmd = New SqlServerCe.SqlCeCommand("UPDATE GeneralIds SET OriginalLanguage = NULL WHERE OriginalLanguage = " & lr.LanguageID, mConnection)
            cmd.ExecuteNonQuery()
            lr.Delete()
            Me.mAdapterLanguages.Update(Me.Languages)
        End If
    End Sub

    <Global.System.Serializable(),
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>
    Partial Public Class GeneralAttributesDataTable
        Inherits Global.System.Data.TypedTableBase(Of GeneralAttributesRow)

        Private columnName As Global.System.Data.DataColumn

        Private columnTextValue As Global.System.Data.DataColumn

        Private columnNumValue As Global.System.Data.DataColumn

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub New()
            MyBase.New()
            Me.TableName = "GeneralAttributes"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString() <> table.DataSet.Locale.ToString()) Then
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
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property NameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property TextValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTextValue
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property NumValueColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNumValue
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"), Global.System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralAttributesRow
            Get
                Return DirectCast(Me.Rows(index), GeneralAttributesRow)
            End Get
        End Property

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> Public Event GeneralAttributesRowChanging As GeneralAttributesRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> Public Event GeneralAttributesRowChanged As GeneralAttributesRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> Public Event GeneralAttributesRowDeleting As GeneralAttributesRowChangeEventHandler

        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> Public Event GeneralAttributesRowDeleted As GeneralAttributesRowChangeEventHandler

    End Class

End Class
