<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRescanProject
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents btRescan As System.Windows.Forms.Button
    Friend WithEvents btSelectProject As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents cbDontShowInFuture As System.Windows.Forms.CheckBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btRescan = New System.Windows.Forms.Button()
        Me.btSelectProject = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.cbDontShowInFuture = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btRescan
        '
        Me.btRescan.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btRescan.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btRescan.Location = New System.Drawing.Point(12, 12)
        Me.btRescan.Name = "btRescan"
        Me.btRescan.Size = New System.Drawing.Size(396, 28)
        Me.btRescan.TabIndex = 0
        Me.btRescan.Text = "Rescan"
        '
        'btSelectProject
        '
        Me.btSelectProject.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btSelectProject.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btSelectProject.Location = New System.Drawing.Point(12, 48)
        Me.btSelectProject.Name = "btSelectProject"
        Me.btSelectProject.Size = New System.Drawing.Size(194, 28)
        Me.btSelectProject.TabIndex = 1
        Me.btSelectProject.Text = "Select Project"
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(214, 48)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(194, 28)
        Me.btCancel.TabIndex = 2
        Me.btCancel.Text = "Cancel"
        '
        'cbDontShowInFuture
        '
        Me.cbDontShowInFuture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbDontShowInFuture.Location = New System.Drawing.Point(12, 86)
        Me.cbDontShowInFuture.Name = "cbDontShowInFuture"
        Me.cbDontShowInFuture.Size = New System.Drawing.Size(396, 20)
        Me.cbDontShowInFuture.TabIndex = 3
        Me.cbDontShowInFuture.Text = "Don't show this dialog in future"
        '
        'frmRescanProject
        '
        Me.AcceptButton = Me.btRescan
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(420, 114)
        Me.Controls.Add(Me.cbDontShowInFuture)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btSelectProject)
        Me.Controls.Add(Me.btRescan)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRescanProject"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Multi-Language Support"
        Me.ResumeLayout(False)
    End Sub

End Class
