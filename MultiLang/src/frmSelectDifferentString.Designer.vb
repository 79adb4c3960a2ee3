<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectDifferentString
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblComponent As System.Windows.Forms.Label
    Friend WithEvents lvStrings As System.Windows.Forms.ListView
    Friend WithEvents colStringId As System.Windows.Forms.ColumnHeader
    Friend WithEvents colText As System.Windows.Forms.ColumnHeader
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblComponent = New System.Windows.Forms.Label()
        Me.lvStrings = New System.Windows.Forms.ListView()
        Me.colStringId = New System.Windows.Forms.ColumnHeader()
        Me.colText = New System.Windows.Forms.ColumnHeader()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblComponent
        '
        Me.lblComponent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblComponent.Location = New System.Drawing.Point(12, 9)
        Me.lblComponent.Name = "lblComponent"
        Me.lblComponent.Size = New System.Drawing.Size(496, 20)
        Me.lblComponent.TabIndex = 0
        '
        'lvStrings
        '
        Me.lvStrings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvStrings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStringId, Me.colText})
        Me.lvStrings.FullRowSelect = True
        Me.lvStrings.HideSelection = False
        Me.lvStrings.Location = New System.Drawing.Point(12, 32)
        Me.lvStrings.MultiSelect = False
        Me.lvStrings.Name = "lvStrings"
        Me.lvStrings.Size = New System.Drawing.Size(496, 320)
        Me.lvStrings.TabIndex = 1
        Me.lvStrings.View = System.Windows.Forms.View.Details
        '
        'colStringId
        '
        Me.colStringId.Text = "String ID"
        Me.colStringId.Width = 70
        '
        'colText
        '
        Me.colText.Text = "Original Text"
        Me.colText.Width = 400
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Location = New System.Drawing.Point(352, 362)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 26)
        Me.btOK.TabIndex = 2
        Me.btOK.Text = "OK"
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(433, 362)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 26)
        Me.btCancel.TabIndex = 3
        Me.btCancel.Text = "Cancel"
        '
        'frmSelectDifferentString
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(520, 400)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lvStrings)
        Me.Controls.Add(Me.lblComponent)
        Me.MinimizeBox = False
        Me.Name = "frmSelectDifferentString"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select a different String ID"
        Me.ResumeLayout(False)
    End Sub

End Class
