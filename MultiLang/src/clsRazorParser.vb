' Walks the Razor syntax tree of one .cshtml or .vbhtml file and turns what it finds into child
' rows of the component's grid row. These rows cover runs of plain HTML text, code string
' literals, IViewLocalizer indexer lookups and references to named resources, and each one is also
' recorded in the project's source scan results table. ScanRazorSingleComponentAsync prepares
' per-file state, opens the matching resx file and parses the file. ScanBlockAsync then recurses
' through blocks in source order and hands each span to the markup or code scanner. The scanners
' share fields for the pending HTML text, tag depth, quote state and the @model/@inject line flag,
' so spans must be visited strictly in document order. AddNode reuses existing child rows through
' the mNextIndex cursor, and leftover rows are trimmed once the walk ends.
Option Explicit On
Option Strict On

Imports EnvDTE
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports System.IO
Imports System.Resources
Imports System.Web.Razor
Imports System.Web.Razor.Parser.SyntaxTree
Imports System.Web.Razor.Text
Imports System.Web.Razor.Tokenizer.Symbols
Imports TreeGridViewVirtual

Partial Friend Class clsRazorParser : Implements IDisposable

  ''' <summary>
  ''' Number of unquoted '&lt;' seen minus unquoted '&gt;' across markup spans; text is collected
  ''' only while this is zero, that is, outside any tag.
  ''' </summary>
  Private mAngleBracketDepth As Integer
  ''' <summary>
  ''' The two quote flags are toggled only inside a tag, so an angle bracket within an attribute
  ''' value does not change the depth.
  ''' </summary>
  Private mInSingleQuotes As Boolean
  Private mInDoubleQuotes As Boolean

  ''' <summary>
  ''' Set when a model or inject identifier is seen; while it is set and no text is pending, markup
  ''' symbols up to the next newline are dropped, so the rest of that directive line is not taken as
  ''' HTML text.
  ''' </summary>
  Private mModelLine As Boolean

  Private mMLProject As ProjectInfoEx
  ''' <summary>
  ''' Component row whose Nodes list receives the results; mNextIndex is the position in that list
  ''' that AddNode compares with next.
  ''' </summary>
  Private mRazorNode As clsLanguageGridRow
  Private mNextIndex As Integer
  Private mCompInternalName As String
  Private mCompRelativeName As String
  Private mLocalizer As String

  Private mResSet As ResourceSet
  Private mResSetChecked As Boolean = False

  Private mRelativeName As String
  ''' <summary>
  ''' Derived from the relative path: Views\Home\Index.cshtml gives mRelativeName Views\Home\Index,
  ''' the relative pseudo-class name Views.Home.Index and the full name
  ''' RootNamespace.Views.Home.Index.
  ''' </summary>
  Private mPseudoClassNameRelative As String
  Private mPseudoClassNameFull As String

  ''' <summary>
  ''' mStart is where the pending HTML text begins; mEnd is the start of its latest trailing
  ''' white-space symbol, and is meaningful only while mEndValid is True.
  ''' </summary>
  Private mStart As SourceLocation
  Private mEnd As SourceLocation
  Private mEndValid As Boolean

  ''' <summary>
  ''' mText holds the pending text; mTrailingText holds white space after its last word, held back
  ''' and appended only if another word follows.
  ''' </summary>
  Private mText As String
  Private mTrailingText As String

  Private mNamedRes As clsNamedResources

  Public Sub Dispose() Implements IDisposable.Dispose
    CloseResourceSet()
  End Sub

#Region "Razor template engine parsing code"

  ' Razor syntax tree overview:
  ' MarkupBlock contains MarkupSpan and StatementBlock respectively CodeBlock
  ' MarkupSpan contains Html symbols
  ' StatementBlock contains CodeSpan
  ' CodeSpans contain empty sapce, natural text and Razor syntax symbols

  ' only Markup_Spans contain Html symbols, which includes HtmlSymbolType.WhiteSpace and HtmlSymbolType.NewLine
  ' skip white space at the beginning in Span_markup in ScanBlock
  Private Sub ScanSpan_Markup(ByVal s As Span, ByVal Depth As Integer)
    ' A symbol's location is its span's start plus its offset inside the span.
    For Each sy As ISymbol In s.Symbols
      Dim CurrentLocation As SourceLocation = s.Start + sy.Start
      Dim hsy As HtmlSymbol = TryCast(sy, HtmlSymbol)
      If hsy IsNot Nothing Then
        Select Case hsy.Type
          Case HtmlSymbolType.OpenAngle
            ' A '<' inside a quoted attribute value is not a tag start.
            If mInDoubleQuotes OrElse mInSingleQuotes Then
              Continue For
            End If
            ' A '<' at depth zero closes the current text run, so tag markup never becomes part of
            ' the text.
            If mAngleBracketDepth = 0 Then
              ' end of html text
              EndOfHtmlText(CurrentLocation)
            End If
            mAngleBracketDepth += 1
            Continue For
          Case HtmlSymbolType.CloseAngle
            If mInDoubleQuotes OrElse mInSingleQuotes Then
              Continue For
            End If
            mAngleBracketDepth -= 1
            ' Back outside the tag, both buffers are reset so collection starts fresh;
            ' EndOfHtmlText clears mText but not mTrailingText.
            If mAngleBracketDepth = 0 Then
              mText = String.Empty
              mTrailingText = String.Empty
            End If
            Continue For
        End Select
        ' Quotes are tracked only inside tags, because apostrophes in ordinary text are not
        ' delimiters.
        If mAngleBracketDepth > 0 Then
          Select Case hsy.Type
            Case HtmlSymbolType.DoubleQuote
              mInDoubleQuotes = Not mInDoubleQuotes
            Case HtmlSymbolType.SingleQuote
              mInSingleQuotes = Not mInSingleQuotes
          End Select
        End If
        If mAngleBracketDepth = 0 AndAlso sy.Content.HasContent Then
          ' An empty buffer means no run has started yet, so leading white space is skipped here.
          If mText.IsNullOrEmpty() Then
            ' skip white space at the beginning
            If mModelLine Then
              ' ignore all white space prior to first non-white space in model line
              If hsy.Type = HtmlSymbolType.NewLine Then
                ' The directive line ends at the first newline; every symbol before it is dropped,
                ' non-white ones included.
                mModelLine = False
              End If
            ElseIf hsy.Type <> HtmlSymbolType.WhiteSpace AndAlso hsy.Type <> HtmlSymbolType.NewLine _
                   AndAlso sy.Content.Trim.Length <> 0 Then
              ' find the next html text
              mStart = CurrentLocation
              ' A new run starts at its first non-white symbol and has no end location yet.
              mEndValid = False
              mText = sy.Content
              mTrailingText = String.Empty
            End If
          Else
            ' collect all non-white space symbols
            If hsy.Type = HtmlSymbolType.WhiteSpace OrElse hsy.Type = HtmlSymbolType.NewLine Then
              ' part of the html text, need to determine trailing white space
              mEnd = CurrentLocation
              ' Example "Hi there<": "Hi" at 0 starts the run, the space at 2 sets mEnd to 2 and
              ' is held back, "there" appends " there", and '<' at 8 ends the run as "Hi there"
              ' from 0 to 8.
              mEndValid = True
              mTrailingText &= sy.Content
            Else
              ' because the text already has a trailing white space is not at the end
              If mEndValid Then
                ' The held-back white space lies between words, so it becomes part of the text.
                mText &= mTrailingText
                mTrailingText = String.Empty
                mEndValid = False
              End If
              mText &= sy.Content
            End If
          End If
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Emits the pending run as a disabled HTML-text node; it does nothing inside a tag or when no
  ''' text is pending. It is called at '&lt;' and at the start of every non-markup span.
  ''' </summary>
  Private Sub EndOfHtmlText(ByVal CurrentLocation As SourceLocation)
    If mAngleBracketDepth <> 0 OrElse Not mText.HasContent Then
      Return
    End If
    If Not mEndValid Then
      ' With no trailing white space recorded, the run ends where it is being closed.
      mEnd = CurrentLocation
    End If
    Dim NodeName As String = String.Format(ml_string(3964, "HTML Text ({0},{1})"), mStart.LineIndex, mStart.CharacterIndex)
    ' HTML text has no resource name, so the outer text is the text itself.
    AddNode(enumNodeType.ntRazorHtmlStringDisabled, NodeName, mText, String.Empty, mStart, mEnd, mText, False,
            Nothing)
    mText = String.Empty
  End Sub

  ''' <summary>
  ''' Maps VB symbol types to C# ones so the code scanner needs one set of checks for both
  ''' languages. Both Concatenation and Add become Plus, FloatingPointLiteral becomes RealLiteral
  ''' and Equal becomes Assign; anything unmapped becomes Unknown.
  ''' </summary>
  Private Function VBSymbolToCSharpSymbol(ByVal vbst As VBSymbolType) As CSharpSymbolType
    Select Case vbst
      Case VBSymbolType.Unknown
        Return CSharpSymbolType.Unknown
      Case VBSymbolType.WhiteSpace
        Return CSharpSymbolType.WhiteSpace
      Case VBSymbolType.NewLine
        Return CSharpSymbolType.NewLine
      Case VBSymbolType.Comment
        Return CSharpSymbolType.Comment
      Case VBSymbolType.Identifier
        Return CSharpSymbolType.Identifier
      Case VBSymbolType.Keyword
        Return CSharpSymbolType.Keyword
      Case VBSymbolType.IntegerLiteral
        Return CSharpSymbolType.IntegerLiteral
      Case VBSymbolType.FloatingPointLiteral
        Return CSharpSymbolType.RealLiteral
      Case VBSymbolType.StringLiteral
        Return CSharpSymbolType.StringLiteral
      Case VBSymbolType.CharacterLiteral
        Return CSharpSymbolType.CharacterLiteral
      Case VBSymbolType.LeftParenthesis
        Return CSharpSymbolType.LeftParenthesis
      Case VBSymbolType.RightBrace
        Return CSharpSymbolType.RightBrace
      Case VBSymbolType.LeftBrace
        Return CSharpSymbolType.LeftBrace
      Case VBSymbolType.RightParenthesis
        Return CSharpSymbolType.RightParenthesis
      Case VBSymbolType.Hash
        Return CSharpSymbolType.Hash
      Case VBSymbolType.Comma
        Return CSharpSymbolType.Comma
      Case VBSymbolType.Dot
        Return CSharpSymbolType.Dot
      Case VBSymbolType.Colon
        Return CSharpSymbolType.Colon
      Case VBSymbolType.Concatenation
        Return CSharpSymbolType.Plus
      Case VBSymbolType.QuestionMark
        Return CSharpSymbolType.QuestionMark
      Case VBSymbolType.Subtract
        Return CSharpSymbolType.Minus
      Case VBSymbolType.Add
        Return CSharpSymbolType.Plus
      Case VBSymbolType.LessThan
        Return CSharpSymbolType.LessThan
      Case VBSymbolType.GreaterThan
        Return CSharpSymbolType.GreaterThan
      Case VBSymbolType.Equal
        Return CSharpSymbolType.Assign
      Case VBSymbolType.RightBracket
        Return CSharpSymbolType.RightBracket
      Case VBSymbolType.LeftBracket
        Return CSharpSymbolType.LeftBracket
      Case VBSymbolType.Transition
        Return CSharpSymbolType.Transition
      Case VBSymbolType.RazorCommentTransition
        Return CSharpSymbolType.RazorCommentTransition
      Case VBSymbolType.RazorCommentStar
        Return CSharpSymbolType.RazorCommentStar
      Case VBSymbolType.RazorComment
        Return CSharpSymbolType.RazorComment
      Case Else
        Return CSharpSymbolType.Unknown
    End Select
  End Function

  ''' <summary>
  ''' Only Text, which maps to Identifier, and WhiteSpace, which maps to WhiteSpace, are mapped, so
  ''' the name helpers can read words of a markup span as identifiers.
  ''' </summary>
  Private Function HtmlSymbolToCSharpSymbol(ByVal htst As HtmlSymbolType) As CSharpSymbolType
    Select Case htst
      Case HtmlSymbolType.Text
        Return CSharpSymbolType.Identifier
      Case HtmlSymbolType.WhiteSpace
        Return CSharpSymbolType.WhiteSpace
    End Select

    Return CSharpSymbolType.Unknown
  End Function

  ''' <summary>
  ''' The C# symbol type of a Razor symbol; VB and HTML symbols are mapped to their C# counterparts.
  ''' </summary>
  Private Function GetCSharpSymbolType(ByVal rs As ISymbol) As CSharpSymbolType
    If TypeOf rs Is CSharpSymbol Then Return CType(rs, CSharpSymbol).Type
    If TypeOf rs Is VBSymbol Then Return VBSymbolToCSharpSymbol(CType(rs, VBSymbol).Type)
    If TypeOf rs Is HtmlSymbol Then Return HtmlSymbolToCSharpSymbol(CType(rs, HtmlSymbol).Type)
    Return CSharpSymbolType.Unknown
  End Function

  ''' <summary>
  ''' Looks one symbol past i; past the end it returns Unknown, which stops every loop built on it.
  ''' </summary>
  Private Function PeekSymbolType(ByVal s As Span, ByVal i As Integer) As CSharpSymbolType
    If i + 1 < s.Symbols.Count Then
      Return GetCSharpSymbolType(s.Symbols(i + 1))
    Else
      Return CSharpSymbolType.Unknown
    End If
  End Function

  ''' <summary>
  ''' Advances i so that it ends on the last white-space symbol, leaving the next symbol as the
  ''' first non-white one; i always marks the last consumed symbol.
  ''' </summary>
  Private Sub SkipWhitespace(ByVal s As Span, ByRef i As Integer)
    While PeekSymbolType(s, i) = CSharpSymbolType.WhiteSpace
      i += 1
    End While
  End Sub

  ''' <summary>
  ''' Same as the overload above, but it also appends the skipped white space to OuterText so the
  ''' outer text reproduces the source.
  ''' </summary>
  Private Sub SkipWhitespace(ByVal s As Span, ByRef i As Integer, ByRef OuterText As String)
    While PeekSymbolType(s, i) = CSharpSymbolType.WhiteSpace
      i += 1
      OuterText &= s.Symbols(i).Content
    End While
  End Sub

  ''' <summary>
  ''' Reads alternating identifiers and dots after i and leaves i on the last one consumed. For
  ''' example, the symbols Microsoft, '.' and Extensions give "Microsoft.Extensions". A dot not
  ''' followed by an identifier is still included in the result.
  ''' </summary>
  Private Function GetDottedSymbol(ByVal s As Span, ByRef i As Integer) As String
    Dim Count As Integer = s.Symbols.Count
    Dim TheSymbol As String = String.Empty
    Dim ExpectDot As Boolean = False
    While i + 1 < Count
      Dim ri As ISymbol = s.Symbols(i + 1)
      Dim rist As CSharpSymbolType = GetCSharpSymbolType(ri)
      If ExpectDot AndAlso rist = CSharpSymbolType.Dot Then
        i += 1
        ExpectDot = False
        TheSymbol &= "."
      ElseIf Not ExpectDot AndAlso rist = CSharpSymbolType.Identifier Then
        ' An identifier ending in ';' finishes the name without the semicolon, and i is not
        ' advanced past it.
        If ri.Content.EndsWith(";") Then
          Dim Content As String = ri.Content.Substring(0, ri.Content.Length - 1)
          TheSymbol &= Content
          Exit While
        Else
          i += 1
          ExpectDot = True
          TheSymbol &= ri.Content
        End If
      Else
        Exit While
      End If
    End While
    Return TheSymbol
  End Function

  ''' <summary>
  ''' Reuses the row at mNextIndex if it has the same type and matches, by resource name for enabled
  ''' types and by original text otherwise, and refreshes its name, positions and outer text. On a
  ''' miss, that row and every row after it are removed, so later calls append new ones. Each call
  ''' also adds a scan result row, returned through ssrRow with a null StringID for the caller to
  ''' fill in.
  ''' </summary>
  Private Function AddNode(ByVal NewNodeType As enumNodeType, ByVal NodeName As String, ByVal Text As String,
                           ByVal ResourceName As String, ByVal OuterPos As SourceLocation,
                           ByVal OuterEnd As SourceLocation, ByVal OuterText As String, ByVal IsHiddenString As Boolean,
                           ByRef ssrRow As SourceScanResultsCache.SourceScanResultsRow) As clsRazorNode
    ' find or create a node of the right type
    Dim Node As clsRazorNode = Nothing
    If mNextIndex < mRazorNode.Nodes.Count Then
      ' look for the node
      Dim TheNode As clsRazorNode = TryCast(mRazorNode.Nodes(mNextIndex), clsRazorNode)
      If TheNode IsNot Nothing AndAlso TheNode.NodeType = NewNodeType Then
        If IsEnabled(NewNodeType) Then
          If TheNode.FullName = ResourceName Then
            Node = TheNode
          End If
        ElseIf TheNode.OriginalText = Text Then
          Node = TheNode
        End If
      End If
      If Node IsNot Nothing Then
        Node.Name = NodeName
        Node.SetPositions(OuterPos, OuterEnd)
        Node.OuterText = OuterText
        Node.IsHiddenString = IsHiddenString
      Else
        ' cache miss, flush the cache
        For i As Integer = mRazorNode.Nodes.Count - 1 To mNextIndex Step -1
          mRazorNode.Nodes.RemoveAt(i)
        Next
      End If
    End If

    If Node Is Nothing Then
      Node = New clsRazorNode(NewNodeType, mMLProject, NodeName, mCompInternalName,
                              Text, OuterPos, OuterEnd, mRazorNode.File)
      mRazorNode.Nodes.Add(Node)
      Node.OuterText = OuterText
      Node.IsHidden = False
      Node.IsHiddenString = IsHiddenString
      Node.IsHiddenBlock = False
      Node.StringId = -1
      Node.IsVerbatim = False
      Node.FullName = ResourceName
      Node.ClassName = mPseudoClassNameFull
      ' Zero padding makes string order match source order; absolute index 42 gives "000042".
      Node.SortKey = String.Format("{0:000000}", OuterPos.AbsoluteIndex)
    End If
    ' The cursor advances for reused and new rows alike, keeping it in step with the scan order.
    mNextIndex += 1

    ' Each call takes a fresh scan id, and the node keeps it to find its row.
    Dim r As Integer = mMLProject.NextSourceScanID()
    ssrRow = mMLProject.SourceScanResults.AddSourceScanResultsRow(r, mCompInternalName, OuterPos.LineIndex,
             OuterPos.CharacterIndex, -1, Text, Node.IsHidden, -1,
             OuterPos.LineIndex, OuterPos.LineIndex, False,
             False, Node.Name, -1, Node.FullName,
             Node.IsHiddenString, False, mPseudoClassNameFull, False)
    Node.SourceScanID = r
    ssrRow.SetStringIDNull()

    Return Node
  End Function

  ''' <summary>
  ''' Looks in the project's ASP.NET Core resource directory, first for the dotted pseudo-class
  ''' name, such as Views.Home.Index.resx, then for the folder path, such as Views\Home\Index.resx.
  ''' If neither exists, mResSet stays Nothing and localizer lookups show the key itself.
  ''' </summary>
  Private Sub OpenResourceSet()
    CloseResourceSet()
    mResSetChecked = True

    Dim BaseDir As String = Path.Combine(mMLProject.BaseDirectory, mMLProject.AspNetCoreResourceDirectory)
    Dim Path1 As String = Path.Combine(BaseDir, mPseudoClassNameRelative) & ".resx"
    Dim Path2 As String = Path.Combine(BaseDir, mRelativeName) & ".resx"
    Dim Path3 As String = Nothing
    If System.IO.File.Exists(Path1) Then
      Path3 = Path1
    ElseIf System.IO.File.Exists(Path2) Then
      Path3 = Path2
    Else
      Path3 = Nothing
    End If
    If Not Path3.HasContent Then
      Return
    End If

    Using r2 As New ResXResourceReader(Path3, mMLProject.TypeResolver)
      If r2 IsNot Nothing Then
        ' Relative file references inside the resx resolve from the resx's own folder.
        r2.BasePath = IO.Path.GetDirectoryName(Path3)
        Try
          ' The ResourceSet reads the entries while it is built, so the reader can be disposed
          ' afterwards; a read error is logged and leaves mResSet as Nothing.
          mResSet = New ResourceSet(r2)
          Log("Resx file opened: {0}", Path3)
        Catch ex As Exception
          mResSet = Nothing
          Log("Exception reading resx file: {0}", Path3)
          Log(ex.GetType().ToString())
          Log(ex.Message)
          Log(ex.StackTrace)
        End Try
        Return
      End If
      Log("Failed to open resx file: {0}", Path3)
    End Using
  End Sub

  Private Sub CloseResourceSet()
    If mResSet IsNot Nothing Then
      mResSet.Dispose()
      mResSet = Nothing
    End If
    ' Cleared even when no set was open, so the next open starts from an unchecked state.
    mResSetChecked = False
  End Sub

  Public Async Function ScanRazorSingleComponentAsync(ByVal cf As clsFile, ByVal ProgressSteps As Integer,
                                                      ByVal MLProject As ProjectInfoEx) _
       As Task(Of clsLanguageGridRow)
    mMLProject = MLProject
    mCompInternalName = cf.InternalName
    mCompRelativeName = cf.RelativePath

    ' Saving an open document first makes the parser, which reads the file from disk, see the
    ' editor's current text.
    If cf.Pit.IsOpen(EnvDTE.Constants.vsViewKindPrimary) Then
      SaveProjectItem(cf.Pit)
    End If

    Log("Scan razor file {0}", mCompInternalName)
    If AddInSettings.CacheAdditionalInformation Then
      ' delete content so it can be filled again
      ' if true and a component is not opened then information will be lost (SeverMode only)
      Dim Table As SourceScanResultsCache.SourceScanResultsDataTable = MLProject.GetSourceScanResults()
      ' Single quotes are doubled so a module name containing an apostrophe does not break the
      ' DataTable filter expression.
      Dim RowsToDelete() As SourceScanResultsCache.SourceScanResultsRow =
        DirectCast(Table.Select("ModuleName = '" & Replace(mCompInternalName, "'", "''") & "'"),
                      SourceScanResultsCache.SourceScanResultsRow())
      For Each r As SourceScanResultsCache.SourceScanResultsRow In RowsToDelete
        Table.Rows.Remove(r)
      Next
    End If

    ' Changing the extension to Nothing strips it.
    mRelativeName = IO.Path.ChangeExtension(cf.RelativePath, vbNullString)
    mPseudoClassNameRelative = mRelativeName.Replace("\"c, "."c)
    mPseudoClassNameFull = String.Format("{0}.{1}", mMLProject.RootNamespace, mPseudoClassNameRelative)

    mNamedRes = New clsNamedResources(MLProject, True)

    ' Reset so the localizer name from a previously scanned file does not carry over.
    mLocalizer = Nothing
    cf.RazorLocalizer = Nothing
    OpenResourceSet()

    Dim ext As String = cf.DotExtension
    Dim EngineHost As RazorEngineHost = Nothing
    ' The extension comparison ignores case; any extension other than these two leaves EngineHost
    ' as Nothing.
    If String.Compare(ext, ".cshtml", True) = 0 Then
      EngineHost = New RazorEngineHost(New CSharpRazorCodeLanguage())
    ElseIf String.Compare(ext, ".vbhtml", True) = 0 Then
      EngineHost = New RazorEngineHost(New VBRazorCodeLanguage())
    End If
    Dim templateEngine As New RazorTemplateEngine(EngineHost)
    Dim rr As ParserResults = Nothing
    Using sr As StreamReader = GetStreamReader(cf.FullPath)
      rr = templateEngine.ParseTemplate(sr)
    End Using

    If rr Is Nothing Then
      Log("RazorTemplateEngine.ParseTemplate() returns null")
      Return mRazorNode
    End If

    ' Parser failures and errors are only logged, and the scan goes on with whatever tree was
    ' produced.
    If Not rr.Success Then
      Log("RazorTemplateEngine.ParseTemplate() returns Success = False")
    Else
      Log("RazorTemplateEngine.ParseTemplate() returns Success = True")
    End If
    If rr.ParserErrors.Count > 0 Then
      Log("Parser errors in {0}", cf.InternalName)
      For Each err As RazorError In rr.ParserErrors
        Log(err.ToString())
      Next
    End If

    mRazorNode = FindOrCreateComponentNode(mMLProject.RootNodeSource.Nodes, cf)
    SetComponentNodeImageControls(mRazorNode, "System.Web.Mvc.ViewPage")
    ' Starting the cursor at zero makes AddNode compare against the existing child rows from the
    ' first.
    mNextIndex = 0
    mRazorNode.ClassName = mPseudoClassNameFull

    ' All text-collection state is reset, because it persists between spans and must not leak from
    ' an earlier file.
    mAngleBracketDepth = 0
    mInSingleQuotes = False
    mInDoubleQuotes = False
    mText = String.Empty
    mTrailingText = String.Empty

    mStart = rr.Document.Start
    mEnd = mStart
    mEndValid = False

    mModelLine = False

    Await ScanBlockAsync(rr.Document, ProgressSteps, 0)

    ' Rows past the cursor matched nothing in this scan, for example after content was removed
    ' from the file, so they are dropped.
    If mNextIndex < mRazorNode.Nodes.Count Then
      For i As Integer = mRazorNode.Nodes.Count - 1 To mNextIndex Step -1
        mRazorNode.Nodes.RemoveAt(i)
      Next
    End If

    MarkRequiredResourcesAspNetCore(mMLProject, mRazorNode, mPseudoClassNameFull)
    cf.RazorLocalizer = mLocalizer

    Return mRazorNode
  End Function

  ''' <summary>
  ''' Visits children depth-first in document order. Only the top call gets progress steps; nested
  ''' blocks get 0. Example: 4 children, 100 steps and a parent position of 20 move the bar to 45,
  ''' 70, 95 and 120.
  ''' </summary>
  Private Async Function ScanBlockAsync(ByVal b As Block, ByVal ProgressSteps As Integer, ByVal Depth As Integer) _
          As Task
    Dim ProgressOfParent As Integer = ProgressBarService.GetService().ProgressInternal
    Dim CountChildren As Integer = b.Children.Count
    Dim ItemsProcessed As Integer = 0
    For Each n As SyntaxTreeNode In b.Children
      If n.IsBlock Then
        Dim x As Block = TryCast(n, Block)
        If x IsNot Nothing Then
          Await ScanBlockAsync(x, 0, Depth + 1)
        End If
      Else
        Dim x As Span = TryCast(n, Span)
        If x IsNot Nothing Then
          Await ScanSpanAsync(x, Depth + 1)
        End If
      End If
      ItemsProcessed += 1
      If ProgressSteps > 0 Then
        SetProgressBar(ProgressOfParent + CInt(ItemsProcessed * ProgressSteps / CountChildren))
      End If
    Next
  End Function

  Private Async Function ScanSpanAsync(ByVal s As Span, ByVal Depth As Integer) As Task
    If s.Kind <> SpanKind.Markup Then
      ' close html text here so that a html text is always fully enclosed in a code block
      ' so that  you cannot find parts of a html text in two or more adacent code blocks
      EndOfHtmlText(s.Start)
    End If
    ' Other span kinds produce no nodes beyond closing the pending text.
    Select Case s.Kind
      Case SpanKind.Code
        Await ScanSpan_Code(s, Depth + 1)
      Case SpanKind.Markup
        ScanSpan_Markup(s, Depth + 1)
    End Select
  End Function

  ''' <summary>
  ''' Scans a code span's symbols for string literals, model and inject directives, localizer
  ''' indexers, named resources and using or imports directives. CurrentIndex is moved forward
  ''' inside the loop to skip symbols a handler has consumed.
  ''' </summary>
  Private Async Function ScanSpan_Code(ByVal s As Span, ByVal Depth As Integer) As Task
    Dim Count As Integer = s.Symbols.Count
    For CurrentIndex As Integer = 0 To Count - 1
      Dim rb As ISymbol = s.Symbols(CurrentIndex)
      Dim rbst As CSharpSymbolType = GetCSharpSymbolType(rb)
      Dim CurrentLocation As SourceLocation = s.Start + rb.Start
      If rbst = CSharpSymbolType.StringLiteral Then
        ' end of string literal
        Dim EndLocation As SourceLocation
        ' A literal ends where the next symbol starts; in the last position its end is computed
        ' from its own length on the same line.
        If CurrentIndex + 1 < Count Then
          EndLocation = s.Start + s.Symbols(CurrentIndex + 1).Start
        Else
          EndLocation = CurrentLocation +
                          New SourceLocation(rb.Content.Count(), 0, rb.Content.Count())
        End If
        Dim VerbatimStringLiteral As Boolean = False
        ' A literal written as (("text")) is flagged and passed to AddNode as IsHiddenString, and
        ' its range widens by two characters on each side. Example: with the first '(' at column
        ' 10, the literal "abc" spans 12 to 17 and the node spans 10 to 19.
        If CurrentIndex - 2 >= 0 AndAlso CurrentIndex + 2 < Count _
           AndAlso GetCSharpSymbolType(s.Symbols(CurrentIndex - 2)) = CSharpSymbolType.LeftParenthesis _
           AndAlso GetCSharpSymbolType(s.Symbols(CurrentIndex - 1)) = CSharpSymbolType.LeftParenthesis _
           AndAlso GetCSharpSymbolType(s.Symbols(CurrentIndex + 1)) = CSharpSymbolType.RightParenthesis _
           AndAlso GetCSharpSymbolType(s.Symbols(CurrentIndex + 2)) = CSharpSymbolType.RightParenthesis Then
          VerbatimStringLiteral = True
          CurrentLocation = New SourceLocation(CurrentLocation.AbsoluteIndex - 2, CurrentLocation.LineIndex,
                                               CurrentLocation.CharacterIndex - 2)
          EndLocation = New SourceLocation(EndLocation.AbsoluteIndex + 2, EndLocation.LineIndex,
                                           EndLocation.CharacterIndex + 2)
        End If
        Dim NodeName As String = String.Format(ml_string(3963, "String Literal ({0},{1})"), CurrentLocation.LineIndex,
                                               CurrentLocation.CharacterIndex)
        ' Drops the first and last character, the quotes, so "abc" in quotes becomes abc.
        Dim Txt As String = rb.Content.Substring(1, rb.Content.Count() - 2)
        AddNode(enumNodeType.ntRazorCodeStringDisabled, NodeName, Txt, String.Empty, CurrentLocation, EndLocation, Txt,
                VerbatimStringLiteral, Nothing)
      ElseIf rbst = CSharpSymbolType.Identifier Then
        If String.Compare(rb.Content, "model", True) = 0 Then
          mModelLine = True
        ElseIf String.Compare(rb.Content, "inject", True) = 0 Then
          mModelLine = True
          Dim dotted1 As String = Nothing
          Dim dotted2 As String = Nothing
          ' this is an inject directive
          Dim sp As Span = s.Next
          Dim i As Integer = 0
          SkipWhitespace(sp, i)
          If PeekSymbolType(sp, i) <> CSharpSymbolType.Identifier Then
            Continue For
          End If
          dotted1 = GetDottedSymbol(sp, i)
          SkipWhitespace(sp, i)
          If PeekSymbolType(sp, i) <> CSharpSymbolType.Identifier Then
            Continue For
          End If
          dotted2 = GetDottedSymbol(sp, i)
          ' For "@inject IViewLocalizer Localizer", dotted1 is IViewLocalizer and dotted2 is
          ' Localizer. Any dotted1 ending in IViewLocalizer, ignoring case, is accepted.
          If dotted1.EndsWith("IViewLocalizer", True, Globalization.CultureInfo.InvariantCulture) Then
            mLocalizer = dotted2
          End If
        ElseIf String.Compare(rb.Content, mLocalizer, True) = 0 Then
          ' Matches Localizer["key"] with optional white space between parts; any mismatch
          ' abandons the match, and symbols already skipped stay skipped.
          Dim StartIndex As Integer = CurrentIndex
          ' check the rest is like localizer["...."]
          Dim OuterText As String = rb.Content
          SkipWhitespace(s, CurrentIndex, OuterText)
          If PeekSymbolType(s, CurrentIndex) <> CSharpSymbolType.LeftBracket Then
            Continue For
          End If
          CurrentIndex += 1
          OuterText &= s.Symbols(CurrentIndex).Content
          SkipWhitespace(s, CurrentIndex, OuterText)
          If PeekSymbolType(s, CurrentIndex) <> CSharpSymbolType.StringLiteral Then
            Continue For
          End If
          CurrentIndex += 1
          rb = s.Symbols(CurrentIndex)
          OuterText &= rb.Content
          SkipWhitespace(s, CurrentIndex, OuterText)
          If PeekSymbolType(s, CurrentIndex) <> CSharpSymbolType.RightBracket Then
            Continue For
          End If
          CurrentIndex += 1
          OuterText &= s.Symbols(CurrentIndex).Content

          ' Content of two characters or fewer, such as an empty quoted string, produces no node.
          If rb.Content.Count() > 2 Then
            ' double-quote expected
            Dim ResName As String = rb.Content.Substring(1, rb.Content.Count() - 2)
            Dim Text As String = ResName
            If mResSet IsNot Nothing Then
              Try
                ' A missing key makes GetString return Nothing, so the key is shown; a non-string
                ' resource raises InvalidOperationException, and the key is kept too.
                Text = If(mResSet.GetString(ResName), ResName)
              Catch ex As InvalidOperationException
              End Try
            End If

            Dim EndLocation1 As SourceLocation
            If CurrentIndex + 1 < Count Then
              EndLocation1 = s.Start + s.Symbols(CurrentIndex + 1).Start
            Else
              EndLocation1 = s.Start + s.Symbols(CurrentIndex).Start + New SourceLocation(1, 0, 1)
            End If
            Dim NodeName As String = String.Format(ml_string(3965, "Localizer ({0},{1})"), CurrentLocation.LineIndex,
                                                   CurrentLocation.CharacterIndex)

            Dim NodeType As enumNodeType = enumNodeType.ntRazorCodeLocalizerEnabled
            Dim LocationStart As SourceLocation = CurrentLocation
            ' When the span holds only this expression, between an '@' transition and markup, it
            ' is an inline output like @Localizer["Hi"]; the start moves back one character and
            ' "@" is prepended to the outer text.
            If StartIndex = 0 AndAlso CurrentIndex = Count - 1 AndAlso s.Previous.Kind = SpanKind.Transition AndAlso
               s.Next.Kind = SpanKind.Markup Then
              NodeType = enumNodeType.ntRazorHtmlLocalizerEnabled
              LocationStart = New SourceLocation(CurrentLocation.AbsoluteIndex - 1, CurrentLocation.LineIndex,
                                                 CurrentLocation.CharacterIndex - 1)
              OuterText = "@" & OuterText
            End If
            Dim FoundRow As SourceScanResultsCache.SourceScanResultsRow = Nothing

            Dim n As clsRazorNode = AddNode(NodeType, NodeName, Text, ResName, LocationStart, EndLocation1, OuterText, False,
                            FoundRow)

            ' The string id is keyed by the pseudo-class name and the key, then copied into the
            ' scan row AddNode created.
            n.StringId = Await mMLProject.GetOrCreateStringIdForPropertyAsync(mPseudoClassNameFull, ResName, ResName,
                                             Text)
            FoundRow.StringID = n.StringId
          End If
        Else
          ' The returned index is the last symbol consumed while trying a named resource.
          CurrentIndex = Await CheckForNamedResourceAwait(s, CurrentIndex)
        End If
      ElseIf rbst = CSharpSymbolType.Keyword Then
        ' Records an alias or namespace only when some key of NamespaceResMap equals it or lies
        ' under it. Example: "@using R = MyApp.Res" with key MyApp.Res.Strings adds R mapped to
        ' MyApp.Res to AliasMap.
        If String.Compare(rb.Content, "using", True) = 0 OrElse String.Compare(rb.Content, "imports", True) = 0 Then
          Dim Alias1 As String = Nothing
          Dim FullNamespace As String = Nothing
          Dim CheckNamespace As String = Nothing
          ' this is an @using or @import directive
          SkipWhitespace(s, CurrentIndex)
          If PeekSymbolType(s, CurrentIndex) = CSharpSymbolType.Identifier Then
            Alias1 = GetDottedSymbol(s, CurrentIndex)
            SkipWhitespace(s, CurrentIndex)
            If PeekSymbolType(s, CurrentIndex) = CSharpSymbolType.Assign Then
              CurrentIndex += 1
              SkipWhitespace(s, CurrentIndex)
              If PeekSymbolType(s, CurrentIndex) = CSharpSymbolType.Identifier Then
                FullNamespace = GetDottedSymbol(s, CurrentIndex)
                CheckNamespace = FullNamespace & "."
                For Each ns As String In mNamedRes.NamespaceResMap.Keys
                  If ns = FullNamespace OrElse ns.StartsWith(CheckNamespace) Then
                    mNamedRes.AliasMap.Add(Alias1, FullNamespace)
                    Exit For
                  End If
                Next
              End If
            Else
              CheckNamespace = Alias1 & "."
              For Each ns As String In mNamedRes.NamespaceResMap.Keys
                If ns = Alias1 OrElse ns.StartsWith(CheckNamespace) Then
                  mNamedRes.UsingList.Add(Alias1)
                  Exit For
                End If
              Next
            End If
          End If
          Continue For
        End If
      End If
    Next
  End Function

  ''' <summary>
  ''' First tries the identifier alone, then walks a dotted chain, checking each next identifier
  ''' against the path so far and stopping at the first match. A leading alias is expanded. Returns
  ''' the index of the last consumed symbol, whether or not a match was found.
  ''' </summary>
  Private Async Function CheckForNamedResourceAwait(ByVal s As Span, ByVal i As Integer) As Task(Of Integer)
    Dim StartIndex As Integer = i
    Dim Count As Integer = s.Symbols.Count
    Dim rb As ISymbol = s.Symbols(i)
    Dim CurrentLocation As SourceLocation = s.Start + rb.Start
    Dim QualifiedNameEndPosition As SourceLocation = Nothing
    Dim SymbolContent As String = Nothing
    Dim NamedResource As ResourceString = mNamedRes.CheckForNamedResource(Nothing, rb.Content)
    If NamedResource IsNot Nothing Then
      QualifiedNameEndPosition =
        s.Start + rb.Start + New SourceLocation(rb.Content.Count(), 0, rb.Content.Count())
      SymbolContent = rb.Content
    Else
      Dim ModuleFullName As String = rb.Content
      Dim ExpectDot As Boolean = True
      ' Example: with R mapped to MyApp.Res, R.Strings.Hi checks Strings under MyApp.Res, then Hi
      ' under MyApp.Res.Strings.
      If mNamedRes.AliasMap.ContainsKey(ModuleFullName) Then
        ModuleFullName = mNamedRes.AliasMap(ModuleFullName)
      End If
      Dim ri As ISymbol
      While i + 1 < Count
        ri = s.Symbols(i + 1)
        Dim rist As CSharpSymbolType = GetCSharpSymbolType(ri)
        If ExpectDot AndAlso rist = CSharpSymbolType.Dot Then
          i += 1
          ExpectDot = False
        ElseIf Not ExpectDot AndAlso rist = CSharpSymbolType.Identifier Then
          i += 1
          ExpectDot = True
          NamedResource = mNamedRes.CheckForNamedResource(ModuleFullName, ri.Content)
          ModuleFullName &= "." & ri.Content
          If NamedResource IsNot Nothing Then
            QualifiedNameEndPosition =
              s.Start + ri.Start + New SourceLocation(ri.Content.Count(), 0, ri.Content.Count())
            ' With an alias, the recorded outer text is the expanded name rather than the source
            ' text.
            SymbolContent = ModuleFullName
            Exit While
          End If
        Else
          Exit While
        End If
      End While
    End If
    If NamedResource Is Nothing Then
      Return i
    End If
    Dim NewNodeType As enumNodeType = enumNodeType.ntRazorCodeStringEnabled
    Dim NewNodeStart As SourceLocation = CurrentLocation
    ' As with localizer lookups, a span holding only this reference between '@' and markup becomes
    ' an HTML node starting one character earlier; the outer text is not prefixed here.
    If StartIndex = 0 AndAlso i = Count - 1 AndAlso s.Previous.Kind = SpanKind.Transition AndAlso
       s.Next.Kind = SpanKind.Markup Then
      ' include the transition symbol in the newly created node
      NewNodeType = enumNodeType.ntRazorHtmlStringEnabled
      NewNodeStart = New SourceLocation(CurrentLocation.AbsoluteIndex - 1, CurrentLocation.LineIndex,
                                        CurrentLocation.CharacterIndex - 1)
    End If

    Await AddNamedResourceNode(NamedResource, NewNodeType, NewNodeStart, QualifiedNameEndPosition, SymbolContent)

    Return i
  End Function

  ''' <summary>
  ''' Names the node by its type, adds it through AddNode, then gets a string id keyed by the
  ''' resource file name and resource name and stores it in the new scan row.
  ''' </summary>
  Private Async Function AddNamedResourceNode(ByVal NamedResource As ResourceString, ByVal NewNodeType As enumNodeType, ByVal OuterPos As SourceLocation, ByVal OuterEnd As SourceLocation, ByVal OuterText As String) As Task
    Dim NodeName As String = String.Empty
    If NewNodeType = enumNodeType.ntRazorHtmlStringEnabled Then
      NodeName = String.Format(ml_string(3964, "HTML Text ({0},{1})"), OuterPos.LineIndex,
                               OuterPos.CharacterIndex)
    Else
      NodeName = String.Format(ml_string(3963, "String Literal ({0},{1})"), OuterPos.LineIndex,
                               OuterPos.CharacterIndex)
    End If

    Dim FoundRow As SourceScanResultsCache.SourceScanResultsRow = Nothing

    Dim n As clsRazorNode = AddNode(NewNodeType, NodeName, NamedResource.Text, NamedResource.ResourceName, OuterPos, OuterEnd,
                      OuterText, False, FoundRow)

    n.StringId = Await mMLProject.GetOrCreateStringIdForPropertyAsync(NamedResource.ResourceFile.Filename,
                                                                      NamedResource.ResourceName,
                                                                      NamedResource.ResourceName, NamedResource.Text)
    FoundRow.StringID = n.StringId
  End Function

#End Region

End Class
