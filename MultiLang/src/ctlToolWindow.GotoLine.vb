' Finds the translatable-string row that matches the text under the editor caret and selects it in
' the tool window's controls or source grid. The method first checks the active document and its
' text or HTML window, then looks up the owning project in ActiveProjects and the file in that
' project's forms-and-controls list, offering to stop ignoring the module if needed. It then takes
' one of four search paths: XAML nodes for WPF non-code files, Razor nodes for cshtml and vbhtml,
' a Roslyn syntax-path match, or the add-in's own statement parser, with a separate ASP search for
' HTML windows. Each path loops over at most two passes: pass 0 searches the tree already built,
' and pass 1 rescans just this file and searches again. A message is shown if no pass finds a
' string.
Option Explicit On
Option Strict On
Option Compare Binary
Imports EnvDTE
Imports EnvDTE80
Imports System.Web.Razor
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices
Imports MultiLangProject
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Threading.Tasks.Dataflow
Imports System.Collections.Immutable
Imports MultiLangDteUtil
Imports System.ComponentModel
Imports Castle.DynamicProxy
Imports System.Reflection
Imports System.Numerics
Imports System.Windows
Imports System.Windows.Markup
Imports System.Security.Cryptography
Imports MetaDataUtilCLR
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports System.Text.RegularExpressions.Regex
Imports System.Web.Razor.Generator
Imports System.Web.Razor.Parser.SyntaxTree
Imports System.Web.Razor.Tokenizer.Symbols
Imports CommunityToolkit.Mvvm.Messaging
Imports System.Web.UI.HtmlTextWriterTag
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Text.Editor
Imports MultiLangServices
Imports Microsoft.VisualStudio.ComponentModelHost
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Operations
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.Text.Tagging
Imports MultiLangCommon

Partial Public Class ctlToolWindow
	Inherits System.Windows.Forms.UserControl
	Implements INotifyPropertyChanged

#Region "Private Member Variables"

	''' <summary>
	''' The shared intPass counter drives every search loop below, so a value set before a loop (for
	''' example 1 after un-ignoring a module) changes which pass that loop starts on.
	''' </summary>
	Private Async Function GotoLineAsync() As System.Threading.Tasks.Task
		Dim dd As EnvDTE.Document
		Dim dw As EnvDTE.Window = Nothing
		Dim lg As clsLanguageGridRow = Nothing
		Dim pi As ProjectInfoEx = Nothing
		Dim fc As clsFormOrControl = Nothing
		Dim blnIgnored As Boolean

		' Every DTE object used below must be touched on the UI thread, so the switch has to come
		' before the first oDte access.
		Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

		dd = oDte.ActiveDocument
		If dd Is Nothing Then Exit Function
		dw = dd.ActiveWindow
		If dw Is Nothing Then Exit Function
		' The loop variable is dw itself, so after the loop dw is either the first text or HTML
		' window or, with no match, the last window tried (or still ActiveWindow if the collection
		' is empty); the test below rejects the no-match cases.
		For Each dw In dd.Windows
			If TypeOf dw.Object Is TextWindow OrElse TypeOf dw.Object Is HTMLWindow Then
				Exit For
			End If
		Next
		If Not (TypeOf dw.Object Is TextWindow OrElse TypeOf dw.Object Is HTMLWindow) Then
			Await MultiLangServices.ErrorMessageService.ShowMessageAsync(ml_string(292, "Cursor is not positioned in a text window."), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
			Exit Function
		End If

		pi = Nothing
		For Each p1 In ActiveProjects
			' Projects are matched by object reference, not by name.
			If p1.Project Is dw.Project Then
				pi = p1
				Exit For
			End If
		Next

		If pi Is Nothing Then
			Await MultiLangServices.ErrorMessageService.ShowMessageAsync(ml_string(289, "Cursor is positioned in window belonging to a different project.") & vbCrLf & ml_string(290, "To work with this project in Multi-Language for Visual Studio, select it") & vbCrLf & ml_string(291, "in the drop down project list"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
			Exit Function
		End If

		Dim td = CType(dd.Object(""), EnvDTE.TextDocument)
		Dim tp As VirtualPoint = td.Selection.ActivePoint
		Dim intSelLine = tp.Line
		Dim intSelChar = tp.LineCharOffset
		Dim blnFoundString = False
		Dim intPass = 0
		' A file not found in the cached list gets one full Reinitialise and a second lookup; if
		' it is still missing the method ends without any message.
		Dim fd = pi.FormsAndControls.Files.FindByProjectItem(dd.ProjectItem)
		If fd Is Nothing Then
			Await pi.FormsAndControls.Reinitialise()
			fd = pi.FormsAndControls.Files.FindByProjectItem(dd.ProjectItem)
		End If
		If fd Is Nothing Then Exit Function

		fc = Await pi.FormsAndControls.FindByProjectItem(dd.ProjectItem, False)
		blnIgnored = pi.ProjectInfo.IsIgnoredModule(fd.InternalName)
		If blnIgnored Then
			' Answering Yes clears the ignore flag and sets intPass to 1, so the loop below skips
			' the cached tree, which was built while the module was ignored, and goes straight to
			' a rescan.
			If (Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1545, "The module {0} is currently ignored by Multi-Language for Visual Studio.") & vbCrLf & ml_string(1546, "Do you want to stop ignoring this module?"), fd.InternalName), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)) = DialogResult.Yes Then
				Await pi.ProjectInfo.IgnoreModuleAsync(fd.InternalName, False)
				blnIgnored = False
				intPass = 1
			End If
		End If
		' Jumping to the end skips the "no string" message, because the user has already answered
		' a prompt.
		If blnIgnored Then GoTo TidyUpAndExit

		If TypeOf dw.Object Is TextWindow Then
			Dim objSearchNode As clsXamlNode
			Dim intSearchChar As Integer
			Dim intSearchLine As Integer
			' Only non-code files of a form or control whose UI type is WPF take the XAML path;
			' code files and everything else go to the source tab.
			If Not fd.CodeFile AndAlso fc IsNot Nothing AndAlso IsWPF(fc.UiType) Then
				Dim objFoundNode As clsLanguageGridRow = Nothing
				'Purpose: Tests if string is for a control on the Xaml sheet of a form.

				Await SetTabIndexAsync(enumTabNumbers.tnControls)

				' Pass 0 uses the controls tree already built; pass 1 runs the pre-scan, rescans
				' this XAML file and runs the post-scan, in that order.
				Do
					Dim conXamlCollection As New List(Of clsLanguageGridRow)
					If intPass = 0 Then
						lg = FindComponentInControlsTreeByRelativeName(fd.MLProject, fd.RelativePath)
					Else
						Await ActionPreScanPropertiesAsync(pi)
						lg = Await ScanSingleXamlFileAsync(fc)
						Await ActionPostScanControlsAsync(pi)
					End If

					If lg Is Nothing Then Exit Do

					GetTranslatableNodes(lg.Nodes, conXamlCollection)
					For Each node In conXamlCollection
						objSearchNode = TryCast(node, clsXamlNode)
						' A line or position of -1 means the node has no recorded location, so it
						' cannot be compared with the caret and is skipped.
						If objSearchNode IsNot Nothing AndAlso objSearchNode.LineNumber <> -1 AndAlso objSearchNode.LinePosition <> -1 Then
							' The end of the string is found by moving an edit point from its
							' start by Length characters, so a string that wraps lines gets a
							' correct end line and offset.
							Dim editStart = tp.CreateEditPoint
							Try
								editStart.MoveToLineAndOffset(objSearchNode.LineNumber, objSearchNode.LinePosition)
								editStart.CharRight(objSearchNode.Length)
								intSearchLine = editStart.Line
								intSearchChar = editStart.LineCharOffset
								If tp.Line < objSearchNode.LineNumber Then
									blnFoundString = False
								ElseIf tp.Line > intSearchLine Then
									blnFoundString = False
								ElseIf tp.Line = objSearchNode.LineNumber AndAlso tp.LineCharOffset < objSearchNode.LinePosition Then
									blnFoundString = False
								ElseIf tp.Line = intSearchLine AndAlso tp.LineCharOffset > intSearchChar Then
									blnFoundString = False
								Else
									blnFoundString = True
									objFoundNode = node
									Exit For
								End If
							Catch ex As Exception
							End Try
						End If
					Next

					intPass = intPass + 1
				Loop Until blnFoundString OrElse intPass >= 2

				' objFoundNode is set only together with blnFoundString, so it cannot be Nothing
				' here.
				If blnFoundString Then
					objFoundNode.ExpandParent()
					tgvControlsGlobal.ClearSelection()
					objFoundNode.Selected = True
					EnsureRowVisible(tgvControlsGlobal, objFoundNode.VirtualIndex)
				End If

			Else
				Await SetTabIndexAsync(enumTabNumbers.tnSource)

				' Razor views are searched by the source location of each Razor node and not
				' through Roslyn.
				If fd.ProgLang = enumProgrammingLanguage.clCsHtml OrElse fd.ProgLang = enumProgrammingLanguage.clVbHtml Then
					Dim sglCodePane As clsLanguageGridRow
					Dim objSearchNode2 As clsRazorNode
					Dim intSearchLine1 As System.Web.Razor.Text.SourceLocation
					Dim intSearchLine2 As System.Web.Razor.Text.SourceLocation

					Do
						If intPass = 0 Then
							sglCodePane = FindComponentInSourceTreeByRelativeName(pi, fd.RelativePath)
						Else
							Using cpRazorParser As New clsRazorParser
								' The rescan also resets the grid's ShowHiddenNodes from the
								' current setting whenever it returns a tree.
								sglCodePane = Await cpRazorParser.ScanRazorSingleComponentAsync(fd, 100, pi)
								If sglCodePane IsNot Nothing Then
									tgvSourceGlobal.ShowHiddenNodes = AddInSettings.ShowHiddenProperties
								End If
							End Using
						End If
						If sglCodePane IsNot Nothing Then
							For Each row As clsLanguageGridRow In sglCodePane.Nodes
								objSearchNode2 = TryCast(row, clsRazorNode)
								If objSearchNode2 IsNot Nothing Then
									intSearchLine1 = objSearchNode2.OuterPos
									intSearchLine2 = objSearchNode2.OuterEnd
									If (intSelLine > intSearchLine1.LineIndex + 1) OrElse (intSelLine = intSearchLine1.LineIndex + 1 AndAlso intSelChar >= intSearchLine1.CharacterIndex + 1) Then
										If (intSelLine < intSearchLine2.LineIndex + 1) OrElse (intSelLine = intSearchLine2.LineIndex + 1 AndAlso intSelChar <= intSearchLine2.CharacterIndex + 1) Then
											' A hidden row found while hidden rows are not shown
											' is marked HiddenPending and the grid's virtual rows
											' are renumbered before EnsureRowVisible uses
											' VirtualIndex; the UI mode then changes to
											' PartiallyHidden.
											If row.IsHidden OrElse row.IsHiddenBlock Then
												If Not AddInSettings.ShowHiddenProperties Then
													row.HiddenPending = True
													row.Grid.NumberVirtualRows()
													HiddenModeForUI = HiddenModeUI.PartiallyHidden
													OnPropertyChanged("HiddenModeForUI")
												End If
											End If
											row.ExpandParent()
											tgvSourceGlobal.ClearSelection()
											row.Selected = True
											EnsureRowVisible(tgvSourceGlobal, row.VirtualIndex)
											blnFoundString = True
											Exit For
										End If
									End If
									' The search stops at the first node whose span starts after
									' the caret line, so it relies on the nodes being in document
									' order.
									If intSelLine < intSearchLine1.LineIndex + 1 Then Exit For
								End If
							Next
						End If
						intPass = intPass + 1
					Loop Until blnFoundString OrElse intPass >= 2

				Else
					' Only when Roslyn has a document with exactly this file path is the
					' syntax-path match used; otherwise the add-in's own statement parser runs.
					Dim rsln = RoslynProject(pi)
					Dim doc As Microsoft.CodeAnalysis.Document = Nothing
					If rsln IsNot Nothing Then
						doc = rsln.Documents.FirstOrDefault(Function(d) d.FilePath = fd.FullPath)
					End If
					If doc IsNot Nothing Then
						Dim objViewHost As IWpfTextView
						Dim csrPos As Microsoft.VisualStudio.Text.Editor.CaretPosition
						Dim spnLastPos As SnapshotPoint
						Dim srTok As Microsoft.CodeAnalysis.SyntaxToken
						Dim srNode As Microsoft.CodeAnalysis.SyntaxNode
						Dim vsActiveView As IVsTextView = Nothing
						' The caret is read from the active WPF text view as an absolute buffer
						' offset, which is what FindToken expects; the enclosing syntax node's
						' path is then compared with each string's stored path.
						MultiLangServices.GlobalService.VSTextManager.GetActiveView(1, Nothing, vsActiveView)
						objViewHost = MultiLangServices.GlobalService.VSEditorAdaptersFactoryService.GetWpfTextView(vsActiveView)
						csrPos = objViewHost.Caret.Position
						spnLastPos = csrPos.BufferPosition

						srTok = (Await doc.GetSyntaxRootAsync(CancellationToken.None)).FindToken(spnLastPos, False)
						srNode = srTok.Parent
						Dim roslynCurrentNodePath As RoslynPath = RoslynPath.PathFromNode(srNode)
						Do
							Dim conSourceCollection As New List(Of clsLanguageGridRow)
							If intPass = 0 Then
								lg = FindComponentInSourceTreeByRelativeName(pi, fd.RelativePath)
								' Continue Do jumps straight to the Loop Until test and skips the
								' increment at the bottom, so the counter is raised here; without
								' it pass 0 would repeat forever.
								If lg Is Nothing Then
									intPass = intPass + 1
									Continue Do
								End If
							Else
								lg = Await RescanSourceSingleComponentAsync(fd)
							End If
							If lg Is Nothing Then
								Exit Do
							End If

							GetTranslatableNodes(lg.Nodes, conSourceCollection)

							For Each objSearchNodeSource In conSourceCollection
								Dim objSourceStringNode = TryCast(objSearchNodeSource, clsSourceNode)
								Dim ssi = objSourceStringNode?.ParserInfo
								If ssi Is Nothing Then
									Continue For
								End If
								' The Roslyn path and node text are computed once from the stored
								' syntax node and cached on the parser info for later calls.
								Dim ssiRoslynPath = ssi.RoslynNodePath
								If ssiRoslynPath Is Nothing Then
									Dim srSSIRoslynNode = ssi.RoslynSyntaxNode
									If srSSIRoslynNode IsNot Nothing Then
										ssiRoslynPath = RoslynPath.PathFromNode(srSSIRoslynNode)
										ssi.RoslynNodePath = ssiRoslynPath
										ssi.RoslynNodeText = srSSIRoslynNode.ToString
									End If
								End If
								' The first node, in collection order, whose stored path passes
								' ShorterPathMatches against the caret path is the one selected.
								If ssiRoslynPath Is Nothing OrElse Not ssiRoslynPath.ShorterPathMatches(roslynCurrentNodePath) Then
									Continue For
								End If
								If objSearchNodeSource.IsHidden OrElse objSearchNodeSource.IsHiddenString OrElse objSearchNodeSource.IsHiddenBlock Then
									If Not AddInSettings.ShowHiddenProperties Then
										objSearchNodeSource.HiddenPending = True
										objSearchNodeSource.Grid.NumberVirtualRows()
										HiddenModeForUI = HiddenModeUI.PartiallyHidden
										OnPropertyChanged("HiddenModeForUI")
									End If
								End If
								objSearchNodeSource.ExpandParent()
								tgvSourceGlobal.ClearSelection()
								objSearchNodeSource.Selected = True
								EnsureRowVisible(tgvSourceGlobal, objSearchNodeSource.VirtualIndex)
								' Async methods cannot take ByRef parameters, so the row is
								' wrapped in a Ref to let ShowSourceLineAsync hand back a
								' replacement.
								Dim objRef = New Ref(Of clsLanguageGridRow)(objSearchNodeSource)
								Await ShowSourceLineAsync(objRef)
								objSearchNodeSource = objRef.Value
								blnFoundString = True
								Exit For
							Next

							intPass = intPass + 1
						Loop Until blnFoundString OrElse intPass >= 2

					Else
						Dim cpParser As clsSourceParser
						Dim dp1 As EditPoint
						Dim intParseResult As Integer
						Dim intIndexFoundEndOfStatementSearchString As Integer

						' The parser needs the file's language and its project's hide-comment
						' string.
						cpParser = New clsSourceParser(fd.ProgLang, fd.MLProject.MlHideCommentString)

						Dim blnScreenParseSuccess As Boolean
						Do
							blnScreenParseSuccess = False
							Dim conSourceCollection As New List(Of clsLanguageGridRow)
							If intPass = 0 Then
								lg = FindComponentInSourceTreeByRelativeName(pi, fd.RelativePath)
								If lg Is Nothing Then
									intPass = intPass + 1
									Continue Do
								End If
							Else
								lg = Await RescanSourceSingleComponentAsync(fd)
							End If
							If lg Is Nothing Then Exit Do

							GetTranslatableNodes(lg.Nodes, conSourceCollection)

							For Each objSearchNodeSource In conSourceCollection
								Dim objSourceNode = TryCast(objSearchNodeSource, clsSourceNode)
								' Only the first node whose statement line range contains the
								' caret line causes a parse, and only that statement's lines are
								' parsed; blnScreenParseSuccess keeps later nodes in the same pass
								' from parsing again.
								If Not blnScreenParseSuccess AndAlso objSourceNode.ParserInfo IsNot Nothing AndAlso objSourceNode.ParserInfo.StartOfStatement <= intSelLine AndAlso objSourceNode.ParserInfo.EndOfStatement >= intSelLine Then
									blnScreenParseSuccess = True
									dp1 = tp.CreateEditPoint()
									Dim cbAllText As New MyCodeBuffer(dp1, objSourceNode.ParserInfo.StartOfStatement, objSourceNode.ParserInfo.EndOfStatement)
									intParseResult = cpParser.Parse(cbAllText, pi, fd, False, Nothing, Nothing)
									Select Case intParseResult
										Case 0
											Exit For
										' The chosen index is the last parsed string that starts
										' at or before the caret: strings on earlier lines always
										' qualify, and strings on the caret line qualify if their
										' OuterChar is not past the caret. Strings at chars 5, 20
										' and 40 with the caret at 25 give index 1; if none
										' qualify the index stays 0.
										Case Is > 0
											intIndexFoundEndOfStatementSearchString = 0
											For intInnerPass = 0 To intParseResult - 1
												If cpParser.Item(intInnerPass).OuterLine > intSelLine Then
													Exit For
												ElseIf cpParser.Item(intInnerPass).OuterLine < intSelLine Then
													intIndexFoundEndOfStatementSearchString = intInnerPass
												ElseIf cpParser.Item(intInnerPass).OuterChar <= intSelChar Then
													intIndexFoundEndOfStatementSearchString = intInnerPass
												End If
											Next
									End Select
								End If
								' Statements that start below the caret line cannot contain it, so
								' the pass ends there.
								If objSourceNode.ParserInfo IsNot Nothing AndAlso objSourceNode.ParserInfo.StartOfStatement > intSelLine Then Exit For
								' A node matches when its position on the line equals the chosen
								' index and its original text equals the parsed text; any text
								' mismatch ends this pass, so pass 1 then rescans the file.
								If blnScreenParseSuccess AndAlso objSourceNode.IndexOnLine = intIndexFoundEndOfStatementSearchString Then
									Dim strSearchText = objSearchNodeSource.OriginalText
									If cpParser(intIndexFoundEndOfStatementSearchString).Text = strSearchText Then
										If objSearchNodeSource.IsHidden OrElse objSearchNodeSource.IsHiddenString OrElse objSearchNodeSource.IsHiddenBlock Then
											If Not AddInSettings.ShowHiddenProperties Then
												objSearchNodeSource.HiddenPending = True
												objSearchNodeSource.Grid.NumberVirtualRows()
												HiddenModeForUI = HiddenModeUI.PartiallyHidden
												OnPropertyChanged("HiddenModeForUI")
											End If
										End If
										objSearchNodeSource.ExpandParent()
										tgvSourceGlobal.ClearSelection()
										objSearchNodeSource.Selected = True
										EnsureRowVisible(tgvSourceGlobal, objSearchNodeSource.VirtualIndex)
										Dim objRef = New Ref(Of clsLanguageGridRow)(objSearchNodeSource)
										Await ShowSourceLineAsync(objRef)
										objSearchNodeSource = objRef.Value
										blnFoundString = True
										Exit For
									Else
										Exit For
									End If
								End If
							Next

							intPass = intPass + 1
						Loop Until blnFoundString OrElse intPass >= 2
					End If
				End If
			End If

		ElseIf TypeOf dw.Object Is HTMLWindow Then
			Dim sgl As clsLanguageGridRow
			Dim objFoundTagNode As clsLanguageGridRow = Nothing
			Dim objSearchNodeHTML As clsLanguageGridRow

			' HTML windows search the controls tree, where ASP tags and ASP script blocks are
			' kept.
			Await SetTabIndexAsync(enumTabNumbers.tnControls)

			Do
				Dim conPropsCollection As New List(Of clsLanguageGridRow)
				If intPass = 0 Then
					sgl = FindComponentInControlsTreeByRelativeName(fd.MLProject, fd.RelativePath)
				Else
					' Without a form or control record there is nothing to rescan, so pass 1 ends
					' the loop.
					If fc IsNot Nothing Then
						sgl = Await RescanSingleHtmlFileAsync(fc, enumProgress.WithoutProgress)
					Else
						sgl = Nothing
					End If
				End If

				If sgl Is Nothing Then Exit Do

				GetTranslatableNodes(sgl.Nodes, conPropsCollection)
				For Each objSearchNodeHTML In conPropsCollection
					If IsAsp(objSearchNodeHTML.NodeType) Then
						Dim objTagInfo As HtmlStringInfo = TryCast(objSearchNodeHTML.AssociatedObject, HtmlStringInfo)
						If objTagInfo IsNot Nothing Then
							' A tag starting below the caret line ends the search, so these nodes
							' are also taken to be in document order.
							If tp.Line < objTagInfo.OuterPos.Line Then
								blnFoundString = False
								Exit For
							Else
								' When the inner end lies past the outer end, the inner end is
								' used as the end of the span; otherwise the outer end is used,
								' and both ends are inclusive.
								If objTagInfo.InnerEnd.AbsoluteOffset > objTagInfo.OuterEnd.AbsoluteOffset Then
									If tp.Line > objTagInfo.InnerEnd.Line Then
										blnFoundString = False
									ElseIf tp.Line = objTagInfo.OuterPos.Line AndAlso tp.LineCharOffset < objTagInfo.OuterPos.Column Then
										blnFoundString = False
									ElseIf tp.Line = objTagInfo.InnerEnd.Line AndAlso tp.LineCharOffset > objTagInfo.InnerEnd.Column Then
										blnFoundString = False
									Else
										blnFoundString = True
										objFoundTagNode = objSearchNodeHTML
										Exit For
									End If
								Else
									If tp.Line > objTagInfo.OuterEnd.Line Then
										blnFoundString = False
									ElseIf tp.Line = objTagInfo.OuterPos.Line AndAlso tp.LineCharOffset < objTagInfo.OuterPos.Column Then
										blnFoundString = False
									ElseIf tp.Line = objTagInfo.OuterEnd.Line AndAlso tp.LineCharOffset > objTagInfo.OuterEnd.Column Then
										blnFoundString = False
									Else
										blnFoundString = True
										objFoundTagNode = objSearchNodeHTML
										Exit For
									End If
								End If
							End If
						End If
					ElseIf IsAspScript(objSearchNodeHTML.NodeType) Then
						' Script blocks carry their span as outer line and char pairs rather than
						' positions, but are tested the same way.
						Dim objTagInfo As SourceStringInfo = TryCast(objSearchNodeHTML.AssociatedObject, SourceStringInfo)
						If objTagInfo IsNot Nothing Then
							If tp.Line < objTagInfo.OuterLine Then
								blnFoundString = False
								Exit For
							Else
								If tp.Line > objTagInfo.OuterEndLine Then
									blnFoundString = False
								ElseIf tp.Line = objTagInfo.OuterLine AndAlso tp.LineCharOffset < objTagInfo.OuterChar Then
									blnFoundString = False
								ElseIf tp.Line = objTagInfo.OuterEndLine AndAlso tp.LineCharOffset > objTagInfo.OuterEndChar Then
									blnFoundString = False
								Else
									blnFoundString = True
									objFoundTagNode = objSearchNodeHTML
									Exit For
								End If
							End If
						End If
					End If
				Next objSearchNodeHTML

				intPass = intPass + 1
			Loop Until blnFoundString OrElse intPass >= 2

			If blnFoundString Then
				objFoundTagNode.ExpandParent()
				tgvControlsGlobal.ClearSelection()
				objFoundTagNode.Selected = True
				EnsureRowVisible(tgvControlsGlobal, objFoundTagNode.VirtualIndex)
			End If

		End If

		' The message is reached when no search path found a row, including the case where no tree
		' could be found or rescanned.
		If Not blnFoundString Then
			Await MultiLangServices.ErrorMessageService.ShowMessageAsync(ml_string(288, "Selected line does not contain a string"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
			Exit Function
		End If

TidyUpAndExit:
	End Function

#End Region

End Class
