' Detects grid rows whose current project text no longer matches the text kept in the translation
' store, lets the user choose what to do with each in a modal window, and writes those choices
' back to the store, the grid rows and the dirty flags of forms and project.
' CheckForModifiedTextsAsync drives the flow. FindModifiedTextsAsync builds a vmModifiedTexts from
' the three global grids, and ShowModifiedTextsAsync shows it. Then either ApplyModifiedTextsAsync
' carries out the chosen actions, or, when the window is declined, every item is flagged out of
' date and conflicted. The view model's clsModifiedTextItem list is the shared state: each item's
' Action, Processed flag and OtherTexts steer the apply passes. The rows whose text or StringID
' was updated are handed back to the caller.
Imports MultiLangServices
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangCommon
Imports MultiLangBase

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "Conflicted Comments"
    ''' <summary>
    ''' Shows the modified texts in their WPF window; True when the dialog returns True. Kept apart so
    ''' that CheckForModifiedTextsAsync runs where WPF cannot load when no text has changed.
    ''' </summary>
    Private Async Function ShowModifiedTextsAsync(vm As vmModifiedTexts) As System.Threading.Tasks.Task(Of Boolean)
        ' The window gets the same view model that holds the modified items, so the Action chosen
        ' for each item in the window is what ApplyModifiedTextsAsync later reads from that view
        ' model.
        Dim window As New wndModifiedTexts(vm)
        ' ShowDialogAsync yields a nullable Boolean, and its Value is passed back as the accept
        ' decision.
        Dim result As Boolean? = Await window.ShowDialogAsync()
        Return result.Value
    End Function

    ''' <summary>
    ''' Runs the whole modified-text check for one project and returns the rows that the apply step
    ''' updated. The list is empty when no text changed, when the window is declined, or when an
    ''' exception is thrown before ApplyModifiedTextsAsync adds anything. An exception partway
    ''' through applying leaves whatever rows were already added.
    ''' </summary>
    Private Async Function CheckForModifiedTextsAsync(MLProject As ProjectInfoEx) As System.Threading.Tasks.Task(Of List(Of clsLanguageGridRow))

        ' The exception is held here and reported after the Try block, because Visual Basic does
        ' not allow Await inside a Catch block and the error dialog has to be awaited.
        Dim unhandledError As Exception = Nothing
        ' Only ApplyModifiedTextsAsync adds to this list; it receives the list as an argument and
        ' appends rows to it.
        Dim originalTextsUpdated As New List(Of clsLanguageGridRow)

        Try

            Log("CheckForModifiedTexts")

            ' The search runs before any switch to the main thread. Besides reading the grids, it
            ' may write new original-language store entries for rows that have none.
            Dim vm As vmModifiedTexts = Await FindModifiedTextsAsync(MLProject)
            Dim store As ITranslationStore = MLProject.TranslationStore

            ' With no modified items, no window is shown, no store status changes here and no grid
            ' column is redrawn.
            If vm.ModifiedItems.Count > 0 Then
                ' The modal window and the grid rows are touched only after this switch to the
                ' Visual Studio main thread.
                Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

                Dim accepted As Boolean = False

                ' This code block prevents needing to disable _inModalDialog before the first modal dialog pops up
                Try

                    ' _InModalDialog stays True only while the window is open, and the Finally
                    ' block resets it even if showing the window throws.
                    _InModalDialog = True
                    ' While the window is open, a node clicked in it is routed to
                    ' UsageForm_NodeClickedAsync. The delegate is cleared again in Finally once
                    ' the window closes.
                    vm.ShowNode = AddressOf UsageForm_NodeClickedAsync

                    accepted = Await ShowModifiedTextsAsync(vm)

                Finally

                    vm.ShowNode = Nothing
                    _InModalDialog = False

                End Try


                ' Accepting hands every item, each with the Action picked in the window, to
                ' ApplyModifiedTextsAsync, which fills originalTextsUpdated.
                If accepted Then
                    Await ApplyModifiedTextsAsync(MLProject, vm, originalTextsUpdated)

                Else

                    ' Declining the window treats every item like an Ignore action. The store's
                    ' original-language entry is set to tsOutOfDate and the row is flagged as
                    ' conflicted, but no text is written and nothing is added to the returned
                    ' list.
                    For Each item In vm.ModifiedItems

                        Dim node As clsLanguageGridRow = item.Node

                        ' The lookup may find no original-language entry, in which case only the
                        ' row's conflicted flag changes.
                        Dim origTranslation As ITranslation = store.TranslationForIDAndLang(item.StringID,
                                                                                        MLProject.OriginalIetfTag)
                        If origTranslation IsNot Nothing Then
                            Await store.SetTranslationStatusAsync(origTranslation,
                                                          ITranslation.enumTranslationStatus.tsOutOfDate)
                        End If

                        node.IsConflicted = True
                        ' InvalidateRow makes the grid redraw the row with its new conflicted
                        ' state.
                        node.InvalidateRow()
                    Next

                End If

                ' Column 4 of each of the three global grids is redrawn after either branch,
                ' whether the window was accepted or declined.
                tgvControlsGlobal.InvalidateColumn(4)
                tgvSourceGlobal.InvalidateColumn(4)
                tgvResourcesGlobal.InvalidateColumn(4)

            End If

        Catch ex As Exception
            ' A failure anywhere in the search, the window or the apply step ends up here.
            unhandledError = ex
        End Try

        If unhandledError IsNot Nothing Then
            Await ErrorMessageService.ShowErrorDialogAsync(unhandledError, "Unhandled error in CheckForModifiedTexts")
        End If

        ' Returns the same list instance that ApplyModifiedTextsAsync appended to.
        Return originalTextsUpdated

    End Function

    ''' <summary>
    ''' Lists the rows whose project text differs from the translation store (see
    ''' CheckForModifiedTextsAsync). Kept apart so that the list is had without the window.
    ''' </summary>
    Private Async Function FindModifiedTextsAsync(MLProject As ProjectInfoEx) As System.Threading.Tasks.Task(Of vmModifiedTexts)

        ' A fresh view model is built on each call. Its ModifiedItems list holds one
        ' clsModifiedTextItem per changed row, so several items share a StringID when that
        ' StringID is used by several changed rows.
        Dim vm As New vmModifiedTexts
        ' Every comparison reads from this one store, and rows with no original-language entry
        ' also get one written to it.
        Dim store As ITranslationStore = MLProject.TranslationStore

        ' Rows from all three grids are gathered into one list, in the order controls, source,
        ' resources, so the items later appear in that order.
        Dim nodesToCheck As New List(Of clsLanguageGridRow)

        ' The original language's IETF tag is the key for both the store lookup and the skip test
        ' below.
        Dim originalLang As String = MLProject.OriginalIetfTag

        GetEnabledNodesForTranslationStore(store, tgvControlsGlobal.Nodes, nodesToCheck, False)
        GetEnabledNodesForTranslationStore(store, tgvSourceGlobal.Nodes, nodesToCheck, False)
        GetEnabledNodesForTranslationStore(store, tgvResourcesGlobal.Nodes, nodesToCheck, False)

        For Each node In nodesToCheck

            ' Rows whose StringId is -1 are passed over entirely: no store write, no comparison
            ' and no item.
            If node.StringId <> -1 Then

                Dim foc As clsFormOrControl
                Dim formHasDifferentLanguage As Boolean = False

                foc = Nothing

                ' A row whose form or control currently shows a language other than the project's
                ' original language is skipped, so only rows shown in the original language are
                ' compared. When the row has no file, no parent or no current language, the check
                ' goes ahead.
                If node.File IsNot Nothing Then
                    foc = node.File.ParentFOC

                    If foc IsNot Nothing Then

                        Dim focLang As MyCultureInfo = foc.CurrentLanguage
                        ' The tag comparison is an ordinary string inequality on the IETF tags.
                        If focLang IsNot Nothing AndAlso focLang.IetfTag <> MLProject.OriginalIetfTag Then
                            formHasDifferentLanguage = True
                        End If
                    End If
                End If

                If formHasDifferentLanguage Then
                    Continue For
                End If

                ' The control might not be connected
                Dim trans As ITranslation = store.TranslationForIDAndLang(node.StringId, originalLang)

                ' With no original-language entry in the store, the project text is stored as
                ' tsEdited and no modified item is created for this row.
                If trans Is Nothing Then
                    ' The new entry is made from the row's current text with status tsEdited, so
                    ' the next check finds a stored text to compare against.
                    Dim originalLanguage As MyCultureInfo = Await MLProject.OriginalLanguageAsync()
                    Await MLProject.StoreTextAsync(node.StringId,
                                                   originalLanguage,
                                                   node.OriginalText,
                                                   ITranslation.enumTranslationStatus.tsEdited)
                    ' CheckPreviousTextComment is called for every row that yields no item, both
                    ' here and in the branch where the texts match.
                    MLProject.CheckPreviousTextComment(node.StringId)

                Else

                    ' Translation in DB exists
                    If trans.Text IsNot Nothing AndAlso node.OriginalText IsNot Nothing Then
                        ' both are not nothing

                        Dim originalLanguageChanged As Boolean = Not EqualsWithNormalizedCRLF(node.OriginalText, trans.Text)
                        ' When either the stored text or the project text is Nothing, the row
                        ' yields neither an item nor a CheckPreviousTextComment call.
                        Dim otherLanguageChanged As Boolean = False
                        Dim stringId As Integer = node.StringId
                        ' These holders are filled by the first comparison pass below and read
                        ' again by the second pass, which records each differing language. The
                        ' second pass runs only when the first found a difference, and in every
                        ' branch that means the holder it reads was set.
                        Dim translations As ICollection(Of ITranslation) = Nothing
                        Dim rcResource As RcStringResource = Nothing
                        Dim resourceString As ResourceString = Nothing
                        Dim namespaceAndClass As String = Nothing
                        Dim resourceMap As Dictionary(Of String, ResourceString) = Nothing
                        ' This is Nothing when the row is not a clsControlsNode; only the controls
                        ' branch reads it, and it checks for Nothing first.
                        Dim controlsNode As clsControlsNode = TryCast(node, clsControlsNode)

                        ' Other-language drift is checked for only three kinds of row:
                        ' string-table resources in non-managed projects, rows of a .NET global
                        ' resource file, and controls in Windows Forms or non-managed projects.
                        ' Every other row can report only an original-language change.
                        If IsAdditionalResources(node.NodeType) Then

                            If Not MLProject.ManagedCode Then

                                ' The string table is keyed by StringID, and a row whose ID is not
                                ' in it gets no other-language check.
                                If MLProject.StringTable() IsNot Nothing AndAlso MLProject.StringTable().ContainsKey(stringId) Then
                                    rcResource = MLProject.StringTable()(stringId)
                                    ' Every stored language for the ID is fetched, and this same
                                    ' collection is walked again by the second pass.
                                    translations = store.TranslationsForID(stringId)

                                    ' The loop stops at the first non-original language whose
                                    ' project text differs from the store, because the full set of
                                    ' differing languages is collected later, once an item exists.
                                    ' Languages that are in the store but not in the resource are
                                    ' ignored.
                                    For Each translation In translations
                                        If translation.IetfTag <> MLProject.OriginalIetfTag AndAlso
                                            rcResource.Translations.ContainsKey(translation.IetfTag) AndAlso
                                            Not EqualsWithNormalizedCRLF(rcResource.Translations(translation.IetfTag), translation.Text) Then
                                            otherLanguageChanged = True
                                            Exit For
                                        End If
                                    Next
                                End If

                            ElseIf node.File.ParentFOC.UiType = enumFormOrControl.GlobalResourceFile Then
                                ' .NET
                                namespaceAndClass = node.File.ParentFOC.ResourcePrefixInfo.NamespaceAndClass

                                ' Managed resource strings are found in two steps, first by the
                                ' form's namespace-and-class prefix and then by the row's
                                ' FullName. A miss at either step leaves otherLanguageChanged
                                ' False.
                                If MLProject.NamespaceResourceMap().ContainsKey(namespaceAndClass) Then
                                    resourceMap = MLProject.NamespaceResourceMap()(namespaceAndClass)

                                    If resourceMap.ContainsKey(node.FullName) Then
                                        resourceString = resourceMap(node.FullName)
                                        ' The translations list is fetched only after both lookups
                                        ' succeed, which is why the second pass can rely on it.
                                        translations = store.TranslationsForID(stringId)

                                        For Each translation In translations
                                            If translation.IetfTag <> MLProject.OriginalIetfTag AndAlso
                                                resourceString.Translations.ContainsKey(translation.IetfTag) AndAlso
                                                Not EqualsWithNormalizedCRLF(resourceString.Translations(translation.IetfTag), translation.Text) Then
                                                otherLanguageChanged = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If

                        ElseIf IsControls(node.NodeType) Then

                            ' For controls, per-language project texts are read from the row's
                            ' OriginalTexts only in Windows Forms or non-managed projects. Other
                            ' control rows are compared in the original language only.
                            If MLProject.WindowsForms OrElse Not MLProject.ManagedCode Then

                                If controlsNode IsNot Nothing AndAlso controlsNode.OriginalTexts IsNot Nothing Then
                                    ' Both the node type and its OriginalTexts dictionary are
                                    ' checked before the store is queried.
                                    translations = store.TranslationsForID(stringId)

                                    For Each translation In translations
                                        If translation.IetfTag <> MLProject.OriginalIetfTag AndAlso
                                            controlsNode.OriginalTexts.ContainsKey(translation.IetfTag) AndAlso
                                            Not EqualsWithNormalizedCRLF(controlsNode.OriginalTexts(translation.IetfTag), translation.Text) Then
                                            otherLanguageChanged = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If

                        ' Either kind of change produces exactly one item for this row.
                        If originalLanguageChanged OrElse otherLanguageChanged Then

                            Dim affectedNodes As List(Of clsLanguageGridRow) = Nothing

                            ' componentName and location are what the window shows to identify the
                            ' row. They start as the plain component name and no location, and a
                            ' node-type branch below may decorate them.
                            Dim componentName As String = node.ComponentName
                            Dim location As String = Nothing

                            ' affectedNodes receives the grid rows that use this StringID. It
                            ' becomes the item's NodesForStringId, which the apply step uses to
                            ' reach rows that share the text.
                            GetNodesForStringId(store, node.StringId, affectedNodes)

                            Log("Original text has changed for StringID {0}", node.StringId)
                            Log("Original text: {0}, New text: {1}", trans.Text, node.OriginalText)
                            Log("StringID is used {0} times", affectedNodes.Count)

                            ' Each node type gets a suffix on the component name, such as
                            ' [Design], [XAML], [ASP] or [Resource], and a location that is a
                            ' property path, a control.property pair or a line number. Razor rows
                            ' get a suffix but no location, and an ASP row without HtmlStringInfo
                            ' keeps the plain defaults.
                            If IsControls(node.NodeType) Then

                                ' Control node; if the text is a .Name property, componentName is the previous control name
                                ' if XAML, the node's text is the XPath, can't display that...
                                ' FullName is the XPath - great for grid, but need to parse out the control and property names
                                Dim xamlNode As clsXamlNode = TryCast(node, clsXamlNode)

                                ' For XAML the location is built from ControlName and SimpleName
                                ' joined by a dot, for example OkButton.Content, instead of
                                ' FullName.
                                If xamlNode IsNot Nothing Then
                                    Log("XAML: File {0} for Control {1} Property {2}", node.ComponentName, xamlNode.ControlName, xamlNode.SimpleName)
                                    Log("XPath: {0}", xamlNode.XPath)

                                    componentName = String.Format("{0} [XAML]", node.ComponentName)
                                    location = String.Format("{0}.{1}", xamlNode.ControlName, xamlNode.SimpleName)
                                Else
                                    Log("Windows Forms: File {0} for Property {1}", node.ComponentName, node.FullName)

                                    componentName = String.Format("{0} [Design]", node.ComponentName)
                                    location = node.FullName
                                End If

                            ElseIf IsAsp(node.NodeType) Then

                                ' The HtmlStringInfo is read only for logging, but it has to be
                                ' present for the suffix and location to be set.
                                Dim lineNo As HtmlStringInfo = TryCast(node.AssociatedObject, HtmlStringInfo)

                                If lineNo IsNot Nothing Then
                                    If IsNamedResource(node.NodeType) Then
                                        Log("ASP: Resource {0} used in file {1} for Property {2}", lineNo.ResourceName, node.ComponentName, node.FullName)
                                    Else
                                        Log("ASP: Original text in file {0} for Property {1} with resource {2}", node.ComponentName, node.FullName, lineNo.ResourceName)
                                    End If

                                    componentName = String.Format("{0} [ASP]", node.ComponentName)
                                    location = node.FullName
                                End If

                            ElseIf IsSourceCode(node.NodeType) Then

                                Dim srcNode As clsSourceNode = TryCast(node, clsSourceNode)
                                If srcNode IsNot Nothing Then
                                    If IsNamedResource(node.NodeType) Then
                                        Log("Source code: Resource {0} used in file {1}, Line {2}", srcNode.FullName, node.ComponentName, srcNode.LineNumber)
                                    Else
                                        Log("Source code: Original text in file {0}, Line {1}", node.ComponentName, srcNode.LineNumber)
                                    End If

                                    componentName = node.ComponentName
                                    location = String.Format("Line {0}", srcNode.LineNumber)
                                End If

                            ElseIf IsAdditionalResources(node.NodeType) Then

                                Log("Resource file {0}, resource name {1}", node.ComponentName, node.FullName)

                                componentName = String.Format("{0} [Resource]", node.ComponentName)
                                location = node.FullName

                            ElseIf IsAspScript(node.NodeType) Then

                                ' ASP script rows use the same clsSourceNode line number as source
                                ' code rows, with an [ASP Script] suffix instead.
                                Dim srcNode As clsSourceNode = TryCast(node, clsSourceNode)
                                If srcNode IsNot Nothing Then
                                    Log("ASP Script: File {0}, Line {1}", node.ComponentName, srcNode.LineNumber)

                                    componentName = String.Format("{0} [ASP Script]", node.ComponentName)
                                    location = String.Format("Line {0}", srcNode.LineNumber)
                                End If

                            ElseIf IsRazor(node.NodeType) Then

                                If IsNamedResource(node.NodeType) Then
                                    Log("Razor: Resource {0} used in razor code: File {1}", node.FullName, node.ComponentName)
                                Else
                                    Log("Razor: Original text in file {0}", node.ComponentName)
                                End If

                                componentName = String.Format("{0} [Razor]", node.ComponentName)
                            End If

                            ' modifiedCount is 1 for a control whose other-language texts drifted.
                            ' Otherwise it is the number of rows sharing the StringID whose
                            ' IsConflicted flag is already set. For example, three rows sharing an
                            ' ID with two of them flagged give 2, and none flagged gives 0.
                            Dim modifiedCount As Integer
                            If otherLanguageChanged AndAlso
                                IsControls(node.NodeType) Then
                                modifiedCount = 1
                            Else
                                modifiedCount = affectedNodes.Where(Function(item) item.IsConflicted).Count
                            End If

                            ' Every item starts with Action Accept, and the window may change it.
                            ' OriginalText holds the store's text and ModifiedText the project's
                            ' current text; the reject path later restores the first and the
                            ' accept paths apply the second.
                            Dim originalTextChanged As New clsModifiedTextItem With {
                                .Node = node,
                                .NodesForStringId = affectedNodes,
                                .ModifiedCount = modifiedCount,
                                .ComponentName = componentName,
                                .Location = location,
                                .StringID = node.StringId,
                                .OriginalText = trans.Text,
                                .ModifiedText = node.OriginalText,
                                .Action = enumModifiedTextAction.Accept,
                                .OriginalLanguageChanged = originalLanguageChanged,
                                .OtherLanguageChanged = otherLanguageChanged
                            }

                            ' The item is added before its other-language texts are filled in, so
                            ' the second pass below completes an object that is already in the
                            ' list.
                            vm.ModifiedItems.Add(originalTextChanged)

                            ' The second pass walks the same translations collection captured
                            ' above, this time without stopping early. It records every
                            ' non-original language whose project text differs, keeping both the
                            ' store text and the project text for that language.
                            If otherLanguageChanged Then

                                ' Check all other languages

                                If IsAdditionalResources(node.NodeType) Then

                                    ' The branch mirrors the first pass. Non-managed projects read
                                    ' the string-table resource, and managed ones read the
                                    ' resource map entry found for a global resource file.
                                    If Not MLProject.ManagedCode Then

                                        For Each otherTrans In translations
                                            If otherTrans.IetfTag <> MLProject.OriginalIetfTag AndAlso
                                                rcResource.Translations.ContainsKey(otherTrans.IetfTag) Then

                                                Dim otherText As String = rcResource.Translations(otherTrans.IetfTag)

                                                If Not EqualsWithNormalizedCRLF(otherText, otherTrans.Text) Then
                                                    ' Setting OtherLanguageChanged again is harmless,
                                                    ' since the flag was already True for the item to
                                                    ' reach this pass.
                                                    originalTextChanged.OtherLanguageChanged = True
                                                    originalTextChanged.AddOtherTranslation(otherTrans.IetfTag, otherTrans.Text, otherText)
                                                End If
                                            End If
                                        Next
                                    Else
                                        ' .NET
                                        For Each otherTrans In translations
                                            If otherTrans.IetfTag <> MLProject.OriginalIetfTag AndAlso
                                                resourceString.Translations.ContainsKey(otherTrans.IetfTag) Then

                                                Dim otherText As String = resourceString.Translations(otherTrans.IetfTag)

                                                If Not EqualsWithNormalizedCRLF(otherText, otherTrans.Text) Then
                                                    originalTextChanged.OtherLanguageChanged = True
                                                    originalTextChanged.AddOtherTranslation(otherTrans.IetfTag, otherTrans.Text, otherText)
                                                End If
                                            End If
                                        Next
                                    End If

                                ElseIf IsControls(node.NodeType) AndAlso
                                            (MLProject.WindowsForms OrElse Not MLProject.ManagedCode) Then

                                    ' controlsNode and its OriginalTexts are known to be set here,
                                    ' because the first pass only sets otherLanguageChanged for
                                    ' controls after checking both.
                                    For Each otherTrans In translations
                                        If otherTrans.IetfTag <> MLProject.OriginalIetfTag AndAlso
                                            controlsNode.OriginalTexts.ContainsKey(otherTrans.IetfTag) Then

                                            Dim otherText As String = controlsNode.OriginalTexts(otherTrans.IetfTag)

                                            If Not EqualsWithNormalizedCRLF(otherText, otherTrans.Text) Then
                                                originalTextChanged.OtherLanguageChanged = True
                                                originalTextChanged.AddOtherTranslation(otherTrans.IetfTag, otherTrans.Text, otherText)
                                            End If
                                        End If
                                    Next
                                End If

                            End If

                        Else
                            ' The texts match in every checked language, so the row creates no
                            ' item.
                            MLProject.CheckPreviousTextComment(node.StringId)
                        End If
                    End If
                End If

            End If

        Next

        Return vm

    End Function

    ''' <summary>
    ''' Applies the choices taken in the modified-texts window (Accept, Reject, a further Accept
    ''' pass, Ignore) and adds the rows whose text or StringID was updated to originalTextsUpdated.
    ''' </summary>
    Private Async Function ApplyModifiedTextsAsync(MLProject As ProjectInfoEx, vm As vmModifiedTexts, originalTextsUpdated As List(Of clsLanguageGridRow)) As System.Threading.Tasks.Task

        ' Works in four passes over the same item list, in the order Accept, Reject, Accept again,
        ' Ignore. The Processed flag, cleared first, lets a pass that handles a whole group of
        ' rows sharing a StringID mark the rest of that group, so later passes skip them.
        Dim store As ITranslationStore = MLProject.TranslationStore
        Dim originalLang As String = MLProject.OriginalIetfTag

        ' Processed is reset on every item, so flags left by an earlier call on the same view
        ' model cannot cause work to be skipped.
        For Each item In vm.ModifiedItems
            item.Processed = False
        Next

        For Each item In vm.ModifiedItems

            ' Items already claimed by a group handled earlier in this pass are skipped.
            If item.Processed = True Then Continue For

            If item.Action = enumModifiedTextAction.Accept Then

                Dim node As clsLanguageGridRow = item.Node
                Dim stringId As Integer = node.StringId
                ' These Ref holders receive the store's outcome codes from AddTranslationAsync,
                ' and the same holders are passed to each call made for this item.
                Dim statusString As New Ref(Of String)(Nothing)
                Dim statusEnum As New Ref(Of ITranslationStore.AddTranslationStatus)
                Dim statusEnum2 As New Ref(Of ITranslation.enumTranslationStatus)

                ' A NodeCount of 1 means this row is the only user of the StringID, so the store
                ' entry can be overwritten in place without touching any other row.
                If item.NodeCount = 1 Then
                    ' There is only a single reference to this StringID
                    Log("Simple case - Used once only")

                    Dim foc As clsFormOrControl = node.File.ParentFOC

                    If item.OriginalLanguageChanged Then

                        ' The outdated store text is passed on first, and the
                        ' original-language text is only replaced after that, with
                        ' status tsEdited.
                        Await SetOutOfDateAsync(store, stringId, item.OriginalText)

                        Await store.AddTranslationAsync(stringId, originalLang, node.OriginalText,
                                                        ITranslation.enumTranslationStatus.tsEdited,
                                                        statusString,
                                                        statusEnum,
                                                        statusEnum2)

                        ' Only the original language of this row's form is marked dirty. When foc
                        ' is Nothing, only the store changes.
                        foc?.SetDirtyLanguage(MLProject.OriginalIetfTag)
                    End If

                    ' Each language in OtherTexts gets the project's new text written under the
                    ' same StringID, and that language is marked dirty on the row's form.
                    If item.OtherLanguageChanged Then
                        ' Check all other languages

                        ' CAS-128926 - SetOutOfDateAsync() happens automatically
                        For Each key In item.OtherTexts
                            Dim lcid = key.Key

                            ' Keys of OtherTexts are IETF tags. Other-language texts
                            ' taken from the project are written with status tsConflicted
                            ' rather than tsEdited.
                            Await store.AddTranslationAsync(stringId, lcid, key.Value.NewTranslation,
                                                            ITranslation.enumTranslationStatus.tsConflicted,
                                                            statusString,
                                                            statusEnum,
                                                            statusEnum2)

                            foc?.SetDirtyLanguage(key.Key)
                        Next

                    End If

                    ' The row's conflicted flag is cleared and the row is handed back to the
                    ' caller as updated.
                    node.IsConflicted = False
                    node.InvalidateRow()

                    item.Processed = True

                    originalTextsUpdated.Add(node)

                Else
                    ' Used in multiple places

                    Dim stillConflicted As New List(Of clsLanguageGridRow)(item.NodesForStringId)

                    ' stillConflicted starts as every row that uses the StringID. The rows of
                    ' same-ID items marked Accept or Ignore are removed, so it keeps rows whose
                    ' items were rejected and any row in NodesForStringId that has no item. For
                    ' example, rows A, B and C share ID 7; A is Accept, B is Ignore and C is
                    ' Reject, so stillConflicted ends as C alone.
                    For Each entry In vm.ModifiedItems.Where(Function(candidate) candidate.StringID = item.StringID)
                        If entry.Action = enumModifiedTextAction.Accept OrElse
                            entry.Action = enumModifiedTextAction.Ignore Then
                            ' The accepting item itself matches this filter, so its own row is
                            ' always removed.
                            stillConflicted.Remove(entry.Node)
                        End If
                    Next

                    If item.OriginalLanguageChanged Then

                        ' UpdateOriginalStringDirtyNodesAsync receives the rows left in
                        ' stillConflicted together with the accepted project text, and it runs
                        ' before the store entry is replaced.
                        Await UpdateOriginalStringDirtyNodesAsync(stillConflicted, item.ModifiedText)
                        Await SetOutOfDateAsync(store, stringId, item.OriginalText)

                        ' The text written is the row's own OriginalText, which was copied into
                        ' item.ModifiedText when the item was built.
                        Await store.AddTranslationAsync(stringId, originalLang, node.OriginalText,
                                                 ITranslation.enumTranslationStatus.tsEdited,
                                                 statusString,
                                                 statusEnum,
                                                 statusEnum2)

                        ' All affected forms become dirty
                    End If

                    If item.OtherLanguageChanged Then
                        ' Check all other languages

                        For Each key In item.OtherTexts
                            Dim lcid = key.Key

                            Await store.AddTranslationAsync(stringId, lcid, key.Value.NewTranslation,
                                                            ITranslation.enumTranslationStatus.tsConflicted,
                                                            statusString,
                                                            statusEnum,
                                                            statusEnum2)
                            ' All affected non-NOT_A_CONTROL forms become dirty
                        Next

                    End If

                    ' Every same-ID item marked Accept or Reject, this one included, is marked
                    ' processed. The rest of this pass, the reject pass and the second accept pass
                    ' therefore skip them, while same-ID Ignore items stay open for the ignore
                    ' pass.
                    For Each entry In vm.ModifiedItems.Where(Function(candidate) candidate.StringID = item.StringID)
                        If entry.Action = enumModifiedTextAction.Accept OrElse
                            entry.Action = enumModifiedTextAction.Reject Then
                            entry.Processed = True
                        End If
                    Next

                    ' ensure the original language is dirty, so the form is saved on save
                    ' - AddTranslation(Text) does not mark the replaced translation as dirty!
                    ' Setting .Dirty is ok, since the grid is not hooked up for these text columns

                    ' In the new world of the store and node grid
                    ' not only show the component as modified in the project, but
                    ' also show the language so we can avoid setting the dirty flag for
                    ' every language
                    For Each affectedNode In stillConflicted

                        ' Only the forms of rows in stillConflicted are marked dirty: in the
                        ' original language when that text changed, and in each OtherTexts
                        ' language when those changed. Rows without a file or parent are passed
                        ' over.
                        Dim affectedFoc As clsFormOrControl = Nothing
                        If affectedNode.File IsNot Nothing Then
                            affectedFoc = affectedNode.File.ParentFOC

                            If affectedFoc IsNot Nothing Then
                                If item.OriginalLanguageChanged Then
                                    affectedFoc.SetDirtyLanguage(MLProject.OriginalIetfTag)
                                End If

                                If item.OtherLanguageChanged Then
                                    For Each lcid As String In item.OtherTexts.Keys
                                        affectedFoc.SetDirtyLanguage(lcid)
                                    Next
                                End If
                            End If

                        End If

                    Next

                    ' Non-managed projects are also marked dirty as a whole.
                    If Not MLProject.ManagedCode Then
                        MLProject.Dirty = True
                    End If

                    ' The rows in stillConflicted are cleared and reported. The accepted row
                    ' itself is not in that list, since its own Accept item removed it.
                    For Each affectedNode In stillConflicted
                        affectedNode.IsConflicted = False
                        affectedNode.InvalidateRow()
                    Next

                    originalTextsUpdated.AddRange(stillConflicted)
                End If

            End If

        Next

        ' Same logic but the action is reject, not accept
        For Each item In vm.ModifiedItems

            If item.Processed Then Continue For

            ' A rejected item that no accept group claimed is handled on its own row only, and its
            ' store text is kept.
            If item.Action = enumModifiedTextAction.Reject Then

                Dim stillConflicted As New List(Of clsLanguageGridRow)

                ' The one-row list lets the same node-list helpers used by the accept paths serve
                ' a single row.
                stillConflicted.Add(item.Node)

                If item.OriginalLanguageChanged Then
                    ' The row is set back to the stored text, and the store entry is
                    ' returned to tsEdited instead of staying flagged.
                    Await UpdateOriginalStringDirtyNodesAsync(stillConflicted,
                                                              item.OriginalText)

                    ' The store entry keeps its text and only its status changes back to tsEdited.
                    Dim origTranslation As ITranslation = store.TranslationForIDAndLang(item.StringID,
                                                                                MLProject.OriginalIetfTag)
                    If origTranslation IsNot Nothing Then
                        Await store.SetTranslationStatusAsync(origTranslation,
                                                      ITranslation.enumTranslationStatus.tsEdited)
                    End If
                End If

                ' For other languages, non-managed projects are only marked dirty. Managed
                ' projects have each language's store text, OldTranslation in OtherTexts, written
                ' back through UpdateControlsTranslationInProject.
                If item.OtherLanguageChanged Then
                    ' Check all other languages

                    If Not MLProject.ManagedCode Then
                        MLProject.Dirty = True
                    Else
                        For Each pair In item.OtherTexts
                            UpdateControlsTranslationInProject(stillConflicted,
                                                                pair.Value.OldTranslation,
                                                                pair.Key)
                        Next
                    End If
                End If

                ' The rejected row's form is marked dirty in every language involved.
                ' UpdateOriginalStringDirtyNodesAsync is called again with the store text when the
                ' original language differed.
                For Each affectedNode In stillConflicted
                    Dim affectedFoc As clsFormOrControl = Nothing
                    If affectedNode.File IsNot Nothing Then
                        affectedFoc = affectedNode.File.ParentFOC

                        If affectedFoc IsNot Nothing Then
                            If item.OriginalLanguageChanged Then
                                affectedFoc.SetDirtyLanguage(MLProject.OriginalIetfTag)
                                Await UpdateOriginalStringDirtyNodesAsync(stillConflicted,
                                                                          item.OriginalText)
                            End If

                            If item.OtherLanguageChanged Then
                                For Each lcid As String In item.OtherTexts.Keys
                                    affectedFoc.SetDirtyLanguage(lcid)
                                Next
                            End If
                        End If
                    End If
                Next

                ' As in the accept pass, a non-managed project is marked dirty whenever an item is
                ' handled.
                If Not MLProject.ManagedCode Then
                    MLProject.Dirty = True
                End If

                ' The rejected row is cleared, marked processed and handed back as updated.
                item.Node.IsConflicted = False
                item.Node.InvalidateRow()
                item.Processed = True
                originalTextsUpdated.AddRange(stillConflicted)
            End If
        Next

        ' Six possiblities
        '   Original language changed and ...
        '       same translation in selected language, same translation in any language but the selected language changed, same translation in no other language changed
        '       for each unique new translation, a new stringId is created. The stringId can be used for more than one control. The old stringId gets updated.
        ' Case: original changed, selected language same as original, other languages same as original but can be different from each other
        '       Simple case - multiple nodes have the same new string (regardless of the
        '           other language changes)
        '           There should only be a single new StringID that should be assigned like the simple case
        '       If there are multiple strings then 
        '           All of the nodes that have the same language changes should have the SAME new stringId
        '               If scalar Controls, show it as a single node with a count in the grid (just like the code can do)
        '           Source Code, etc. would still be individual lines???
        '               BUT, this seems messy...
        '                   maybe if the number of translations is below some threshold (heavilyModified?), then IGNORE similar nodes?
        '               OR, do we want to handle it on a case by case basis?
        '   Original language the same as selected and multiple languages changes
        '       Scalar Controls - Keep the same nodegrid node, then register the same node (control) with the multiple stringids, each with their respective translation
        '           If one approved and one rejected...whatever (which takes presendence)?
        '       Source code - Need a new node to show in the original language view for each individual different translation
        '   For each case above if any of the original, new or other (cascade) language changes need to 
        '       updated.

        For Each item In vm.ModifiedItems

            ' Accept items still unprocessed are handled here. A StringID with a single user is
            ' updated in place as in the first pass, while a shared StringID is either updated in
            ' place or split off to a cloned StringID.
            If item.Processed Then Continue For

            If item.Action = enumModifiedTextAction.Accept Then
                Dim node As clsLanguageGridRow = item.Node
                Dim stringId As Integer
                Dim statusString As New Ref(Of String)(Nothing)
                Dim statusEnum As New Ref(Of ITranslationStore.AddTranslationStatus)
                Dim statusEnum2 As New Ref(Of ITranslation.enumTranslationStatus)

                ' These are the same store writes as in the first pass's single-row case, but no
                ' form language is marked dirty in this branch and the row is not added to
                ' originalTextsUpdated. The marking at the end of this pass covers the original
                ' language for control and ASP rows.
                If item.NodeCount = 1 Then
                    ' There is only a single reference to this StringID

                    stringId = node.StringId
                    Log("Simple case - Used once only")

                    If item.OriginalLanguageChanged Then
                        Await SetOutOfDateAsync(store, stringId, item.OriginalText)
                        Await store.AddTranslationAsync(stringId, originalLang, node.OriginalText,
                                                        ITranslation.enumTranslationStatus.tsEdited,
                                                        statusString,
                                                        statusEnum,
                                                        statusEnum2)
                    End If

                    If item.OtherLanguageChanged Then
                        ' Check all other languages

                        ' CAS-128926 - SetOutOfDateAsync() happens automatically
                        For Each key In item.OtherTexts
                            Dim lcid = key.Key

                            Await store.AddTranslationAsync(stringId, lcid, key.Value.NewTranslation,
                                                            ITranslation.enumTranslationStatus.tsConflicted,
                                                            statusString,
                                                            statusEnum,
                                                            statusEnum2)
                        Next
                    End If

                    ' Mark the node as up to date
                    node.IsConflicted = False
                    node.InvalidateRow()

                    item.Processed = True
                Else
                    ' Find other modified items which have the same stringID and the same new text
                    ' and the same language changes (same number of them, same language, same translations (other language translations can be different).
                    ' Get the number of nodes
                    ' Create a new StringID assigned all of the nodes
                    ' Approve the originals

                    Dim otherModifiedItems As New List(Of clsModifiedTextItem)
                    ' This list collects the rows of the matching items and becomes the set of
                    ' rows that get the new text or a cloned StringID.
                    Dim affectedNodes As New List(Of clsLanguageGridRow)

                    ' The loop groups the same-ID Accept items whose new original text matches
                    ' this one. It meets this item too, so affectedNodes always holds at least
                    ' this row.
                    For Each otherItem In vm.ModifiedItems

                        If Not otherItem.StringID = item.StringID Then Continue For
                        If otherItem.ModifiedText <> item.ModifiedText Then Continue For
                        If otherItem.Action <> enumModifiedTextAction.Accept Then Continue For

                        ' An item counts as the same unless both items carry other-language
                        ' changes with the same count and this item has a language the other lacks
                        ' or whose NewTranslation differs.
                        Dim isSameItem As Boolean = True

                        ' Compare translations if both have other language changes
                        If otherItem.OtherLanguageChanged AndAlso item.OtherLanguageChanged AndAlso
                            otherItem.OtherTexts.Count = item.OtherTexts.Count Then

                            For Each key In item.OtherTexts

                                If Not otherItem.OtherTexts.ContainsKey(key.Key) Then
                                    isSameItem = False
                                    Exit For
                                Else
                                    If otherItem.OtherTexts(key.Key).NewTranslation <> key.Value.NewTranslation Then
                                        isSameItem = False
                                        Exit For
                                    End If
                                End If

                            Next

                        End If

                        If isSameItem Then
                            otherModifiedItems.Add(otherItem)
                            ' Items and rows are added in step, so otherModifiedItems and
                            ' affectedNodes always have the same length.
                            affectedNodes.Add(otherItem.Node)
                        End If

                    Next

                    ' When the group covers every user of the StringID, the existing entry is
                    ' updated in place. For example, with NodeCount 3 and all three rows carrying
                    ' the same new text, the group holds 3 rows and no new ID is made; with only 2
                    ' matching rows the ID is cloned.
                    If affectedNodes.Count = item.NodeCount Then

                        stringId = node.StringId
                        Log("All affected nodes have same new string")

                        If item.OriginalLanguageChanged Then
                            Await SetOutOfDateAsync(store, stringId, item.OriginalText)
                            Await store.AddTranslationAsync(stringId, originalLang, node.OriginalText,
                                                            ITranslation.enumTranslationStatus.tsEdited,
                                                            statusString,
                                                            statusEnum,
                                                            statusEnum2)
                        End If

                        If item.OtherLanguageChanged Then
                            ' Check all other languages

                            ' CAS-128926 - SetOutOfDateAsync() happens automatically
                            For Each key In item.OtherTexts
                                Dim lcid = key.Key

                                Await store.AddTranslationAsync(stringId, lcid, key.Value.NewTranslation,
                                                                ITranslation.enumTranslationStatus.tsConflicted,
                                                                statusString,
                                                                statusEnum,
                                                                statusEnum2)
                            Next
                        End If

                    Else
                        ' Not all of the occurrences have the same new text and other language changes

                        Log("{0} of {1} occurrences have the new string", affectedNodes.Count, item.NodeCount)
                        ' Create new StringID and assign it to all affected nodes
                        stringId = Await node.MLProject.CloneStringIdAsync(node.StringId)
                        Log("StringID {0} cloned as StringID {1}", node.StringId, stringId)

                        ' Approve original translations with new StringID
                        If item.OriginalLanguageChanged Then

                            ' The store writes go to the cloned StringID, so the rows outside the
                            ' group keep the old entry unchanged.
                            Await SetOutOfDateAsync(store, stringId, item.OriginalText)
                            Await store.AddTranslationAsync(stringId, originalLang, node.OriginalText,
                                                            ITranslation.enumTranslationStatus.tsEdited,
                                                            statusString,
                                                            statusEnum,
                                                            statusEnum2)
                        End If

                        If item.OtherLanguageChanged Then
                            ' Check all other languages

                            ' CAS-128926 - SetOutOfDateAsync() happens automatically
                            For Each key In item.OtherTexts
                                Dim lcid = key.Key

                                Await store.AddTranslationAsync(stringId, lcid, key.Value.NewTranslation,
                                                                ITranslation.enumTranslationStatus.tsConflicted,
                                                                statusString,
                                                                statusEnum,
                                                                statusEnum2)
                            Next
                        End If

                        ' For all affected nodes, change the stringId
                        Await UpdateStringIdsHandleResourceNamesAsync(affectedNodes, stringId, Nothing, item.NodesForStringId)

                        ' After the group's rows get the cloned ID, it is also written into source
                        ' code, Razor, ASP script, properties and resources, so each place that
                        ' embeds the ID refers to the new entry.
                        Await UpdateStringIdsInSourceCodeForNodesAsync(affectedNodes, stringId)
                        Await UpdateStringIdsInRazorForNodesAsync(affectedNodes, stringId)
                        Await UpdateStringIdsInAspScriptForNodesAsync(affectedNodes, stringId)
                        Await UpdateStringIdsInPropertiesForNodesAsync(affectedNodes, stringId)

                        Await UpdateStringIdsInResourcesForNodesAsync(affectedNodes, stringId)

                    End If

                    ' ensure the original language is dirty, so the form is saved on save
                    ' - AddTranslation(Text) does not mark the replaced translation as dirty!
                    ' Setting .Dirty is ok, since the grid is not hooked up for these text columns

                    For Each affectedNode In affectedNodes

                        ' Each grouped row's form is marked dirty in the languages that changed.
                        ' UpdateOriginalStringDirtyNodesAsync receives the whole group and the
                        ' accepted text once for each row that has a form.
                        Dim affectedFoc As clsFormOrControl = Nothing
                        If affectedNode.File IsNot Nothing Then
                            affectedFoc = affectedNode.File.ParentFOC

                            If affectedFoc IsNot Nothing Then
                                If item.OriginalLanguageChanged Then
                                    affectedFoc.SetDirtyLanguage(MLProject.OriginalIetfTag)
                                    Await UpdateOriginalStringDirtyNodesAsync(affectedNodes,
                                                                              item.ModifiedText)
                                End If

                                If item.OtherLanguageChanged Then
                                    For Each lcid As String In item.OtherTexts.Keys
                                        affectedFoc.SetDirtyLanguage(lcid)
                                    Next
                                End If
                            End If

                        End If

                    Next

                    ' A non-managed project is also marked dirty as a whole.
                    If Not MLProject.ManagedCode Then
                        MLProject.Dirty = True
                    End If

                    ' Every grouped item, this one included, is marked processed and its row
                    ' cleared, so later items of the group are skipped in this pass.
                    For Each otherModifiedItem In otherModifiedItems
                        otherModifiedItem.Processed = True
                        otherModifiedItem.Node.IsConflicted = False
                        otherModifiedItem.Node.InvalidateRow()
                    Next

                    originalTextsUpdated.AddRange(affectedNodes)

                End If

                ' ensure the original language is dirty, so the project is saved on save
                node.MLProject.Dirty = True
                ' For every item accepted in this pass, the project and its original culture are
                ' marked dirty, whichever branch ran above.
                Dim originalCulture As MyCultureInfo = Await node.MLProject.OriginalLanguageAsync()
                originalCulture.Dirty = True

                ' only controls have original text
                If IsControls(node.NodeType) OrElse
                        IsAsp(node.NodeType) Then

                    ' For control and ASP rows, the form's original language is marked dirty as
                    ' well; the null-conditional calls leave rows without a file or parent
                    ' untouched.
                    node.File?.ParentFOC?.SetDirtyLanguage(originalLang)

                End If

            End If

        Next

        For Each item In vm.ModifiedItems

            If item.Processed Then Continue For

            ' Ignore items keep the project text as it is. The store's original-language entry is
            ' set to tsOutOfDate and the row stays flagged as conflicted, the same outcome as
            ' declining the whole window. These rows are not added to originalTextsUpdated.
            If item.Action = enumModifiedTextAction.Ignore Then

                Dim node As clsLanguageGridRow = item.Node

                Dim origTranslation As ITranslation = store.TranslationForIDAndLang(item.StringID,
                                                                                MLProject.OriginalIetfTag)
                If origTranslation IsNot Nothing Then
                    Await store.SetTranslationStatusAsync(origTranslation,
                                                  ITranslation.enumTranslationStatus.tsOutOfDate)
                End If

                node.IsConflicted = True
                node.InvalidateRow()
                item.Processed = True
            End If
        Next

    End Function
#End Region

End Class
