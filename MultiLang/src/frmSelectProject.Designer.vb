Partial Class frmSelectProject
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
	Friend WithEvents lstProjects As System.Windows.Forms.ListBox
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents btHelp As System.Windows.Forms.Button
	Friend WithEvents btCancel As System.Windows.Forms.Button
	Friend WithEvents btOK As System.Windows.Forms.Button
	Friend WithEvents cbDontShowInFuture As System.Windows.Forms.CheckBox
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectProject))
		Me.lblTitle = New System.Windows.Forms.Label
		Me.lstProjects = New System.Windows.Forms.ListBox
		Me.Panel1 = New System.Windows.Forms.Panel
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.btHelp = New System.Windows.Forms.Button
		Me.btCancel = New System.Windows.Forms.Button
		Me.btOK = New System.Windows.Forms.Button
		Me.cbDontShowInFuture = New System.Windows.Forms.CheckBox
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		'
		'lblTitle
		'
		Me.lblTitle.AccessibleDescription = ""
		Me.lblTitle.AccessibleName = ""
		Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 18.0!)
		Me.HelpProvider1.SetHelpKeyword(Me.lblTitle, "")
		Me.HelpProvider1.SetHelpString(Me.lblTitle, "")
		Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblTitle.Location = New System.Drawing.Point(207, 7)
		Me.lblTitle.Name = "lblTitle"
		Me.HelpProvider1.SetShowHelp(Me.lblTitle, False)
		Me.lblTitle.Size = New System.Drawing.Size(356, 35)
		Me.lblTitle.TabIndex = 0
		Me.lblTitle.Text = "Select Project"
		'
		'lstProjects
		'
		Me.lstProjects.AccessibleDescription = ""
		Me.lstProjects.AccessibleName = ""
		Me.lstProjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.lstProjects.FormattingEnabled = True
		Me.HelpProvider1.SetHelpKeyword(Me.lstProjects, "")
		Me.HelpProvider1.SetHelpString(Me.lstProjects, "")
		Me.lstProjects.IntegralHeight = False
		Me.lstProjects.Location = New System.Drawing.Point(207, 49)
		Me.lstProjects.Name = "lstProjects"
		Me.HelpProvider1.SetShowHelp(Me.lstProjects, False)
		Me.lstProjects.Size = New System.Drawing.Size(356, 197)
		Me.lstProjects.TabIndex = 1
		'
		'Panel1
		'
		Me.Panel1.AccessibleDescription = ""
		Me.Panel1.AccessibleName = ""
		Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Panel1.BackColor = System.Drawing.SystemColors.Info
		Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Panel1.Controls.Add(Me.Label4)
		Me.Panel1.Controls.Add(Me.Label3)
		Me.Panel1.Controls.Add(Me.Label2)
		Me.Panel1.Controls.Add(Me.Label1)
		Me.HelpProvider1.SetHelpKeyword(Me.Panel1, "")
		Me.HelpProvider1.SetHelpString(Me.Panel1, "")
		Me.Panel1.Location = New System.Drawing.Point(7, 7)
		Me.Panel1.Name = "Panel1"
		Me.HelpProvider1.SetShowHelp(Me.Panel1, False)
		Me.Panel1.Size = New System.Drawing.Size(193, 302)
		Me.Panel1.TabIndex = 2
		'
		'Label4
		'
		Me.Label4.AccessibleDescription = ""
		Me.Label4.AccessibleName = ""
		Me.HelpProvider1.SetHelpKeyword(Me.Label4, "")
		Me.HelpProvider1.SetHelpString(Me.Label4, "")
		Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label4.Location = New System.Drawing.Point(7, 215)
		Me.Label4.Name = "Label4"
		Me.HelpProvider1.SetShowHelp(Me.Label4, False)
		Me.Label4.Size = New System.Drawing.Size(176, 69)
		Me.Label4.TabIndex = 3
		Me.Label4.Text = "You can select a different project at any time in the drop down list at the top o" & _
			"f Multi-Language for Visual Studio's window."
		'
		'Label3
		'
		Me.Label3.AccessibleDescription = ""
		Me.Label3.AccessibleName = ""
		Me.HelpProvider1.SetHelpKeyword(Me.Label3, "")
		Me.HelpProvider1.SetHelpString(Me.Label3, "")
		Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label3.Location = New System.Drawing.Point(7, 153)
		Me.Label3.Name = "Label3"
		Me.HelpProvider1.SetShowHelp(Me.Label3, False)
		Me.Label3.Size = New System.Drawing.Size(176, 58)
		Me.Label3.TabIndex = 2
		Me.Label3.Text = "The information it gathers will be stored in a project database file."
		'
		'Label2
		'
		Me.Label2.AccessibleDescription = ""
		Me.Label2.AccessibleName = ""
		Me.HelpProvider1.SetHelpKeyword(Me.Label2, "")
		Me.HelpProvider1.SetHelpString(Me.Label2, "")
		Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label2.Location = New System.Drawing.Point(7, 69)
		Me.Label2.Name = "Label2"
		Me.HelpProvider1.SetShowHelp(Me.Label2, False)
		Me.Label2.Size = New System.Drawing.Size(176, 80)
		Me.Label2.TabIndex = 1
		Me.Label2.Text = "When you select a project, Multi-Language will scan the controls and the source c" & _
			"ode of the project for strings."
		'
		'Label1
		'
		Me.Label1.AccessibleDescription = ""
		Me.Label1.AccessibleName = ""
		Me.HelpProvider1.SetHelpKeyword(Me.Label1, "")
		Me.HelpProvider1.SetHelpString(Me.Label1, "")
		Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label1.Location = New System.Drawing.Point(7, 10)
		Me.Label1.Name = "Label1"
		Me.HelpProvider1.SetShowHelp(Me.Label1, False)
		Me.Label1.Size = New System.Drawing.Size(176, 56)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Multi-Language for Visual Studio always works with a single project."
		'
		'btHelp
		'
		Me.btHelp.AccessibleDescription = ""
		Me.btHelp.AccessibleName = ""
		Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.HelpProvider1.SetHelpKeyword(Me.btHelp, "")
		Me.HelpProvider1.SetHelpString(Me.btHelp, "")
		Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.btHelp.Location = New System.Drawing.Point(207, 253)
		Me.btHelp.Name = "btHelp"
		Me.HelpProvider1.SetShowHelp(Me.btHelp, False)
		Me.btHelp.Size = New System.Drawing.Size(90, 28)
		Me.btHelp.TabIndex = 3
		Me.btHelp.Text = "Help"
		'
		'btCancel
		'
		Me.btCancel.AccessibleDescription = ""
		Me.btCancel.AccessibleName = ""
		Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.HelpProvider1.SetHelpKeyword(Me.btCancel, "")
		Me.HelpProvider1.SetHelpString(Me.btCancel, "")
		Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.btCancel.Location = New System.Drawing.Point(367, 253)
		Me.btCancel.Name = "btCancel"
		Me.HelpProvider1.SetShowHelp(Me.btCancel, False)
		Me.btCancel.Size = New System.Drawing.Size(90, 28)
		Me.btCancel.TabIndex = 4
		Me.btCancel.Text = "Cancel"
		'
		'btOK
		'
		Me.btOK.AccessibleDescription = ""
		Me.btOK.AccessibleName = ""
		Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.HelpProvider1.SetHelpKeyword(Me.btOK, "")
		Me.HelpProvider1.SetHelpString(Me.btOK, "")
		Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.btOK.Location = New System.Drawing.Point(473, 253)
		Me.btOK.Name = "btOK"
		Me.HelpProvider1.SetShowHelp(Me.btOK, False)
		Me.btOK.Size = New System.Drawing.Size(90, 28)
		Me.btOK.TabIndex = 5
		Me.btOK.Text = "OK"
		'
		'cbDontShowInFuture
		'
		Me.cbDontShowInFuture.AccessibleDescription = ""
		Me.cbDontShowInFuture.AccessibleName = ""
		Me.cbDontShowInFuture.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.HelpProvider1.SetHelpKeyword(Me.cbDontShowInFuture, "")
		Me.HelpProvider1.SetHelpString(Me.cbDontShowInFuture, "")
		Me.cbDontShowInFuture.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cbDontShowInFuture.Location = New System.Drawing.Point(207, 291)
		Me.cbDontShowInFuture.Name = "cbDontShowInFuture"
		Me.HelpProvider1.SetShowHelp(Me.cbDontShowInFuture, False)
		Me.cbDontShowInFuture.Size = New System.Drawing.Size(356, 18)
		Me.cbDontShowInFuture.TabIndex = 6
		Me.cbDontShowInFuture.Text = "Don't show this dialog in future"
		'
		'HelpProvider1
		'
		Me.HelpProvider1.HelpNamespace = ""
		'
		'frmSelectProject
		'
		Me.AcceptButton = Me.btOK
		Me.AccessibleDescription = ""
		Me.AccessibleName = ""
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.btCancel
		Me.ClientSize = New System.Drawing.Size(569, 315)
		Me.Controls.Add(Me.cbDontShowInFuture)
		Me.Controls.Add(Me.btOK)
		Me.Controls.Add(Me.btCancel)
		Me.Controls.Add(Me.btHelp)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.lstProjects)
		Me.Controls.Add(Me.lblTitle)
		Me.HelpProvider1.SetHelpKeyword(Me, "The_Select_Project_Dialog.htm")
		Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
		Me.HelpProvider1.SetHelpString(Me, "")
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSelectProject"
		Me.HelpProvider1.SetShowHelp(Me, True)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Multi-Language Support"
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
