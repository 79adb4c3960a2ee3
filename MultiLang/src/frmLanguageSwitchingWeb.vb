' Shows a modal dialog that lists a web project's .aspx and .master pages. For each selected page
' it adds or removes, in the designer code file, a private ml_InitCulture method and a call to it
' from an InitializeCulture override. The method copies culture names from Session into
' Page.Culture and Page.UICulture. AddSupport stores the project and shows the dialog, and the
' first Activated event scans the project once to fill mComponentList, which is bound to the grid
' through a binding source. The Add and Remove handlers walk that shared list by index, edit code
' through a TextViewWrapper and the code model, and write status text and a tristate flag back
' into each item for the grid to show.
Imports System.Text
Imports System.Text.RegularExpressions
Imports EnvDTE
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangServices

''' <summary>
''' Grid rows follow mComponentList order, so a grid row index is used directly as a list index by
''' the tooltip handler and when invalidating cells.
''' </summary>
Friend Class frmLanguageSwitchingWeb
  ''' <summary>
  ''' Project to be scanned; AddSupport must set it before the dialog shows, and the Add and Remove
  ''' handlers update its RuntimeSwitching flag.
  ''' </summary>
  Private mMLProject      As ProjectInfoEx
  ''' <summary>
  ''' Backing list of the grid's binding source; it is rebuilt by InitComponentList and is Nothing
  ''' until the form has been activated once.
  ''' </summary>
  Private mComponentList  As List(Of clsWebLangSwitchingCompListItem)
  ''' <summary>
  ''' Makes the project scan run on the first activation only, not each time the dialog regains
  ''' focus.
  ''' </summary>
  Private mActivated      As Boolean = False

  Public Sub New()
    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Update the controls with the language specific strings
    ml_UpdateControls()

    'Define HelpProvider1.HelpNamespace
    Me.HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

    ' Keeps captions in step with the runtime language by rerunning ml_UpdateControls on every
    ' LanguageChanged event.
    AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
  End Sub

  ''' <summary>
  ''' The project is stored before ShowDialog because the list is built from it during the first
  ''' Activated event that ShowDialog raises; the dialog is owned by controlToolWindow and its
  ''' result is returned.
  ''' </summary>
  Public Function AddSupport(MLProject As ProjectInfoEx) As System.Windows.Forms.DialogResult
    mMLProject = MLProject
    Return Me.ShowDialog(controlToolWindow)
  End Function

  Private Sub InitComponentList()
    'Scan all files within the project and build for every ASPX file a component list entry
    Try
      ' The Finally block resets this wait cursor even when the scan throws.
      Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

      ' A fresh list is bound before any item is added; items are added through the binding
      ' source, which appends them to this list.
      mComponentList = New List(Of clsWebLangSwitchingCompListItem)
      Me.bsClsWebLangSwitchingCompListItem.DataSource = mComponentList
      dgvComponents.AutoGenerateColumns = False
      dgvComponents.DataSource = Me.bsClsWebLangSwitchingCompListItem
      dgvComponents.Refresh()

      Dim Item As clsFormOrControl
      ' Items need a designer file and a user code file, and their main file must have an .aspx or
      ' .master extension; all others get no row.
      For Index As Integer = 0 To mMLProject.FormsAndControls.Count - 1
        ' Get the form/control (all extensions!)
        Item = mMLProject.FormsAndControls(Index)

        ' Check only for items with designer pit, only these should contain controls
        If Item.HasDesigner _
            AndAlso Item.UserCodeFile IsNot Nothing _
            Then
          Select Case DotExtension(Item.MainPit)
            Case ".aspx", ".master"
              ' Find the class statement
              Dim Scanner As New clsClassArray(Item.DesignerPit)
              ' FormControlPageClass can return Nothing, and then the item gets no row.
              Dim DesignerClass As CodeElement = Scanner.FormControlPageClass

              If DesignerClass IsNot Nothing Then
                ' Classes classified as anything other than a web page or web control are also
                ' skipped.
                Select Case CodeElementFormOrControl(DesignerClass)
                  Case enumFormOrControl.WebPage _
                      , enumFormOrControl.WebControl

                    ' The short name is read from the typed class for both the managed and the VC
                    ' code model, but the row's ClassName is then overwritten with FullName, which
                    ' the tooltip shows.
                    Dim ClassName As String = DesignerClass.Name
                    If TypeOf DesignerClass Is EnvDTE.CodeClass Then
                      Dim DTEClass As EnvDTE.CodeClass = DesignerClass

                      ClassName = DTEClass.Name
                      Dim ClassSPt As EnvDTE.TextPoint = DTEClass.StartPoint
                      Dim ClassEPt As EnvDTE.TextPoint = DTEClass.EndPoint

                    ElseIf TypeOf DesignerClass Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
                      Dim VCCodeClass As Microsoft.VisualStudio.VCCodeModel.VCCodeClass = DesignerClass

                      ClassName = VCCodeClass.Name
                      Dim ClassSPt As EnvDTE.TextPoint = VCCodeClass.StartPoint
                      Dim ClassEPt As EnvDTE.TextPoint = VCCodeClass.EndPoint

                    End If
                    Dim ListItem As New clsWebLangSwitchingCompListItem(Item, ClassName)

                    ListItem.ClassName = DesignerClass.FullName

                    ' First status column: whether the class already has a member function named
                    ' ml_InitCulture.
                    Dim MlInitCulture As CodeElement = FindMemberFunction(DesignerClass, "ml_InitCulture")
                    If MlInitCulture Is Nothing Then
                      ' ml_InitCulture() is missing
                      ListItem.MlInitCultureStatus = enumTristate.IsFalse
                      ListItem.MlInitCultureText = ml_string(829, "Missing")
                    Else
                      ' ml_InitCulture() is present
                      ListItem.MlInitCultureStatus = enumTristate.IsTrue
                      ListItem.MlInitCultureText = ml_string(755, "Present")
                    End If

                    ' Second status column: IsTrue only if InitializeCulture exists and
                    ' FindPattern finds a line whose first non-blank text starts with
                    ' ml_InitCulture. For example, "    ml_InitCulture()" matches "^[
                    ' \t]*ml_InitCulture", while "Call ml_InitCulture()" does not.
                    MlInitCulture = FindMemberFunction(DesignerClass, "InitializeCulture")
                    If MlInitCulture Is Nothing Then
                      ' InitializeCulture() is missing
                      ListItem.AddCallInitCultStatus = enumTristate.IsFalse
                      ListItem.AddCallInitCultText = ml_string(1065, "InitializeCulture not found")
                    ElseIf FindPattern(MlInitCulture, "^[ \t]*ml_InitCulture", vsFindOptions.vsFindOptionsRegularExpression) Then
                      ' InitializeCulture() contains a call to ml_InitCulture()
                      ListItem.AddCallInitCultStatus = enumTristate.IsTrue
                      ListItem.AddCallInitCultText = ml_string(755, "Present")
                    Else
                      ' InitializeCulture() needs to be updated
                      ListItem.AddCallInitCultStatus = enumTristate.IsFalse
                      ListItem.AddCallInitCultText = ml_string(829, "Missing")
                    End If

                    Me.bsClsWebLangSwitchingCompListItem.Add(ListItem)
                End Select
              End If
              ' On the normal path the scanner is disposed for every .aspx or .master item,
              ' whether or not a row was added.
              Scanner.Dispose()
          End Select
        End If
      Next Index

      ' Sorts with the item type's default comparer. The handlers rely on the sorted list order
      ' matching the grid row order.
      mComponentList.Sort()

      ' Repaint after sorting, because List.Sort raises no change notification to the binding
      ' source.
      dgvComponents.Refresh()

    Finally
      Me.Cursor = System.Windows.Forms.Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' Opens the help file at the keyword that HelpProvider1 holds for this form; failures are shown
  ''' in the error dialog, not thrown.
  ''' </summary>
  Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
    ' Show the help topic for this dialog
    Try
      'Show the help topic
      System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))

    Catch ex As System.Exception
      ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
    End Try
  End Sub

  ''' <summary>
  ''' Runs from the constructor and on every LanguageChanged event, setting the form title, button
  ''' texts, column headers and label.
  ''' </summary>
  Protected Overridable Sub ml_UpdateControls()
    ' Sub to localize this form
    Me.Text = ml_string(806, "Language Switching for Web Projects")

    Me.btAdd.Text = ml_string(439, "Add Support")
    Me.btAll.Text = ml_string(123, "All")
    Me.btClose.Text = ml_string(63, "Close")
    Me.btHelp.Text = ml_string(44, "Help")
    Me.btInvert.Text = ml_string(125, "Invert")
    Me.btNone.Text = ml_string(124, "None")
    Me.btRemove.Text = ml_string(440, "Remove Support")

    ' ClsDgvCheckboxColumn1 and DataGridViewTextBoxColumn1 get the same headers as the selected
    ' and component name columns.
    Me.ClsDgvCheckboxColumn1.HeaderText = ml_string(1133, "Selected")
    Me.colComponentAddCallStatement.HeaderText = ml_string(1174, "Add call to ml_InitCulture")
    Me.colComponentMlInitCulture.HeaderText = ml_string(1173, "Add function ml_InitCulture")
    Me.colComponentName.HeaderText = ml_string(1146, "Component Name")
    Me.colComponentSelected.HeaderText = ml_string(1133, "Selected")
    Me.DataGridViewTextBoxColumn1.HeaderText = ml_string(1146, "Component Name")

    Me.lblComponents.Text = ml_string(438, "Components")
  End Sub

  ''' <summary>
  ''' The grid reads Selected through the binding source, so Refresh is needed after changing the
  ''' items for the check boxes to repaint.
  ''' </summary>
  Private Sub btAll_Click(sender As Object, e As EventArgs) Handles btAll.Click
    ' set all Listboxes to "True"
    Try
      For Each ListItem As clsWebLangSwitchingCompListItem In mComponentList
        ' Select all items
        ListItem.Selected = True
      Next
      dgvComponents.Refresh()

    Catch ex As System.Exception
      ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
    End Try
  End Sub

  Private Sub btNone_Click(sender As Object, e As EventArgs) Handles btNone.Click
    ' set all Listboxes to "False"
    Try
      For Each ListItem As clsWebLangSwitchingCompListItem In mComponentList
        ' Deselect all items
        ListItem.Selected = False
      Next
      dgvComponents.Refresh()

    Catch ex As System.Exception
      ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
    End Try
  End Sub

  ''' <summary>
  ''' Flips each item on its own, so rows selected, unselected, selected become unselected,
  ''' selected, unselected.
  ''' </summary>
  Private Sub btInvert_Click(sender As Object, e As EventArgs) Handles btInvert.Click
    ' invert all Listboxes
    Try
      For Each ListItem As clsWebLangSwitchingCompListItem In mComponentList
        ' Invert the selection of all items
        ListItem.Selected = Not ListItem.Selected
      Next
      dgvComponents.Refresh()

    Catch ex As System.Exception
      ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
    End Try
  End Sub

  ''' <summary>
  ''' Refresh paints the dialog before the scan, which then runs synchronously on the UI thread.
  ''' </summary>
  Private Sub frmLanguageSwitchingWeb_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    ' Scan project and build the component list
    Try
      If Not mActivated Then
        mActivated = True
        Me.Refresh()

        InitComponentList()
      End If

    Catch ex As System.Exception
      ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
    End Try
  End Sub

  ''' <summary>
  ''' Gives a tooltip only for the component name column and data rows (RowIndex is -1 for the
  ''' header): the internal name and the full class name on two lines.
  ''' </summary>
  Private Sub dgvComponents_CellToolTipTextNeeded(sender As Object, e As System.Windows.Forms.DataGridViewCellToolTipTextNeededEventArgs) Handles dgvComponents.CellToolTipTextNeeded
    If e.RowIndex >= 0 AndAlso e.ColumnIndex = colComponentName.Index Then
      Dim ListItem As clsWebLangSwitchingCompListItem = mComponentList.Item(e.RowIndex)

      If ListItem IsNot Nothing Then
        Dim FormOrControl As clsFormOrControl = ListItem.FormOrControl

        If FormOrControl IsNot Nothing Then
          e.ToolTipText = FormOrControl.InternalName & vbCrLf & ListItem.ClassName
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Works in two passes. The first clears the status of each selected item and repaints, so old
  ''' results disappear. The second edits each selected item in list order: it adds ml_InitCulture
  ''' first and adds the InitializeCulture call only when that step ended IsTrue.
  ''' </summary>
  Private Async Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
    'Add language switching support
    Try
      Cursor = Cursors.WaitCursor
      For Each ListItem As clsWebLangSwitchingCompListItem In mComponentList
        ' Only work on selected items
        If ListItem.Selected Then
          'Clear descriptions if they exist in the ListItem already
          ListItem.MlInitCultureStatus = enumTristate.Undefined
          ListItem.AddCallInitCultStatus = enumTristate.Undefined
          ListItem.MlInitCultureText = ""
          ListItem.AddCallInitCultText = ""
        End If
      Next
      dgvComponents.Refresh()

      Dim DesignerClass As CodeElement = Nothing

      For ListIndex As Integer = 0 To mComponentList.Count - 1
        Dim ListItem As clsWebLangSwitchingCompListItem = mComponentList.Item(ListIndex)

        'Get the componentInfo from the ListItem
        If ListItem.Selected Then

          Dim FormOrControl As clsFormOrControl = ListItem.FormOrControl
          ' ToLower makes the check case-insensitive, so "Site.Master" also matches. Master pages
          ' are listed but not edited: both columns get IsFalse and only that row is repainted.
          If FormOrControl.InternalName.ToLower.EndsWith(".master") Then
            ListItem.MlInitCultureText = ml_string(1554, "Not added to 'master' page")
            ListItem.MlInitCultureStatus = enumTristate.IsFalse
            ListItem.AddCallInitCultText = ml_string(1554, "Not added to 'master' page")
            ListItem.AddCallInitCultStatus = enumTristate.IsFalse
            dgvComponents.InvalidateRow(ListIndex)
            Continue For
          End If

          ' Get the designer project item
          Dim DesignerPit As EnvDTE.ProjectItem = FormOrControl.DesignerPit
          ' One wrapper per file, disposed in the outer Finally; the scanner is disposed in the
          ' inner Finally before the conditional save.
          Dim ViewWrapper As New TextViewWrapper(DesignerPit, False)
          Try
            Dim Scanner As New clsClassArray(DesignerPit)
            Try
              DesignerClass = Scanner.FormControlPageClass

              ' The scanner may give Nothing; AddMlInitCultureAsync then sets IsFalse, so the call
              ' step is skipped.
              Await AddMlInitCultureAsync(ViewWrapper, DesignerPit, DesignerClass, ListIndex, ListItem)
              If ListItem.MlInitCultureStatus = enumTristate.IsTrue Then
                Await AddCallToInitCultureProjectItemAsync(ViewWrapper, DesignerPit, DesignerClass, ListIndex, ListItem)
              End If
            Finally
              Scanner.Dispose()
            End Try
            'Save all files
            ViewWrapper.SaveConditional()

          Finally
            If ViewWrapper IsNot Nothing Then ViewWrapper.Dispose()
          End Try
        End If
      Next ListIndex
      ' Reached only when the loop finishes. An exception skips both flags, while files edited
      ' earlier in the loop keep their changes.
      mMLProject.RuntimeSwitching = True
      mMLProject.Dirty = False

    Catch ex As System.Exception
      ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")

    Finally
      Cursor = Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' Uses the same clearing pass as btAdd_Click, then for each selected item deletes ml_InitCulture
  ''' and afterwards the call line. Master pages get no special case here, and both removal steps
  ''' run whatever the first one reports.
  ''' </summary>
  Private Async Sub btRemove_Click(sender As Object, e As EventArgs) Handles btRemove.Click
    'Remove language switching support
    Try
      Cursor = Cursors.WaitCursor

      For Each ListItem As clsWebLangSwitchingCompListItem In mComponentList
        ' Only work on selected items
        If ListItem.Selected Then
          'Clear descriptions if they exist in the ListItem already
          ListItem.MlInitCultureStatus = enumTristate.Undefined
          ListItem.AddCallInitCultStatus = enumTristate.Undefined
          ListItem.MlInitCultureText = ""
          ListItem.AddCallInitCultText = ""
        End If
      Next
      dgvComponents.Refresh()

      Dim DesignerPit As EnvDTE.ProjectItem
      Dim DesignerClass As CodeElement

      For ListIndex As Integer = 0 To mComponentList.Count - 1

        Dim ListItem As clsWebLangSwitchingCompListItem = mComponentList.Item(ListIndex)

        'Get the componentInfo from the ListItem
        If ListItem.Selected Then

          DesignerPit = ListItem.FormOrControl.DesignerPit

          ' Scan the given project item for valid class elements
          Dim ViewWrapper As New TextViewWrapper(DesignerPit, False)
          Try
            Dim Scanner As New clsClassArray(DesignerPit)
            Try
              DesignerClass = Scanner.FormControlPageClass

              Await RemoveMlInitCultureProjectItemAsync(ViewWrapper, DesignerClass, ListIndex, ListItem)
              Await RemoveCallToInitCultureProjectItemAsync(ViewWrapper, DesignerClass, ListIndex, ListItem)

            Finally
              Scanner.Dispose()
            End Try
            'Save all files
            ViewWrapper.SaveConditional()
          Finally
            If ViewWrapper IsNot Nothing Then ViewWrapper.Dispose()
          End Try
        End If
      Next ListIndex
      ' Only RuntimeSwitching is reset here; Dirty is not changed.
      mMLProject.RuntimeSwitching = False

    Catch ex As System.Exception
      ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")

    Finally
      Cursor = Cursors.Default
    End Try
  End Sub

  ''' <summary>
  ''' If the class is Nothing, nothing is written, so both status fields keep the cleared values
  ''' (Undefined and empty). A method that is not found is reported with the Missing text and status
  ''' IsTrue.
  ''' </summary>
  Private Async Function RemoveMlInitCultureProjectItemAsync(ViewWrapper As TextViewWrapper, ClassEl As CodeElement, Index As Integer, ListItem As clsWebLangSwitchingCompListItem) As System.Threading.Tasks.Task
    ' Remove function ml_InitCulture()
    If ClassEl IsNot Nothing Then
      Dim ClassName    As String
      If TypeOf ClassEl Is CodeClass Then
        ClassName = CType(ClassEl, CodeClass).Name
      ElseIf TypeOf ClassEl Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
        ClassName = CType(ClassEl, Microsoft.VisualStudio.VCCodeModel.VCCodeClass).Name
      End If

      Dim MlInitCulture   As CodeElement = FindMemberFunction(ClassEl, "ml_InitCulture")
      If MlInitCulture Is Nothing Then
        ListItem.MlInitCultureText = ml_string(829, "Missing")
        ListItem.MlInitCultureStatus = enumTristate.IsTrue
      Else
        ' Deletes whole lines, from the start of the method's first line to the start of the line
        ' after its last line. A 16-line method therefore loses all 16 lines, including the final
        ' line break, and leaves no blank line behind.
        Dim ELStart As EditPoint = MlInitCulture.StartPoint.CreateEditPoint
        ELStart.StartOfLine()
        Dim ELEnd   As EditPoint = MlInitCulture.EndPoint.CreateEditPoint
        ELEnd.StartOfLine()
        ELEnd.LineDown(1)
        Await ViewWrapper.DeleteAsync(ELStart, ELEnd)

        ListItem.MlInitCultureText = ml_string(798, "Removed")
        ListItem.MlInitCultureStatus = enumTristate.IsTrue
      End If

      ' Repaints only this row's ml_InitCulture cell.
      dgvComponents.InvalidateCell(colComponentMlInitCulture.Index, Index)
    End If
  End Function

  ''' <summary>
  ''' Inserts a language-specific ml_InitCulture just above the line that holds the class end, and
  ''' saves the file after a VB or C# insert. IsTrue is set only when the method already exists or
  ''' was added.
  ''' </summary>
  Public Async Function AddMlInitCultureAsync(ViewWrapper As TextViewWrapper, DesignerPit As ProjectItem, DesignerClass As CodeElement, Index As Integer, ListItem As clsWebLangSwitchingCompListItem) As System.Threading.Tasks.Task
    ' Add function ml_InitCulture()
    Dim MlInitCulture As CodeElement
    Dim Classname As String
    Dim ELIndent      As EnvDTE.EditPoint
    Dim LineIndent    As String
    ' "^\s*" matches at the start of every line, even with zero characters, so Match(...).Value is
    ' an empty string rather than Nothing when the line has no leading whitespace.
    Dim WhiteIndent   As New System.Text.RegularExpressions.Regex("^\s*")

    ' A missing class gives IsFalse, which makes btAdd_Click skip adding the call.
    If DesignerClass Is Nothing Then
      ListItem.MlInitCultureText = ml_string(857, "Designer class not found")
      ListItem.MlInitCultureStatus = enumTristate.IsFalse
    Else
      If TypeOf DesignerClass Is CodeClass Then
        Classname = CType(DesignerClass, CodeClass).Name
      ElseIf TypeOf DesignerClass Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
        Classname = CType(DesignerClass, Microsoft.VisualStudio.VCCodeModel.VCCodeClass).Name
      End If

      ' Check if function "ml_InitCulture()" is already present
      MlInitCulture = FindMemberFunction(DesignerClass, "ml_InitCulture")
      ' An existing method is left as it is and counted as success.
      If MlInitCulture IsNot Nothing Then
        ListItem.MlInitCultureText = ml_string(845, "Already present")
        ListItem.MlInitCultureStatus = enumTristate.IsTrue
      Else
        ELIndent = DesignerClass.EndPoint.CreateEditPoint
        ELIndent.StartOfLine()
        ' Indent is the class end line's leading whitespace plus two spaces. For example, "    End
        ' Class" gives a six-space method header and eight-space body lines.
        LineIndent = WhiteIndent.Match(ELIndent.GetText(ELIndent.LineLength)).Value & "  "
        ' The code is chosen by FileCodeModel.Language, with three cases labelled VB, C# and VC.
        ' Any other value inserts nothing but still reaches the Save and the Added status.
        Select Case DesignerPit.FileCodeModel.Language
          Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" ' VB
            ' Create the code for a VB project
            Dim NewCodeBlock As New System.Text.StringBuilder()
            NewCodeBlock.AppendLine(LineIndent & "Private Sub ml_InitCulture")
            NewCodeBlock.AppendLine()
            ' The generated body assigns each Session culture name only when it is non-empty, so
            ' an unset session value leaves the page's culture unchanged.
            NewCodeBlock.AppendLine(LineIndent & "  Dim MLCultureName     As String = Session(""MLCulture"")            'MLHIDE")
            NewCodeBlock.AppendLine(LineIndent & "  Dim MLUICultureName   As String = Session(""MLUICulture"")          'MLHIDE")
            NewCodeBlock.AppendLine()
            NewCodeBlock.AppendLine(LineIndent & "  if MLCultureName IsNot Nothing AndAlso MLCultureName.Length > 0 Then")
            NewCodeBlock.AppendLine(LineIndent & "    Page.Culture = MLCultureName")
            NewCodeBlock.AppendLine(LineIndent & "  End If")
            NewCodeBlock.AppendLine()
            NewCodeBlock.AppendLine(LineIndent & "  if MLUICultureName IsNot Nothing AndAlso MLUICultureName.Length > 0 Then")
            NewCodeBlock.AppendLine(LineIndent & "    Page.UICulture = MLUICultureName")
            NewCodeBlock.AppendLine(LineIndent & "  End If")
            NewCodeBlock.AppendLine()
            NewCodeBlock.AppendLine(LineIndent & "End Sub")

            ' Inserting at the start of the class end line puts the block above it. Because every
            ' line ends with AppendLine, the end line stays on its own line.
            Await ViewWrapper.InsertAsync(ELIndent, NewCodeBlock.ToString)
          Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" ' C#
            ' Create the code for a C# project
            Dim NewCodeBlock As New System.Text.StringBuilder()
            ' C# version of the same logic; Session values are cast to String and checked for null
            ' and zero length.
            NewCodeBlock.AppendLine(LineIndent & "private void ml_InitCulture()")
            NewCodeBlock.AppendLine(LineIndent & "{")
            NewCodeBlock.AppendLine(LineIndent & "  String MLCultureName   = (String)Session[""MLCulture""] ;")
            NewCodeBlock.AppendLine(LineIndent & "  String MLUICultureName = (String)Session[""MLUICulture""] ;")
            NewCodeBlock.AppendLine()
            NewCodeBlock.AppendLine(LineIndent & "  if ((MLCultureName != null) && (MLCultureName.Length > 0))")
            NewCodeBlock.AppendLine(LineIndent & "  {")
            NewCodeBlock.AppendLine(LineIndent & "    Page.Culture = MLCultureName;")
            NewCodeBlock.AppendLine(LineIndent & "  }")
            NewCodeBlock.AppendLine()
            NewCodeBlock.AppendLine(LineIndent & "  if ((MLUICultureName != null) && (MLUICultureName.Length > 0))")
            NewCodeBlock.AppendLine(LineIndent & "  {")
            NewCodeBlock.AppendLine(LineIndent & "    Page.UICulture = MLUICultureName;")
            NewCodeBlock.AppendLine(LineIndent & "  }")
            NewCodeBlock.AppendLine(LineIndent & "}")

            Await ViewWrapper.InsertAsync(ELIndent, NewCodeBlock.ToString)
          ' No code is generated for VC. The item is reported as Missing with IsFalse and the
          ' method returns before saving, which also stops btAdd_Click from adding the call.
          Case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" ' VC
            ' Nothing to add
            ListItem.MlInitCultureText = ml_string(829, "Missing")
            ListItem.MlInitCultureStatus = enumTristate.IsFalse
            dgvComponents.InvalidateCell(colComponentMlInitCulture.Index, Index)
            Return
        End Select

        ' Save the code changes
        ViewWrapper.Save()

        ' Set only after a VB or C# insert has been saved.
        ListItem.MlInitCultureText = ml_string(846, "Added")
        ListItem.MlInitCultureStatus = enumTristate.IsTrue
      End If

      dgvComponents.InvalidateCell(colComponentMlInitCulture.Index, Index)
    End If
  End Function

  ''' <summary>
  ''' Handles three cases. With no InitializeCulture, an override calling ml_InitCulture is inserted
  ''' above the class end. If a matching call line exists, it reports Already present. Otherwise one
  ''' call line is inserted inside the existing function.
  ''' </summary>
  Private Async Function AddCallToInitCultureProjectItemAsync(ViewWrapper As TextViewWrapper, Pit As EnvDTE.ProjectItem, ClassEl As CodeElement, Index As Integer, ListItem As clsWebLangSwitchingCompListItem) As System.Threading.Tasks.Task
    'Add call to function "ml_InitCulture()" to main file if they are not present already
    Dim InitCulture     As CodeElement = Nothing
    Dim Point           As EditPoint = Nothing
    Dim Indent          As String = Nothing
    Dim WhiteIndent     As New System.Text.RegularExpressions.Regex("^\s*")

    If ClassEl IsNot Nothing Then
      InitCulture = FindMemberFunction(ClassEl, "InitializeCulture")
      If InitCulture Is Nothing Then

        ' Uses the same placement and indent rule as AddMlInitCultureAsync; the leading empty
        ' AppendLine leaves a blank line before the new override.
        Point = ClassEl.EndPoint.CreateEditPoint
        Point.StartOfLine()
        Indent = WhiteIndent.Match(Point.GetText(Point.LineLength)).Value & "  "

        ' VC gets the same brace syntax as C#. For any other language nothing is inserted, yet the
        ' status below still becomes IsTrue and the file is saved.
        Select Case Pit.FileCodeModel.Language
          Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" ' VB
            Dim NewCodeBlock As New System.Text.StringBuilder()
            NewCodeBlock.AppendLine()
            NewCodeBlock.AppendLine(Indent & "Protected Overrides Sub InitializeCulture()")
            NewCodeBlock.AppendLine(Indent & "  ml_InitCulture()")
            NewCodeBlock.AppendLine(Indent & "End Sub")

            Await ViewWrapper.InsertAsync(Point, NewCodeBlock.ToString())

            ListItem.AddCallInitCultText = ml_string(1066, "InitializeCulture() Added")
          Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" ' C# and VC
            Dim NewCodeBlock As New System.Text.StringBuilder()
            NewCodeBlock.AppendLine()
            NewCodeBlock.AppendLine(Indent & "protected override void InitializeCulture()")
            NewCodeBlock.AppendLine(Indent & "{")
            NewCodeBlock.AppendLine(Indent & "  ml_InitCulture() ;")
            NewCodeBlock.AppendLine(Indent & "}")

            Await ViewWrapper.InsertAsync(Point, NewCodeBlock.ToString())

            ListItem.AddCallInitCultText = ml_string(1066, "InitializeCulture() Added")
        End Select

        ListItem.AddCallInitCultStatus = enumTristate.IsTrue

        ' Save the code changes
        ViewWrapper.Save()
      Else
        ' Function exists. Check if the call to ml_InitCulture is present
        If FindPattern(InitCulture, "^[ \t]*ml_InitCulture", vsFindOptions.vsFindOptionsRegularExpression) Then

          ListItem.AddCallInitCultText = ml_string(845, "Already present")
          ListItem.AddCallInitCultStatus = enumTristate.IsTrue
        Else
          ' Get the start of the InitializeCulture function
          Point = InitCulture.StartPoint.CreateEditPoint

          ' Determine the indentation
          If Not Point.FindPattern("ml_UpdateControls", , ) OrElse Point.GreaterThan(InitCulture.EndPoint) Then
            ' Plain-text search forward from the function start. If ml_UpdateControls is absent,
            ' or found only past the function's end (for example in a later member), the point and
            ' indent come from GetEditPointAtStartOfFunctionAsync. Otherwise the point moves to
            ' the start of the line holding ml_UpdateControls and reuses that line's indent.
            Dim result = Await GetEditPointAtStartOfFunctionAsync(ViewWrapper, InitCulture, Pit.FileCodeModel.Language)
            Point = result.Item1
            Indent = result.Item2
          Else
            Point.StartOfLine()
            Dim LineText As String = Point.GetText(Point.LineLength)
            Indent = WhiteIndent.Match(LineText).Value
          End If

          Select Case Pit.FileCodeModel.Language
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" ' VB
              ' Insert the call to the stub
              Await ViewWrapper.InsertLineAsync(Point, Indent & "ml_InitCulture()")
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" ' C# and VC
              ' Insert the call to the stub
              Await ViewWrapper.InsertLineAsync(Point, Indent & "ml_InitCulture() ;")
          End Select

          ' Save the code changes
          ViewWrapper.Save()

          ' Set after the save, so the grid shows Added only once the edit has been written.
          ListItem.AddCallInitCultText = ml_string(846, "Added")
          ListItem.AddCallInitCultStatus = enumTristate.IsTrue
        End If
      End If
      ' Repaints the call column for this row; when the class is Nothing nothing changes and no
      ' repaint happens.
      dgvComponents.InvalidateCell(colComponentAddCallStatement.Index, Index)

    End If
  End Function

  ''' <summary>
  ''' Removes only the first line inside InitializeCulture whose first non-blank text starts with
  ''' ml_InitCulture. InitializeCulture itself is kept even if it becomes empty.
  ''' </summary>
  Private Async Function RemoveCallToInitCultureProjectItemAsync(ViewWrapper As TextViewWrapper, ClassEl As CodeElement, Index As Integer, ListItem As clsWebLangSwitchingCompListItem) As System.Threading.Tasks.Task
    'Remove the call to initculture
    Dim MlInitCulture   As CodeElement = Nothing

    If ClassEl IsNot Nothing Then
      ' Get the InitializeCulture function
      MlInitCulture = FindMemberFunction(ClassEl, "InitializeCulture")

      Dim Present           As Boolean = False
      Dim StartPoint        As EditPoint = Nothing
      Dim EndPoint          As EditPoint
      ' FindPattern searches forward from the function start and returns the match start in
      ' StartPoint. The LessThan check rejects a match beyond the function's end, such as one in a
      ' later member.
      If MlInitCulture IsNot Nothing Then
        ' If the call to ml_InitCulture is contained in InitializeCulture, find the call
        If MlInitCulture.StartPoint.CreateEditPoint.FindPattern("^[ \t]*ml_InitCulture", vsFindOptions.vsFindOptionsRegularExpression, [StartPoint], Nothing) AndAlso _
              StartPoint.LessThan(MlInitCulture.EndPoint) Then
          Present = True
        End If
      End If

      ' Check if the call was found
      If Present Then

        ' Remove the call
        StartPoint.StartOfLine()
        ' Deletes exactly one full line, from its start to the start of the next line, including
        ' its line break.
        EndPoint = StartPoint.CreateEditPoint
        EndPoint.LineDown(1)
        Await ViewWrapper.DeleteAsync(StartPoint, EndPoint)

        ListItem.AddCallInitCultText = ml_string(798, "Removed")
        ListItem.AddCallInitCultStatus = enumTristate.IsTrue
      Else
        ' A missing InitializeCulture and a missing call line both report Not found with IsFalse.
        ListItem.AddCallInitCultText = ml_string(847, "Not found")
        ListItem.AddCallInitCultStatus = enumTristate.IsFalse
      End If
      dgvComponents.InvalidateCell(colComponentAddCallStatement.Index, Index)

    End If
  End Function

End Class
