' Compares one project string with the global translation database and lets the user pick, per
' language row, which way each text should be copied. SyncSingleAsync stores the project, the
' project grid row and the original language, asks frmGlobalFindMatch for a matching global string
' id, fills the tree grid through InitFromProjectAndGlobal and then shows the form modally.
' InitFromProjectAndGlobal and AddSingleItemAsync build one top-level row per global language,
' with child rows for extra global texts, and give each row a copy action. The virtual grid pulls
' its cell values through CellValueNeeded. The buttons, the context menu and clicks on the action
' icon change those actions. cmdSynchronize_Click then writes rows marked ToGlobal or
' NewAlternative into the global database and rows marked ToProject into the project, and rebuilds
' the grid; mGlobalStringID, where -1 means no global entry, is the state all of these share.
Option Explicit On
Option Infer Off
Option Strict On
Imports MultiLang.MLRuntime
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports TreeGridViewVirtual
Friend Class frmGlobalSyncString
    Inherits System.Windows.Forms.Form

    'Columns of the data grid view in the virtual (=hidden) column order
    Private Enum enumColumns As Integer
        colGlobalLang = 0
        colGlobalText = 1
        colAction = 2
        colProjectText = 3
        colProjectLang = 4
    End Enum
    Private mMLProject As ProjectInfoEx
    ''' <summary>
    ''' Id of the global string the grid is compared against; -1 means none, and
    ''' cmdSynchronize_Click then allocates a new id on the first write to the global database.
    ''' </summary>
    Private mGlobalStringID As Integer
    ''' <summary>
    ''' Kept so that cmdOtherMatches_Click can call FindMatch again with the same language as
    ''' SyncSingleAsync did.
    ''' </summary>
    Private mOriginalLangID As Integer
    ''' <summary>
    ''' Project grid row whose string is being synchronized; cmdSynchronize_Click may replace it
    ''' with the row returned through a Ref.
    ''' </summary>
    Private mNode As clsLanguageGridRow
    ''' <summary>
    ''' Row under the mouse at the last MouseUp, remembered so the context menu's click handler
    ''' knows which row to act on.
    ''' </summary>
    Private MouseClickRow As clsGlobalSyncGridRow = Nothing

    ''' <summary>
    ''' Captions are set once here and again on every runtime language change; the handler added
    ''' here is removed in the Disposed handler.
    ''' </summary>
    Sub New()
        InitializeComponent()
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub


    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Hide()
    End Sub
    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Turns every pending copy back into no copy: ToGlobal and ToProject rows become None when
    ''' they have no global text (GlobalTextID -1) and NotEqual otherwise. Same, Alternative and the
    ''' New actions are left as they are. Example: a ToProject row with text id 12 becomes NotEqual,
    ''' and a ToGlobal row with id -1 becomes None.
    ''' </summary>
    Private Sub cmdNoAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNoAction.Click
        Try

            'Collect all nodes (top and children) in a list first,
            'as changing the node may change the tree structure and thereby
            'modify the enumerator.

            Dim lAllChildren As New List(Of clsGlobalSyncGridRow)
            For Each lTopNode As clsGlobalSyncGridRow In tgvAlternatives.Nodes
                lAllChildren.Add(lTopNode)
                For Each lChildNode As clsGlobalSyncGridRow In lTopNode.Nodes
                    lAllChildren.Add(lChildNode)
                Next
            Next

            'Investigate and change all
            For Each lRow As clsGlobalSyncGridRow In lAllChildren
                Dim lOldAction As clsGlobalSyncGridRow.enumAction = lRow.Action
                Dim lGlobalTextID As Integer = lRow.GlobalTextID

                If lOldAction = clsGlobalSyncGridRow.enumAction.actionToGlobal Or _
                   lOldAction = clsGlobalSyncGridRow.enumAction.actionToProject Then
                    If lGlobalTextID = -1 Then
                        lRow.Action = clsGlobalSyncGridRow.enumAction.actionNone
                    Else
                        lRow.Action = clsGlobalSyncGridRow.enumAction.actionNotEqual
                    End If
                    ' Only rows that currently map to a grid index get their action cell
                    ' repainted; the grid then asks for the new icon through CellValueNeeded.
                    If lRow.VirtualIndex >= 0 Then tgvAlternatives.InvalidateCell(enumColumns.colAction, lRow.VirtualIndex)
                End If
            Next
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets every None, NotEqual and ToProject row to ToGlobal without the IsToGlobalPossible check
    ''' that CycleAction uses; a row with empty project text is then skipped by the length check in
    ''' cmdSynchronize_Click.
    ''' </summary>
    Private Sub cmdToGlobal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToGlobal.Click
        Try
            'Collect all nodes (top and children) in a list first,
            'as changing the node may change the tree structure and thereby
            'modify the enumerator.

            Dim lAllChildren As New List(Of clsGlobalSyncGridRow)
            For Each lTopNode As clsGlobalSyncGridRow In tgvAlternatives.Nodes
                lAllChildren.Add(lTopNode)
                For Each lChildNode As clsGlobalSyncGridRow In lTopNode.Nodes
                    lAllChildren.Add(lChildNode)
                Next
            Next

            'Investigate and change all
            For Each lRow As clsGlobalSyncGridRow In lAllChildren
                Dim lOldAction As clsGlobalSyncGridRow.enumAction = lRow.Action

                If lOldAction = clsGlobalSyncGridRow.enumAction.actionNone Or _
                   lOldAction = clsGlobalSyncGridRow.enumAction.actionNotEqual Or _
                   lOldAction = clsGlobalSyncGridRow.enumAction.actionToProject Then
                    lRow.Action = clsGlobalSyncGridRow.enumAction.actionToGlobal
                    If lRow.VirtualIndex >= 0 Then tgvAlternatives.InvalidateCell(enumColumns.colAction, lRow.VirtualIndex)
                End If
            Next

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Sets None, NotEqual and ToGlobal rows to ToProject, except rows without a global text
    ''' (GlobalTextID -1), which fall back to None because they have nothing to copy to the project.
    ''' </summary>
    Private Sub cmdToProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdToProject.Click
        Try
            'Collect all nodes (top and children) in a list first,
            'as changing the node may change the tree structure and thereby
            'modify the enumerator.

            Dim lAllChildren As New List(Of clsGlobalSyncGridRow)
            For Each lTopNode As clsGlobalSyncGridRow In tgvAlternatives.Nodes
                lAllChildren.Add(lTopNode)
                For Each lChildNode As clsGlobalSyncGridRow In lTopNode.Nodes
                    lAllChildren.Add(lChildNode)
                Next
            Next

            'Investigate and change all
            For Each lRow As clsGlobalSyncGridRow In lAllChildren
                Dim lOldAction As clsGlobalSyncGridRow.enumAction = lRow.Action
                Dim lGlobalTextID As Integer = lRow.GlobalTextID

                If lOldAction = clsGlobalSyncGridRow.enumAction.actionNone Or _
                   lOldAction = clsGlobalSyncGridRow.enumAction.actionNotEqual Or _
                   lOldAction = clsGlobalSyncGridRow.enumAction.actionToGlobal Then
                    If lGlobalTextID = -1 Then
                        lRow.Action = clsGlobalSyncGridRow.enumAction.actionNone
                    Else
                        lRow.Action = clsGlobalSyncGridRow.enumAction.actionToProject
                    End If
                    If lRow.VirtualIndex >= 0 Then tgvAlternatives.InvalidateCell(enumColumns.colAction, lRow.VirtualIndex)
                End If
            Next

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Context-menu action: every row of the clicked group becomes Alternative, and a new child row
    ''' is appended that carries the group's project text as its global text. That child is marked
    ''' NewAlternative, so cmdSynchronize_Click inserts it as an extra global text for this
    ''' language.
    ''' </summary>
    Private Sub cmiAddAsAlternativeTranslation_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiAddAsAlternativeTranslation.Click
        Try
            If Not MouseClickRow Is Nothing Then
                Dim lParent As clsGlobalSyncGridRow
                'Get parent of this row (which may be the row itself when it is the parent)

                If MouseClickRow.Level = 1 Then
                    lParent = MouseClickRow
                Else
                    lParent = DirectCast(MouseClickRow.Parent, clsGlobalSyncGridRow)
                End If

                'Set all as no translation, matches are checked later on
                lParent.Action = clsGlobalSyncGridRow.enumAction.actionAlternative
                For Each lChildRow As clsGlobalSyncGridRow In lParent.Nodes
                    lChildRow.Action = clsGlobalSyncGridRow.enumAction.actionAlternative
                Next
                'Create a empty child row as an alternative
                Dim lAlternativeRow As New clsGlobalSyncGridRow
                ' The row is added to the parent's nodes before its properties are filled in.
                lParent.Nodes.Add(lAlternativeRow)
                lAlternativeRow.FontName = lParent.FontName
                lAlternativeRow.FontSize = lParent.FontSize
                lAlternativeRow.GlobalText = lParent.ProjectText
                lAlternativeRow.GlobalLangID = lParent.GlobalLangID
                lAlternativeRow.IetfTag = lParent.IetfTag
                ' A text id of -1 makes cmdSynchronize_Click skip the lookup by text id and add a
                ' new global text row.
                lAlternativeRow.GlobalTextID = -1
                ' cmdSynchronize_Click reads the accelerator from this row's ProjectAccelPos, so
                ' with -1 the new global text is stored with a null accelerator position.
                lAlternativeRow.ProjectAccelPos = -1
                lAlternativeRow.GlobalAccelPos = lParent.ProjectAccelPos
                lAlternativeRow.Action = clsGlobalSyncGridRow.enumAction.actionNewAlternative
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

    ''' <summary>
    ''' Advances a row's action by one step when its icon is clicked. For a plain row with a global
    ''' text the cycle is NotEqual, then ToGlobal (or ToProject when ToGlobal is not possible), then
    ''' ToProject, then back to NotEqual. A None row goes to ToGlobal, and from ToGlobal back to
    ''' None when it has no global text. Alternative becomes ToProject, NewDisabled becomes
    ''' NewAlternative, and Same stays Same. These alternative-type actions all set lActionChanged
    ''' so the row becomes the single active choice in its group.
    ''' </summary>
    Private Sub CycleAction(ByVal Row As clsGlobalSyncGridRow)

        Dim lActionChanged As Boolean = False

        Dim lOldAction As clsGlobalSyncGridRow.enumAction = Row.Action
        Dim lGlobalTextID As Integer = Row.GlobalTextID

        Select Case lOldAction
            Case clsGlobalSyncGridRow.enumAction.actionNone
                Row.Action = clsGlobalSyncGridRow.enumAction.actionToGlobal
            Case clsGlobalSyncGridRow.enumAction.actionNotEqual
                If IsToGlobalPossible(Row) Then
                    Row.Action = clsGlobalSyncGridRow.enumAction.actionToGlobal
                Else
                    Row.Action = clsGlobalSyncGridRow.enumAction.actionToProject
                End If
            Case clsGlobalSyncGridRow.enumAction.actionToGlobal
                If lGlobalTextID = -1 Then
                    Row.Action = clsGlobalSyncGridRow.enumAction.actionNone
                Else
                    Row.Action = clsGlobalSyncGridRow.enumAction.actionToProject
                End If
            Case clsGlobalSyncGridRow.enumAction.actionToProject
                Row.Action = clsGlobalSyncGridRow.enumAction.actionNotEqual
            Case clsGlobalSyncGridRow.enumAction.actionAlternative
                Row.Action = clsGlobalSyncGridRow.enumAction.actionToProject
                lActionChanged = True
            ' Same keeps its action, but clicking it still claims the group, so every other row in
            ' the group is switched off below.
            Case clsGlobalSyncGridRow.enumAction.actionSame
                lActionChanged = True
            Case clsGlobalSyncGridRow.enumAction.actionNewAlternative
                lActionChanged = True
            Case clsGlobalSyncGridRow.enumAction.actionNewDisabled
                Row.Action = clsGlobalSyncGridRow.enumAction.actionNewAlternative
                lActionChanged = True
        End Select

        'Check all other rows in this node and set to noaction if the have group action alternative
        If lActionChanged Then

            Dim lParentRow As clsGlobalSyncGridRow

            ' When the clicked row is the top-level row itself, its own action is not changed
            ' again here, and only its children are demoted.
            If Row.Level = 1 Then
                lParentRow = Row
            Else
                lParentRow = DirectCast(Row.Parent, clsGlobalSyncGridRow)
                Select Case lParentRow.Action
                    Case clsGlobalSyncGridRow.enumAction.actionNewAlternative
                        lParentRow.Action = clsGlobalSyncGridRow.enumAction.actionNewDisabled
                    Case clsGlobalSyncGridRow.enumAction.actionNewDisabled
                        'do nothing, keep it as is.
                    Case Else
                        lParentRow.Action = clsGlobalSyncGridRow.enumAction.actionAlternative
                End Select


            End If

            For Each lChildRow As clsGlobalSyncGridRow In lParentRow.Nodes
                If lChildRow IsNot Row Then
                    Select Case lChildRow.Action
                        Case clsGlobalSyncGridRow.enumAction.actionNewAlternative
                            lChildRow.Action = clsGlobalSyncGridRow.enumAction.actionNewDisabled
                        Case clsGlobalSyncGridRow.enumAction.actionNewDisabled
                            'do nothing, keep it as is.
                        Case Else
                            lChildRow.Action = clsGlobalSyncGridRow.enumAction.actionAlternative

                    End Select
                End If

            Next


        End If




    End Sub

    ''' <summary>
    ''' Maps an action to an image key in ilSync. Alternative, NewDisabled, Null and any unlisted
    ''' value share the no-action icon with None, so these rows look the same in the grid.
    ''' </summary>
    Private Function ImageForAction(ByVal Action As clsGlobalSyncGridRow.enumAction) As Image

        Dim lName As String

        Select Case Action
            Case clsGlobalSyncGridRow.enumAction.actionNone
                lName = "imNoAction"
            Case clsGlobalSyncGridRow.enumAction.actionNotEqual
                lName = "imNotEquals"
            Case clsGlobalSyncGridRow.enumAction.actionToGlobal
                lName = "imLeft"
            Case clsGlobalSyncGridRow.enumAction.actionToProject
                lName = "imRight"
            Case clsGlobalSyncGridRow.enumAction.actionSame
                lName = "imEquals"
            Case clsGlobalSyncGridRow.enumAction.actionAlternative
                lName = "imNoAction"
            Case clsGlobalSyncGridRow.enumAction.actionNewAlternative
                lName = "imNew"
            Case clsGlobalSyncGridRow.enumAction.actionNewDisabled
                lName = "imNoAction"
            Case clsGlobalSyncGridRow.enumAction.actionNull
                lName = "imNoAction"
            Case Else
                lName = "imNoAction"
        End Select

        ImageForAction = ilSync.Images(lName)

    End Function

    ''' <summary>
    ''' An alternative can only be added to a row that already has a global text (GlobalTextID not
    ''' -1), and only where copying to global would also be allowed. Example: a top-level row with
    ''' id -1 and project text is denied here, although ToGlobal would be possible for it.
    ''' </summary>
    Private Function IsAlternativePossible(ByVal Row As clsGlobalSyncGridRow) As Boolean
        If Row.GlobalTextID = -1 Then
            IsAlternativePossible = False
        Else
            IsAlternativePossible = IsToGlobalPossible(Row)
        End If
    End Function

    ''' <summary>
    ''' Rules, checked in order: the row itself must not be Same, Null, NewAlternative or
    ''' NewDisabled; it must have project text; and no row of its group (parent or children) may be
    ''' Same or NewAlternative, because then the project text is already, or is about to be, in the
    ''' global database.
    ''' </summary>
    Private Function IsToGlobalPossible(ByVal Row As clsGlobalSyncGridRow) As Boolean

        'ToGlobal is possible when row is not "same" and project text exists
        'and the parent row is not equal to other or same.
        'You cannot add as alternative whet the Global Text already exists

        Select Case Row.Action
            Case clsGlobalSyncGridRow.enumAction.actionSame, clsGlobalSyncGridRow.enumAction.actionNull, clsGlobalSyncGridRow.enumAction.actionNewAlternative, clsGlobalSyncGridRow.enumAction.actionNewDisabled
                Return False
        End Select

        'When the projecttext is empty, ToGlobal is always not possible
        If String.IsNullOrEmpty(Row.ProjectText) Then
            Return False
        End If

        Dim lParent As clsGlobalSyncGridRow
        ' A top-level row without alternatives has no group to check, so the two tests above
        ' decide alone.
        If Row.Level = 1 AndAlso Row.Nodes.Count = 0 Then
            Return True
        Else
            If Row.Level = 1 Then
                lParent = Row
            Else
                lParent = DirectCast(Row.Parent, clsGlobalSyncGridRow)
                Select Case lParent.Action
                    Case clsGlobalSyncGridRow.enumAction.actionSame, clsGlobalSyncGridRow.enumAction.actionNewAlternative
                        Return False
                End Select
            End If

            ' For a top-level row this loop covers its children; its own action was already
            ' checked by the first Select.
            For Each lRow As clsGlobalSyncGridRow In lParent.Nodes
                Select Case lRow.Action
                    Case clsGlobalSyncGridRow.enumAction.actionSame, clsGlobalSyncGridRow.enumAction.actionNewAlternative
                        Return False
                End Select
            Next

            Return True
        End If

    End Function

    ''' <summary>
    ''' Each caption comes from ml_string with a text id and a default text. The method runs from
    ''' the constructor and on every LanguageChanged event, and it is Overridable so a derived form
    ''' can add its own captions.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(544, "Compare to Global Database")
        cmdClose.Text = ml_string(63, "Close")
        cmdHelp.Text = ml_string(44, "Help")
        cmdNewEntry.Text = ml_string(551, "New Translation")
        cmdNoAction.Text = ml_string(547, "don't copy")
        cmdOtherMatches.Text = ml_string(552, "Other Matches")
        cmdSynchronize.Text = ml_string(545, "Copy Now")
        cmdToGlobal.Text = ml_string(548, "to Global")
        cmdToProject.Text = ml_string(546, "to Project")
        cmiAddAsAlternativeTranslation.Text = ml_string(553, "Add as alternative translation")
        colGlobalLanguage.HeaderText = ml_string(1166, "Global Language")
        colGlobalText.HeaderText = ml_string(1167, "Global Text")
        colProjectLanguage.HeaderText = ml_string(1169, "Project Language")
        colProjectText.HeaderText = ml_string(1168, "Project Text")
        lblCopyDirection.Text = ml_string(550, "Select the copy direction")
        lblOrClickOnAnIcon.Text = ml_string(549, "or click on an icon in the grid, to cycle through the options.")
    End Sub

    ''' <summary>
    ''' The grid runs in virtual mode and asks for each cell here; the node is found through its
    ''' virtual index, and when no node exists the cell stays empty. The action column shows the
    ''' icon for the row's action. Both text columns get a font built from the row's FontName and
    ''' FontSize, which AddSingleItemAsync copies from the global language's preferred font, so the
    ''' text renders in that font.
    ''' </summary>
    Private Sub tgvAlternatives_CellValueNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValueEventArgs) Handles tgvAlternatives.CellValueNeeded
        Dim lNode As clsGlobalSyncGridRow = DirectCast(tgvAlternatives.GetNodeForVirtualIndex(e.RowIndex), clsGlobalSyncGridRow)
        Dim lFont As Font = Nothing
        If Not lNode Is Nothing Then
            Select Case e.ColumnIndex
                Case enumColumns.colAction
                    e.Value = ImageForAction(lNode.Action)
                Case enumColumns.colGlobalLang
                    e.Value = lNode.GlobalLangName
                Case enumColumns.colGlobalText
                    e.Value = lNode.GlobalText
                    Dim lRow As DataGridViewRow = tgvAlternatives.Rows(e.RowIndex)
                    lFont = New Font(lNode.FontName, CType(lNode.FontSize, Single))
                    lRow.Cells(e.ColumnIndex).Style.Font = lFont
                Case enumColumns.colProjectLang
                    e.Value = lNode.ProjectLangName
                Case enumColumns.colProjectText
                    e.Value = lNode.ProjectText
                    Dim lRow As DataGridViewRow = tgvAlternatives.Rows(e.RowIndex)
                    lFont = New Font(lNode.FontName, CType(lNode.FontSize, Single))
                    lRow.Cells(e.ColumnIndex).Style.Font = lFont


            End Select
        End If


    End Sub


    ''' <summary>
    ''' A right click on any row opens the context menu, with Add as alternative enabled only when
    ''' IsAlternativePossible allows it. Any other button cycles the action, but only when the click
    ''' is in the action column. A negative row index, such as a header click, is ignored.
    ''' </summary>
    Private Sub tgvAlternatives_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tgvAlternatives.MouseUp
        Try
            Dim hti As DataGridView.HitTestInfo = tgvAlternatives.HitTest(e.X, e.Y)
            If hti.RowIndex >= 0 Then

                ' Stored in the field so cmiAddAsAlternativeTranslation_Click can use the row
                ' after the menu closes.
                MouseClickRow = DirectCast(tgvAlternatives.GetNodeForVirtualIndex(hti.RowIndex), clsGlobalSyncGridRow)
                If Not MouseClickRow Is Nothing Then

                    If e.Button = System.Windows.Forms.MouseButtons.Right Then
                        cmiAddAsAlternativeTranslation.Enabled = IsAlternativePossible(MouseClickRow)
                        cmPopup.Show(tgvAlternatives, e.Location)
                    ElseIf hti.ColumnIndex = enumColumns.colAction Then
                        CycleAction(MouseClickRow)
                    End If

                End If

            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Entry point for one project string. FindMatch returns the global string id and reports,
    ''' through its ByRef arguments, how many texts and languages it found. The grid is filled
    ''' before ShowDialog so the form opens populated, and ShowDialog keeps this call waiting until
    ''' the form is dismissed.
    ''' </summary>
    Public Async Function SyncSingleAsync(ByVal MLProject As ProjectInfoEx, _
                                          ByVal Node As clsLanguageGridRow, _
                                          ByVal OriginalLangID As Integer) As Task


        mMLProject = MLProject
        mNode = Node
        ' Reset before the search so that a failed search leaves -1, meaning no global entry.
        mGlobalStringID = -1
        mOriginalLangID = OriginalLangID

        Dim lNumberOfTexts As Integer
        Dim lNumberOfLanguages As Integer

        Using lfrmFindMatch As New frmGlobalFindMatch
            mGlobalStringID = lfrmFindMatch.FindMatch(mMLProject, mNode.StringId, mOriginalLangID, lNumberOfTexts, lNumberOfLanguages)
        End Using

        ' Other Matches is enabled only when FindMatch reports more than one language.
        cmdOtherMatches.Enabled = lNumberOfLanguages > 1


        Await InitFromProjectAndGlobal()

        ShowDialog(controlToolWindow)
    End Function

    ''' <summary>
    ''' Removes the handler that New attached to the shared LanguageChanged event; otherwise the
    ''' event would keep a reference to this form and call ml_UpdateControls on it after disposal.
    ''' </summary>
    Private Sub frmGlobalSyncString_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from scratch. For each project language it ensures a top-level row for the
    ''' language's global neutral language and, when different, one for the specific language. If
    ''' neither of them has a global text, it adds rows for every other global language with the
    ''' same neutral id that is not yet in the grid. Example: for project languages fr-FR and then
    ''' fr-BE, the first pass adds rows for the neutral fr and for fr-FR. The second pass finds fr
    ''' already present and adds fr-BE.
    ''' </summary>
    Private Async Function InitFromProjectAndGlobal() As Task

        Dim lAllProjectTexts As Dictionary(Of String, ITranslation)

        'Add the project texts, for all languages
        lAllProjectTexts = mMLProject.TranslationStore.TranslationsMapForID(mNode.StringId)

        ' Clearing first means that repeated calls from Other Matches, New Translation and Copy
        ' Now never duplicate rows.
        tgvAlternatives.Nodes.Clear()

        'Loop through project languages
        For Each lMci As MyCultureInfo In mMLProject.Languages

            Dim lProjectNeutralID As Integer = lMci.GdbLanguageId
            Dim lGdbNeutralID As Integer = lMci.GdbNeutralId

            Dim lFound As Boolean = False

            'Check if the gdb is covered
            Dim lGdbNeutralFound As Boolean = False

            Dim lSyncRow As clsGlobalSyncGridRow

            ' Looks for a neutral row added by an earlier project language that shares the same
            ' neutral id.
            For Each lSyncRow In tgvAlternatives.Nodes
                If lSyncRow.GlobalLangID = lGdbNeutralID Then
                    lGdbNeutralFound = True
                    Exit For
                End If
            Next

            'Neutral language of the Global database is GDB of project
            If lGdbNeutralFound = False Then
                lMci.AddNeutralToGdb()
                ' VB's Or evaluates both operands, so AddSingleItemAsync always runs here; lFound
                ' becomes True once any call has found a global text.
                lFound = lFound Or Await AddSingleItemAsync(gdb.Languages.FindByLanguageID(lGdbNeutralID), lMci, lAllProjectTexts)
            End If

            'Project language is specific  
            'Do we have an extra language row for it in the gdb  If Lang ID is NOT Neutral Language ID

            If Not lProjectNeutralID = lGdbNeutralID Then
                lMci.AddToGdb()
                lFound = lFound Or Await AddSingleItemAsync(gdb.Languages.FindByLanguageID(lProjectNeutralID), lMci, lAllProjectTexts)
            End If

            'If lFound then do nothing, we have all known languages
            If lFound Then Continue For

            'Add all languages based on the language table, Except the ones already added
            'Example: fr-FR and fr-BE need fr-Neutral language in between.
            'That one may not yet exist

            For Each lGdbLang As IGdbLanguagesRow In gdb.Languages.Select("NeutralID = " & lGdbNeutralID)
                Dim lGdbLangID As Integer = lGdbLang.LanguageID

                If lGdbLangID = lGdbNeutralID OrElse lGdbLangID = lProjectNeutralID Then Continue For

                ' Reused as an already-in-grid flag for this sibling language.
                lGdbNeutralFound = False

                For Each lSyncRow In tgvAlternatives.Nodes
                    If lSyncRow.GlobalLangID = lGdbLangID Then
                        lGdbNeutralFound = True
                        Exit For
                    End If
                Next
                If lGdbNeutralFound Then Continue For

                ' The result is ignored: each sibling language gets a row whether or not it has a
                ' global text.
                Await AddSingleItemAsync(lGdbLang, lMci, lAllProjectTexts)

            Next

        Next

    End Function

    ''' <summary>
    ''' Adds one top-level row for a global language and returns True when mGlobalStringID has at
    ''' least one text in that language. The project text for the project language's IETF tag goes
    ''' into the top-level row with its accelerator ampersand removed. The first global text also
    ''' goes into that row, and every further global text becomes a child row. The top-level row's
    ''' action is chosen from comparing the two texts.
    ''' </summary>
    Private Async Function AddSingleItemAsync(ByVal LangRow As IGdbLanguagesRow, ByVal mci As MyCultureInfo, ByVal ProjectTexts As Dictionary(Of String, MultiLangProjectDatabase.ITranslation)) As Task(Of Boolean)

        'When a new LangRow is introduced where Lang-ID <> Neutral-ID, make that Neutral Row First, then the locale
        Dim lGdbLangName As String
        Dim lGlobalRow As clsGlobalSyncGridRow

        Dim lGdbLangID As Integer
        Dim lGdbMatchFound As Boolean = False 'If at least one text is found.
        Dim lIetfTag As String
        Dim lGdbText As String = ""
        Dim lProjectText As String = ""
        Dim lGdbAccelpos As Integer = -1
        Dim lGdbTextID As Integer
        Dim lProjectAccelpos As Integer
        Dim lProjectLangName As String

        lGdbLangID = LangRow.LanguageID
        lGdbLangName = LangRow.LanguageName
        lProjectLangName = mci.CultureInfo.DisplayName

        lIetfTag = mci.CultureInfo.Name 'at this time, the project language is a dialect (0.11beta8?)

        'Load the Global findings into an empty string structure

        lProjectText = ""
        lProjectAccelpos = -1
        lGdbTextID = -1
        ' Refills gdb.GeneralTexts for this string and language; everything below reads that
        ' table, so it must be consumed before the next call refills it.
        gdb.GeneralTexts_FillByStringIDAndLanguageID(mGlobalStringID, lGdbLangID)

        'Steeds een niveau erbij zetten op het basisniveau


        lGlobalRow = New clsGlobalSyncGridRow
        tgvAlternatives.Nodes.Add(lGlobalRow)
        lGlobalRow.GlobalLangName = lGdbLangName
        lGlobalRow.ProjectLangName = lProjectLangName
        lGlobalRow.FontName = LangRow.PreferredFont
        lGlobalRow.FontSize = LangRow.PreferredSize
        lGlobalRow.GlobalLangID = lGdbLangID
        lGlobalRow.IetfTag = lIetfTag

        Await ExpandOnMainThreadAsync(lGlobalRow)

        'Draw a node in the project language, always, so this is no longer checked on later
        'Reorganise the rows: immediately make the sub-level node
        'This row is at the base level, if it exists.
        If ProjectTexts.ContainsKey(lIetfTag) Then

            ' The position of the first ampersand is kept and only that one ampersand is removed.
            ' Example: "Save &As" gives position 5 and "Save As"; text without an ampersand gives
            ' -1 and is unchanged.
            lProjectText = ProjectTexts(lIetfTag).Text
            lProjectAccelpos = lProjectText.IndexOf("&"c)
            If lProjectAccelpos >= 0 Then
                lProjectText = Replace(lProjectText, "&", "", 1, 1)

            End If

            lGlobalRow.ProjectAccelPos = lProjectAccelpos
            lGlobalRow.ProjectText = lProjectText

        End If
        Dim lGTRow As IGdbGeneralTextsRow

        ' The first text of the global string fills the top-level row; the loop further down turns
        ' the rest into children.
        If gdb.GeneralTexts.Count > 0 Then

            'Collect the GDB's RowString information here

            lGTRow = gdb.GeneralTexts(0)
            lGdbMatchFound = True

            lGdbText = lGTRow.LanguageText
            lGlobalRow.GlobalText = lGdbText
            lGdbTextID = lGTRow.TextID
            lGlobalRow.GlobalTextID = lGdbTextID
            ' A null accelerator position is stored as -1, the same convention used for the
            ' project side.
            If lGTRow.IsAcceleratorPositionNull Then
                lGdbAccelpos = -1
            Else
                lGdbAccelpos = lGTRow.AcceleratorPosition
            End If
            lGlobalRow.GlobalAccelPos = lGdbAccelpos

        End If

        'Set the "copy-direction:
        If lProjectText.Length = 0 Then
            If lGdbTextID = -1 Then
                lGlobalRow.Action = clsGlobalSyncGridRow.enumAction.actionNull
            Else
                lGlobalRow.Action = clsGlobalSyncGridRow.enumAction.actionToProject
            End If
        Else
            If lGdbTextID = -1 Then
                lGlobalRow.Action = clsGlobalSyncGridRow.enumAction.actionToGlobal
            ElseIf lProjectText = lGdbText Then
                lGlobalRow.Action = clsGlobalSyncGridRow.enumAction.actionSame
            Else
                lGlobalRow.Action = clsGlobalSyncGridRow.enumAction.actionNotEqual
            End If
        End If

        'Collect the GDB's RowString information here
        For lInd As Integer = 1 To gdb.GeneralTexts.Count - 1

            lGTRow = gdb.GeneralTexts(lInd)

            Dim lAlternativeRow As New clsGlobalSyncGridRow
            lGlobalRow.Nodes.Add(lAlternativeRow)

            lAlternativeRow.ProjectLangName = lProjectLangName
            lAlternativeRow.FontName = LangRow.PreferredFont
            lAlternativeRow.FontSize = LangRow.PreferredSize
            lGdbText = lGTRow.LanguageText
            lAlternativeRow.GlobalText = lGdbText
            lAlternativeRow.GlobalLangID = lGdbLangID
            lAlternativeRow.IetfTag = lIetfTag
            lAlternativeRow.GlobalTextID = lGTRow.TextID
            lAlternativeRow.ProjectAccelPos = -1 'ProjectText and projectstringID are no longer stored in a grid row
            If lGTRow.IsAcceleratorPositionNull Then
                lAlternativeRow.GlobalAccelPos = -1
            Else
                lAlternativeRow.GlobalAccelPos = lGTRow.AcceleratorPosition
            End If

            ' A child that equals the project text becomes Same and turns the top-level row into
            ' Alternative, so that child is the group's active choice. If several children match,
            ' each of them becomes Same.
            If lGdbText = lProjectText Then
                lAlternativeRow.Action = clsGlobalSyncGridRow.enumAction.actionSame
                lGlobalRow.Action = clsGlobalSyncGridRow.enumAction.actionAlternative
            Else
                lAlternativeRow.Action = clsGlobalSyncGridRow.enumAction.actionAlternative
            End If
        Next

        Return lGdbMatchFound

    End Function

    ''' <summary>
    ''' Asks FindMatch again, which may return a different global string, and rebuilds the grid
    ''' against it. The counts are not used here, and the button stays enabled.
    ''' </summary>
    Private Async Sub cmdOtherMatches_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOtherMatches.Click
        Try
            Dim lNumberOfTexts As Integer
            Dim lNumberOfLanguages As Integer

            Using lfrmFindMatch As New frmGlobalFindMatch
                mGlobalStringID = lfrmFindMatch.FindMatch(mMLProject, mNode.StringId, mOriginalLangID, lNumberOfTexts, lNumberOfLanguages)
            End Using

            Await InitFromProjectAndGlobal()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try

    End Sub

    ''' <summary>
    ''' Detaches from any global string by rebuilding against id -1, so cmdSynchronize_Click
    ''' allocates a new global string id when it writes the first ToGlobal or NewAlternative row.
    ''' Other Matches is then enabled so a match can be chosen again.
    ''' </summary>
    Private Async Sub cmdNewEntry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewEntry.Click
        Try
            mGlobalStringID = -1
            Await InitFromProjectAndGlobal()
            cmdOtherMatches.Enabled = True
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Applies the chosen actions. When any row copies to the project, it first collects the
    ''' project grid lines that use this string and lets the user handle multiple use, which can
    ''' stop the whole operation. ToGlobal and NewAlternative rows then add or update global texts,
    ''' and ToProject rows store the global text in the project. Finally the affected project lines
    ''' are invalidated and this grid is rebuilt.
    ''' </summary>
    Private Async Sub cmdSynchronize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSynchronize.Click
        Try
            'Reorganize this method closely to VBP Code Expert as VB.NET code (for comparison purposes)
            Dim lCurrText As String
            Dim lCurrAccel As Integer
            Dim lCurrTextID As Integer

            Dim lSelectedLines As List(Of clsLanguageGridRow) = Nothing

            Dim lSingleNodeOnly As Boolean = False
            Dim lGlobalIdsRow As IGdbGeneralIdsRow = Nothing
            Dim lWasAddTranslationError As Boolean = False

            ' Set by CheckForMultipleUse2Async; when it comes back True the method leaves before
            ' writing anything.
            Dim lMultipleUsesDealtWith As New Ref(Of Boolean)(False)

            'Collect all nodes (top and children) in a list first,
            'as changing the node may change the tree structure and thereby
            'modify the enumerator.
            Dim lAllChildren As New List(Of clsGlobalSyncGridRow)
            Dim lTopNode As clsGlobalSyncGridRow
            For Each lTopNode In tgvAlternatives.Nodes
                lAllChildren.Add(lTopNode)
                Dim lChildNode As clsGlobalSyncGridRow
                For Each lChildNode In lTopNode.Nodes
                    lAllChildren.Add(lChildNode)
                Next
            Next

            ' Any ToProject row means the project will change, so the project lines sharing this
            ' string id must be found and refreshed afterwards.
            For Each lRow As clsGlobalSyncGridRow In lAllChildren
                If lRow.Action = clsGlobalSyncGridRow.enumAction.actionToProject Then
                    lSingleNodeOnly = True
                    Exit For
                End If
            Next

            'Search all rows in the project, process the lines connected with this GlobalID
            If lSingleNodeOnly Then

                ' Passed by reference because the lookup may return a different grid row for the
                ' same string, which then replaces mNode.
                Dim lRef As New Ref(Of clsLanguageGridRow)(mNode)

                lSelectedLines = Await _
                    controlToolWindow.GetNodesForStringIdWithLineCheckAsync( _
                         mNode.MLProject.TranslationStore, _
                         mNode.StringId, _
                         lRef)

                'Multiline status can change, because the first line took away disabled lines in older lines
                mNode = lRef.Value

                'In case...

                Dim lGlobalStringID2 As New Ref(Of Integer)(mNode.StringId)

                ' As the other callers do: only a string used in more than one place asks the user.
                If lSelectedLines.Count > 1 Then
                    lSelectedLines = Await controlToolWindow.CheckForMultipleUse2Async( _
                        mNode, _
                        lSelectedLines, _
                        ml_string(1395, "Texts from global database"), _
                        "", _
                        False, _
                        False, _
                        lGlobalStringID2, _
                        lMultipleUsesDealtWith)
                End If

                ' Leaving here also skips the global database writes and the rebuild below.
                If lMultipleUsesDealtWith.Value Then Exit Sub

                'Below: as many dialog boxes as grid lines: what if really many lines have been selected?
                'This question is addressed: every switch between lines should be a complete update.
                'If the row has stringId = -1 in the project database (this never has a translation),
                'Then a line is added to the global database.  The real translating is done in the other part of this
                'method: to make extra lines in the global database, you need an already translated string for the same
                'languageID.
            End If

            ' Loads the ids row of the existing global string; it is the parent row for any new
            ' global text added below.
            If mGlobalStringID > 0 Then
                gdb.GeneralIds_FillByStringID(mGlobalStringID)
                lGlobalIdsRow = gdb.GeneralIds.FindByStringID(mGlobalStringID)
            End If

            For Each lRow As clsGlobalSyncGridRow In lAllChildren

                Dim lAction As clsGlobalSyncGridRow.enumAction = lRow.Action
                Dim lLangID As Integer = lRow.GlobalLangID
                Dim lLangRow As IGdbLanguagesRow = gdb.Languages.FindByLanguageID(lLangID)

                Select Case lAction
                    Case clsGlobalSyncGridRow.enumAction.actionToGlobal, clsGlobalSyncGridRow.enumAction.actionNewAlternative
                        ' The global string id is allocated lazily on the first write and reused
                        ' by all later rows; NewStringId gets the language of that first row.
                        If mGlobalStringID = -1 Then
                            mGlobalStringID = gdb.NewStringId(lLangID)
                            gdb.GeneralIds_FillByStringID(mGlobalStringID)
                            lGlobalIdsRow = gdb.GeneralIds.FindByStringID(mGlobalStringID)
                        End If

                        ' Only top-level rows carry the project text, so a child row such as a
                        ' NewAlternative writes its parent's project text.
                        Dim lRowWithProjectText As clsGlobalSyncGridRow = Nothing
                        If lRow.Level = 1 Then
                            lRowWithProjectText = lRow
                        Else
                            lRowWithProjectText = DirectCast(lRow.Parent, clsGlobalSyncGridRow)
                        End If

                        lCurrText = lRowWithProjectText.ProjectText

                        ' Rows with empty project text write nothing, even when marked ToGlobal.
                        If lCurrText.Length > 0 Then
                            lCurrAccel = lRow.ProjectAccelPos
                            lCurrTextID = lRow.GlobalTextID

                            Dim lGtRow As IGdbGeneralTextsRow = Nothing
                            ' A row with a known text id updates that global text in place;
                            ' otherwise a new text row is added.
                            If lCurrTextID <> -1 Then lGtRow = gdb.GeneralTexts.FindByTextID(lCurrTextID)

                            If lGtRow Is Nothing Then
                                lGtRow = gdb.GeneralTexts.AddGeneralTextsRow(lGlobalIdsRow, _
                                                                             lLangRow, _
                                                                             lCurrText, _
                                                                             lCurrAccel, _
                                                                             lAction = clsGlobalSyncGridRow.enumAction.actionToGlobal)
                                If lCurrAccel < 0 Then lGtRow.SetAcceleratorPositionNull()
                                gdb.GeneralTexts_Update(lGtRow)

                                ' The new text id is taken as the highest text id after the update
                                ' and stored in the grid row.
                                lCurrTextID = gdb.GeneralTexts_GetMaxTextID()
                                lRow.GlobalTextID = lCurrTextID
                            Else

                                lGtRow = gdb.GeneralTexts.FindByTextID(lCurrTextID)
                                lGtRow.LanguageText = lCurrText
                                If lCurrAccel < 0 Then
                                    lGtRow.SetAcceleratorPositionNull()
                                Else
                                    lGtRow.AcceleratorPosition = lCurrAccel
                                End If

                                gdb.GeneralTexts_Update(lGtRow)
                            End If
                            ' The word index is updated for both new and changed texts, using the
                            ' culture of the project language that matches the row's IETF tag.
                            gdb.AddWordIndex(lCurrText, lLangID, mMLProject.Languages().GetByIetfTag(lRow.IetfTag).CultureInfo, lCurrTextID)
                        End If


                    Case clsGlobalSyncGridRow.enumAction.actionToProject

                        ' The global text is stored without its ampersand, so the accelerator is
                        ' put back at GlobalAccelPos before it goes into the project.
                        lCurrText = lRow.GlobalText
                        lCurrAccel = lRow.GlobalAccelPos
                        If lCurrAccel <> -1 Then
                            lCurrText = InsertAccelerator(lCurrText, lCurrAccel)
                        End If

                        ' After one Cancelled status, the remaining ToProject rows are skipped,
                        ' while global writes for other rows still run.
                        If Not lWasAddTranslationError Then

                            Dim lMci As MyCultureInfo = mMLProject.Languages.GetByIetfTag(lRow.IetfTag)
                            Dim lStatus As ITranslationStore.AddTranslationStatus

                            lStatus = Await mMLProject.StoreTextAsync(mNode.StringId, lMci, lCurrText, ITranslation.enumTranslationStatus.tsGlobalDatabase)
                            If lStatus = ITranslationStore.AddTranslationStatus.Cancelled Then lWasAddTranslationError = True
                        End If

                End Select


            Next

            ' Only the project lines collected above are refreshed, and only when the project was
            ' changed.
            If lSingleNodeOnly Then InvalidateNodes(lSelectedLines)

            ' Rebuilding shows the new state; for example, a row just copied either way now
            ' compares as Same.
            Await InitFromProjectAndGlobal()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
End Class
