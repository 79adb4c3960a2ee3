<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTranslationMemory
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTranslationMemory))
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Tabber = New System.Windows.Forms.TabControl()
        Me.tpTranslationMemory = New System.Windows.Forms.TabPage()
        Me.tgvTranslations = New TreeGridViewVirtual.TreeGridView()
        Me.colOriginal = New MultiLang.clsDgvTransMemTreeColumn()
        Me.colTranslation = New MultiLang.clsDvgTransMemMergeIntoColumn()
        Me.tpIgnoredWords = New System.Windows.Forms.TabPage()
        Me.dgvIgnored = New System.Windows.Forms.DataGridView()
        Me.colIgnored = New MultiLang.clsDgvCheckboxColumn()
        Me.colWord = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btUpdate = New System.Windows.Forms.Button()
        Me.tpAdditionalWords = New System.Windows.Forms.TabPage()
        Me.txtAdditionalWords = New System.Windows.Forms.TextBox()
        Me.lblAdditionalWords = New System.Windows.Forms.Label()
        Me.btUpdateWithAdditionalWords = New System.Windows.Forms.Button()
        Me.txtOriginalText = New System.Windows.Forms.TextBox()
        Me.txtTranslation = New System.Windows.Forms.TextBox()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btRestore = New System.Windows.Forms.Button()
        Me.lblNewLanguage = New System.Windows.Forms.Label()
        Me.lblNewTextCaption = New System.Windows.Forms.Label()
        Me.lblOriginalTextCaption = New System.Windows.Forms.Label()
        Me.lblOriginalLanguage = New System.Windows.Forms.Label()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.splitTop = New System.Windows.Forms.SplitContainer()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.panelNewLanguage = New System.Windows.Forms.Panel()
        Me.panelButtons = New System.Windows.Forms.Panel()
        Me.btDeepLTranslator = New System.Windows.Forms.Button()
        Me.btGoogleTranslator = New System.Windows.Forms.Button()
        Me.btMicrosoftTranslator = New System.Windows.Forms.Button()
        Me.ClsDgvCheckboxColumn1 = New MultiLang.clsDgvCheckboxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Tabber.SuspendLayout()
        Me.tpTranslationMemory.SuspendLayout()
        CType(Me.tgvTranslations, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpIgnoredWords.SuspendLayout()
        CType(Me.dgvIgnored, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.tpAdditionalWords.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.splitTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitTop.Panel1.SuspendLayout()
        Me.splitTop.Panel2.SuspendLayout()
        Me.splitTop.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.panelNewLanguage.SuspendLayout()
        Me.panelButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tabber
        '
        Me.Tabber.Controls.Add(Me.tpTranslationMemory)
        Me.Tabber.Controls.Add(Me.tpIgnoredWords)
        Me.Tabber.Controls.Add(Me.tpAdditionalWords)
        Me.Tabber.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.Tabber, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Tabber, System.Windows.Forms.HelpNavigator.Topic)
        Me.Tabber.Location = New System.Drawing.Point(0, 0)
        Me.Tabber.Name = "Tabber"
        Me.Tabber.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.Tabber, True)
        Me.Tabber.Size = New System.Drawing.Size(647, 284)
        Me.Tabber.TabIndex = 10
        '
        'tpTranslationMemory
        '
        Me.tpTranslationMemory.Controls.Add(Me.tgvTranslations)
        Me.HelpProvider1.SetHelpKeyword(Me.tpTranslationMemory, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.tpTranslationMemory, System.Windows.Forms.HelpNavigator.Topic)
        Me.tpTranslationMemory.Location = New System.Drawing.Point(4, 22)
        Me.tpTranslationMemory.Name = "tpTranslationMemory"
        Me.tpTranslationMemory.Padding = New System.Windows.Forms.Padding(3)
        Me.HelpProvider1.SetShowHelp(Me.tpTranslationMemory, True)
        Me.tpTranslationMemory.Size = New System.Drawing.Size(639, 258)
        Me.tpTranslationMemory.TabIndex = 0
        Me.tpTranslationMemory.Text = "Translation Memory"
        Me.tpTranslationMemory.UseVisualStyleBackColor = True
        '
        'tgvTranslations
        '
        Me.tgvTranslations.AllowUserToAddRows = False
        Me.tgvTranslations.AllowUserToDeleteRows = False
        Me.tgvTranslations.AllowUserToResizeRows = False
        Me.tgvTranslations.BackgroundColor = System.Drawing.SystemColors.Window
        Me.tgvTranslations.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tgvTranslations.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.Disable
        Me.tgvTranslations.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tgvTranslations.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colOriginal, Me.colTranslation})
        Me.tgvTranslations.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tgvTranslations.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.tgvTranslations.ImageList = Nothing
        Me.tgvTranslations.Location = New System.Drawing.Point(3, 3)
        Me.tgvTranslations.Name = "tgvTranslations"
        Me.tgvTranslations.RowHeadersVisible = False
        Me.tgvTranslations.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tgvTranslations.ShowHiddenNodes = False
        Me.tgvTranslations.Size = New System.Drawing.Size(633, 252)
        Me.tgvTranslations.TabIndex = 33
        '
        'colOriginal
        '
        Me.colOriginal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colOriginal.DefaultNodeImage = Nothing
        Me.colOriginal.HeaderText = "Original"
        Me.colOriginal.Name = "colOriginal"
        Me.colOriginal.ReadOnly = True
        Me.colOriginal.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colOriginal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colTranslation
        '
        Me.colTranslation.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colTranslation.HeaderText = "Translation"
        Me.colTranslation.Name = "colTranslation"
        Me.colTranslation.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colTranslation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'tpIgnoredWords
        '
        Me.tpIgnoredWords.Controls.Add(Me.dgvIgnored)
        Me.tpIgnoredWords.Controls.Add(Me.Panel1)
        Me.HelpProvider1.SetHelpKeyword(Me.tpIgnoredWords, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.tpIgnoredWords, System.Windows.Forms.HelpNavigator.Topic)
        Me.tpIgnoredWords.Location = New System.Drawing.Point(4, 22)
        Me.tpIgnoredWords.Name = "tpIgnoredWords"
        Me.tpIgnoredWords.Padding = New System.Windows.Forms.Padding(3)
        Me.HelpProvider1.SetShowHelp(Me.tpIgnoredWords, True)
        Me.tpIgnoredWords.Size = New System.Drawing.Size(639, 258)
        Me.tpIgnoredWords.TabIndex = 1
        Me.tpIgnoredWords.Text = "Ignored Words"
        Me.tpIgnoredWords.UseVisualStyleBackColor = True
        '
        'dgvIgnored
        '
        Me.dgvIgnored.AllowUserToAddRows = False
        Me.dgvIgnored.AllowUserToDeleteRows = False
        Me.dgvIgnored.AllowUserToResizeRows = False
        Me.dgvIgnored.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvIgnored.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvIgnored.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvIgnored.ColumnHeadersVisible = False
        Me.dgvIgnored.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIgnored, Me.colWord})
        Me.dgvIgnored.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvIgnored.Location = New System.Drawing.Point(3, 3)
        Me.dgvIgnored.Name = "dgvIgnored"
        Me.dgvIgnored.RowHeadersVisible = False
        Me.dgvIgnored.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvIgnored.Size = New System.Drawing.Size(492, 252)
        Me.dgvIgnored.TabIndex = 35
        '
        'colIgnored
        '
        Me.colIgnored.DataPropertyName = "Ignored"
        Me.colIgnored.HeaderText = "Ignored"
        Me.colIgnored.ImageChecked = CType(resources.GetObject("colIgnored.ImageChecked"), System.Drawing.Icon)
        Me.colIgnored.ImageUnchecked = CType(resources.GetObject("colIgnored.ImageUnchecked"), System.Drawing.Icon)
        Me.colIgnored.MinimumWidth = 21
        Me.colIgnored.Name = "colIgnored"
        Me.colIgnored.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colIgnored.ShowRightBorder = False
        Me.colIgnored.Width = 21
        '
        'colWord
        '
        Me.colWord.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colWord.DataPropertyName = "WordText"
        Me.colWord.HeaderText = "Word"
        Me.colWord.Name = "colWord"
        Me.colWord.ReadOnly = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btUpdate)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(495, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(141, 252)
        Me.Panel1.TabIndex = 36
        '
        'btUpdate
        '
        Me.btUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btUpdate, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btUpdate, System.Windows.Forms.HelpNavigator.Topic)
        Me.btUpdate.Image = CType(resources.GetObject("btUpdate.Image"), System.Drawing.Image)
        Me.btUpdate.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btUpdate.Location = New System.Drawing.Point(11, 10)
        Me.btUpdate.Margin = New System.Windows.Forms.Padding(10)
        Me.btUpdate.Name = "btUpdate"
        Me.HelpProvider1.SetShowHelp(Me.btUpdate, True)
        Me.btUpdate.Size = New System.Drawing.Size(120, 48)
        Me.btUpdate.TabIndex = 35
        Me.btUpdate.Text = "Refresh translation list"
        Me.btUpdate.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btUpdate.UseVisualStyleBackColor = True
        '
        'tpAdditionalWords
        '
        Me.tpAdditionalWords.Controls.Add(Me.txtAdditionalWords)
        Me.tpAdditionalWords.Controls.Add(Me.lblAdditionalWords)
        Me.tpAdditionalWords.Controls.Add(Me.btUpdateWithAdditionalWords)
        Me.tpAdditionalWords.Location = New System.Drawing.Point(4, 22)
        Me.tpAdditionalWords.Name = "tpAdditionalWords"
        Me.tpAdditionalWords.Size = New System.Drawing.Size(639, 258)
        Me.tpAdditionalWords.TabIndex = 2
        Me.tpAdditionalWords.Text = "Additional Words"
        Me.tpAdditionalWords.UseVisualStyleBackColor = True
        '
        'txtAdditionalWords
        '
        Me.txtAdditionalWords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.txtAdditionalWords, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.txtAdditionalWords, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtAdditionalWords.Location = New System.Drawing.Point(6, 59)
        Me.txtAdditionalWords.Multiline = True
        Me.txtAdditionalWords.Name = "txtAdditionalWords"
        Me.HelpProvider1.SetShowHelp(Me.txtAdditionalWords, True)
        Me.txtAdditionalWords.Size = New System.Drawing.Size(625, 206)
        Me.txtAdditionalWords.TabIndex = 37
        '
        'lblAdditionalWords
        '
        Me.lblAdditionalWords.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAdditionalWords.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAdditionalWords.Location = New System.Drawing.Point(4, 8)
        Me.lblAdditionalWords.Name = "lblAdditionalWords"
        Me.lblAdditionalWords.Size = New System.Drawing.Size(501, 48)
        Me.lblAdditionalWords.TabIndex = 36
        Me.lblAdditionalWords.Text = "Here you can enter additional words to search for:"
        '
        'btUpdateWithAdditionalWords
        '
        Me.btUpdateWithAdditionalWords.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btUpdateWithAdditionalWords, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btUpdateWithAdditionalWords, System.Windows.Forms.HelpNavigator.Topic)
        Me.btUpdateWithAdditionalWords.Image = CType(resources.GetObject("btUpdateWithAdditionalWords.Image"), System.Drawing.Image)
        Me.btUpdateWithAdditionalWords.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btUpdateWithAdditionalWords.Location = New System.Drawing.Point(511, 8)
        Me.btUpdateWithAdditionalWords.Name = "btUpdateWithAdditionalWords"
        Me.HelpProvider1.SetShowHelp(Me.btUpdateWithAdditionalWords, True)
        Me.btUpdateWithAdditionalWords.Size = New System.Drawing.Size(120, 48)
        Me.btUpdateWithAdditionalWords.TabIndex = 35
        Me.btUpdateWithAdditionalWords.Text = "Refresh translation list"
        Me.btUpdateWithAdditionalWords.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btUpdateWithAdditionalWords.UseVisualStyleBackColor = True
        '
        'txtOriginalText
        '
        Me.txtOriginalText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.txtOriginalText, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.txtOriginalText, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtOriginalText.Location = New System.Drawing.Point(0, 20)
        Me.txtOriginalText.Multiline = True
        Me.txtOriginalText.Name = "txtOriginalText"
        Me.HelpProvider1.SetShowHelp(Me.txtOriginalText, True)
        Me.txtOriginalText.Size = New System.Drawing.Size(647, 59)
        Me.txtOriginalText.TabIndex = 41
        '
        'txtTranslation
        '
        Me.txtTranslation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HelpProvider1.SetHelpKeyword(Me.txtTranslation, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.txtTranslation, System.Windows.Forms.HelpNavigator.Topic)
        Me.txtTranslation.Location = New System.Drawing.Point(0, 20)
        Me.txtTranslation.Multiline = True
        Me.txtTranslation.Name = "txtTranslation"
        Me.HelpProvider1.SetShowHelp(Me.txtTranslation, True)
        Me.txtTranslation.Size = New System.Drawing.Size(647, 56)
        Me.txtTranslation.TabIndex = 38
        '
        'btHelp
        '
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btHelp.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.HelpProvider1.SetHelpKeyword(Me.btHelp, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btHelp, System.Windows.Forms.HelpNavigator.Topic)
        Me.btHelp.Location = New System.Drawing.Point(12, 10)
        Me.btHelp.Name = "btHelp"
        Me.HelpProvider1.SetShowHelp(Me.btHelp, True)
        Me.btHelp.Size = New System.Drawing.Size(87, 48)
        Me.btHelp.TabIndex = 40
        Me.btHelp.Text = "Help"
        Me.btHelp.UseVisualStyleBackColor = True
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.HelpProvider1.SetHelpKeyword(Me.btCancel, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btCancel, System.Windows.Forms.HelpNavigator.Topic)
        Me.btCancel.Location = New System.Drawing.Point(459, 10)
        Me.btCancel.Name = "btCancel"
        Me.HelpProvider1.SetShowHelp(Me.btCancel, True)
        Me.btCancel.Size = New System.Drawing.Size(87, 48)
        Me.btCancel.TabIndex = 39
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.HelpProvider1.SetHelpKeyword(Me.btOK, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btOK, System.Windows.Forms.HelpNavigator.Topic)
        Me.btOK.Location = New System.Drawing.Point(552, 10)
        Me.btOK.Name = "btOK"
        Me.HelpProvider1.SetShowHelp(Me.btOK, True)
        Me.btOK.Size = New System.Drawing.Size(87, 48)
        Me.btOK.TabIndex = 38
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'btRestore
        '
        Me.btRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btRestore.FlatAppearance.BorderSize = 0
        Me.btRestore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.HelpProvider1.SetHelpKeyword(Me.btRestore, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btRestore, System.Windows.Forms.HelpNavigator.Topic)
        Me.btRestore.Image = CType(resources.GetObject("btRestore.Image"), System.Drawing.Image)
        Me.btRestore.Location = New System.Drawing.Point(331, 1)
        Me.btRestore.Name = "btRestore"
        Me.HelpProvider1.SetShowHelp(Me.btRestore, True)
        Me.btRestore.Size = New System.Drawing.Size(32, 18)
        Me.btRestore.TabIndex = 42
        Me.btRestore.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btRestore.UseVisualStyleBackColor = True
        '
        'lblNewLanguage
        '
        Me.lblNewLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.lblNewLanguage, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.lblNewLanguage, System.Windows.Forms.HelpNavigator.Topic)
        Me.lblNewLanguage.Location = New System.Drawing.Point(369, 3)
        Me.lblNewLanguage.Name = "lblNewLanguage"
        Me.HelpProvider1.SetShowHelp(Me.lblNewLanguage, True)
        Me.lblNewLanguage.Size = New System.Drawing.Size(266, 13)
        Me.lblNewLanguage.TabIndex = 41
        Me.lblNewLanguage.Text = "Schmarnisch"
        Me.lblNewLanguage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblNewTextCaption
        '
        Me.HelpProvider1.SetHelpKeyword(Me.lblNewTextCaption, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.lblNewTextCaption, System.Windows.Forms.HelpNavigator.Topic)
        Me.lblNewTextCaption.Location = New System.Drawing.Point(12, 3)
        Me.lblNewTextCaption.Name = "lblNewTextCaption"
        Me.HelpProvider1.SetShowHelp(Me.lblNewTextCaption, True)
        Me.lblNewTextCaption.Size = New System.Drawing.Size(260, 13)
        Me.lblNewTextCaption.TabIndex = 40
        Me.lblNewTextCaption.Text = "Translation"
        '
        'lblOriginalTextCaption
        '
        Me.HelpProvider1.SetHelpKeyword(Me.lblOriginalTextCaption, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.lblOriginalTextCaption, System.Windows.Forms.HelpNavigator.Topic)
        Me.lblOriginalTextCaption.Location = New System.Drawing.Point(12, 3)
        Me.lblOriginalTextCaption.Name = "lblOriginalTextCaption"
        Me.HelpProvider1.SetShowHelp(Me.lblOriginalTextCaption, True)
        Me.lblOriginalTextCaption.Size = New System.Drawing.Size(260, 13)
        Me.lblOriginalTextCaption.TabIndex = 42
        Me.lblOriginalTextCaption.Text = "Original Text"
        '
        'lblOriginalLanguage
        '
        Me.lblOriginalLanguage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.lblOriginalLanguage, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.lblOriginalLanguage, System.Windows.Forms.HelpNavigator.Topic)
        Me.lblOriginalLanguage.Location = New System.Drawing.Point(369, 3)
        Me.lblOriginalLanguage.Name = "lblOriginalLanguage"
        Me.HelpProvider1.SetShowHelp(Me.lblOriginalLanguage, True)
        Me.lblOriginalLanguage.Size = New System.Drawing.Size(266, 13)
        Me.lblOriginalLanguage.TabIndex = 43
        Me.lblOriginalLanguage.Text = "English"
        Me.lblOriginalLanguage.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'splitMain
        '
        Me.splitMain.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 0)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.splitTop)
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.Tabber)
        Me.splitMain.Size = New System.Drawing.Size(651, 459)
        Me.splitMain.SplitterDistance = 167
        Me.splitMain.TabIndex = 39
        '
        'splitTop
        '
        Me.splitTop.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.splitTop.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitTop.Location = New System.Drawing.Point(0, 0)
        Me.splitTop.Name = "splitTop"
        Me.splitTop.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitTop.Panel1
        '
        Me.splitTop.Panel1.Controls.Add(Me.txtOriginalText)
        Me.splitTop.Panel1.Controls.Add(Me.Panel2)
        '
        'splitTop.Panel2
        '
        Me.splitTop.Panel2.Controls.Add(Me.txtTranslation)
        Me.splitTop.Panel2.Controls.Add(Me.panelNewLanguage)
        Me.splitTop.Size = New System.Drawing.Size(651, 167)
        Me.splitTop.SplitterDistance = 83
        Me.splitTop.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblOriginalLanguage)
        Me.Panel2.Controls.Add(Me.lblOriginalTextCaption)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(647, 20)
        Me.Panel2.TabIndex = 42
        '
        'panelNewLanguage
        '
        Me.panelNewLanguage.Controls.Add(Me.btRestore)
        Me.panelNewLanguage.Controls.Add(Me.lblNewLanguage)
        Me.panelNewLanguage.Controls.Add(Me.lblNewTextCaption)
        Me.panelNewLanguage.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelNewLanguage.Location = New System.Drawing.Point(0, 0)
        Me.panelNewLanguage.Name = "panelNewLanguage"
        Me.panelNewLanguage.Size = New System.Drawing.Size(647, 20)
        Me.panelNewLanguage.TabIndex = 40
        '
        'panelButtons
        '
        Me.panelButtons.Controls.Add(Me.btDeepLTranslator)
        Me.panelButtons.Controls.Add(Me.btGoogleTranslator)
        Me.panelButtons.Controls.Add(Me.btMicrosoftTranslator)
        Me.panelButtons.Controls.Add(Me.btHelp)
        Me.panelButtons.Controls.Add(Me.btCancel)
        Me.panelButtons.Controls.Add(Me.btOK)
        Me.panelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelButtons.Location = New System.Drawing.Point(0, 459)
        Me.panelButtons.Name = "panelButtons"
        Me.panelButtons.Size = New System.Drawing.Size(651, 66)
        Me.panelButtons.TabIndex = 40
        '
        'btDeepLTranslator
        '
        Me.btDeepLTranslator.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btDeepLTranslator.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btDeepLTranslator.Location = New System.Drawing.Point(291, 10)
        Me.btDeepLTranslator.Name = "btDeepLTranslator"
        Me.btDeepLTranslator.Size = New System.Drawing.Size(87, 48)
        Me.btDeepLTranslator.TabIndex = 43
        Me.btDeepLTranslator.Text = "DeepL Translator"
        Me.btDeepLTranslator.UseVisualStyleBackColor = True
        '
        'btGoogleTranslator
        '
        Me.btGoogleTranslator.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btGoogleTranslator.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btGoogleTranslator.Location = New System.Drawing.Point(198, 10)
        Me.btGoogleTranslator.Name = "btGoogleTranslator"
        Me.btGoogleTranslator.Size = New System.Drawing.Size(87, 48)
        Me.btGoogleTranslator.TabIndex = 42
        Me.btGoogleTranslator.Text = "Google Translator"
        Me.btGoogleTranslator.UseVisualStyleBackColor = True
        '
        'btMicrosoftTranslator
        '
        Me.btMicrosoftTranslator.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.btMicrosoftTranslator.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btMicrosoftTranslator.Location = New System.Drawing.Point(105, 10)
        Me.btMicrosoftTranslator.Name = "btMicrosoftTranslator"
        Me.btMicrosoftTranslator.Size = New System.Drawing.Size(87, 48)
        Me.btMicrosoftTranslator.TabIndex = 41
        Me.btMicrosoftTranslator.Text = "Microsoft Translator"
        Me.btMicrosoftTranslator.UseVisualStyleBackColor = True
        '
        'ClsDgvCheckboxColumn1
        '
        Me.ClsDgvCheckboxColumn1.DataPropertyName = "Ignored"
        Me.ClsDgvCheckboxColumn1.HeaderText = "Ignored"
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
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "WordText"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Word"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'frmTranslationMemory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(651, 525)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.panelButtons)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Translation_Memory_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmTranslationMemory"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Translation Memory"
        Me.Tabber.ResumeLayout(False)
        Me.tpTranslationMemory.ResumeLayout(False)
        CType(Me.tgvTranslations, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpIgnoredWords.ResumeLayout(False)
        CType(Me.dgvIgnored, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.tpAdditionalWords.ResumeLayout(False)
        Me.tpAdditionalWords.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.splitTop.Panel1.ResumeLayout(False)
        Me.splitTop.Panel1.PerformLayout()
        Me.splitTop.Panel2.ResumeLayout(False)
        Me.splitTop.Panel2.PerformLayout()
        CType(Me.splitTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitTop.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.panelNewLanguage.ResumeLayout(False)
        Me.panelButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents splitTop As System.Windows.Forms.SplitContainer
    Friend WithEvents txtOriginalText As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblOriginalLanguage As System.Windows.Forms.Label
    Friend WithEvents lblOriginalTextCaption As System.Windows.Forms.Label
    Friend WithEvents txtTranslation As System.Windows.Forms.TextBox
    Friend WithEvents panelNewLanguage As System.Windows.Forms.Panel
    Friend WithEvents btRestore As System.Windows.Forms.Button
    Friend WithEvents lblNewLanguage As System.Windows.Forms.Label
    Friend WithEvents lblNewTextCaption As System.Windows.Forms.Label
    Friend WithEvents Tabber As System.Windows.Forms.TabControl
    Friend WithEvents tpTranslationMemory As System.Windows.Forms.TabPage
    Friend WithEvents tgvTranslations As TreeGridViewVirtual.TreeGridView
    Friend WithEvents tpIgnoredWords As System.Windows.Forms.TabPage
    Friend WithEvents dgvIgnored As System.Windows.Forms.DataGridView
    Friend WithEvents colIgnored As MultiLang.clsDgvCheckboxColumn
    Friend WithEvents colWord As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btUpdate As System.Windows.Forms.Button
    Friend WithEvents tpAdditionalWords As System.Windows.Forms.TabPage
    Friend WithEvents txtAdditionalWords As System.Windows.Forms.TextBox
    Friend WithEvents lblAdditionalWords As System.Windows.Forms.Label
    Friend WithEvents btUpdateWithAdditionalWords As System.Windows.Forms.Button
    Friend WithEvents panelButtons As System.Windows.Forms.Panel
    Friend WithEvents btGoogleTranslator As System.Windows.Forms.Button
    Friend WithEvents btMicrosoftTranslator As System.Windows.Forms.Button
    Friend WithEvents btHelp As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents colOriginal As clsDgvTransMemTreeColumn
    Friend WithEvents colTranslation As MultiLang.clsDvgTransMemMergeIntoColumn
    Friend WithEvents ClsDgvCheckboxColumn1 As MultiLang.clsDgvCheckboxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btDeepLTranslator As System.Windows.Forms.Button
End Class
