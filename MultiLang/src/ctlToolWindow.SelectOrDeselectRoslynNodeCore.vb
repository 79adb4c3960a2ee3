' Switches one detected source string between plain text and localized form by editing its Roslyn
' syntax tree through a DocumentEditor and keeping the string database and the node's bookkeeping
' in step. Enabling finds or creates a StringID, picks the support mode (MLString calls, named
' resources or a string localizer) and builds the matching replacement syntax. Disabling clears
' the ID and puts back a literal or plain attribute, cleaning up resources that are no longer
' used. Attributes and ordinary string expressions take separate paths. The localizer name and the
' two "requires using" flags are Ref values, so results carry back to the caller. Each replacement
' path ends by storing a new node path and text, because the cached syntax node is stale once the
' editor has changed the tree.
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Text
Imports Microsoft.VisualStudio.Shell
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Returns False only when a new StringID is needed but the translation store is read-only; in
    ''' that case no edit or state change has been made. It returns True on success, when the node
    ''' is already in the requested state, and when the node has no Roslyn syntax node.
    ''' LocalizerName is filled at most once per shared Ref, so later calls for the same document
    ''' reuse the localizer variable found by the first call.
    ''' </summary>
    Private Async Function SelectOrDeselectRoslynNodeCoreAsync(NewState As Boolean, CNode As clsLanguageGridRow, SourceNode As clsSourceNode,
                                                            cf As clsFile,
                                                            RoslynProject As Project, RoslynDoc As Microsoft.CodeAnalysis.Document,
                                                            Tree As SyntaxTree, Root As SyntaxNode, CodeText As SourceText,
                                                            RoslyinDocEditor As DocumentEditor,
                                                            LocalizerName As Ref(Of String),
                                                            RequiresUsingResources As Ref(Of Boolean),
                                                            RequiresUsingMultilang As Ref(Of Boolean)) As Task(Of Boolean)
        Dim pit = cf.Pit
        Dim languageName As String = cf.RoslynLanguageName

        Dim stringId As Integer = SourceNode.StringId
        Dim ProjectInfo As ProjectInfoEx = SourceNode.MLProject
        ' The node's current enabled state is read from its type flags, not from
        ' SourceNode.Enabled.
        Dim IsActive As Boolean = modGlobal.IsEnabled(SourceNode.NodeType)
        Dim NamedResourceName As String = Nothing
        Dim sourceCodeSupport As enumSourceCodeSupport = ProjectInfo.SourceCodeSupport
        ' Asking for the state the node already has is a no-op that still counts as success.
        If NewState = IsActive Then
            Return True
        End If

        If NewState Then
            'enable string
            If ProjectInfo.SourceCodeSupport = enumSourceCodeSupport.StringLocalizer AndAlso Not SourceNode.IsController AndAlso Not IsAttribute(SourceNode.NodeType) Then
                ' The answer is cached per class name in the project, so the user is asked at most
                ' once per class. Attributes and controllers keep the project-wide mode.
                If ProjectInfoExtensions.SuppportModeInClass(ProjectInfo).ContainsKey(SourceNode.ClassName) Then
                    sourceCodeSupport = ProjectInfoExtensions.SuppportModeInClass(ProjectInfo)(SourceNode.ClassName)
                Else
                    ' Moves to the UI thread before the dialog opens; the rest of the method then
                    ' continues on that thread.
                    Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                    sourceCodeSupport = QuerySupportModeInClass(SourceNode.ClassName)
                    ProjectInfoExtensions.SuppportModeInClass(ProjectInfo).Add(SourceNode.ClassName, sourceCodeSupport)
                End If
            End If

            ' This uses the per-class mode, so a class answered as MLString or NamedResources
            ' skips the localizer checks even in a StringLocalizer project.
            If sourceCodeSupport = enumSourceCodeSupport.StringLocalizer Then
                Await CheckForLocalisationServicesRoslyn(ProjectInfo)

                If Not IsAttribute(SourceNode.NodeType) AndAlso String.IsNullOrEmpty(LocalizerName.Value) Then
                    Dim checker As New RolynLocalizerUtilCS()

                    ' Searches the class for an existing localizer object, using the editor and
                    ' the workspace. The resulting name is used later when building the localizer
                    ' call expression.
                    LocalizerName.Value = Await checker.CheckForLocalizerObjectAsync(SourceNode.ClassName, RoslynDoc, RoslyinDocEditor, GlobalService.VSWorkspace)
                End If
            End If
        End If

        ' The node path is captured before any edits. Each replacement path below overwrites it,
        ' so that it describes the new tree.
        Dim roslynNode As SyntaxNode = SourceNode.ParserInfo.RoslynSyntaxNode
        Dim dirtyRoslynNode As SyntaxNode = Nothing
        Dim nodepath As MultiLangCommon.RoslynPath = SourceNode.ParserInfo.RoslynNodePath
        ' Without a parsed syntax node there is nothing to rewrite. Any per-class choice or
        ' localizer lookup made above is still kept.
        If roslynNode Is Nothing Then
            Return True
        End If

        ' newData holds the parser's positions, text and attribute name for this string. These are
        ' updated below to match the replacement syntax.
        Dim newData As MultiLangCommon.SourceStringInfo = SourceNode.ParserInfo

        newData.IsVerbatim = SourceNode.IsVerbatim

        If NewState Then
            'we are enabling this string

            If SourceNode.IsInterpolatedString Then
                Dim stringNeedsToBeVerbatim As Boolean
                ' NewFormatString rewrites the interpolated string as format text. When the result
                ' would have to be verbatim, the node is treated as a plain string instead, and
                ' its original text is kept.
                Dim NewText As String = _RoslynUtil.NewFormatString(languageName, roslynNode, stringNeedsToBeVerbatim)
                If stringNeedsToBeVerbatim Then
                    SourceNode.IsInterpolatedString = False
                Else
                    SourceNode.OriginalText = NewText
                    newData.Text = NewText
                End If
            End If
            Dim NewStringText As String = SourceNode.OriginalText
            Dim IsNewString As Boolean = False

            ' Identical text shares one StringID, so enabling a duplicate string reuses the
            ' existing entry. A result of -1 means no entry has this text.
            stringId = GetExistingStringIdForText(ProjectInfo, NewStringText)
            If stringId = -1 Then
                If ProjectInfo.TranslationStore.IsReadOnly Then
                    Await ErrorMessageService.ShowMessageAsync(
                        ml_string(272, "Project database is Read-Only.") & vbCrLf & ml_string(273, "A new StringID cannot be created"),
                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

                    ' Returning here, before the IDs or flags are touched, leaves the node
                    ' disabled and the source unchanged.
                    Return False
                End If

                stringId = Await ProjectInfo.GetNewStringIDValueAsync()

                ' IsNewString becomes True only if the text was actually stored as
                ' original-language text. Otherwise the global scan below is skipped.
                If ProjectInfo.OriginalLanguageDefined Then
                    Dim originalLanguage As MyCultureInfo = Await ProjectInfo.OriginalLanguageAsync
                    Await ProjectInfo.StoreTextAsync(stringId, originalLanguage, NewStringText, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText)
                    IsNewString = True
                End If

            End If

            ' The node's state is updated before any syntax is built, because the code that builds
            ' syntax reads it.
            SourceNode.StringId = stringId
            SourceNode.Enabled = True
            SourceNode.IsHiddenString = False

            'check for named resources

            If Not IsAttribute(SourceNode.NodeType) Then
                ' MLString needs no extra flag. The other two modes mark the node type so that
                ' later passes know which kind of reference it holds.
                Select Case sourceCodeSupport
                    ' set new source node state
                    Case enumSourceCodeSupport.MLString
                    Case enumSourceCodeSupport.NamedResources
                        SetNamedResource(SourceNode.NodeType)
                    Case enumSourceCodeSupport.StringLocalizer
                        SetLocalizer(SourceNode.NodeType)
                End Select
            End If

            If IsNewString AndAlso AddInSettings.GlobalDBAlwaysScan Then
                Await FindGlobalTextsNewStringIDAsync(SourceNode)
            End If

            ' Each language that has a translation for this ID is marked dirty for the class. This
            ' lets the localizer resources for those languages be regenerated.
            If sourceCodeSupport = enumSourceCodeSupport.StringLocalizer Then
                For Each Tag As MultiLangProjectDatabase.ITranslation In ProjectInfo.TranslationStore.TranslationsForID(stringId)
                    ProjectInfoExtensions.DirtyAspCoreLanguages(ProjectInfo).Add(SourceNode.ClassName, Tag.IetfTag)
                Next
            End If

        Else
            'we are disabling this string
            If IsNamedResourceEnabled(SourceNode.NodeType) Then
                ' The resource name is captured before the flags are cleared. After that, the name
                ' is only reachable through this variable, which the NamedResources cleanup
                ' further down uses.
                NamedResourceName = SourceNode.FullName
            End If

            SourceNode.Enabled = False
            ClearNamedResource(SourceNode.NodeType)
            ClearLocalizer(SourceNode.NodeType)

            ' From here on stringId is -1, and every branch below reads -1 as "disabling" and any
            ' other value as "enabling".
            Dim OriginalStringId As Integer = stringId
            stringId = -1
            SourceNode.StringId = stringId
            ' Only an empty original text triggers removal of the old ID from the store, and only
            ' when nothing else uses it.
            If SourceNode.OriginalText.IsNullOrEmpty Then
                'this string has no text, so we should clean up the string database
                Await RemoveStringIdIfUnusedAsync(ProjectInfo.TranslationStore, OriginalStringId, True)
            End If
        End If

        ' Attributes are rewritten at the attribute or argument-list level. Ordinary strings
        ' replace just the expression node.
        If IsAttribute(SourceNode.NodeType) Then

            Dim atName As String = newData.AttribName

            If IsDisplayAttribute(SourceNode.NodeType) Then
                ' This is a Display attribute.
                ' If the string is being enabled, a named resource is used in the attribute.
                ' Otherwise, the string is being disabled, and the text must be put back into the attribute directly.
                If stringId = -1 Then
                    ' The whole argument list is replaced, not just the literal, because enabling
                    ' had swapped it for resource references. nodepath is then rebuilt from the
                    ' old list and extended into the replacement down to dirtyRoslynNode.
                    Dim LCurly As SyntaxNode = _RoslynUtil.ContainingAttributeArgumentListNode(languageName, roslynNode)
                    Dim replaceWith As SyntaxNode = _RoslynUtil.DisplayAttributeArgumentList(languageName, SourceNode.OriginalText, SourceNode.IsVerbatim, dirtyRoslynNode)
                    RoslyinDocEditor.ReplaceNode(LCurly, replaceWith)

                    nodepath = RoslynPath.PathFromNode(LCurly)
                    nodepath.AppendPathInSubtree(replaceWith, dirtyRoslynNode)
                Else
                    ' This is a display attribute, which uses named resources.
                    NamedResourceName = Await ProjectInfo.GetOrFabricateResourceNameAsync(stringId, SourceNode.OriginalText)
                    ' FullName keeps the resource name, so disabling can later find and remove the
                    ' resource.
                    SourceNode.FullName = NamedResourceName
                    Dim namespaceName = ProjectInfo.NamespaceForNamedResources()
                    ' This builds the same argument-list replacement as the disable branch, but
                    ' with arguments that refer to the named resource and its namespace.
                    Dim LCurly As SyntaxNode = _RoslynUtil.ContainingAttributeArgumentListNode(languageName, roslynNode)
                    Dim replaceWith As SyntaxNode = _RoslynUtil.DisplayAttributeArgumentListWithResources(languageName, NamedResourceName, namespaceName, dirtyRoslynNode)
                    RoslyinDocEditor.ReplaceNode(LCurly, replaceWith)

                    nodepath = RoslynPath.PathFromNode(LCurly)
                    nodepath.AppendPathInSubtree(replaceWith, dirtyRoslynNode)

                End If
            ElseIf IsValidationAttribute(SourceNode.NodeType) Then
                ' This is a validation attribute.
                If sourceCodeSupport = enumSourceCodeSupport.StringLocalizer Then
                    ' When this branch runs, the node is already known to be an attribute, so this
                    ' per-class lookup is reached only through the outer attribute test.
                    If Not SourceNode.IsController AndAlso Not IsAttribute(SourceNode.NodeType) Then
                        If ProjectInfoExtensions.SuppportModeInClass(ProjectInfo).ContainsKey(SourceNode.ClassName) Then
                            sourceCodeSupport = ProjectInfoExtensions.SuppportModeInClass(ProjectInfo)(SourceNode.ClassName)
                        Else
                            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

                            sourceCodeSupport = QuerySupportModeInClass(SourceNode.ClassName)
                            ProjectInfoExtensions.SuppportModeInClass(ProjectInfo).Add(SourceNode.ClassName, sourceCodeSupport)
                        End If
                    End If
                    ' Disabling puts back a literal in place of the localized node and then drops
                    ' the localizer resource if no other string still uses it.
                    If stringId = -1 Then
                        Dim newNode As SyntaxNode = _RoslynUtil.LiteralStringNode(languageName, SourceNode.OriginalText, SourceNode.IsVerbatim)
                        dirtyRoslynNode = newNode
                        RoslyinDocEditor.ReplaceNode(roslynNode, newNode)

                        NamedResourceName = SourceNode.FullName
                        If Not String.IsNullOrEmpty(NamedResourceName) Then
                            Await ProjectInfo.RemoveLocalizerResoourceIfNotUsedAsync(SourceNode.ClassName, NamedResourceName)
                        End If
                    Else
                        ' In localizer mode the source text itself serves as the resource key, so
                        ' it is stored as FullName.
                        NamedResourceName = newData.Text
                        SourceNode.FullName = NamedResourceName
                        SetLocalizer(SourceNode.NodeType)
                        Await ProjectInfo.SimilarStuffLocalizerResourcesAsync(stringId, SourceNode.ClassName, newData.Text)
                    End If
                Else
                    ' In the other modes the localization arguments are added to or removed from
                    ' the validation attribute's argument list in place.
                    If stringId = -1 Then
                        Dim LCurly As SyntaxNode = _RoslynUtil.ContainingAttributeArgumentListNode(languageName, roslynNode)
                        _RoslynUtil.RemoveLocalizationFromValidationAttributeArgumentList(languageName, LCurly, RoslyinDocEditor)
                    Else
                        NamedResourceName = Await ProjectInfo.GetOrFabricateResourceNameAsync(stringId, SourceNode.OriginalText)
                        SourceNode.FullName = NamedResourceName
                        Dim LCurly As SyntaxNode = _RoslynUtil.ContainingAttributeArgumentListNode(languageName, roslynNode)
                        _RoslynUtil.AddLocalizationToValidationAttributeArgumentList(languageName, NamedResourceName,
                                                                            ProjectInfo.NamespaceForNamedResources,
                                                                            LCurly, RoslyinDocEditor)
                    End If
                End If
            Else
                ' The whole attribute list is rebuilt around the changed attribute. The list is
                ' what gets replaced, so any other attributes in it are carried over.
                Dim AttributeNode As SyntaxNode = _RoslynUtil.ContainingAttributeNode(languageName, roslynNode)
                Dim AttributeListNode As SyntaxNode = _RoslynUtil.ContainingAttributeListNode(languageName, roslynNode)
                Dim AttribName As String = newData.AttribName
                ' Removes the three-character prefix to get the base attribute name. For example,
                ' "ml_Description" and "ma_Description" both become "Description", and the
                ' branches below add back the prefix they need.
                If AttribName.StartsWith("ml_") OrElse AttribName.StartsWith("ma_") Then
                    AttribName = AttribName.Substring(3)
                End If

                Select Case sourceCodeSupport
                    Case enumSourceCodeSupport.MLString
                        If stringId = -1 Then
                            Dim NewAttribute As SyntaxNode = _RoslynUtil.Original_Attribute_Node(languageName, AttribName, SourceNode.OriginalText, SourceNode.IsVerbatim, dirtyRoslynNode)
                            Dim NewAttributeList As SyntaxNode = _RoslynUtil.AttributeListWithReplace(languageName, AttributeListNode, AttributeNode, NewAttribute)
                            RoslyinDocEditor.ReplaceNode(AttributeListNode, NewAttributeList)
                            nodepath = RoslynPath.PathFromNode(AttributeNode)
                            nodepath.AppendPathInSubtree(NewAttribute, dirtyRoslynNode)
                        Else
                            ' The old attribute's line position is read from the unedited tree
                            ' before the replacement, because the stored positions have to point
                            ' into the new text.
                            Dim OldSpan As TextSpan = AttributeNode.Span
                            Dim OldLineSpan As FileLinePositionSpan = Tree.GetLineSpan(OldSpan)
                            AttribName = "ml_" & AttribName
                            Dim NewAttribute As SyntaxNode = _RoslynUtil.ml_Attribute_Node(languageName, AttribName, stringId, SourceNode.OriginalText, SourceNode.IsVerbatim, dirtyRoslynNode)
                            Dim NewAttributeList As SyntaxNode = _RoslynUtil.AttributeListWithReplace(languageName, AttributeListNode, AttributeNode, NewAttribute)
                            RoslyinDocEditor.ReplaceNode(AttributeListNode, NewAttributeList)
                            nodepath = RoslynPath.PathFromNode(AttributeNode)
                            nodepath.AppendPathInSubtree(NewAttribute, dirtyRoslynNode)
                            Dim Line As Integer = newData.OuterLine
                            ' The new column is the old zero-based start character plus two. For
                            ' example, a start character of 4 gives StartChar 6.
                            Dim StartChar As Integer = OldLineSpan.StartLinePosition.Character + 1 + 1
                            Dim NewAttributeText As String = NewAttribute.ToString
                            ' QuoteEnd is one past the last quote, so QuotedText includes both
                            ' quotes. For "x(1, "Hi")", QuoteStart is 5 and QuoteEnd is 9, which
                            ' gives the four-character text "Hi" with its quotes.
                            Dim QuoteStart As Integer = NewAttributeText.IndexOf(""""c)
                            Dim QuoteEnd As Integer = NewAttributeText.LastIndexOf(""""c) + 1
                            Dim QuotedText As String = NewAttributeText.Substring(QuoteStart, QuoteEnd - QuoteStart)
                            newData.SetOuterPosStartEnd2(Line, StartChar + QuoteStart, Line, StartChar + QuoteEnd, QuotedText)
                            ' The ml_ attribute needs the MultiLang namespace imported, and that
                            ' is reported through the Ref.
                            RequiresUsingMultilang.Value = True
                        End If
                    Case enumSourceCodeSupport.NamedResources
                        ' Disabling restores the attribute under its base name with the literal
                        ' text.
                        If stringId = -1 Then
                            Dim NewAttribute As SyntaxNode = _RoslynUtil.Original_Attribute_Node(languageName, AttribName, SourceNode.OriginalText, SourceNode.IsVerbatim, dirtyRoslynNode)
                            Dim NewAttributeList As SyntaxNode = _RoslynUtil.AttributeListWithReplace(languageName, AttributeListNode, AttributeNode, NewAttribute)
                            RoslyinDocEditor.ReplaceNode(AttributeListNode, NewAttributeList)
                            nodepath = RoslynPath.PathFromNode(AttributeNode)
                            nodepath.AppendPathInSubtree(NewAttribute, dirtyRoslynNode)
                        Else
                            NamedResourceName = Await ProjectInfo.GetOrFabricateResourceNameAsync(stringId, SourceNode.OriginalText)
                            SourceNode.FullName = NamedResourceName
                            ' Enabling swaps the literal argument for a reference to a named
                            ' resource, through an "ma_" attribute.
                            AttribName = "ma_" & AttribName
                            Dim NewAttribute As SyntaxNode = _RoslynUtil.ma_Attribute_Node(languageName, AttribName, NamedResourceName, dirtyRoslynNode)
                            Dim NewAttributeList As SyntaxNode = _RoslynUtil.AttributeListWithReplace(languageName, AttributeListNode, AttributeNode, NewAttribute)
                            RoslyinDocEditor.ReplaceNode(AttributeListNode, NewAttributeList)
                            nodepath = RoslynPath.PathFromNode(AttributeNode)
                            nodepath.AppendPathInSubtree(NewAttribute, dirtyRoslynNode)
                            SetNamedResource(SourceNode.NodeType)
                            RequiresUsingMultilang.Value = True
                        End If
                    Case enumSourceCodeSupport.StringLocalizer
                End Select

                ' The stored name now carries the current prefix (or none), so the next toggle
                ' strips and rebuilds it correctly.
                newData.AttribName = AttribName
            End If

        Else
            Dim NewExpression As SyntaxNode = Nothing
            ' For expressions the path starts at the node being replaced. Only the
            ' interpolated-string cases below adjust it.
            nodepath = RoslynPath.PathFromNode(roslynNode)

            Select Case sourceCodeSupport
                Case enumSourceCodeSupport.MLString
                    newData.StringID = stringId
                    newData.IsVerbatim = SourceNode.IsVerbatim
                    If stringId = -1 Then  'No multilang database keys string
                        NewExpression = _RoslynUtil.LiteralStringNode(languageName, SourceNode.OriginalText, SourceNode.IsVerbatim)
                    Else
                        'Database string - create multilang string method call
                        NewExpression = _RoslynUtil.MlStringExpression(languageName, stringId, SourceNode.OriginalText, SourceNode.IsVerbatim, dirtyRoslynNode)
                        RequiresUsingMultilang.Value = True
                    End If
                Case enumSourceCodeSupport.NamedResources   'Resource file only modes
                    Dim NewEndLine As Integer = newData.OuterEndLine
                    If stringId = -1 Then
                        Dim Is_String_Format_node As SyntaxNode = Nothing
                        If SourceNode.FullName.HasContent AndAlso SourceNode.FullName.StartsWith("IS_") Then
                            'in interpolated string mode
                            Is_String_Format_node = _RoslynUtil.CheckForStringFormat(languageName, roslynNode)  'Check for the presence of String.Format
                        End If

                        ' An "IS_" resource name marks a string that was interpolated before it
                        ' was enabled. Disabling then turns the String.Format call back into an
                        ' interpolated string and replaces that call rather than the literal.
                        If Is_String_Format_node IsNot Nothing Then
                            roslynNode = Is_String_Format_node
                            NewExpression = Await _RoslynUtil.ConvertToInterpolatedStringAsync(languageName, RoslynDoc, Is_String_Format_node, SourceNode.OriginalText)
                            SourceNode.IsInterpolatedString = True
                            Dim NewText = NewExpression.ToString
                            ' This strips the leading "$" and quote and the trailing quote. For
                            ' example, "$"Hi {x}"" has 9 characters, so Substring(2, 6) gives "Hi
                            ' {x}".
                            NewText = NewText.Substring(2, NewText.Length - 3)
                            SourceNode.OriginalText = NewText
                            newData.Text = NewText
                            ' The path is trimmed, because the replaced node is now the
                            ' String.Format call and not the literal inside it.
                            nodepath.RemoveLeaf(3, NewExpression.RawKind)
                        Else
                            newData.IsVerbatim = SourceNode.IsVerbatim
                            NewExpression = _RoslynUtil.LiteralStringNode(languageName, SourceNode.OriginalText, SourceNode.IsVerbatim)
                        End If

                        ' NamedResourceName is set here only when the node had a named resource
                        ' before this disable.
                        If Not String.IsNullOrEmpty(NamedResourceName) Then
                            'the stringid has been removed without having previously removed the named resource
                            'clean up named resource here
                            Await RemoveNamedResourceIfUnusedAsync(ProjectInfo, NamedResourceName)
                        End If
                    Else
                        ' The "IS_" prefix in the fabricated name records that the string was
                        ' interpolated, so a later disable can convert it back.
                        Dim Mode_Change_Prefix As String = Nothing
                        If SourceNode.IsInterpolatedString Then
                            Mode_Change_Prefix = "IS_"
                        End If

                        NamedResourceName = Await ProjectInfo.GetOrFabricateResourceNameAsync(stringId, SourceNode.OriginalText, Mode_Change_Prefix)
                        SourceNode.FullName = NamedResourceName

                        ' Windows Store apps get their resource lookup expression from
                        ' WinStoreResourceExpression. Other projects use a dotted resource
                        ' property path.
                        If ProjectInfo.WindowsStoreApp Then
                            NewExpression = _RoslynUtil.WinStoreResourceExpression(languageName, NamedResourceName)
                        Else
                            Dim Prefix As String = ProjectInfo.PrefixNamespaceForNamedResources(NamedResourceName, GetResource.UseSetting)
                            NewExpression = _RoslynUtil.DottedExpression(languageName, Prefix)
                        End If

                        'now add usings
                        RequiresUsingResources.Value = True
                    End If
                Case enumSourceCodeSupport.StringLocalizer
                    ' Disabling a localizer string makes it verbatim only when it contains a line
                    ' break.
                    If stringId = -1 Then
                        SourceNode.IsVerbatim = SourceNode.ContainsLineBreak
                        newData.IsVerbatim = SourceNode.ContainsLineBreak
                        NewExpression = _RoslynUtil.LiteralStringNode(languageName, SourceNode.OriginalText, SourceNode.IsVerbatim)

                        NamedResourceName = SourceNode.FullName
                        If Not String.IsNullOrEmpty(NamedResourceName) Then
                            Await ProjectInfo.RemoveLocalizerResoourceIfNotUsedAsync(SourceNode.ClassName, NamedResourceName)
                        End If
                    Else
                        NamedResourceName = newData.Text
                        SourceNode.FullName = NamedResourceName
                        ' This builds the call on the localizer variable found earlier, using the
                        ' text as the key. The variable name is kept in newData.
                        NewExpression = _RoslynUtil.LocalizerExpression(languageName, LocalizerName.Value, newData.Text)
                        newData.LocalizerVariable = LocalizerName.Value
                        Await ProjectInfo.SimilarStuffLocalizerResourcesAsync(stringId, SourceNode.ClassName, newData.Text)
                    End If
            End Select

            ' NewExpression stays Nothing in localizer mode only if the mode matched none of the
            ' cases. In that case nothing is replaced.
            If NewExpression IsNot Nothing Then
                Dim StartLine As Integer = newData.OuterLine
                Dim StartChar As Integer = newData.OuterChar
                Dim EndLine As Integer = StartLine
                Dim EndChar As Integer = StartChar
                Dim NewText As String = NewExpression.ToString
                ' OldLineCount comes from the stored end line before it is overwritten, so
                ' only a change in the line count shifts the nodes that follow.
                Dim OldLineCount As Integer = newData.OuterEndLine - StartLine
                ' dirtyRoslynNode keeps the bare string expression, even if it is wrapped below.
                ' The stored path and text therefore point at the string itself.
                dirtyRoslynNode = NewExpression
                ' An interpolated string being enabled is wrapped by the second conversion step.
                ' The start column moves forward by the offset of the inner text inside the
                ' wrapped text.
                If NewState AndAlso SourceNode.IsInterpolatedString Then
                    NewExpression = _RoslynUtil.ConvertInterpolationPartTwo(languageName, roslynNode, NewExpression)
                    SourceNode.IsInterpolatedString = False
                    Dim InterpolatedText As String = NewExpression.ToString
                    StartChar += InterpolatedText.IndexOf(NewText)
                    EndChar = StartChar
                    nodepath.AppendPathInSubtree(NewExpression, dirtyRoslynNode)
                End If
                ' Leading and trailing trivia are copied from the old node, so comments and
                ' whitespace around the string survive the replacement.
                NewExpression = _RoslynUtil.CopyTriviaFrom(NewExpression, roslynNode)
                RoslyinDocEditor.ReplaceNode(roslynNode, NewExpression)
                nodepath.UpdateNodeKind(NewExpression)
                If newData.IsVerbatim Then
                    For Each ch As Char In NewText
                        If ch = vbCr Then
                            EndChar = 1
                        ElseIf ch = vbLf Then
                            EndLine += 1
                        Else
                            EndChar += 1
                        End If
                    Next
                Else
                    ' Non-verbatim text is on a single line, so the end column is the start column
                    ' plus the text length.
                    EndChar += NewText.Length
                End If
                newData.SetOuterPosStartEnd2(StartLine, StartChar, EndLine, EndChar, NewText)
                ' Later nodes are shifted only by the difference in line count. For example, going
                ' from 0 lines to 1 line shifts every following node by +1.
                Dim NewLineCount As Integer = EndLine - newData.OuterLine
                If NewLineCount <> OldLineCount Then
                    AddLineOffsetToSubsequentNodes(CNode, SourceNode, NewLineCount - OldLineCount)
                End If
            End If
        End If

        ' The syntax node is dropped because it belongs to the old tree. The node is found again
        ' later through the stored path and text.
        SourceNode.ParserInfo.RoslynSyntaxNode = Nothing
        SourceNode.ParserInfo.RoslynNodePath = nodepath
        SourceNode.ParserInfo.RoslynNodeText = dirtyRoslynNode?.ToString
        ' The cached scan row mirrors the new state. An ID of -1 and an empty resource name are
        ' stored as nulls.
        If AddInSettings.CacheAdditionalInformation Then
            Dim scanRow As SourceScanResultsCache.SourceScanResultsRow = ProjectInfo.FindBySourceScanID(SourceNode.SourceScanID)
            If stringId = -1 Then
                scanRow.SetStringIDNull()
            Else
                scanRow.StringID = stringId
            End If
            If String.IsNullOrEmpty(NamedResourceName) Then
                scanRow.SetNamedResourceNull()
            Else
                scanRow.NamedResource = NamedResourceName
            End If
        End If
        ' The grid row is redrawn so it shows the new state.
        SourceNode.InvalidateRow()

        Return True
    End Function

    ' The WPF window stays out of the Async state machine, so that it loads where WPF is missing.
    Private Function QuerySupportModeInClass(ClassName As String) As enumSourceCodeSupport
        ' Shows a dialog asking which support mode to use for the class and returns the answer.
        ' Both callers switch to the main thread first and cache the result for the class.
        Dim dlg As New wndUseStringLocalizerInClass()
        Return dlg.QuerySupportMode(ClassName)
    End Function

End Class
