<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRemoveSupportAllProjects
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRemoveSupportAllProjects))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.dgvActions = New System.Windows.Forms.DataGridView()
        Me.ActionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Selected = New MultiLang.clsDgvCheckboxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClsDgvCheckboxColumn1 = New MultiLang.clsDgvCheckboxColumn()
        CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Image = CType(resources.GetObject("btCancel.Image"), System.Drawing.Image)
        Me.btCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btCancel.Location = New System.Drawing.Point(519, 366)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(96, 30)
        Me.btCancel.TabIndex = 43
        Me.btCancel.Text = "Cancel"
        Me.btCancel.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.Image = CType(resources.GetObject("btOK.Image"), System.Drawing.Image)
        Me.btOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btOK.Location = New System.Drawing.Point(621, 366)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(96, 30)
        Me.btOK.TabIndex = 42
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'dgvActions
        '
        Me.dgvActions.AllowUserToAddRows = False
        Me.dgvActions.AllowUserToDeleteRows = False
        Me.dgvActions.AllowUserToOrderColumns = True
        Me.dgvActions.AllowUserToResizeRows = False
        Me.dgvActions.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvActions.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvActions.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvActions.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvActions.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ActionName, Me.Selected})
        Me.dgvActions.Location = New System.Drawing.Point(12, 12)
        Me.dgvActions.Name = "dgvActions"
        Me.dgvActions.RowHeadersVisible = False
        Me.dgvActions.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvActions.Size = New System.Drawing.Size(705, 348)
        Me.dgvActions.TabIndex = 44
        Me.dgvActions.VirtualMode = True
        '
        'ActionName
        '
        Me.ActionName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ActionName.HeaderText = "Action"
        Me.ActionName.Name = "ActionName"
        Me.ActionName.ReadOnly = True
        '
        'Selected
        '
        Me.Selected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Selected.FillWeight = 25.0!
        Me.Selected.HeaderText = "Selected"
        Me.Selected.ImageChecked = CType(resources.GetObject("Selected.ImageChecked"), System.Drawing.Icon)
        Me.Selected.ImageUnchecked = CType(resources.GetObject("Selected.ImageUnchecked"), System.Drawing.Icon)
        Me.Selected.Name = "Selected"
        Me.Selected.ShowRightBorder = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Action"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'ClsDgvCheckboxColumn1
        '
        Me.ClsDgvCheckboxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvCheckboxColumn1.FillWeight = 25.0!
        Me.ClsDgvCheckboxColumn1.HeaderText = "Selected"
        Me.ClsDgvCheckboxColumn1.ImageChecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageChecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn1.ImageUnchecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageUnchecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn1.Name = "ClsDgvCheckboxColumn1"
        Me.ClsDgvCheckboxColumn1.ShowRightBorder = True
        '
        'frmRemoveSupportAllProjects
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(729, 408)
        Me.Controls.Add(Me.dgvActions)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRemoveSupportAllProjects"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Remove Multi-Language Support - All Projects"
        CType(Me.dgvActions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents dgvActions As System.Windows.Forms.DataGridView
    Friend WithEvents ActionName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Selected As clsDgvCheckboxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClsDgvCheckboxColumn1 As clsDgvCheckboxColumn
End Class
