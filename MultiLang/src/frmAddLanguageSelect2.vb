' Runs a dialog that lists the actions for adding a language-selection dialog to a project and
' reports how the user closed it. ShowAddLanguageSelect stores the project and XAML parser, then
' picks one initialization routine by project kind: Windows Store, WPF, unmanaged, or managed by
' language. It binds the Hits list to the grid and shows the form modally only if that routine
' returned True, then returns Response. Control captions are reloaded from the localized string
' table at construction and on every LanguageChanged event, and Dispose unsubscribes from that
' event.
#Region "Imports statements"

Imports System.ComponentModel
Imports MultiLangProject
Imports EnvDTE
Imports MultiLangCS
Imports Microsoft.VisualStudio.Shell
Imports MultiLangServices
Imports System.Runtime.CompilerServices
Imports MultiLangDteUtil

#End Region

''' <summary>
''' Adds the code necessary to support the display of languages thru a language selection dialog in the specified project.
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmAddLanguageSelect2
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Replaced on each ShowAddLanguageSelect call; the initialization routines read the project
	''' from here.
	''' </summary>
	Private mMLProject As ProjectInfoEx

	Dim _Templates As TemplateFiles
	Dim Response As System.Windows.Forms.DialogResult

	''' <summary>
	''' Created once per form instance and never cleared in this code; after initialization it
	''' becomes the grid's data source through bsActions.
	''' </summary>
	Dim Hits As New List(Of clsActionListItem)

	Dim LSTemplate As String
	Dim LSCompName As String
	Dim LSTemplate_h As String
	Dim LSCompName_h As String
	Dim LSTemplate_resx As String
	Dim LSCompName_resx As String
	Dim LSTemplate_xaml As String
	Dim LSCompName_xaml As String
	Dim LSTemplate_ini As String
	Dim StartupObject As String
	Dim SubMain As CodeFunction
	Dim WinMain As Object
	Dim StartupHandler As EnvDTE.CodeFunction
	''' <summary>
	''' Released both at the end of ShowAddLanguageSelect and in Dispose; each place resets it to
	''' Nothing so the other place does not dispose it a second time.
	''' </summary>
	Dim SubMainCodeElWrap As TextViewWrapper = Nothing
	Dim mXamlParser As clsXamlParser

	Dim WpfStartupName As String = Nothing
	Dim WpfClassName As String = Nothing

	Dim AppDefnPit As ProjectItem = Nothing
	Dim AppCodePit As ProjectItem = Nothing

#Region "Form functions"

	Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
		' Closing with this button reports Cancel to the caller of ShowAddLanguageSelect.
		Response = System.Windows.Forms.DialogResult.Cancel
		Me.Close()
	End Sub

	Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btHelp.Click
		Try
			' The help topic comes from the keyword set on this form in InitializeComponent; any
			' failure is shown in an error dialog instead of propagating out of the click handler.
			Help.ShowHelp(Me, modGlobal.AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
		Catch ex As System.Exception
			Global.MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Sub

	Private Sub dgActionList_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles dgActionList.ColumnWidthChanged
		' Forces the whole grid to repaint after any column width change.
		dgActionList.Invalidate()
	End Sub

	Protected Overridable Sub ml_UpdateControls()
		' WARNING!!!  The Form Designer update code may get confused if
		' you change anything here.  Therefore any changes should be kept to
		' modifying the .Text properties of existing controls.

		Me.Text = MLString.ml_string(52, "Add Language-Selection Dialog")
		Me.ActionNameDataGridViewTextBoxColumn.HeaderText = MLString.ml_string(100, "Description")
		Me.btClose.Text = MLString.ml_string(63, "Close")
		Me.btDoIt.Text = MLString.ml_string(62, "Add Now")
		Me.btHelp.Text = MLString.ml_string(44, "Help")
		Me.Final.HeaderText = MLString.ml_string(996, "Final State")
		Me.Initial.HeaderText = MLString.ml_string(995, "Initial State")
		Me.lblTitle.Text = MLString.ml_string(52, "Add Language-Selection Dialog")
	End Sub

	Public Sub New()
		Me.InitializeComponent()
		ml_UpdateControls()
		Me.HelpProvider1.HelpNamespace = modGlobal.AddInSettings.HelpFileName

		' Matched by RemoveHandler in Dispose, so the event stops calling ml_UpdateControls on a
		' disposed form.
		AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
	End Sub

	Private Sub frmAddLanguageSelect2_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
		' Leaves no grid row highlighted each time the form is activated.
		dgActionList.ClearSelection()
	End Sub

	Private Sub frmAddLanguageSelect2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		HelpProvider1.HelpNamespace = modGlobal.AddInSettings.HelpFileName
	End Sub

#End Region

#Region "Show Dialog"

	Public Async Function ShowAddLanguageSelect(ByVal MLProject As ProjectInfoEx, ByVal XamlParser As Global.MultiLang.clsXamlParser) As Task(Of System.Windows.Forms.DialogResult)
		' Reset first, so any path that never sets Response, including not showing the dialog at
		' all, returns Cancel.
		Response = System.Windows.Forms.DialogResult.Cancel

		mMLProject = MLProject
		mXamlParser = XamlParser
		_Templates = New TemplateFiles

		' Stays False when no case matches, for example a Windows Store or WPF project in C++, so
		' the form is not shown and Cancel is returned.
		Dim bVisible As Boolean = False
		' Order matters: Windows Store is tested before WPF, and unmanaged before language, so an
		' unmanaged project goes to InitMFCAsync while a managed C++ project goes to
		' InitForCPPAsync.
		If mMLProject.WindowsStoreApp Then
			Select Case mMLProject.ProgrammingLanguage
				Case Global.MultiLangCommon.enumProgrammingLanguage.clVisualBasic
					bVisible = Await Me.InitWindowsStoreForVBAsync
				Case Global.MultiLangCommon.enumProgrammingLanguage.clCSharp
					bVisible = Await Me.InitWindowsStoreForCSAsync
			End Select

		ElseIf mMLProject.WPFProject Then
			Select Case mMLProject.ProgrammingLanguage
				Case Global.MultiLangCommon.enumProgrammingLanguage.clVisualBasic
					bVisible = Await Me.InitWPFForVBAsync
				Case Global.MultiLangCommon.enumProgrammingLanguage.clCSharp
					bVisible = Await Me.InitWPFForCSAsync
			End Select
		ElseIf Not mMLProject.ManagedCode Then
			bVisible = Await Me.InitMFCAsync
		Else
			Select Case mMLProject.ProgrammingLanguage
				Case Global.MultiLangCommon.enumProgrammingLanguage.clVisualBasic
					bVisible = Await Me.InitForVBAsync
				Case Global.MultiLangCommon.enumProgrammingLanguage.clCSharp
					bVisible = Await Me.InitForCSAsync
				Case Global.MultiLangCommon.enumProgrammingLanguage.clCpp
					bVisible = Await Me.InitForCPPAsync
			End Select
		End If


		' Detaching and clearing before rebinding makes the binding source reload the list, even
		' when Hits is the same list object bound on an earlier call.
		bsActions.DataSource = Nothing
		bsActions.Clear()
		bsActions.DataSource = Hits

		dgActionList.Refresh()

		If bVisible Then
			' Blocks until the form closes; Response then holds whatever the button handlers set.
			ShowDialog(modGlobal.controlToolWindow)
		End If

		' Drops the caller's parser reference so it is not kept past this call.
		mXamlParser = Nothing
		If SubMainCodeElWrap IsNot Nothing Then
			SubMainCodeElWrap.Dispose()
			SubMainCodeElWrap = Nothing
		End If
		Return Response
	End Function

#End Region

	'Component overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If (components IsNot Nothing) Then
					components.Dispose()
				End If
				If SubMainCodeElWrap IsNot Nothing Then
					SubMainCodeElWrap.Dispose()
					SubMainCodeElWrap = Nothing
				End If
				RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddLanguageSelect2))
		Me.lblTitle = New System.Windows.Forms.Label()
		Me.dgActionList = New System.Windows.Forms.DataGridView()
		Me.ActionNameDataGridViewTextBoxColumn = New MultiLang.clsDgvMergingTextColumn()
		Me.Initial = New MultiLang.clsDgvTextImageColumn()
		Me.Final = New MultiLang.clsDgvTextImageColumn()
		Me.bsActions = New System.Windows.Forms.BindingSource(Me.components)
		Me.btHelp = New System.Windows.Forms.Button()
		Me.btClose = New System.Windows.Forms.Button()
		Me.btDoIt = New System.Windows.Forms.Button()
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
		CType(Me.dgActionList, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.bsActions, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'lblTitle
		'
		Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblTitle.Location = New System.Drawing.Point(8, 8)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.Size = New System.Drawing.Size(555, 36)
		Me.lblTitle.TabIndex = 1
		Me.lblTitle.Text = "Add Language-Selection Dialog"
		'
		'dgActionList
		'
		Me.dgActionList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
			Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.dgActionList.AutoGenerateColumns = False
		Me.dgActionList.BackgroundColor = System.Drawing.SystemColors.Window
		Me.dgActionList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgActionList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ActionNameDataGridViewTextBoxColumn, Me.Initial, Me.Final})
		Me.dgActionList.DataSource = Me.bsActions
		Me.dgActionList.Location = New System.Drawing.Point(8, 48)
		Me.dgActionList.Name = "dgActionList"
		Me.dgActionList.RowHeadersVisible = False
		Me.dgActionList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dgActionList.Size = New System.Drawing.Size(555, 207)
		Me.dgActionList.TabIndex = 2
		'
		'ActionNameDataGridViewTextBoxColumn
		'
		Me.ActionNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.ActionNameDataGridViewTextBoxColumn.DataPropertyName = "ActionName"
		Me.ActionNameDataGridViewTextBoxColumn.HeaderText = "Description"
		Me.ActionNameDataGridViewTextBoxColumn.Name = "ActionNameDataGridViewTextBoxColumn"
		Me.ActionNameDataGridViewTextBoxColumn.ReadOnly = True
		Me.ActionNameDataGridViewTextBoxColumn.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		'
		'Initial
		'
		Me.Initial.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Initial.DataPropertyName = "Initial"
		Me.Initial.FillWeight = 50.0!
		Me.Initial.HeaderText = "Initial State"
		Me.Initial.Name = "Initial"
		Me.Initial.ReadOnly = True
		Me.Initial.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		'
		'Final
		'
		Me.Final.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
		Me.Final.DataPropertyName = "Final"
		Me.Final.FillWeight = 50.0!
		Me.Final.HeaderText = "Final State"
		Me.Final.Name = "Final"
		Me.Final.ReadOnly = True
		Me.Final.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		'
		'bsActions
		'
		Me.bsActions.DataSource = GetType(MultiLang.clsActionListItem)
		'
		'btHelp
		'
		Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.btHelp.Location = New System.Drawing.Point(8, 263)
		Me.btHelp.Name = "btHelp"
		Me.btHelp.Size = New System.Drawing.Size(84, 24)
		Me.btHelp.TabIndex = 25
		Me.btHelp.Text = "Help"
		'
		'btClose
		'
		Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.btClose.Location = New System.Drawing.Point(483, 263)
		Me.btClose.Name = "btClose"
		Me.btClose.Size = New System.Drawing.Size(80, 24)
		Me.btClose.TabIndex = 24
		Me.btClose.Text = "Close"
		'
		'btDoIt
		'
		Me.btDoIt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
			Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btDoIt.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
		Me.btDoIt.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.btDoIt.Location = New System.Drawing.Point(108, 263)
		Me.btDoIt.Name = "btDoIt"
		Me.btDoIt.Size = New System.Drawing.Size(359, 24)
		Me.btDoIt.TabIndex = 23
		Me.btDoIt.Text = "Add Now"
		'
		'frmAddLanguageSelect2
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(569, 292)
		Me.Controls.Add(Me.btHelp)
		Me.Controls.Add(Me.btClose)
		Me.Controls.Add(Me.btDoIt)
		Me.Controls.Add(Me.dgActionList)
		Me.Controls.Add(Me.lblTitle)
		Me.HelpProvider1.SetHelpKeyword(Me, "The_Add__Language-Selection_Dialog__Dialog.htm")
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.HelpProvider1.SetHelpString(Me, "")
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "frmAddLanguageSelect2"
		Me.HelpProvider1.SetShowHelp(Me, True)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Add Language-Selection Dialog"
		CType(Me.dgActionList, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.bsActions, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents lblTitle As Label
	Friend WithEvents dgActionList As DataGridView
	Friend WithEvents bsActions As BindingSource
	Friend WithEvents btHelp As Button
	Friend WithEvents btClose As Button
	Friend WithEvents btDoIt As Button
	Friend WithEvents ActionName As DataGridViewTextBoxColumn
	Friend WithEvents HelpProvider1 As HelpProvider
	Friend WithEvents ActionNameDataGridViewTextBoxColumn As clsDgvMergingTextColumn
	Friend WithEvents Initial As clsDgvTextImageColumn
	Friend WithEvents Final As clsDgvTextImageColumn
End Class
