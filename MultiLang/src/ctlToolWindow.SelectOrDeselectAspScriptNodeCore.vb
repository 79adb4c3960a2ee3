' Two private async helpers of the tool window turn source strings into translatable entries and
' rewrite their text in the editor through a TextViewWrapper. Both follow the same path: reuse the
' string ID already held for identical text or create one when the translation store is writable,
' store the text under the original language when one is defined, and optionally scan the global
' database for the new ID. The first toggles an ASP script string on or off and writes either a
' named-resource reference or a fabricated expression. The second converts HTML text into a <%= %>
' expression that names a resource.
Option Compare Text

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.TextManager.Interop
Imports TextSpan = Microsoft.VisualStudio.TextManager.Interop.TextSpan

Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
#Region "Private Methods"

    ''' <summary>
    ''' Returns True only when a non-JavaScript string is enabled in a project whose source-code
    ''' support is not NamedResources. It returns False when the state is unchanged, when the store
    ''' is read-only, and in every other case.
    ''' </summary>
    Private Async Function SelectOrDeselectAspScriptNodeCoreAsync(ByVal NewState As Boolean, ByVal Node As clsLanguageGridRow, ByVal ViewWrapper As TextViewWrapper) As Task(Of Boolean)

        Dim SourceString As MultiLangCommon.SourceStringInfo = CType(Node.AssociatedObject, MultiLangCommon.SourceStringInfo)
        Dim FindGlobalTextsStore As Boolean = False
        Dim StringID As Integer = Node.StringId
        ' The current state is taken from the node type, not from Node.Enabled, so both are
        ' compared against NewState.
        Dim SelectedCurrent As Boolean = IsEnabled(Node.NodeType)
        Dim OuterString As String = Nothing
        Dim MLProject As ProjectInfoEx = Node.MLProject
        Dim FullName As String = Nothing
        Dim ShowMessageAboutJSSourceStrings As Boolean = False

        ' When the requested state matches the current one, nothing is changed and False is
        ' returned.
        If NewState <> SelectedCurrent Then
            If NewState Then
                Dim Text As String = Node.OriginalText
                ' Identical text shares one string ID; -1 means no existing entry was found.
                StringID = GetExistingStringIdForText(MLProject, Text)

                If StringID = -1 Then
                    ' A read-only store stops the call before the node, the source string or the
                    ' editor are touched.
                    If MLProject.TranslationStore.IsReadOnly Then

                        Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(272, "Project database is Read-Only.") & vbCrLf &
                                                                   MLString.ml_string(273, "A new StringID cannot be created"),
                                                                   MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                        Return False
                    End If

                    StringID = Await MLProject.GetNewStringIDValueAsync()
                    ' Text is stored only under a defined original language, and only then is the
                    ' global-text scan requested.
                    If ProjectInfoExtensions.OriginalLanguageDefined(MLProject) Then
                        Dim LangID As MyCultureInfo = Await ProjectInfoExtensions.OriginalLanguageAsync(MLProject)
                        Await ProjectInfoExtensions.StoreTextAsync(MLProject, StringID, LangID, Text, ITranslation.enumTranslationStatus.tsEdited)
                        FindGlobalTextsStore = True
                    End If
                End If


                ' The row and its source string must carry the same ID, since later lookups read
                ' either one.
                Node.Enabled = True
                Node.StringId = StringID
                SourceString.StringID = StringID

                If FindGlobalTextsStore AndAlso AddInSettings.GlobalDBAlwaysScan Then
                    Await FindGlobalTextsNewStringIDAsync(Node)
                End If

                ' JavaScript strings never use named resources and mark the project as using
                ' JavaScript.
                If SourceString.ProgrammingLanguage = MultiLangCommon.enumProgrammingLanguage.clJavascript Then

                    MLProject.UsesJavaScript = True
                    ClearNamedResource(Node.NodeType)
                Else
                    If MLProject.SourceCodeSupport = MultiLangCommon.enumSourceCodeSupport.NamedResources Then
                        SetNamedResource(Node.NodeType)
                    Else
                        ShowMessageAboutJSSourceStrings = True
                        ClearNamedResource(Node.NodeType)
                    End If
                End If
            Else
                ' The old ID is kept so its entry can be removed after the row is reset to -1.
                Dim OldStringID As Integer = StringID
                StringID = -1

                ' The resource name is captured here so the resource can be removed after the row
                ' is cleared.
                If IsNamedResourceEnabled(Node.NodeType) Then
                    FullName = Node.FullName
                End If

                Node.Enabled = False
                Node.StringId = StringID
                SourceString.StringID = StringID

                ' Removal of the old ID runs only when the original text is empty.
                If Not NewState AndAlso Node.OriginalText.Length = 0 Then
                    Await RemoveStringIdIfUnusedAsync(Node.MLProject.TranslationStore, OldStringID, True)
                End If

                If Not String.IsNullOrEmpty(FullName) Then
                    Await RemoveNamedResourceIfUnusedAsync(Node.MLProject, FullName)
                End If
            End If

            ' Both the enable and disable branches reach this point, so the editor text is rebuilt
            ' either way. With named resources it is a namespace-prefixed resource name; otherwise
            ' the source string builds the text for the project language.
            If IsNamedResourceEnabled(Node.NodeType) Then
                FullName = Await ProjectInfoExtensions.GetOrFabricateResourceNameAsync(MLProject, StringID, Node.OriginalText, Nothing)
                OuterString = ProjectInfoExtensions.PrefixNamespaceForNamedResources(MLProject, FullName, GetResource.ForceLong)
                Node.FullName = FullName
            Else
                OuterString = SourceString.FabricateOuterString(MLProject.ProgrammingLanguage)
            End If


            Await InsertAspScriptOuterStringAsync(ViewWrapper, SourceString, OuterString, True)
        End If

        Return ShowMessageAboutJSSourceStrings

    End Function

    ''' <summary>
    ''' Replaces an HTML text span with "&lt;%=Name%&gt;" that refers to a named resource, then
    ''' updates the row and the source string to match. It exits silently after a message if the
    ''' store is read-only.
    ''' </summary>
    Private Async Function SelectHtmlTextCoreAsync(ByVal Node As clsLanguageGridRow,
                                   ByVal ViewWrapper As TextViewWrapper) As Task

        Dim SourceString As HtmlStringInfo = CType(Node.AssociatedObject, HtmlStringInfo)

        Dim MLProject As ProjectInfoEx = Node.MLProject

        Dim FindGlobalTextsStore As Boolean = False
        Dim RowStringId As Integer

        Dim Text As String = Node.OriginalText
        RowStringId = GetExistingStringIdForText(MLProject, Text)

        If RowStringId = -1 Then
            If MLProject.TranslationStore.IsReadOnly Then
                Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(272, "Project database is Read-Only.") & vbCrLf &
                                                           MLString.ml_string(273, "A new StringID cannot be created"),
                                                           MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)

                Exit Function
            End If

            RowStringId = Await MLProject.GetNewStringIDValueAsync()
            'Store the text in the language of the invariant language
            If ProjectInfoExtensions.OriginalLanguageDefined(MLProject) Then
                Dim LangID As MyCultureInfo = Await ProjectInfoExtensions.OriginalLanguageAsync(MLProject)
                Await ProjectInfoExtensions.StoreTextAsync(MLProject, RowStringId, LangID, Text, ITranslation.enumTranslationStatus.tsEdited)

                FindGlobalTextsStore = True
            End If
        End If

        ' ResourceName without the prefix goes to Node.FullName, while the prefixed FullName is
        ' written into the markup.
        Dim ResourceName As String = Await ProjectInfoExtensions.GetOrFabricateResourceNameAsync(MLProject, RowStringId, Node.OriginalText, Nothing)
        Dim FullName As String = ProjectInfoExtensions.PrefixNamespaceForNamedResources(MLProject, ResourceName, GetResource.ForceLong)

        ' For example, a FullName of "NS.Res" yields "<%=NS.Res%>".
        Dim OuterString As String = String.Format("<%={0}%>", FullName)

        ' The HTML view is made visible before edit points are requested at line and column
        ' positions.
        ViewWrapper.EnsureHtmlVisible()

        Dim InnerStart As PosLineCol = SourceString.InnerPos
        Dim InnerEnd As PosLineCol = SourceString.InnerEnd

        Dim StartPoint As EditPoint = ViewWrapper.EditPointAtLineAndOffset(InnerStart.Line, InnerStart.Column)
        Dim EndPoint As EditPoint = ViewWrapper.EditPointAtLineAndOffset(InnerEnd.Line, InnerEnd.Column)

        ' With no existing outer text, the expression is inserted at the end point; otherwise the
        ' span from InnerStart to InnerEnd is replaced.
        If SourceString.OuterText.IsNullOrEmpty Then
            Await ViewWrapper.InsertAsync(EndPoint, OuterString)
        Else
            Await ViewWrapper.ReplaceTextAsync(StartPoint, EndPoint, OuterString, 0)
        End If

        ' The new end is read back from EndPoint after the edit, so the tag range covers the
        ' written expression.
        InnerEnd = New PosLineCol(EndPoint.AbsoluteCharOffset, EndPoint.Line, EndPoint.LineCharOffset)

        SourceString.SetTagPositionAndText(InnerStart, InnerEnd, OuterString)

        ' Skips "<%=" (3 characters) and drops "%>" (2 characters), so the inner range covers only
        ' FullName. For example, a tag spanning columns 10 to 30 gives an inner range of 13 to 28.
        InnerStart.AbsoluteOffset += 3
        InnerStart.Column += 3
        InnerEnd.AbsoluteOffset -= 2
        InnerEnd.Column -= 2

        SourceString.SetInnerPositionAndText(InnerStart, InnerEnd, FullName)

        ' The row becomes an HTML string resource, matching the ConvertToHtmlResource call below.
        Node.NodeType = enumNodeType.ntHtmlStringResource
        Node.StringId = RowStringId
        Node.FullName = ResourceName

        SourceString.ConvertToHtmlResource()

        ' The scan runs only when new text was stored under the original language.
        If FindGlobalTextsStore AndAlso AddInSettings.GlobalDBAlwaysScan Then
            Await FindGlobalTextsNewStringIDAsync(Node)
        End If

        ' The row is invalidated last so it is redrawn with the new type, ID and name.
        Node.InvalidateRow()

    End Function

#End Region


End Class
