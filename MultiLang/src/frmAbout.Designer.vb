<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents lblLicensedUser As System.Windows.Forms.Label
    Friend WithEvents lblLicenseCount As System.Windows.Forms.Label
    Friend WithEvents btUsers As System.Windows.Forms.Button
    Friend WithEvents btLicenseDialog As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbout))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.btLicenseDialog = New System.Windows.Forms.Button()
        Me.btUsers = New System.Windows.Forms.Button()
        Me.lblLicenseCount = New System.Windows.Forms.Label()
        Me.lblLicensedUser = New System.Windows.Forms.Label()
        Me.btOK = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.lblVersion)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(7, 7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, False)
        Me.GroupBox1.Size = New System.Drawing.Size(266, 100)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'lblVersion
        '
        Me.lblVersion.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVersion.Location = New System.Drawing.Point(7, 69)
        Me.lblVersion.Name = "lblVersion"
        Me.HelpProvider1.SetShowHelp(Me.lblVersion, False)
        Me.lblVersion.Size = New System.Drawing.Size(253, 18)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "Version xxx"
        '
        'Label2
        '
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(7, 35)
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, False)
        Me.Label2.Size = New System.Drawing.Size(253, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "for VisualStudio"
        '
        'Label1
        '
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(7, 16)
        Me.Label1.Name = "Label1"
        Me.HelpProvider1.SetShowHelp(Me.Label1, False)
        Me.Label1.Size = New System.Drawing.Size(253, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Multi-Language Support"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.LinkLabel1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 114)
        Me.GroupBox2.Name = "GroupBox2"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, False)
        Me.GroupBox2.Size = New System.Drawing.Size(266, 62)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!)
        Me.LinkLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LinkLabel1.LinkArea = New System.Windows.Forms.LinkArea(0, 15)
        Me.LinkLabel1.Location = New System.Drawing.Point(7, 35)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.HelpProvider1.SetShowHelp(Me.LinkLabel1, False)
        Me.LinkLabel1.Size = New System.Drawing.Size(253, 17)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "www.Solritec.com"
        '
        'Label4
        '
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(7, 16)
        Me.Label4.Name = "Label4"
        Me.HelpProvider1.SetShowHelp(Me.Label4, False)
        Me.Label4.Size = New System.Drawing.Size(250, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Copyright 2003, 2023 Ixsafen Solritec"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.btLicenseDialog)
        Me.GroupBox3.Controls.Add(Me.btUsers)
        Me.GroupBox3.Controls.Add(Me.lblLicenseCount)
        Me.GroupBox3.Controls.Add(Me.lblLicensedUser)
        Me.GroupBox3.Location = New System.Drawing.Point(283, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, False)
        Me.GroupBox3.Size = New System.Drawing.Size(272, 169)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        '
        'btLicenseDialog
        '
        Me.btLicenseDialog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btLicenseDialog.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btLicenseDialog.Location = New System.Drawing.Point(7, 132)
        Me.btLicenseDialog.Name = "btLicenseDialog"
        Me.HelpProvider1.SetShowHelp(Me.btLicenseDialog, False)
        Me.btLicenseDialog.Size = New System.Drawing.Size(258, 24)
        Me.btLicenseDialog.TabIndex = 3
        Me.btLicenseDialog.Text = "License"
        '
        'btUsers
        '
        Me.btUsers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btUsers.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btUsers.Location = New System.Drawing.Point(7, 97)
        Me.btUsers.Name = "btUsers"
        Me.HelpProvider1.SetShowHelp(Me.btUsers, False)
        Me.btUsers.Size = New System.Drawing.Size(258, 24)
        Me.btUsers.TabIndex = 2
        Me.btUsers.Text = "Show Users"
        '
        'lblLicenseCount
        '
        Me.lblLicenseCount.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLicenseCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLicenseCount.Location = New System.Drawing.Point(7, 73)
        Me.lblLicenseCount.Name = "lblLicenseCount"
        Me.HelpProvider1.SetShowHelp(Me.lblLicenseCount, False)
        Me.lblLicenseCount.Size = New System.Drawing.Size(258, 17)
        Me.lblLicenseCount.TabIndex = 1
        Me.lblLicenseCount.Text = "0 Licenses"
        '
        'lblLicensedUser
        '
        Me.lblLicensedUser.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLicensedUser.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLicensedUser.Location = New System.Drawing.Point(7, 16)
        Me.lblLicensedUser.Name = "lblLicensedUser"
        Me.HelpProvider1.SetShowHelp(Me.lblLicensedUser, False)
        Me.lblLicensedUser.Size = New System.Drawing.Size(258, 52)
        Me.lblLicensedUser.TabIndex = 0
        Me.lblLicensedUser.Text = "Licensed to"
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(458, 183)
        Me.btOK.Name = "btOK"
        Me.HelpProvider1.SetShowHelp(Me.btOK, False)
        Me.btOK.Size = New System.Drawing.Size(94, 28)
        Me.btOK.TabIndex = 3
        Me.btOK.Text = "OK"
        '
        'frmAbout
        '
        Me.AcceptButton = Me.btOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(561, 221)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.HelpProvider1.SetHelpKeyword(Me, "Introducing_the_Multi-Language_Add-In_for_VisualStudio.NET.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About Multi-Language for Visual Studio"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
