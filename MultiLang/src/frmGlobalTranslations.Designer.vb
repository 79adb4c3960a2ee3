<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmGlobalTranslations
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents ilToolbar As System.Windows.Forms.ImageList
	Friend WithEvents tbMain As System.Windows.Forms.ToolBar
	Friend WithEvents ilUpDown As System.Windows.Forms.ImageList
	Friend WithEvents tbbPlus As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbSep1 As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbAlternative As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbInsert As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbExcel As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbSep2 As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbHelp As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbExitDialog As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbRemove As System.Windows.Forms.ToolBarButton
    Friend WithEvents panelSearch As System.Windows.Forms.Panel
	Friend WithEvents btFindPrev As System.Windows.Forms.Button
	Friend WithEvents btFindNext As System.Windows.Forms.Button
	Friend WithEvents cboLanguages As System.Windows.Forms.ComboBox
    Friend WithEvents lblLanguage As System.Windows.Forms.Label
	Friend WithEvents cboSearch As System.Windows.Forms.ComboBox
	Friend WithEvents lblFind As System.Windows.Forms.Label
	Friend WithEvents btHideSearch As System.Windows.Forms.Button
    Friend WithEvents chkCaseSensitive As System.Windows.Forms.CheckBox
	Friend WithEvents ilWide As System.Windows.Forms.ImageList
    Friend WithEvents chkWholeText As System.Windows.Forms.CheckBox
	Friend WithEvents tbbSep3 As System.Windows.Forms.ToolBarButton
	Friend WithEvents tbbSearch As System.Windows.Forms.ToolBarButton
	Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents GlobalDatabase As GlobalDatabase
    Friend WithEvents bsLanguagesRow As System.Windows.Forms.BindingSource
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvLanguages As System.Windows.Forms.DataGridView
    Friend WithEvents dgvGlobal As System.Windows.Forms.DataGridView
    Friend WithEvents colSelected As clsDgvCheckboxColumn
    Friend WithEvents LanguageNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClsDgvCheckboxColumn1 As clsDgvCheckboxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tbbColumnSizeMode As System.Windows.Forms.ToolBarButton
    Friend WithEvents GridMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiViewAlternativeTranslations As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiChangeFontForLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiAddString As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiAddLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiRemoveString As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiRemoveLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageListMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmi_LL_RemoveLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmi_LL_ChangeFontForLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmi_LL_AddLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbbEscapeSequences As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbWordIndex As ToolBarButton
    Friend WithEvents tbbSep4 As ToolBarButton
    Friend WithEvents HelpProvider1 As HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGlobalTranslations))
        Me.ilToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.tbMain = New System.Windows.Forms.ToolBar()
        Me.tbbPlus = New System.Windows.Forms.ToolBarButton()
        Me.tbbSep1 = New System.Windows.Forms.ToolBarButton()
        Me.tbbAlternative = New System.Windows.Forms.ToolBarButton()
        Me.tbbInsert = New System.Windows.Forms.ToolBarButton()
        Me.tbbRemove = New System.Windows.Forms.ToolBarButton()
        Me.tbbExcel = New System.Windows.Forms.ToolBarButton()
        Me.tbbSep2 = New System.Windows.Forms.ToolBarButton()
        Me.tbbColumnSizeMode = New System.Windows.Forms.ToolBarButton()
        Me.tbbEscapeSequences = New System.Windows.Forms.ToolBarButton()
        Me.tbbSearch = New System.Windows.Forms.ToolBarButton()
        Me.tbbSep3 = New System.Windows.Forms.ToolBarButton()
        Me.tbbHelp = New System.Windows.Forms.ToolBarButton()
        Me.tbbExitDialog = New System.Windows.Forms.ToolBarButton()
        Me.ilUpDown = New System.Windows.Forms.ImageList(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.panelSearch = New System.Windows.Forms.Panel()
        Me.chkWholeText = New System.Windows.Forms.CheckBox()
        Me.ilWide = New System.Windows.Forms.ImageList(Me.components)
        Me.chkCaseSensitive = New System.Windows.Forms.CheckBox()
        Me.btFindPrev = New System.Windows.Forms.Button()
        Me.btFindNext = New System.Windows.Forms.Button()
        Me.cboLanguages = New System.Windows.Forms.ComboBox()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.cboSearch = New System.Windows.Forms.ComboBox()
        Me.lblFind = New System.Windows.Forms.Label()
        Me.btHideSearch = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GlobalDatabase = New GlobalDatabase()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgvLanguages = New System.Windows.Forms.DataGridView()
        Me.colSelected = New clsDgvCheckboxColumn()
        Me.LanguageNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LanguageListMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmi_LL_ChangeFontForLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmi_LL_AddLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmi_LL_RemoveLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.bsLanguagesRow = New System.Windows.Forms.BindingSource(Me.components)
        Me.dgvGlobal = New System.Windows.Forms.DataGridView()
        Me.GridMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiViewAlternativeTranslations = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiChangeFontForLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiAddString = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiAddLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiRemoveString = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiRemoveLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClsDgvCheckboxColumn1 = New clsDgvCheckboxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbbWordIndex = New System.Windows.Forms.ToolBarButton()
        Me.tbbSep4 = New System.Windows.Forms.ToolBarButton()
        Me.panelSearch.SuspendLayout()
        CType(Me.GlobalDatabase, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvLanguages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LanguageListMenu.SuspendLayout()
        CType(Me.bsLanguagesRow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvGlobal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'ilToolbar
        '
        Me.ilToolbar.ImageStream = CType(resources.GetObject("ilToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolbar.TransparentColor = System.Drawing.Color.Silver
        Me.ilToolbar.Images.SetKeyName(0, "")
        Me.ilToolbar.Images.SetKeyName(1, "")
        Me.ilToolbar.Images.SetKeyName(2, "")
        Me.ilToolbar.Images.SetKeyName(3, "")
        Me.ilToolbar.Images.SetKeyName(4, "")
        Me.ilToolbar.Images.SetKeyName(5, "")
        Me.ilToolbar.Images.SetKeyName(6, "")
        Me.ilToolbar.Images.SetKeyName(7, "FirefoxClose.bmp")
        Me.ilToolbar.Images.SetKeyName(8, "SearchNext.bmp")
        Me.ilToolbar.Images.SetKeyName(9, "SearchPrev.bmp")
        Me.ilToolbar.Images.SetKeyName(10, "Search.bmp")
        Me.ilToolbar.Images.SetKeyName(11, "ColumnSizeMode.bmp")
        Me.ilToolbar.Images.SetKeyName(12, "Escape.gif")
        Me.ilToolbar.Images.SetKeyName(13, "Database.gif")
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbPlus, Me.tbbSep1, Me.tbbAlternative, Me.tbbInsert, Me.tbbRemove, Me.tbbExcel, Me.tbbSep2, Me.tbbColumnSizeMode, Me.tbbEscapeSequences, Me.tbbSearch, Me.tbbSep3, Me.tbbWordIndex, Me.tbbSep4, Me.tbbHelp, Me.tbbExitDialog})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ilToolbar
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(707, 28)
        Me.tbMain.TabIndex = 0
        Me.tbMain.Wrappable = False
        '
        'tbbPlus
        '
        Me.tbbPlus.ImageIndex = 0
        Me.tbbPlus.Name = "tbbPlus"
        Me.tbbPlus.ToolTipText = "Add Language"
        '
        'tbbSep1
        '
        Me.tbbSep1.Name = "tbbSep1"
        Me.tbbSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbAlternative
        '
        Me.tbbAlternative.ImageIndex = 5
        Me.tbbAlternative.Name = "tbbAlternative"
        Me.tbbAlternative.ToolTipText = "View alternative translations for the selected text"
        '
        'tbbInsert
        '
        Me.tbbInsert.ImageIndex = 3
        Me.tbbInsert.Name = "tbbInsert"
        Me.tbbInsert.ToolTipText = "Insert a new text"
        '
        'tbbRemove
        '
        Me.tbbRemove.ImageIndex = 4
        Me.tbbRemove.Name = "tbbRemove"
        Me.tbbRemove.ToolTipText = "Remove the selected text"
        '
        'tbbExcel
        '
        Me.tbbExcel.ImageIndex = 1
        Me.tbbExcel.Name = "tbbExcel"
        Me.tbbExcel.ToolTipText = "Import/Export translations from/to Excel"
        '
        'tbbSep2
        '
        Me.tbbSep2.Name = "tbbSep2"
        Me.tbbSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbColumnSizeMode
        '
        Me.tbbColumnSizeMode.ImageIndex = 11
        Me.tbbColumnSizeMode.Name = "tbbColumnSizeMode"
        Me.tbbColumnSizeMode.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        '
        'tbbEscapeSequences
        '
        Me.tbbEscapeSequences.ImageIndex = 12
        Me.tbbEscapeSequences.Name = "tbbEscapeSequences"
        Me.tbbEscapeSequences.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbbEscapeSequences.ToolTipText = "Toggle option to view escape sequences or formatted text in the grid."
        '
        'tbbSearch
        '
        Me.tbbSearch.ImageIndex = 10
        Me.tbbSearch.Name = "tbbSearch"
        Me.tbbSearch.ToolTipText = "Search"
        '
        'tbbSep3
        '
        Me.tbbSep3.Name = "ttbSep3"
        Me.tbbSep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbHelp
        '
        Me.tbbHelp.ImageIndex = 6
        Me.tbbHelp.Name = "tbbHelp"
        Me.tbbHelp.ToolTipText = "Help"
        '
        'tbbExitDialog
        '
        Me.tbbExitDialog.ImageIndex = 2
        Me.tbbExitDialog.Name = "tbbExitDialog"
        Me.tbbExitDialog.ToolTipText = "Close this dialog"
        '
        'ilUpDown
        '
        Me.ilUpDown.ImageStream = CType(resources.GetObject("ilUpDown.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilUpDown.TransparentColor = System.Drawing.Color.Red
        Me.ilUpDown.Images.SetKeyName(0, "")
        Me.ilUpDown.Images.SetKeyName(1, "")
        '
        'panelSearch
        '
        Me.panelSearch.Controls.Add(Me.chkWholeText)
        Me.panelSearch.Controls.Add(Me.chkCaseSensitive)
        Me.panelSearch.Controls.Add(Me.btFindPrev)
        Me.panelSearch.Controls.Add(Me.btFindNext)
        Me.panelSearch.Controls.Add(Me.cboLanguages)
        Me.panelSearch.Controls.Add(Me.lblLanguage)
        Me.panelSearch.Controls.Add(Me.cboSearch)
        Me.panelSearch.Controls.Add(Me.lblFind)
        Me.panelSearch.Controls.Add(Me.btHideSearch)
        Me.panelSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelSearch.Location = New System.Drawing.Point(0, 28)
        Me.panelSearch.Name = "panelSearch"
        Me.panelSearch.Size = New System.Drawing.Size(707, 22)
        Me.panelSearch.TabIndex = 3
        Me.panelSearch.Visible = False
        '
        'chkWholeText
        '
        Me.chkWholeText.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkWholeText.ImageIndex = 3
        Me.chkWholeText.ImageList = Me.ilWide
        Me.chkWholeText.Location = New System.Drawing.Point(562, 0)
        Me.chkWholeText.Name = "chkWholeText"
        Me.chkWholeText.Size = New System.Drawing.Size(80, 21)
        Me.chkWholeText.TabIndex = 9
        Me.ToolTip1.SetToolTip(Me.chkWholeText, "Match complete text")
        Me.chkWholeText.UseVisualStyleBackColor = True
        '
        'ilWide
        '
        Me.ilWide.ImageStream = CType(resources.GetObject("ilWide.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilWide.TransparentColor = System.Drawing.Color.White
        Me.ilWide.Images.SetKeyName(0, "CaseSensi.bmp")
        Me.ilWide.Images.SetKeyName(1, "CaseInsensi.bmp")
        Me.ilWide.Images.SetKeyName(2, "AllText.bmp")
        Me.ilWide.Images.SetKeyName(3, "PartText.bmp")
        '
        'chkCaseSensitive
        '
        Me.chkCaseSensitive.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkCaseSensitive.ImageIndex = 1
        Me.chkCaseSensitive.ImageList = Me.ilWide
        Me.chkCaseSensitive.Location = New System.Drawing.Point(476, 0)
        Me.chkCaseSensitive.Name = "chkCaseSensitive"
        Me.chkCaseSensitive.Size = New System.Drawing.Size(80, 21)
        Me.chkCaseSensitive.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.chkCaseSensitive, "Case Sensitive")
        Me.chkCaseSensitive.UseVisualStyleBackColor = True
        '
        'btFindPrev
        '
        Me.btFindPrev.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.btFindPrev.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btFindPrev.ImageIndex = 9
        Me.btFindPrev.ImageList = Me.ilToolbar
        Me.btFindPrev.Location = New System.Drawing.Point(449, 0)
        Me.btFindPrev.Name = "btFindPrev"
        Me.btFindPrev.Size = New System.Drawing.Size(21, 21)
        Me.btFindPrev.TabIndex = 7
        Me.btFindPrev.UseVisualStyleBackColor = True
        '
        'btFindNext
        '
        Me.btFindNext.FlatAppearance.BorderSize = 0
        Me.btFindNext.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btFindNext.ImageIndex = 8
        Me.btFindNext.ImageList = Me.ilToolbar
        Me.btFindNext.Location = New System.Drawing.Point(422, 0)
        Me.btFindNext.Name = "btFindNext"
        Me.btFindNext.Size = New System.Drawing.Size(21, 21)
        Me.btFindNext.TabIndex = 6
        Me.btFindNext.UseVisualStyleBackColor = True
        '
        'cboLanguages
        '
        Me.cboLanguages.FormattingEnabled = True
        Me.cboLanguages.Location = New System.Drawing.Point(256, 0)
        Me.cboLanguages.Name = "cboLanguages"
        Me.cboLanguages.Size = New System.Drawing.Size(160, 21)
        Me.cboLanguages.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.cboLanguages, "Select the language to search")
        '
        'lblLanguage
        '
        Me.lblLanguage.AutoSize = True
        Me.lblLanguage.Location = New System.Drawing.Point(233, 4)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(18, 13)
        Me.lblLanguage.TabIndex = 4
        Me.lblLanguage.Text = "in:"
        '
        'cboSearch
        '
        Me.cboSearch.FormattingEnabled = True
        Me.cboSearch.Location = New System.Drawing.Point(69, 0)
        Me.cboSearch.Name = "cboSearch"
        Me.cboSearch.Size = New System.Drawing.Size(160, 21)
        Me.cboSearch.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.cboSearch, "Enter the text you want to find")
        '
        'lblFind
        '
        Me.lblFind.AutoSize = True
        Me.lblFind.Location = New System.Drawing.Point(33, 4)
        Me.lblFind.Name = "lblFind"
        Me.lblFind.Size = New System.Drawing.Size(30, 13)
        Me.lblFind.TabIndex = 2
        Me.lblFind.Text = "Find:"
        '
        'btHideSearch
        '
        Me.btHideSearch.FlatAppearance.BorderSize = 0
        Me.btHideSearch.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btHideSearch.ImageIndex = 7
        Me.btHideSearch.ImageList = Me.ilToolbar
        Me.btHideSearch.Location = New System.Drawing.Point(0, 0)
        Me.btHideSearch.Name = "btHideSearch"
        Me.btHideSearch.Size = New System.Drawing.Size(21, 21)
        Me.btHideSearch.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.btHideSearch, "Close the search toolbar")
        Me.btHideSearch.UseVisualStyleBackColor = True
        '
        'GlobalDatabase
        '
        Me.GlobalDatabase.DataSetName = "GlobalDatabase"
        Me.GlobalDatabase.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 50)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvLanguages)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.dgvGlobal)
        Me.SplitContainer1.Size = New System.Drawing.Size(707, 322)
        Me.SplitContainer1.SplitterDistance = 144
        Me.SplitContainer1.TabIndex = 6
        '
        'dgvLanguages
        '
        Me.dgvLanguages.AllowUserToAddRows = False
        Me.dgvLanguages.AllowUserToDeleteRows = False
        Me.dgvLanguages.AllowUserToResizeRows = False
        Me.dgvLanguages.AutoGenerateColumns = False
        Me.dgvLanguages.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLanguages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLanguages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelected, Me.LanguageNameDataGridViewTextBoxColumn})
        Me.dgvLanguages.ContextMenuStrip = Me.LanguageListMenu
        Me.dgvLanguages.DataSource = Me.bsLanguagesRow
        Me.dgvLanguages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvLanguages.Location = New System.Drawing.Point(0, 0)
        Me.dgvLanguages.Name = "dgvLanguages"
        Me.dgvLanguages.RowHeadersVisible = False
        Me.dgvLanguages.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLanguages.Size = New System.Drawing.Size(144, 322)
        Me.dgvLanguages.TabIndex = 6
        '
        'colSelected
        '
        Me.colSelected.DataPropertyName = "Selected"
        Me.colSelected.HeaderText = ""
        Me.colSelected.ImageChecked = CType(resources.GetObject("colSelected.ImageChecked"), System.Drawing.Icon)
        Me.colSelected.ImageUnchecked = CType(resources.GetObject("colSelected.ImageUnchecked"), System.Drawing.Icon)
        Me.colSelected.MinimumWidth = 21
        Me.colSelected.Name = "colSelected"
        Me.colSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colSelected.ShowRightBorder = False
        Me.colSelected.Width = 21
        '
        'LanguageNameDataGridViewTextBoxColumn
        '
        Me.LanguageNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.LanguageNameDataGridViewTextBoxColumn.DataPropertyName = "LanguageName"
        Me.LanguageNameDataGridViewTextBoxColumn.HeaderText = "Language"
        Me.LanguageNameDataGridViewTextBoxColumn.Name = "LanguageNameDataGridViewTextBoxColumn"
        Me.LanguageNameDataGridViewTextBoxColumn.ReadOnly = True
        '
        'LanguageListMenu
        '
        Me.LanguageListMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmi_LL_ChangeFontForLanguage, Me.cmi_LL_AddLanguage, Me.cmi_LL_RemoveLanguage})
        Me.LanguageListMenu.Name = "LanguageListMenu"
        Me.LanguageListMenu.Size = New System.Drawing.Size(211, 70)
        '
        'cmi_LL_ChangeFontForLanguage
        '
        Me.cmi_LL_ChangeFontForLanguage.Image = ProjectResources.Font
        Me.cmi_LL_ChangeFontForLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmi_LL_ChangeFontForLanguage.Name = "cmi_LL_ChangeFontForLanguage"
        Me.cmi_LL_ChangeFontForLanguage.Size = New System.Drawing.Size(210, 22)
        Me.cmi_LL_ChangeFontForLanguage.Text = "Change font for language"
        '
        'cmi_LL_AddLanguage
        '
        Me.cmi_LL_AddLanguage.Image = ProjectResources.GreyPlus
        Me.cmi_LL_AddLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmi_LL_AddLanguage.Name = "cmi_LL_AddLanguage"
        Me.cmi_LL_AddLanguage.Size = New System.Drawing.Size(210, 22)
        Me.cmi_LL_AddLanguage.Text = "Add Language"
        '
        'cmi_LL_RemoveLanguage
        '
        Me.cmi_LL_RemoveLanguage.Image = ProjectResources.RemoveLanguage
        Me.cmi_LL_RemoveLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmi_LL_RemoveLanguage.Name = "cmi_LL_RemoveLanguage"
        Me.cmi_LL_RemoveLanguage.Size = New System.Drawing.Size(210, 22)
        Me.cmi_LL_RemoveLanguage.Text = "Remove Language"
        '
        'bsLanguagesRow
        '
        Me.bsLanguagesRow.AllowNew = False
        Me.bsLanguagesRow.DataSource = GetType(GlobalDatabase.LanguagesRow)
        '
        'dgvGlobal
        '
        Me.dgvGlobal.AllowUserToAddRows = False
        Me.dgvGlobal.AllowUserToDeleteRows = False
        Me.dgvGlobal.AllowUserToResizeRows = False
        Me.dgvGlobal.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgvGlobal.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvGlobal.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvGlobal.ContextMenuStrip = Me.GridMenu
        Me.dgvGlobal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvGlobal.Location = New System.Drawing.Point(0, 0)
        Me.dgvGlobal.Name = "dgvGlobal"
        Me.dgvGlobal.RowHeadersVisible = False
        Me.dgvGlobal.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvGlobal.Size = New System.Drawing.Size(559, 322)
        Me.dgvGlobal.TabIndex = 5
        '
        'GridMenu
        '
        Me.GridMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiViewAlternativeTranslations, Me.cmiChangeFontForLanguage, Me.ToolStripMenuItem1, Me.cmiAddString, Me.cmiAddLanguage, Me.ToolStripMenuItem2, Me.cmiRemoveString, Me.cmiRemoveLanguage})
        Me.GridMenu.Name = "GridMenu"
        Me.GridMenu.Size = New System.Drawing.Size(222, 148)
        '
        'cmiViewAlternativeTranslations
        '
        Me.cmiViewAlternativeTranslations.Image = ProjectResources.Alternative
        Me.cmiViewAlternativeTranslations.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiViewAlternativeTranslations.Name = "cmiViewAlternativeTranslations"
        Me.cmiViewAlternativeTranslations.Size = New System.Drawing.Size(221, 22)
        Me.cmiViewAlternativeTranslations.Text = "View alternative translations"
        '
        'cmiChangeFontForLanguage
        '
        Me.cmiChangeFontForLanguage.Image = ProjectResources.Font
        Me.cmiChangeFontForLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiChangeFontForLanguage.Name = "cmiChangeFontForLanguage"
        Me.cmiChangeFontForLanguage.Size = New System.Drawing.Size(221, 22)
        Me.cmiChangeFontForLanguage.Text = "Change font for language"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(218, 6)
        '
        'cmiAddString
        '
        Me.cmiAddString.Image = ProjectResources.InsertString
        Me.cmiAddString.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiAddString.Name = "cmiAddString"
        Me.cmiAddString.Size = New System.Drawing.Size(221, 22)
        Me.cmiAddString.Text = "Add string"
        '
        'cmiAddLanguage
        '
        Me.cmiAddLanguage.Image = ProjectResources.GreyPlus
        Me.cmiAddLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiAddLanguage.Name = "cmiAddLanguage"
        Me.cmiAddLanguage.Size = New System.Drawing.Size(221, 22)
        Me.cmiAddLanguage.Text = "Add Language"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(218, 6)
        '
        'cmiRemoveString
        '
        Me.cmiRemoveString.Image = ProjectResources.DeleteString
        Me.cmiRemoveString.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiRemoveString.Name = "cmiRemoveString"
        Me.cmiRemoveString.Size = New System.Drawing.Size(221, 22)
        Me.cmiRemoveString.Text = "Remove string"
        '
        'cmiRemoveLanguage
        '
        Me.cmiRemoveLanguage.Image = ProjectResources.RemoveLanguage
        Me.cmiRemoveLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiRemoveLanguage.Name = "cmiRemoveLanguage"
        Me.cmiRemoveLanguage.Size = New System.Drawing.Size(221, 22)
        Me.cmiRemoveLanguage.Text = "Remove Language"
        '
        'ClsDgvCheckboxColumn1
        '
        Me.ClsDgvCheckboxColumn1.DataPropertyName = "Selected"
        Me.ClsDgvCheckboxColumn1.HeaderText = ""
        Me.ClsDgvCheckboxColumn1.ImageChecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageChecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn1.ImageUnchecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageUnchecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn1.MinimumWidth = 21
        Me.ClsDgvCheckboxColumn1.Name = "ClsDgvCheckboxColumn1"
        Me.ClsDgvCheckboxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ClsDgvCheckboxColumn1.ShowRightBorder = False
        Me.ClsDgvCheckboxColumn1.Width = 21
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "LanguageName"
        Me.DataGridViewTextBoxColumn1.HeaderText = "LanguageName"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'tbbWordIndex
        '
        Me.tbbWordIndex.ImageIndex = 13
        Me.tbbWordIndex.Name = "tbbWordIndex"
        Me.tbbWordIndex.ToolTipText = "Regenerate Word Index"
        '
        'tbbSep4
        '
        Me.tbbSep4.Name = "tbbSep4"
        Me.tbbSep4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'frmGlobalTranslations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(707, 372)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.panelSearch)
        Me.Controls.Add(Me.tbMain)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Global_Translations_Editor.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGlobalTranslations"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Global Translations"
        Me.panelSearch.ResumeLayout(False)
        Me.panelSearch.PerformLayout()
        CType(Me.GlobalDatabase, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvLanguages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LanguageListMenu.ResumeLayout(False)
        CType(Me.bsLanguagesRow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvGlobal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
