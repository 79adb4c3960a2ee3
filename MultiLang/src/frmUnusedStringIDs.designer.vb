Partial Class frmUnusedStringIDs
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btDelete As System.Windows.Forms.Button
    Friend WithEvents btClose As System.Windows.Forms.Button
    Friend WithEvents btHelp As System.Windows.Forms.Button
    Friend WithEvents ilUpDown As System.Windows.Forms.ImageList
    Friend WithEvents btInvert As System.Windows.Forms.Button
    Friend WithEvents btNone As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents dgvStrings As System.Windows.Forms.DataGridView
    Friend WithEvents colSelected As clsDgvCheckboxColumn
    Friend WithEvents colStringID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Projects As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btAll As System.Windows.Forms.Button

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnusedStringIDs))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btDelete = New System.Windows.Forms.Button()
        Me.btClose = New System.Windows.Forms.Button()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.ilUpDown = New System.Windows.Forms.ImageList(Me.components)
        Me.btInvert = New System.Windows.Forms.Button()
        Me.btNone = New System.Windows.Forms.Button()
        Me.btAll = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.dgvStrings = New System.Windows.Forms.DataGridView()
        Me.colSelected = New MultiLang.clsDgvCheckboxColumn()
        Me.colStringID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colText = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Projects = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.dgvStrings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!)
        Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(677, 32)
        Me.lblTitle.TabIndex = 10
        Me.lblTitle.Text = "Delete unused String IDs"
        '
        'btDelete
        '
        Me.btDelete.AccessibleDescription = ""
        Me.btDelete.AccessibleName = ""
        Me.btDelete.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.btDelete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btDelete.Location = New System.Drawing.Point(8, 316)
        Me.btDelete.Name = "btDelete"
        Me.btDelete.Size = New System.Drawing.Size(677, 32)
        Me.btDelete.TabIndex = 14
        Me.btDelete.Text = "Delete selected String IDs"
        '
        'btClose
        '
        Me.btClose.AccessibleDescription = ""
        Me.btClose.AccessibleName = ""
        Me.btClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btClose.Location = New System.Drawing.Point(605, 356)
        Me.btClose.Name = "btClose"
        Me.btClose.Size = New System.Drawing.Size(80, 28)
        Me.btClose.TabIndex = 13
        Me.btClose.Text = "Close"
        '
        'btHelp
        '
        Me.btHelp.AccessibleDescription = ""
        Me.btHelp.AccessibleName = ""
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btHelp.Location = New System.Drawing.Point(8, 356)
        Me.btHelp.Name = "btHelp"
        Me.btHelp.Size = New System.Drawing.Size(80, 28)
        Me.btHelp.TabIndex = 12
        Me.btHelp.Text = "Help"
        '
        'ilUpDown
        '
        Me.ilUpDown.ImageStream = CType(resources.GetObject("ilUpDown.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilUpDown.TransparentColor = System.Drawing.Color.Red
        Me.ilUpDown.Images.SetKeyName(0, "Up.bmp")
        Me.ilUpDown.Images.SetKeyName(1, "Down.bmp")
        '
        'btInvert
        '
        Me.btInvert.AccessibleDescription = ""
        Me.btInvert.AccessibleName = ""
        Me.btInvert.Image = ProjectResources.ToggleSelection
        Me.btInvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btInvert.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btInvert.Location = New System.Drawing.Point(200, 43)
        Me.btInvert.Name = "btInvert"
        Me.btInvert.Size = New System.Drawing.Size(90, 26)
        Me.btInvert.TabIndex = 17
        Me.btInvert.Text = "Invert"
        '
        'btNone
        '
        Me.btNone.AccessibleDescription = ""
        Me.btNone.AccessibleName = ""
        Me.btNone.Image = ProjectResources.SelectNone
        Me.btNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btNone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btNone.Location = New System.Drawing.Point(104, 43)
        Me.btNone.Name = "btNone"
        Me.btNone.Size = New System.Drawing.Size(90, 26)
        Me.btNone.TabIndex = 16
        Me.btNone.Text = "None"
        '
        'btAll
        '
        Me.btAll.AccessibleDescription = ""
        Me.btAll.AccessibleName = ""
        Me.btAll.Image = ProjectResources.selectall
        Me.btAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btAll.Location = New System.Drawing.Point(8, 43)
        Me.btAll.Name = "btAll"
        Me.btAll.Size = New System.Drawing.Size(90, 26)
        Me.btAll.TabIndex = 15
        Me.btAll.Text = "All"
        '
        'dgvStrings
        '
        Me.dgvStrings.AllowUserToAddRows = False
        Me.dgvStrings.AllowUserToDeleteRows = False
        Me.dgvStrings.AllowUserToResizeRows = False
        Me.dgvStrings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStrings.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvStrings.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvStrings.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStrings.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSelected, Me.colStringID, Me.colText, Me.Projects})
        Me.dgvStrings.Location = New System.Drawing.Point(8, 75)
        Me.dgvStrings.Name = "dgvStrings"
        Me.dgvStrings.RowHeadersVisible = False
        Me.dgvStrings.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvStrings.Size = New System.Drawing.Size(673, 235)
        Me.dgvStrings.TabIndex = 18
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
        'colStringID
        '
        Me.colStringID.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colStringID.DataPropertyName = "ID"
        Me.colStringID.FillWeight = 50.0!
        Me.colStringID.HeaderText = "String ID"
        Me.colStringID.Name = "colStringID"
        Me.colStringID.ReadOnly = True
        '
        'colText
        '
        Me.colText.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colText.DataPropertyName = "Text"
        Me.colText.HeaderText = "Text"
        Me.colText.Name = "colText"
        Me.colText.ReadOnly = True
        '
        'Projects
        '
        Me.Projects.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Projects.DataPropertyName = "Projects"
        Me.Projects.HeaderText = "Projects"
        Me.Projects.Name = "Projects"
        Me.Projects.ReadOnly = True
        '
        'frmUnusedStringIDs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(693, 392)
        Me.Controls.Add(Me.dgvStrings)
        Me.Controls.Add(Me.btInvert)
        Me.Controls.Add(Me.btNone)
        Me.Controls.Add(Me.btAll)
        Me.Controls.Add(Me.btDelete)
        Me.Controls.Add(Me.btClose)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.lblTitle)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Delete_Unused_String_IDs_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "frmUnusedStringIDs"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Unused String IDs"
        CType(Me.dgvStrings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
