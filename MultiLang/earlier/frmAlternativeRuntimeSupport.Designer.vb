Partial Class frmAlternativeRuntimeSupport : Inherits System.Windows.Forms.Form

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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAlternativeRuntimeSupport))
        Me.btRemove = New System.Windows.Forms.Button()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btAdd = New System.Windows.Forms.Button()
        Me.lblComponents = New System.Windows.Forms.Label()
        Me.btClose = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.lblActions = New System.Windows.Forms.Label()
        Me.btInvert = New System.Windows.Forms.Button()
        Me.btNone = New System.Windows.Forms.Button()
        Me.btAll = New System.Windows.Forms.Button()
        Me.dgvActions = New System.Windows.Forms.DataGridView()
        Me.ActionNameDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colActionSelected = New clsDgvCheckboxColumn()
        Me.colActionPerformed = New clsDgvBooleanColumn()
        Me.bsClsSupportAction = New System.Windows.Forms.BindingSource(Me.components)
        Me.dgvComponents = New System.Windows.Forms.DataGridView()
        Me.colComponentName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComponentSelected = New clsDgvCheckboxColumn()
        Me.colComponentMlUpdateControls = New clsDgvBooleanTextColumn()
        Me.colComponentAddCallStatement = New clsDgvBooleanTextColumn()
        Me.colComponentSetLocalizableFalse = New clsDgvBooleanTextColumn()
        Me.bcClsAltSupportCompListItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClsDgvCheckboxColumn1 = New clsDgvCheckboxColumn()
        Me.ClsDgvBooleanTextColumn1 = New clsDgvBooleanTextColumn()
        Me.ClsDgvBooleanTextColumn2 = New clsDgvBooleanTextColumn()
        Me.ClsDgvBooleanTextColumn3 = New clsDgvBooleanTextColumn()
        CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsClsSupportAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bcClsAltSupportCompListItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btRemove
        '
        Me.btRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btRemove.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.btRemove.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btRemove.Location = New System.Drawing.Point(170, 401)
        Me.btRemove.Name = "btRemove"
        Me.HelpProvider1.SetShowHelp(Me.btRemove, False)
        Me.btRemove.Size = New System.Drawing.Size(136, 54)
        Me.btRemove.TabIndex = 34
        Me.btRemove.Text = "Remove Support"
        '
        'btHelp
        '
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btHelp.Location = New System.Drawing.Point(7, 401)
        Me.btHelp.Name = "btHelp"
        Me.HelpProvider1.SetShowHelp(Me.btHelp, False)
        Me.btHelp.Size = New System.Drawing.Size(80, 54)
        Me.btHelp.TabIndex = 33
        Me.btHelp.Text = "Help"
        '
        'btAdd
        '
        Me.btAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btAdd.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!)
        Me.btAdd.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btAdd.Location = New System.Drawing.Point(312, 401)
        Me.btAdd.Name = "btAdd"
        Me.HelpProvider1.SetShowHelp(Me.btAdd, False)
        Me.btAdd.Size = New System.Drawing.Size(137, 54)
        Me.btAdd.TabIndex = 31
        Me.btAdd.Text = "Add Support"
        '
        'lblComponents
        '
        Me.lblComponents.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblComponents.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblComponents.Location = New System.Drawing.Point(3, 179)
        Me.lblComponents.Name = "lblComponents"
        Me.HelpProvider1.SetShowHelp(Me.lblComponents, False)
        Me.lblComponents.Size = New System.Drawing.Size(250, 25)
        Me.lblComponents.TabIndex = 28
        Me.lblComponents.Text = "Components"
        '
        'btClose
        '
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btClose.Location = New System.Drawing.Point(485, 401)
        Me.btClose.Name = "btClose"
        Me.HelpProvider1.SetShowHelp(Me.btClose, False)
        Me.btClose.Size = New System.Drawing.Size(80, 54)
        Me.btClose.TabIndex = 32
        Me.btClose.Text = "Close"
        '
        'lblActions
        '
        Me.lblActions.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblActions.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblActions.Location = New System.Drawing.Point(3, 6)
        Me.lblActions.Name = "lblActions"
        Me.HelpProvider1.SetShowHelp(Me.lblActions, False)
        Me.lblActions.Size = New System.Drawing.Size(250, 24)
        Me.lblActions.TabIndex = 27
        Me.lblActions.Text = "Actions"
        '
        'btInvert
        '
        Me.btInvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btInvert, "")
        Me.HelpProvider1.SetHelpString(Me.btInvert, "")
        Me.btInvert.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btInvert.Location = New System.Drawing.Point(474, 184)
        Me.btInvert.Name = "btInvert"
        Me.HelpProvider1.SetShowHelp(Me.btInvert, False)
        Me.btInvert.Size = New System.Drawing.Size(90, 20)
        Me.btInvert.TabIndex = 37
        Me.btInvert.Text = "Invert"
        '
        'btNone
        '
        Me.btNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btNone, "")
        Me.HelpProvider1.SetHelpString(Me.btNone, "")
        Me.btNone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btNone.Location = New System.Drawing.Point(378, 184)
        Me.btNone.Name = "btNone"
        Me.HelpProvider1.SetShowHelp(Me.btNone, False)
        Me.btNone.Size = New System.Drawing.Size(90, 20)
        Me.btNone.TabIndex = 36
        Me.btNone.Text = "None"
        '
        'btAll
        '
        Me.btAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btAll, "")
        Me.HelpProvider1.SetHelpString(Me.btAll, "")
        Me.btAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btAll.Location = New System.Drawing.Point(282, 184)
        Me.btAll.Name = "btAll"
        Me.HelpProvider1.SetShowHelp(Me.btAll, False)
        Me.btAll.Size = New System.Drawing.Size(90, 20)
        Me.btAll.TabIndex = 35
        Me.btAll.Text = "All"
        '
        'dgvActions
        '
        Me.dgvActions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvActions.AutoGenerateColumns = False
        Me.dgvActions.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvActions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvActions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvActions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ActionNameDataGridViewTextBoxColumn, Me.colActionSelected, Me.colActionPerformed})
        Me.dgvActions.DataSource = Me.bsClsSupportAction
        Me.dgvActions.Location = New System.Drawing.Point(3, 28)
        Me.dgvActions.Name = "dgvActions"
        Me.dgvActions.RowHeadersVisible = False
        Me.HelpProvider1.SetShowHelp(Me.dgvActions, True)
        Me.dgvActions.Size = New System.Drawing.Size(562, 144)
        Me.dgvActions.TabIndex = 40
        '
        'ActionNameDataGridViewTextBoxColumn
        '
        Me.ActionNameDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ActionNameDataGridViewTextBoxColumn.DataPropertyName = "ActionName"
        Me.ActionNameDataGridViewTextBoxColumn.HeaderText = "Action"
        Me.ActionNameDataGridViewTextBoxColumn.Name = "ActionNameDataGridViewTextBoxColumn"
        Me.ActionNameDataGridViewTextBoxColumn.ReadOnly = True
        '
        'colActionSelected
        '
        Me.colActionSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colActionSelected.DataPropertyName = "Selected"
        Me.colActionSelected.FillWeight = 25.0!
        Me.colActionSelected.HeaderText = "Selected"
        Me.colActionSelected.ImageChecked = CType(resources.GetObject("colActionSelected.ImageChecked"), System.Drawing.Icon)
        Me.colActionSelected.ImageUnchecked = CType(resources.GetObject("colActionSelected.ImageUnchecked"), System.Drawing.Icon)
        Me.colActionSelected.Name = "colActionSelected"
        Me.colActionSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colActionSelected.ShowRightBorder = True
        '
        'colActionPerformed
        '
        Me.colActionPerformed.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colActionPerformed.DataPropertyName = "Performed"
        Me.colActionPerformed.FillWeight = 25.0!
        Me.colActionPerformed.HeaderText = "Performed"
        Me.colActionPerformed.ImageFalse = CType(resources.GetObject("colActionPerformed.ImageFalse"), System.Drawing.Icon)
        Me.colActionPerformed.ImageTrue = CType(resources.GetObject("colActionPerformed.ImageTrue"), System.Drawing.Icon)
        Me.colActionPerformed.Name = "colActionPerformed"
        Me.colActionPerformed.ReadOnly = True
        Me.colActionPerformed.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colActionPerformed.ShowRightBorder = True
        '
        'bsClsSupportAction
        '
        Me.bsClsSupportAction.DataSource = GetType(clsSupportAction)
        '
        'dgvComponents
        '
        Me.dgvComponents.AllowUserToAddRows = False
        Me.dgvComponents.AllowUserToDeleteRows = False
        Me.dgvComponents.AllowUserToResizeRows = False
        Me.dgvComponents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvComponents.AutoGenerateColumns = False
        Me.dgvComponents.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvComponents.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvComponents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvComponents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colComponentName, Me.colComponentSelected, Me.colComponentMlUpdateControls, Me.colComponentAddCallStatement, Me.colComponentSetLocalizableFalse})
        Me.dgvComponents.DataSource = Me.bcClsAltSupportCompListItem
        Me.dgvComponents.Location = New System.Drawing.Point(4, 208)
        Me.dgvComponents.Name = "dgvComponents"
        Me.dgvComponents.ReadOnly = True
        Me.dgvComponents.RowHeadersVisible = False
        Me.dgvComponents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvComponents, True)
        Me.dgvComponents.Size = New System.Drawing.Size(560, 188)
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
        Me.colComponentSelected.FillWeight = 25.0!
        Me.colComponentSelected.HeaderText = "Selected"
        Me.colComponentSelected.ImageChecked = CType(resources.GetObject("colComponentSelected.ImageChecked"), System.Drawing.Icon)
        Me.colComponentSelected.ImageUnchecked = CType(resources.GetObject("colComponentSelected.ImageUnchecked"), System.Drawing.Icon)
        Me.colComponentSelected.Name = "colComponentSelected"
        Me.colComponentSelected.ReadOnly = True
        Me.colComponentSelected.ShowRightBorder = True
        '
        'colComponentMlUpdateControls
        '
        Me.colComponentMlUpdateControls.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponentMlUpdateControls.DataPropertyName = "MlUpdateControlsBind"
        Me.colComponentMlUpdateControls.FillWeight = 50.0!
        Me.colComponentMlUpdateControls.HeaderText = "ml_UpdateControls"
        Me.colComponentMlUpdateControls.ImageFalse = CType(resources.GetObject("colComponentMlUpdateControls.ImageFalse"), System.Drawing.Icon)
        Me.colComponentMlUpdateControls.ImageTrue = CType(resources.GetObject("colComponentMlUpdateControls.ImageTrue"), System.Drawing.Icon)
        Me.colComponentMlUpdateControls.Name = "colComponentMlUpdateControls"
        Me.colComponentMlUpdateControls.ReadOnly = True
        Me.colComponentMlUpdateControls.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colComponentMlUpdateControls.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colComponentAddCallStatement
        '
        Me.colComponentAddCallStatement.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponentAddCallStatement.DataPropertyName = "AddCallMlUpdateBind"
        Me.colComponentAddCallStatement.FillWeight = 50.0!
        Me.colComponentAddCallStatement.HeaderText = "Call ml_UpdateControls"
        Me.colComponentAddCallStatement.ImageFalse = CType(resources.GetObject("colComponentAddCallStatement.ImageFalse"), System.Drawing.Icon)
        Me.colComponentAddCallStatement.ImageTrue = CType(resources.GetObject("colComponentAddCallStatement.ImageTrue"), System.Drawing.Icon)
        Me.colComponentAddCallStatement.Name = "colComponentAddCallStatement"
        Me.colComponentAddCallStatement.ReadOnly = True
        Me.colComponentAddCallStatement.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colComponentAddCallStatement.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colComponentSetLocalizableFalse
        '
        Me.colComponentSetLocalizableFalse.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponentSetLocalizableFalse.DataPropertyName = "LocalizableFalseBind"
        Me.colComponentSetLocalizableFalse.FillWeight = 50.0!
        Me.colComponentSetLocalizableFalse.HeaderText = "Set Localizable=False"
        Me.colComponentSetLocalizableFalse.ImageFalse = CType(resources.GetObject("colComponentSetLocalizableFalse.ImageFalse"), System.Drawing.Icon)
        Me.colComponentSetLocalizableFalse.ImageTrue = CType(resources.GetObject("colComponentSetLocalizableFalse.ImageTrue"), System.Drawing.Icon)
        Me.colComponentSetLocalizableFalse.Name = "colComponentSetLocalizableFalse"
        Me.colComponentSetLocalizableFalse.ReadOnly = True
        Me.colComponentSetLocalizableFalse.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colComponentSetLocalizableFalse.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ComponentName"
        Me.DataGridViewTextBoxColumn1.FillWeight = 50.0!
        Me.DataGridViewTextBoxColumn1.HeaderText = "Component Name"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'ClsDgvCheckboxColumn1
        '
        Me.ClsDgvCheckboxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvCheckboxColumn1.DataPropertyName = "Selected"
        Me.ClsDgvCheckboxColumn1.FillWeight = 25.0!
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
        Me.ClsDgvBooleanTextColumn1.FillWeight = 50.0!
        Me.ClsDgvBooleanTextColumn1.HeaderText = "ml_UpdateControls"
        Me.ClsDgvBooleanTextColumn1.ImageFalse = CType(resources.GetObject("ClsDgvBooleanTextColumn1.ImageFalse"), System.Drawing.Icon)
        Me.ClsDgvBooleanTextColumn1.ImageTrue = CType(resources.GetObject("ClsDgvBooleanTextColumn1.ImageTrue"), System.Drawing.Icon)
        Me.ClsDgvBooleanTextColumn1.Name = "ClsDgvBooleanTextColumn1"
        Me.ClsDgvBooleanTextColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClsDgvBooleanTextColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ClsDgvBooleanTextColumn2
        '
        Me.ClsDgvBooleanTextColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvBooleanTextColumn2.DataPropertyName = "AddCallMlUpdateBind"
        Me.ClsDgvBooleanTextColumn2.FillWeight = 50.0!
        Me.ClsDgvBooleanTextColumn2.HeaderText = "Call ml_UpdateControls"
        Me.ClsDgvBooleanTextColumn2.ImageFalse = CType(resources.GetObject("ClsDgvBooleanTextColumn2.ImageFalse"), System.Drawing.Icon)
        Me.ClsDgvBooleanTextColumn2.ImageTrue = CType(resources.GetObject("ClsDgvBooleanTextColumn2.ImageTrue"), System.Drawing.Icon)
        Me.ClsDgvBooleanTextColumn2.Name = "ClsDgvBooleanTextColumn2"
        Me.ClsDgvBooleanTextColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClsDgvBooleanTextColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ClsDgvBooleanTextColumn3
        '
        Me.ClsDgvBooleanTextColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvBooleanTextColumn3.DataPropertyName = "LocalizableFalseBind"
        Me.ClsDgvBooleanTextColumn3.FillWeight = 50.0!
        Me.ClsDgvBooleanTextColumn3.HeaderText = "Set Localizable False"
        Me.ClsDgvBooleanTextColumn3.ImageFalse = CType(resources.GetObject("ClsDgvBooleanTextColumn3.ImageFalse"), System.Drawing.Icon)
        Me.ClsDgvBooleanTextColumn3.ImageTrue = CType(resources.GetObject("ClsDgvBooleanTextColumn3.ImageTrue"), System.Drawing.Icon)
        Me.ClsDgvBooleanTextColumn3.Name = "ClsDgvBooleanTextColumn3"
        Me.ClsDgvBooleanTextColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ClsDgvBooleanTextColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmAlternativeRuntimeSupport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(568, 461)
        Me.Controls.Add(Me.dgvComponents)
        Me.Controls.Add(Me.dgvActions)
        Me.Controls.Add(Me.btInvert)
        Me.Controls.Add(Me.btNone)
        Me.Controls.Add(Me.btAll)
        Me.Controls.Add(Me.lblComponents)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.lblActions)
        Me.Controls.Add(Me.btRemove)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.btAdd)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Alternative_Runtime_Support_Dialog.htm")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAlternativeRuntimeSupport"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Alternative Runtime Support"
        CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsClsSupportAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bcClsAltSupportCompListItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btRemove As System.Windows.Forms.Button
    Friend WithEvents btHelp As System.Windows.Forms.Button
    Friend WithEvents btAdd As System.Windows.Forms.Button
    Friend WithEvents lblComponents As System.Windows.Forms.Label
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents lblActions As System.Windows.Forms.Label
    Friend WithEvents btInvert As System.Windows.Forms.Button
    Friend WithEvents btNone As System.Windows.Forms.Button
    Friend WithEvents dgvActions As DataGridView
    Friend WithEvents bsClsSupportAction As BindingSource
    Friend WithEvents ActionNameDataGridViewTextBoxColumn As DataGridViewTextBoxColumn
    Friend WithEvents colActionSelected As clsDgvCheckboxColumn
    Friend WithEvents colActionPerformed As clsDgvBooleanColumn
    Friend WithEvents dgvComponents As DataGridView
    Friend WithEvents bcClsAltSupportCompListItem As BindingSource
    Friend WithEvents colComponentName As DataGridViewTextBoxColumn
    Friend WithEvents colComponentSelected As clsDgvCheckboxColumn
    Friend WithEvents colComponentMlUpdateControls As clsDgvBooleanTextColumn
    Friend WithEvents colComponentAddCallStatement As clsDgvBooleanTextColumn
    Friend WithEvents colComponentSetLocalizableFalse As clsDgvBooleanTextColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents ClsDgvCheckboxColumn1 As clsDgvCheckboxColumn
    Friend WithEvents ClsDgvBooleanTextColumn1 As clsDgvBooleanTextColumn
    Friend WithEvents ClsDgvBooleanTextColumn2 As clsDgvBooleanTextColumn
    Friend WithEvents ClsDgvBooleanTextColumn3 As clsDgvBooleanTextColumn
    Friend WithEvents btAll As System.Windows.Forms.Button
End Class
