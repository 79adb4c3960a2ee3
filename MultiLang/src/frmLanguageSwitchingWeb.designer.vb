Partial Class frmLanguageSwitchingWeb
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)

    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)

  End Sub
  Friend WithEvents lblComponents As System.Windows.Forms.Label
  Friend WithEvents btHelp As System.Windows.Forms.Button
  Friend WithEvents btClose As System.Windows.Forms.Button
  Friend WithEvents ilCheckMarks As System.Windows.Forms.ImageList
  Friend WithEvents btAdd As System.Windows.Forms.Button
  Friend WithEvents btRemove As System.Windows.Forms.Button
  Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
  Friend WithEvents btInvert As System.Windows.Forms.Button
  Friend WithEvents btNone As System.Windows.Forms.Button
  Friend WithEvents dgvComponents As System.Windows.Forms.DataGridView
  Friend WithEvents MAddCallInitCultBindDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents bsClsWebLangSwitchingCompListItem As System.Windows.Forms.BindingSource
  Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents ClsDgvCheckboxColumn1 As clsDgvCheckboxColumn
  Friend WithEvents ClsDgvBooleanTextColumn1 As clsDgvBooleanTextColumn
  Friend WithEvents ClsDgvBooleanTextColumn2 As clsDgvBooleanTextColumn
  Friend WithEvents ClsDgvBooleanTextColumn3 As clsDgvBooleanTextColumn
  Friend WithEvents colComponentName As DataGridViewTextBoxColumn
  Friend WithEvents colComponentSelected As clsDgvCheckboxColumn
  Friend WithEvents colComponentMlInitCulture As clsDgvBooleanTextColumn
  Friend WithEvents colComponentAddCallStatement As clsDgvBooleanTextColumn
  Friend WithEvents btAll As System.Windows.Forms.Button

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLanguageSwitchingWeb))
    Me.lblComponents = New System.Windows.Forms.Label()
    Me.btHelp = New System.Windows.Forms.Button()
    Me.btClose = New System.Windows.Forms.Button()
    Me.btAdd = New System.Windows.Forms.Button()
    Me.ilCheckMarks = New System.Windows.Forms.ImageList(Me.components)
    Me.btRemove = New System.Windows.Forms.Button()
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Me.btInvert = New System.Windows.Forms.Button()
    Me.btNone = New System.Windows.Forms.Button()
    Me.btAll = New System.Windows.Forms.Button()
    Me.dgvComponents = New System.Windows.Forms.DataGridView()
    Me.colComponentName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.colComponentSelected = New MultiLang.clsDgvCheckboxColumn()
    Me.colComponentMlInitCulture = New MultiLang.clsDgvBooleanTextColumn()
    Me.colComponentAddCallStatement = New MultiLang.clsDgvBooleanTextColumn()
    Me.bsClsWebLangSwitchingCompListItem = New System.Windows.Forms.BindingSource(Me.components)
    Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.ClsDgvCheckboxColumn1 = New MultiLang.clsDgvCheckboxColumn()
    Me.ClsDgvBooleanTextColumn1 = New MultiLang.clsDgvBooleanTextColumn()
    Me.ClsDgvBooleanTextColumn2 = New MultiLang.clsDgvBooleanTextColumn()
    Me.ClsDgvBooleanTextColumn3 = New MultiLang.clsDgvBooleanTextColumn()
    CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.bsClsWebLangSwitchingCompListItem, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'lblComponents
    '
    Me.lblComponents.Font = New System.Drawing.Font("Arial", 12.0!)
    Me.lblComponents.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.lblComponents.Location = New System.Drawing.Point(4, 4)
    Me.lblComponents.Name = "lblComponents"
    Me.HelpProvider1.SetShowHelp(Me.lblComponents, False)
    Me.lblComponents.Size = New System.Drawing.Size(250, 25)
    Me.lblComponents.TabIndex = 1
    Me.lblComponents.Text = "Components"
    '
    'btHelp
    '
    Me.btHelp.AccessibleDescription = ""
    Me.btHelp.AccessibleName = ""
    Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.btHelp.Location = New System.Drawing.Point(7, 415)
    Me.btHelp.Name = "btHelp"
    Me.HelpProvider1.SetShowHelp(Me.btHelp, False)
    Me.btHelp.Size = New System.Drawing.Size(80, 54)
    Me.btHelp.TabIndex = 25
    Me.btHelp.Text = "Help"
    '
    'btClose
    '
    Me.btClose.AccessibleDescription = ""
    Me.btClose.AccessibleName = ""
    Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btClose.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.btClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.btClose.Location = New System.Drawing.Point(496, 415)
    Me.btClose.Name = "btClose"
    Me.HelpProvider1.SetShowHelp(Me.btClose, False)
    Me.btClose.Size = New System.Drawing.Size(80, 54)
    Me.btClose.TabIndex = 24
    Me.btClose.Text = "Close"
    '
    'btAdd
    '
    Me.btAdd.AccessibleDescription = ""
    Me.btAdd.AccessibleName = ""
    Me.btAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
    Me.btAdd.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.btAdd.Location = New System.Drawing.Point(312, 415)
    Me.btAdd.Name = "btAdd"
    Me.HelpProvider1.SetShowHelp(Me.btAdd, False)
    Me.btAdd.Size = New System.Drawing.Size(136, 54)
    Me.btAdd.TabIndex = 23
    Me.btAdd.Text = "Add Support"
    '
    'ilCheckMarks
    '
    Me.ilCheckMarks.ImageStream = CType(resources.GetObject("ilCheckMarks.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ilCheckMarks.TransparentColor = System.Drawing.Color.Transparent
    Me.ilCheckMarks.Images.SetKeyName(0, "")
    Me.ilCheckMarks.Images.SetKeyName(1, "")
    Me.ilCheckMarks.Images.SetKeyName(2, "")
    Me.ilCheckMarks.Images.SetKeyName(3, "")
    '
    'btRemove
    '
    Me.btRemove.AccessibleDescription = ""
    Me.btRemove.AccessibleName = ""
    Me.btRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
    Me.btRemove.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.btRemove.Location = New System.Drawing.Point(170, 415)
    Me.btRemove.Name = "btRemove"
    Me.HelpProvider1.SetShowHelp(Me.btRemove, False)
    Me.btRemove.Size = New System.Drawing.Size(136, 54)
    Me.btRemove.TabIndex = 26
    Me.btRemove.Text = "Remove Support"
    '
    'btInvert
    '
    Me.btInvert.AccessibleDescription = ""
    Me.btInvert.AccessibleName = ""
    Me.btInvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.HelpProvider1.SetHelpKeyword(Me.btInvert, "")
    Me.HelpProvider1.SetHelpString(Me.btInvert, "")
    Me.btInvert.Image = ProjectResources.ToggleSelection
    Me.btInvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btInvert.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.btInvert.Location = New System.Drawing.Point(485, 4)
    Me.btInvert.Name = "btInvert"
    Me.HelpProvider1.SetShowHelp(Me.btInvert, False)
    Me.btInvert.Size = New System.Drawing.Size(90, 26)
    Me.btInvert.TabIndex = 29
    Me.btInvert.Text = "Invert"
    '
    'btNone
    '
    Me.btNone.AccessibleDescription = ""
    Me.btNone.AccessibleName = ""
    Me.btNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.HelpProvider1.SetHelpKeyword(Me.btNone, "")
    Me.HelpProvider1.SetHelpString(Me.btNone, "")
    Me.btNone.Image = ProjectResources.SelectNone
    Me.btNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btNone.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.btNone.Location = New System.Drawing.Point(389, 4)
    Me.btNone.Name = "btNone"
    Me.HelpProvider1.SetShowHelp(Me.btNone, False)
    Me.btNone.Size = New System.Drawing.Size(90, 26)
    Me.btNone.TabIndex = 28
    Me.btNone.Text = "None"
    '
    'btAll
    '
    Me.btAll.AccessibleDescription = ""
    Me.btAll.AccessibleName = ""
    Me.btAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.HelpProvider1.SetHelpKeyword(Me.btAll, "")
    Me.HelpProvider1.SetHelpString(Me.btAll, "")
    Me.btAll.Image = ProjectResources.selectall
    Me.btAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.btAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
    Me.btAll.Location = New System.Drawing.Point(293, 4)
    Me.btAll.Name = "btAll"
    Me.HelpProvider1.SetShowHelp(Me.btAll, False)
    Me.btAll.Size = New System.Drawing.Size(90, 26)
    Me.btAll.TabIndex = 27
    Me.btAll.Text = "All"
    '
    'dgvComponents
    '
    Me.dgvComponents.AllowUserToAddRows = False
    Me.dgvComponents.AllowUserToDeleteRows = False
    Me.dgvComponents.AllowUserToResizeRows = False
    Me.dgvComponents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.dgvComponents.BackgroundColor = System.Drawing.SystemColors.Window
    Me.dgvComponents.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.dgvComponents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvComponents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colComponentName, Me.colComponentSelected, Me.colComponentMlInitCulture, Me.colComponentAddCallStatement})
    Me.dgvComponents.Location = New System.Drawing.Point(4, 34)
    Me.dgvComponents.Name = "dgvComponents"
    Me.dgvComponents.RowHeadersVisible = False
    Me.dgvComponents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dgvComponents.Size = New System.Drawing.Size(573, 374)
    Me.dgvComponents.TabIndex = 43
    '
    'colComponentName
    '
    Me.colComponentName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.colComponentName.DataPropertyName = "ComponentName"
    Me.colComponentName.FillWeight = 50.0!
    Me.colComponentName.HeaderText = "Component Name"
    Me.colComponentName.Name = "colComponentName"
    Me.colComponentName.ReadOnly = True
    '
    'colComponentSelected
    '
    Me.colComponentSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.colComponentSelected.DataPropertyName = "Selected"
    Me.colComponentSelected.FillWeight = 20.0!
    Me.colComponentSelected.HeaderText = "Selected"
    Me.colComponentSelected.ImageChecked = CType(resources.GetObject("colComponentSelected.ImageChecked"), System.Drawing.Icon)
    Me.colComponentSelected.ImageUnchecked = CType(resources.GetObject("colComponentSelected.ImageUnchecked"), System.Drawing.Icon)
    Me.colComponentSelected.Name = "colComponentSelected"
    Me.colComponentSelected.ShowRightBorder = True
    '
    'colComponentMlInitCulture
    '
    Me.colComponentMlInitCulture.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.colComponentMlInitCulture.DataPropertyName = "MlInitCultureBind"
    Me.colComponentMlInitCulture.FillWeight = 50.0!
    Me.colComponentMlInitCulture.HeaderText = "Add function ml_InitCulture"
    Me.colComponentMlInitCulture.ImageFalse = CType(resources.GetObject("colComponentMlInitCulture.ImageFalse"), System.Drawing.Icon)
    Me.colComponentMlInitCulture.ImageTrue = CType(resources.GetObject("colComponentMlInitCulture.ImageTrue"), System.Drawing.Icon)
    Me.colComponentMlInitCulture.Name = "colComponentMlInitCulture"
    Me.colComponentMlInitCulture.ReadOnly = True
    Me.colComponentMlInitCulture.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.colComponentMlInitCulture.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'colComponentAddCallStatement
    '
    Me.colComponentAddCallStatement.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.colComponentAddCallStatement.DataPropertyName = "AddCallInitCultBind"
    Me.colComponentAddCallStatement.FillWeight = 50.0!
    Me.colComponentAddCallStatement.HeaderText = "Add call to ml_InitCulture"
    Me.colComponentAddCallStatement.ImageFalse = CType(resources.GetObject("colComponentAddCallStatement.ImageFalse"), System.Drawing.Icon)
    Me.colComponentAddCallStatement.ImageTrue = CType(resources.GetObject("colComponentAddCallStatement.ImageTrue"), System.Drawing.Icon)
    Me.colComponentAddCallStatement.Name = "colComponentAddCallStatement"
    Me.colComponentAddCallStatement.ReadOnly = True
    Me.colComponentAddCallStatement.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.colComponentAddCallStatement.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'bsClsWebLangSwitchingCompListItem
    '
    Me.bsClsWebLangSwitchingCompListItem.DataSource = GetType(MultiLang.clsWebLangSwitchingCompListItem)
    '
    'DataGridViewTextBoxColumn1
    '
    Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.DataGridViewTextBoxColumn1.DataPropertyName = "ComponentName"
    Me.DataGridViewTextBoxColumn1.FillWeight = 50.0!
    Me.DataGridViewTextBoxColumn1.HeaderText = "Component Name"
    Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
    Me.DataGridViewTextBoxColumn1.ReadOnly = True
    '
    'ClsDgvCheckboxColumn1
    '
    Me.ClsDgvCheckboxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.ClsDgvCheckboxColumn1.DataPropertyName = "Selected"
    Me.ClsDgvCheckboxColumn1.FillWeight = 20.0!
    Me.ClsDgvCheckboxColumn1.HeaderText = "Selected"
    Me.ClsDgvCheckboxColumn1.ImageChecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageChecked"), System.Drawing.Icon)
    Me.ClsDgvCheckboxColumn1.ImageUnchecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageUnchecked"), System.Drawing.Icon)
    Me.ClsDgvCheckboxColumn1.Name = "ClsDgvCheckboxColumn1"
    Me.ClsDgvCheckboxColumn1.ShowRightBorder = True
    '
    'ClsDgvBooleanTextColumn1
    '
    Me.ClsDgvBooleanTextColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.ClsDgvBooleanTextColumn1.DataPropertyName = "MlUpdateControlsBind"
    Me.ClsDgvBooleanTextColumn1.FillWeight = 25.0!
    Me.ClsDgvBooleanTextColumn1.HeaderText = "ml_UpdateControls"
    Me.ClsDgvBooleanTextColumn1.ImageFalse = CType(resources.GetObject("ClsDgvBooleanTextColumn1.ImageFalse"), System.Drawing.Icon)
    Me.ClsDgvBooleanTextColumn1.ImageTrue = CType(resources.GetObject("ClsDgvBooleanTextColumn1.ImageTrue"), System.Drawing.Icon)
    Me.ClsDgvBooleanTextColumn1.Name = "ClsDgvBooleanTextColumn1"
    Me.ClsDgvBooleanTextColumn1.ReadOnly = True
    Me.ClsDgvBooleanTextColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ClsDgvBooleanTextColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'ClsDgvBooleanTextColumn2
    '
    Me.ClsDgvBooleanTextColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.ClsDgvBooleanTextColumn2.DataPropertyName = "AddHandlerBind"
    Me.ClsDgvBooleanTextColumn2.FillWeight = 25.0!
    Me.ClsDgvBooleanTextColumn2.HeaderText = "AddHandler LanguageChanged"
    Me.ClsDgvBooleanTextColumn2.ImageFalse = CType(resources.GetObject("ClsDgvBooleanTextColumn2.ImageFalse"), System.Drawing.Icon)
    Me.ClsDgvBooleanTextColumn2.ImageTrue = CType(resources.GetObject("ClsDgvBooleanTextColumn2.ImageTrue"), System.Drawing.Icon)
    Me.ClsDgvBooleanTextColumn2.Name = "ClsDgvBooleanTextColumn2"
    Me.ClsDgvBooleanTextColumn2.ReadOnly = True
    Me.ClsDgvBooleanTextColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ClsDgvBooleanTextColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'ClsDgvBooleanTextColumn3
    '
    Me.ClsDgvBooleanTextColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
    Me.ClsDgvBooleanTextColumn3.DataPropertyName = "AddHandlerBind"
    Me.ClsDgvBooleanTextColumn3.FillWeight = 25.0!
    Me.ClsDgvBooleanTextColumn3.HeaderText = "RemoveHandler LanguageChanged"
    Me.ClsDgvBooleanTextColumn3.ImageFalse = CType(resources.GetObject("ClsDgvBooleanTextColumn3.ImageFalse"), System.Drawing.Icon)
    Me.ClsDgvBooleanTextColumn3.ImageTrue = CType(resources.GetObject("ClsDgvBooleanTextColumn3.ImageTrue"), System.Drawing.Icon)
    Me.ClsDgvBooleanTextColumn3.Name = "ClsDgvBooleanTextColumn3"
    Me.ClsDgvBooleanTextColumn3.ReadOnly = True
    Me.ClsDgvBooleanTextColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.ClsDgvBooleanTextColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'frmLanguageSwitchingWeb
    '
    Me.AcceptButton = Me.btClose
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.btClose
    Me.ClientSize = New System.Drawing.Size(580, 474)
    Me.Controls.Add(Me.dgvComponents)
    Me.Controls.Add(Me.btInvert)
    Me.Controls.Add(Me.btNone)
    Me.Controls.Add(Me.btAll)
    Me.Controls.Add(Me.btRemove)
    Me.Controls.Add(Me.btHelp)
    Me.Controls.Add(Me.btClose)
    Me.Controls.Add(Me.btAdd)
    Me.Controls.Add(Me.lblComponents)
    Me.HelpProvider1.SetHelpKeyword(Me, "The_Language_Switching_for_Web_Projects_Dialog.htm")
    Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "frmLanguageSwitchingWeb"
    Me.HelpProvider1.SetShowHelp(Me, True)
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Language Switching for Web Projects"
    CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.bsClsWebLangSwitchingCompListItem, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

  End Sub
End Class
