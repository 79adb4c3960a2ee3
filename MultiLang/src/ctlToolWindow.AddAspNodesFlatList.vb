' Turns a parsed ASP.NET node tree into a flat list of grid rows under one component row. The
' method walks each HtmlStringInfo, chooses a node type for it, adds a clsHtmlNode, and then
' resolves the row's string ID through the project's translation store. Where the node has a
' resource key, it also imports the original text and per-language texts from resource sets.
' Children are handled by recursion with the same parent row, so the whole tree ends up as
' siblings. One licence flag is passed by reference through every call, so once it is set, later
' nodes stop importing translations.
Option Explicit On
Option Strict On
Option Infer On
Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Resources
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports CommunityToolkit.Mvvm.ComponentModel
Imports Multilang.ProjBase
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLanguage.CodeParser.AspDotNet
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUI
Imports MultiLangUtil
Imports ResFileUtil
Imports VSLangProj

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' UnlicensedLimit is a shared Ref across the whole recursion. Once a store call returns
    ''' Cancelled, it stays True, and every later node and language skips imported localizations but
    ''' still records original-language text.
    ''' </summary>
    Private Async Function AddAspNodesFlatListAsync(hni As HtmlStringInfo, foc As clsFormOrControl, ComponentNode As clsLanguageGridRow, UnlicensedLimit As Ref(Of Boolean)) As Task
        ' These flags are Ref wrappers so that GetStringIDForPropertyAsync can set them; Selected
        ' and Hidden later decide the row's enabled state and hni.StringType.
        Dim Hidden As New Ref(Of Boolean)(False)
        Dim InProjectDB As New Ref(Of Boolean)(False)
        Dim Selected As New Ref(Of Boolean)(False)
        Dim NodeType As enumNodeType = enumNodeType.ntUndefined
        Dim FormName As String = foc.InternalName
        Dim p As MultiLangProject.ProjectInfoEx = foc.MLProject
        Dim NewNode As clsHtmlNode = Nothing
        ' -1 means no string ID. Several later checks depend on this value, including the final
        ' decision to drop the row.
        Dim StringId As Integer = -1
        Dim Text As String
        Select Case hni.AspNodeType
            ' A component adds no row of its own; only its children are visited by the recursion
            ' at the end.
            Case enumAspNodeType.Component

            ' Static text gets a fixed label and a disabled type and is never selected.
            Case enumAspNodeType.Text
                Text = MLString.ml_string(1057, "Static text")
                NodeType = enumNodeType.ntHtmlStringDisabled
                Selected.Value = False
                NewNode = New clsHtmlNode(NodeType, p, Text, FormName, foc.MainFile, hni)
                ComponentNode.Nodes.Add(NewNode)
            Case enumAspNodeType.AspTag
                ' A tag that cannot be translated adds no row, but its children are still visited.
                If Not hni.CanBeTranslated Then Exit Select
                If hni.InferredText Then NodeType = enumNodeType.ntAspTagInferredTextDisabled Else NodeType = enumNodeType.ntAspTagDisabled
                'if this is a literal tag in an rdlc file, we will likely displayed the literal tag verbatim in the translated rdlc file
                If String.Compare(hni.Tag, "Literal", True) = 0 AndAlso Not hni.NotOurLiteral Then NodeType = enumNodeType.ntHtmlStringDisabled
                NewNode = New clsHtmlNode(NodeType, p, "", FormName, foc.MainFile, hni)
                ComponentNode.Nodes.Add(NewNode)
                If hni.ResourceKeyPresent Or Not String.IsNullOrEmpty(hni.TagIdAttribute) Then
                    NewNode.Name = hni.DatabaseName
                Else
                    Text = String.Format(MLString.ml_string(823, "Line {0}, Column {1}"), hni.LineNumber, hni.ColumnNumber)
                    NewNode.Name = Text
                End If
            Case enumAspNodeType.AspChildTag
                If Not hni.CanBeTranslated Then Exit Select
                If hni.InferredText Then NodeType = enumNodeType.ntAspTagInferredTextDisabled Else NodeType = enumNodeType.ntAspTagDisabled
                NewNode = New clsHtmlNode(NodeType, p, hni.AttributeName, FormName, foc.MainFile, hni)
                ComponentNode.Nodes.Add(NewNode)
            Case enumAspNodeType.AspAttribute
                NodeType = enumNodeType.ntAspAttributeDisabled
                NewNode = New clsHtmlNode(NodeType, p, hni.DatabaseName, FormName, foc.MainFile, hni)
                ComponentNode.Nodes.Add(NewNode)
            Case enumAspNodeType.InferredAttribute
                NodeType = enumNodeType.ntAspInferredAttribDisabled
                NewNode = New clsHtmlNode(NodeType, p, hni.AttributeName, FormName, foc.MainFile, hni)
                ComponentNode.Nodes.Add(NewNode)
            Case enumAspNodeType.Script, enumAspNodeType.ScriptEquals, enumAspNodeType.ScriptHash
                ' Only a ScriptEquals block holding exactly one script string that is a named
                ' resource becomes a single resource row. Its text comes from the script, and its
                ' ID comes from the resource file and resource name.
                If hni.ScriptNodes IsNot Nothing AndAlso hni.ScriptNodes.Count = 1 AndAlso hni.AspNodeType = enumAspNodeType.ScriptEquals AndAlso hni.ScriptNodes(0).IsNamedResource Then
                    Dim sni As SourceStringInfo = hni.ScriptNodes(0)
                    Dim DatabaseName As String = Nothing
                    Dim ResourceName As String = Nothing

                    NodeType = enumNodeType.ntHtmlStringResource
                    Text = MLString.ml_string(1057, "Static text")
                    Selected.Value = True
                    NewNode = New clsHtmlNode(NodeType, p, Text, FormName, foc.MainFile, hni)
                    ComponentNode.Nodes.Add(NewNode)
                    DatabaseName = sni.Text
                    ResourceName = sni.NamedResource.ResourceName
                    ' The resource name is passed both as property name and as resource name, so
                    ' the same resource always maps to the same ID.
                    StringId = Await modDbUtil.GetOrCreateStringIdForPropertyAsync(p, sni.NamedResource.ResourceFile.Filename, ResourceName, ResourceName, DatabaseName)
                    ' A new ID gets the script text stored as original-language text, so the row
                    ' has something to show.
                    If p.TranslationStore.GetStringID(StringId) Is Nothing Then
                        Await p.TranslationStore.NewStringIDAsync(StringId)
                        Dim OriginalLanguage As MyCultureInfo = Await p.OriginalLanguageAsync()
                        Await p.StoreTextAsync(StringId, OriginalLanguage, DatabaseName, ITranslation.enumTranslationStatus.tsOriginalText)
                    End If
                    NewNode.OriginalText = DatabaseName
                    NewNode.StringId = StringId
                    NewNode.IsHidden = False
                    NewNode.IsHiddenBlock = False
                    NewNode.IsVerbatim = False
                    NewNode.FullName = ResourceName
                    NewNode.SortKey = String.Format("{0:D5}_{1:D5}", sni.InnerLine, sni.InnerChar)
                    sni = Nothing
                ElseIf hni.ScriptNodes IsNot Nothing Then
                    Dim ScriptNodeType As enumNodeType = enumNodeType.ntAspScriptStringDisabled
                    Select Case hni.AspNodeType
                        Case enumAspNodeType.Script
                            ScriptNodeType = enumNodeType.ntAspScriptStringDisabled
                        Case enumAspNodeType.ScriptEquals
                            ScriptNodeType = enumNodeType.ntAspScriptEqualsDisabled
                        Case enumAspNodeType.ScriptHash
                            ScriptNodeType = enumNodeType.ntAspScriptHashDisabled
                    End Select
                    Await AddAspScriptNodesAsync(ComponentNode, hni, foc, ScriptNodeType)
                End If
            Case Else
                ' Not yet handled
        End Select

        If NewNode IsNot Nothing Then
            ' Resource rows were fully set up above and must not have their text or ID overwritten
            ' here.
            If NodeType <> enumNodeType.ntHtmlStringResource Then
                NewNode.OriginalText = hni.Text
                If IsTranslatable(NodeType) Then
                    ' Without a valid database name there is no lookup: StringId stays -1 and the
                    ' row is not selected.
                    If hni.DatabaseNameValid Then
                        StringId = Await GetStringIDForPropertyAsync(p, FormName, hni.DatabaseName, Selected, Hidden, InProjectDB)
                    Else
                        Selected.Value = False
                    End If
                    ' Keeps the ID as found before resource-key handling, so the code below can
                    ' tell an existing ID (-1 excluded) from one it creates itself.
                    Dim StringIdForResourceKey As Integer = StringId

                    'check resource key
                    '----------------
                    If hni.ResourceKeyPresent Then
                        Dim OriginalText = hni.Text
                        ' The default resource set is consulted only when the tag has no ID yet or
                        ' no inline text.
                        If CBool(StringId = -1) OrElse String.IsNullOrEmpty(OriginalText) Then
                            Dim Ret As ResourceSet = p.Languages.ResourceSet
                            Dim ResourceKeyTextOriginal As String = Nothing
                            If Ret IsNot Nothing Then
                                ResourceKeyTextOriginal = GetStringFromResourceSet(Ret, hni.ResourceName)
                            End If

                            ' An ID is created only when the resource actually has text. No
                            ' translation is stored here, because the same key may appear in
                            ' several components.
                            If CBool(StringId = -1) AndAlso CBool(ResourceKeyTextOriginal IsNot Nothing) Then
                                'This resource key appears in multiple components on this page. Make sure we have a StringId but do not store a translation, otherwise the translations will clash
                                StringId = Await GetOrCreateStringIdForPropertyAsync(p, FormName, hni.DatabaseName, hni.ResourceName, ResourceKeyTextOriginal)
                            End If

                            If String.IsNullOrEmpty(OriginalText) Then OriginalText = ResourceKeyTextOriginal
                        End If

                        If CBool(StringId <> -1) Then
                            ' Original text is stored when the ID is newly created, or when the
                            ' store has no original-language text for it yet.
                            If CBool(Not String.IsNullOrEmpty(OriginalText)) AndAlso _
                                (CBool(StringIdForResourceKey = -1) OrElse String.IsNullOrEmpty(modDbUtil.GetLangTextForCtrl(p.TranslationStore, StringId, p.OriginalIetfTag))) Then
                                'We have original text from either the properties tag or a resource key. And the string ID is present and there is no text stored yet in the original language
                                Dim OriginalLanguage As MyCultureInfo = Await p.OriginalLanguageAsync()
                                Await p.StoreTextAsync(StringId, OriginalLanguage, OriginalText, ITranslation.enumTranslationStatus.tsOriginalText)
                            End If

                            'save translations from other pages
                            '---------------------------------
                            For Each lang As MyCultureInfo In p.Languages
                                Dim ResourceKeyText As String = Nothing
                                ' Each project language has its own resource set; languages
                                ' without a set, or without text for this key, are skipped.
                                Dim Ret As ResourceSet = lang.ResourceSet
                                If Ret Is Nothing Then Continue For
                                ResourceKeyText = GetStringFromResourceSet(Ret, hni.ResourceName)
                                If Not ResourceKeyText.HasContent Then Continue For
                                ' With a current language set on the form, the row shows the
                                ' original-language resource text instead of the tag's inline
                                ' text.
                                If foc.CurrentLanguage IsNot Nothing AndAlso lang.IetfTag = p.OriginalIetfTag Then 'we are using a resource key for the original text
                                    NewNode.OriginalText = ResourceKeyText
                                End If
                                ' For an ID that existed before, languages that already have text
                                ' keep it; a newly created ID gets every language imported.
                                If CBool(StringIdForResourceKey <> -1) AndAlso Not String.IsNullOrEmpty(modDbUtil.GetLangTextForCtrl(p.TranslationStore, StringId, lang.IetfTag)) Then Continue For

                                'if this is the original language, we won't have stored this above. Store it from the existing translation in the original language
                                If p.IsOriginalLanguage(lang) Then
                                    ' The original language is stored as original text, not as an
                                    ' import, so the licence limit does not apply to it.
                                    Await p.StoreTextAsync(StringId, lang, ResourceKeyText, ITranslation.enumTranslationStatus.tsOriginalText)
                                    Continue For
                                End If

                                ' A Cancelled result means the store refused the import. The
                                ' shared flag stops this loop and all imports for later nodes.
                                If Not UnlicensedLimit.Value Then
                                    Dim status = Await p.StoreTextAsync(StringId, lang, ResourceKeyText, ITranslation.enumTranslationStatus.tsImportedLocalization)
                                    If status = ITranslationStore.AddTranslationStatus.Cancelled Then
                                        UnlicensedLimit.Value = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If

                    ' Selected decides translate versus hidden or basic. Hidden distinguishes
                    ' hidden from basic.
                    If Selected.Value Then
                        ' Selected means translate. Otherwise Hidden separates hidden strings from
                        ' basic ones, and hni.StringType records the choice for the parser side.
                        SetEnabled(NodeType)
                        hni.StringType = enumHtmlStringType.Translate
                    Else
                        ClearEnabled(NodeType)
                        If Hidden.Value Then
                            hni.StringType = enumHtmlStringType.Hidden
                        Else
                            hni.StringType = enumHtmlStringType.Basic
                        End If
                    End If
                    ' Static text keeps its label; other rows take the database name as full name
                    ' when one exists.
                    If hni.AspNodeType <> enumAspNodeType.Text Then
                        If Not String.IsNullOrEmpty(hni.DatabaseName) Then NewNode.FullName = hni.DatabaseName
                    End If
                End If
                ' NodeType is written back after SetEnabled or ClearEnabled, together with the
                ' final string ID and hidden flag.
                NewNode.NodeType = NodeType
                NewNode.StringId = StringId
                NewNode.IsHidden = Hidden.Value
            End If

            ' A disabled translatable row with no text and no string ID can never show anything,
            ' so it is removed again after being added.
            If IsTranslatableDisabled(NodeType) AndAlso String.IsNullOrEmpty(hni.Text) AndAlso StringId = -1 Then
                'There is no text and no stringId. There is no translation and nothing to translate so we will never display this node. Don't add it to the grid.
                ComponentNode.Nodes.Remove(NewNode)
            End If
        End If

        ' Go deeper into the tree
        For Each hni1 In hni.ChildNodes
            ' Children are added under the same ComponentNode rather than under NewNode, which is
            ' what makes the list flat; the licence flag travels with them.
            Await AddAspNodesFlatListAsync(hni1, foc, ComponentNode, UnlicensedLimit)
        Next

    End Function


End Class
