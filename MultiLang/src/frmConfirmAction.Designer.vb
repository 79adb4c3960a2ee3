<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfirmAction
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblAction As Label
    Friend WithEvents lblString As Label
    Friend WithEvents lblInModule As Label
    Friend WithEvents lblModule As Label
    Friend WithEvents lblPosition As Label
    Friend WithEvents lblAtLine As Label
    Friend WithEvents cmdYes As Button
    Friend WithEvents cmdNo As Button
    Friend WithEvents cmdCancel As Button
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents cmdYesToAll As Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConfirmAction))
        Me.lblAction = New System.Windows.Forms.Label()
        Me.lblString = New System.Windows.Forms.Label()
        Me.lblInModule = New System.Windows.Forms.Label()
        Me.lblModule = New System.Windows.Forms.Label()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.lblAtLine = New System.Windows.Forms.Label()
        Me.cmdYes = New System.Windows.Forms.Button()
        Me.cmdNo = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdYesToAll = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'lblAction
        '
        Me.lblAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAction.Location = New System.Drawing.Point(8, 8)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(536, 20)
        Me.lblAction.TabIndex = 0
        Me.lblAction.Text = "HIDE the string"
        '
        'lblString
        '
        Me.lblString.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblString.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblString.Location = New System.Drawing.Point(6, 24)
        Me.lblString.Name = "lblString"
        Me.lblString.Size = New System.Drawing.Size(536, 72)
        Me.lblString.TabIndex = 1
        '
        'lblInModule
        '
        Me.lblInModule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInModule.Location = New System.Drawing.Point(6, 104)
        Me.lblInModule.Name = "lblInModule"
        Me.lblInModule.Size = New System.Drawing.Size(536, 20)
        Me.lblInModule.TabIndex = 2
        Me.lblInModule.Text = "in module"
        '
        'lblModule
        '
        Me.lblModule.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblModule.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblModule.Location = New System.Drawing.Point(6, 120)
        Me.lblModule.Name = "lblModule"
        Me.lblModule.Size = New System.Drawing.Size(536, 20)
        Me.lblModule.TabIndex = 3
        '
        'lblPosition
        '
        Me.lblPosition.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPosition.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPosition.Location = New System.Drawing.Point(6, 164)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(536, 20)
        Me.lblPosition.TabIndex = 5
        '
        'lblAtLine
        '
        Me.lblAtLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblAtLine.Location = New System.Drawing.Point(6, 148)
        Me.lblAtLine.Name = "lblAtLine"
        Me.lblAtLine.Size = New System.Drawing.Size(536, 20)
        Me.lblAtLine.TabIndex = 4
        Me.lblAtLine.Text = "at line number"
        '
        'cmdYes
        '
        Me.cmdYes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.cmdYes.Location = New System.Drawing.Point(416, 196)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.Size = New System.Drawing.Size(128, 28)
        Me.cmdYes.TabIndex = 6
        Me.cmdYes.Text = "Yes"
        '
        'cmdNo
        '
        Me.cmdNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.cmdNo.Location = New System.Drawing.Point(280, 196)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(128, 28)
        Me.cmdNo.TabIndex = 7
        Me.cmdNo.Text = "No"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(144, 196)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(128, 28)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdYesToAll
        '
        Me.cmdYesToAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdYesToAll.DialogResult = System.Windows.Forms.DialogResult.Ignore
        Me.cmdYesToAll.Location = New System.Drawing.Point(8, 196)
        Me.cmdYesToAll.Name = "cmdYesToAll"
        Me.cmdYesToAll.Size = New System.Drawing.Size(128, 28)
        Me.cmdYesToAll.TabIndex = 9
        Me.cmdYesToAll.Text = "Yes to all"
        '
        'frmConfirmAction
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(548, 229)
        Me.Controls.Add(Me.cmdYesToAll)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.lblPosition)
        Me.Controls.Add(Me.lblAtLine)
        Me.Controls.Add(Me.lblModule)
        Me.Controls.Add(Me.lblInModule)
        Me.Controls.Add(Me.lblString)
        Me.Controls.Add(Me.lblAction)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Filter_using_Regular_Expressions_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmConfirmAction"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Confirm Action"
        Me.ResumeLayout(False)
    End Sub

End Class
