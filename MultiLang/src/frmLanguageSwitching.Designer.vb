Imports System.Windows.Forms
Partial Class frmLanguageSwitching
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLanguageSwitching))
        Me.lblActions = New System.Windows.Forms.Label()
        Me.lblComponents = New System.Windows.Forms.Label()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btAdd = New System.Windows.Forms.Button()
        Me.btRemove = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.btInvert = New System.Windows.Forms.Button()
        Me.btNone = New System.Windows.Forms.Button()
        Me.btAll = New System.Windows.Forms.Button()
        Me.dgvActions = New System.Windows.Forms.DataGridView()
        Me.colActionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colActionSelected = New clsDgvCheckboxColumn()
        Me.colActionStatus = New clsDgvBooleanTextColumn()
        Me.bsClsSupportAction = New System.Windows.Forms.BindingSource(Me.components)
        Me.dgvComponents = New System.Windows.Forms.DataGridView()
        Me.colComponentName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colComponentSelected = New clsDgvCheckboxColumn()
        Me.colComponentMlUpdateControls = New clsDgvBooleanTextColumn()
        Me.colComponentAddHandlerStatement = New clsDgvBooleanTextColumn()
        Me.colComponentRemoveHandlerStatement = New clsDgvBooleanTextColumn()
        Me.bsClsLanguageSwitchingCompListItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClsDgvCheckboxColumn1 = New clsDgvCheckboxColumn()
        Me.ClsDgvBooleanColumn1 = New clsDgvBooleanColumn()
        Me.ClsDgvBooleanColumn2 = New clsDgvBooleanColumn()
        Me.ClsDgvBooleanColumn3 = New clsDgvBooleanColumn()
        CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsClsSupportAction, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsClsLanguageSwitchingCompListItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblActions
        '
        Me.lblActions.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblActions.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblActions.Location = New System.Drawing.Point(3, 7)
        Me.lblActions.Name = "lblActions"
        Me.HelpProvider1.SetShowHelp(Me.lblActions, False)
        Me.lblActions.Size = New System.Drawing.Size(250, 24)
        Me.lblActions.TabIndex = 0
        Me.lblActions.Text = "Actions"
        '
        'lblComponents
        '
        Me.lblComponents.Font = New System.Drawing.Font("Arial", 12.0!)
        Me.lblComponents.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblComponents.Location = New System.Drawing.Point(3, 180)
        Me.lblComponents.Name = "lblComponents"
        Me.HelpProvider1.SetShowHelp(Me.lblComponents, False)
        Me.lblComponents.Size = New System.Drawing.Size(250, 25)
        Me.lblComponents.TabIndex = 1
        Me.lblComponents.Text = "WinForms Components"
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
        Me.btInvert.Location = New System.Drawing.Point(484, 178)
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
        Me.btNone.Location = New System.Drawing.Point(388, 178)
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
        Me.btAll.Location = New System.Drawing.Point(292, 178)
        Me.btAll.Name = "btAll"
        Me.HelpProvider1.SetShowHelp(Me.btAll, False)
        Me.btAll.Size = New System.Drawing.Size(90, 26)
        Me.btAll.TabIndex = 27
        Me.btAll.Text = "All"
        '
        'dgvActions
        '
        Me.dgvActions.AllowUserToAddRows = False
        Me.dgvActions.AllowUserToDeleteRows = False
        Me.dgvActions.AllowUserToResizeRows = False
        Me.dgvActions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvActions.AutoGenerateColumns = False
        Me.dgvActions.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvActions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvActions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvActions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colActionName, Me.colActionSelected, Me.colActionStatus})
        Me.dgvActions.DataSource = Me.bsClsSupportAction
        Me.dgvActions.Location = New System.Drawing.Point(3, 28)
        Me.dgvActions.Name = "dgvActions"
        Me.dgvActions.RowHeadersVisible = False
        Me.dgvActions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvActions.Size = New System.Drawing.Size(573, 144)
        Me.dgvActions.TabIndex = 41
        '
        'colActionName
        '
        Me.colActionName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colActionName.DataPropertyName = "ActionName"
        Me.colActionName.HeaderText = "Action"
        Me.colActionName.Name = "colActionName"
        Me.colActionName.ReadOnly = True
        '
        'colActionSelected
        '
        Me.colActionSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colActionSelected.DataPropertyName = "Selected"
        Me.colActionSelected.FillWeight = 20.0!
        Me.colActionSelected.HeaderText = "Selected"
        Me.colActionSelected.ImageChecked = CType(resources.GetObject("colActionSelected.ImageChecked"), System.Drawing.Icon)
        Me.colActionSelected.ImageUnchecked = CType(resources.GetObject("colActionSelected.ImageUnchecked"), System.Drawing.Icon)
        Me.colActionSelected.Name = "colActionSelected"
        Me.colActionSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colActionSelected.ShowRightBorder = True
        '
        'colActionStatus
        '
        Me.colActionStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colActionStatus.DataPropertyName = "StatusBind"
        Me.colActionStatus.FillWeight = 35.0!
        Me.colActionStatus.HeaderText = "Performed"
        Me.colActionStatus.ImageFalse = CType(resources.GetObject("colActionStatus.ImageFalse"), System.Drawing.Icon)
        Me.colActionStatus.ImageTrue = CType(resources.GetObject("colActionStatus.ImageTrue"), System.Drawing.Icon)
        Me.colActionStatus.Name = "colActionStatus"
        Me.colActionStatus.ReadOnly = True
        Me.colActionStatus.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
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
        Me.dgvComponents.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvComponents.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvComponents.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvComponents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvComponents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colComponentName, Me.colComponentSelected, Me.colComponentMlUpdateControls, Me.colComponentAddHandlerStatement, Me.colComponentRemoveHandlerStatement})
        Me.dgvComponents.Location = New System.Drawing.Point(4, 208)
        Me.dgvComponents.Name = "dgvComponents"
        Me.dgvComponents.RowHeadersVisible = False
        Me.dgvComponents.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvComponents.Size = New System.Drawing.Size(573, 200)
        Me.dgvComponents.TabIndex = 42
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
        'colComponentAddHandlerStatement
        '
        Me.colComponentAddHandlerStatement.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponentAddHandlerStatement.DataPropertyName = "AddHandlerBind"
        Me.colComponentAddHandlerStatement.FillWeight = 50.0!
        Me.colComponentAddHandlerStatement.HeaderText = "AddHandler LanguageChanged"
        Me.colComponentAddHandlerStatement.ImageFalse = CType(resources.GetObject("colComponentAddHandlerStatement.ImageFalse"), System.Drawing.Icon)
        Me.colComponentAddHandlerStatement.ImageTrue = CType(resources.GetObject("colComponentAddHandlerStatement.ImageTrue"), System.Drawing.Icon)
        Me.colComponentAddHandlerStatement.Name = "colComponentAddHandlerStatement"
        Me.colComponentAddHandlerStatement.ReadOnly = True
        Me.colComponentAddHandlerStatement.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colComponentAddHandlerStatement.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colComponentRemoveHandlerStatement
        '
        Me.colComponentRemoveHandlerStatement.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponentRemoveHandlerStatement.DataPropertyName = "RemoveHandlerBind"
        Me.colComponentRemoveHandlerStatement.FillWeight = 50.0!
        Me.colComponentRemoveHandlerStatement.HeaderText = "RemoveHandler LanguageChanged"
        Me.colComponentRemoveHandlerStatement.ImageFalse = CType(resources.GetObject("colComponentRemoveHandlerStatement.ImageFalse"), System.Drawing.Icon)
        Me.colComponentRemoveHandlerStatement.ImageTrue = CType(resources.GetObject("colComponentRemoveHandlerStatement.ImageTrue"), System.Drawing.Icon)
        Me.colComponentRemoveHandlerStatement.Name = "colComponentRemoveHandlerStatement"
        Me.colComponentRemoveHandlerStatement.ReadOnly = True
        Me.colComponentRemoveHandlerStatement.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colComponentRemoveHandlerStatement.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "StatusText"
        Me.DataGridViewTextBoxColumn1.FillWeight = 35.0!
        Me.DataGridViewTextBoxColumn1.HeaderText = "Performed"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "ComponentName"
        Me.DataGridViewTextBoxColumn2.FillWeight = 50.0!
        Me.DataGridViewTextBoxColumn2.HeaderText = "Component Name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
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
        Me.ClsDgvCheckboxColumn1.ShowRightBorder = False
        '
        'ClsDgvBooleanColumn1
        '
        Me.ClsDgvBooleanColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvBooleanColumn1.DataPropertyName = "MlUpdateControls"
        Me.ClsDgvBooleanColumn1.FillWeight = 25.0!
        Me.ClsDgvBooleanColumn1.HeaderText = "ml_UpdateControls"
        Me.ClsDgvBooleanColumn1.ImageFalse = CType(resources.GetObject("ClsDgvBooleanColumn1.ImageFalse"), System.Drawing.Icon)
        Me.ClsDgvBooleanColumn1.ImageTrue = CType(resources.GetObject("ClsDgvBooleanColumn1.ImageTrue"), System.Drawing.Icon)
        Me.ClsDgvBooleanColumn1.Name = "ClsDgvBooleanColumn1"
        Me.ClsDgvBooleanColumn1.ShowRightBorder = True
        '
        'ClsDgvBooleanColumn2
        '
        Me.ClsDgvBooleanColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvBooleanColumn2.DataPropertyName = "AddHandlerStatement"
        Me.ClsDgvBooleanColumn2.FillWeight = 25.0!
        Me.ClsDgvBooleanColumn2.HeaderText = "AddHandler LanguageChanged"
        Me.ClsDgvBooleanColumn2.ImageFalse = CType(resources.GetObject("ClsDgvBooleanColumn2.ImageFalse"), System.Drawing.Icon)
        Me.ClsDgvBooleanColumn2.ImageTrue = CType(resources.GetObject("ClsDgvBooleanColumn2.ImageTrue"), System.Drawing.Icon)
        Me.ClsDgvBooleanColumn2.Name = "ClsDgvBooleanColumn2"
        Me.ClsDgvBooleanColumn2.ShowRightBorder = True
        '
        'ClsDgvBooleanColumn3
        '
        Me.ClsDgvBooleanColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvBooleanColumn3.DataPropertyName = "RemoveHandlerStatement"
        Me.ClsDgvBooleanColumn3.FillWeight = 25.0!
        Me.ClsDgvBooleanColumn3.HeaderText = "RemoveHandler LanguageChanged"
        Me.ClsDgvBooleanColumn3.ImageFalse = CType(resources.GetObject("ClsDgvBooleanColumn3.ImageFalse"), System.Drawing.Icon)
        Me.ClsDgvBooleanColumn3.ImageTrue = CType(resources.GetObject("ClsDgvBooleanColumn3.ImageTrue"), System.Drawing.Icon)
        Me.ClsDgvBooleanColumn3.Name = "ClsDgvBooleanColumn3"
        Me.ClsDgvBooleanColumn3.ShowRightBorder = True
        '
        'frmLanguageSwitching
        '
        Me.AcceptButton = Me.btClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btClose
        Me.ClientSize = New System.Drawing.Size(580, 474)
        Me.Controls.Add(Me.dgvComponents)
        Me.Controls.Add(Me.dgvActions)
        Me.Controls.Add(Me.btInvert)
        Me.Controls.Add(Me.btNone)
        Me.Controls.Add(Me.btAll)
        Me.Controls.Add(Me.btRemove)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btAdd)
        Me.Controls.Add(Me.lblComponents)
        Me.Controls.Add(Me.lblActions)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Runtime_Language_Switching_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLanguageSwitching"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Runtime Language Switching"
        CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsClsSupportAction, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsClsLanguageSwitchingCompListItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblActions As System.Windows.Forms.Label
    Friend WithEvents lblComponents As System.Windows.Forms.Label
    Friend WithEvents btHelp As System.Windows.Forms.Button
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btAdd As System.Windows.Forms.Button
    Friend WithEvents btRemove As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents btInvert As System.Windows.Forms.Button
    Friend WithEvents btNone As System.Windows.Forms.Button
    Friend WithEvents bsClsSupportAction As System.Windows.Forms.BindingSource
    Friend WithEvents dgvActions As System.Windows.Forms.DataGridView
    Friend WithEvents dgvComponents As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClsDgvCheckboxColumn1 As clsDgvCheckboxColumn
    Friend WithEvents ClsDgvBooleanColumn1 As clsDgvBooleanColumn
    Friend WithEvents ClsDgvBooleanColumn2 As clsDgvBooleanColumn
    Friend WithEvents ClsDgvBooleanColumn3 As clsDgvBooleanColumn
    Friend WithEvents bsClsLanguageSwitchingCompListItem As System.Windows.Forms.BindingSource
    Friend WithEvents colActionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colActionSelected As clsDgvCheckboxColumn
    Friend WithEvents colActionStatus As clsDgvBooleanTextColumn
    Friend WithEvents colComponentName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colComponentSelected As clsDgvCheckboxColumn
    Friend WithEvents colComponentMlUpdateControls As clsDgvBooleanTextColumn
    Friend WithEvents colComponentAddHandlerStatement As clsDgvBooleanTextColumn
    Friend WithEvents colComponentRemoveHandlerStatement As clsDgvBooleanTextColumn
    Friend WithEvents btAll As System.Windows.Forms.Button
End Class
