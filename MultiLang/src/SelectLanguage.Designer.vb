<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectLanguage
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lstLanguages As System.Windows.Forms.ListBox
    Friend WithEvents cbDontShowInFuture As System.Windows.Forms.CheckBox
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstLanguages = New System.Windows.Forms.ListBox()
        Me.cbDontShowInFuture = New System.Windows.Forms.CheckBox()
        Me.btOK = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstLanguages
        '
        Me.lstLanguages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstLanguages.FormattingEnabled = True
        Me.lstLanguages.IntegralHeight = False
        Me.lstLanguages.Location = New System.Drawing.Point(12, 12)
        Me.lstLanguages.Name = "lstLanguages"
        Me.lstLanguages.Size = New System.Drawing.Size(276, 134)
        Me.lstLanguages.TabIndex = 0
        '
        'cbDontShowInFuture
        '
        Me.cbDontShowInFuture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbDontShowInFuture.Location = New System.Drawing.Point(12, 156)
        Me.cbDontShowInFuture.Name = "cbDontShowInFuture"
        Me.cbDontShowInFuture.Size = New System.Drawing.Size(276, 24)
        Me.cbDontShowInFuture.TabIndex = 1
        Me.cbDontShowInFuture.Text = "Don't show this dialog in future"
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Location = New System.Drawing.Point(132, 192)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(75, 26)
        Me.btOK.TabIndex = 2
        Me.btOK.Text = "OK"
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Location = New System.Drawing.Point(213, 192)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(75, 26)
        Me.btCancel.TabIndex = 3
        Me.btCancel.Text = "Cancel"
        '
        'SelectLanguage
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btCancel
        Me.ClientSize = New System.Drawing.Size(300, 230)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.cbDontShowInFuture)
        Me.Controls.Add(Me.lstLanguages)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectLanguage"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Language"
        Me.ResumeLayout(False)
    End Sub

End Class
