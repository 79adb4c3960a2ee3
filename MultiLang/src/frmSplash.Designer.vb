<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSplash
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSplash))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.tmrUnload = New System.Windows.Forms.Timer(Me.components)
        Me.lblCompanyLicense = New System.Windows.Forms.Label()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.lblDevelopers = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(543, 167)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Verdana", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblTitle.Location = New System.Drawing.Point(12, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(486, 25)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "Multi-Language for Visual Studio"
        '
        'tmrUnload
        '
        '
        'lblCompanyLicense
        '
        Me.lblCompanyLicense.AutoSize = True
        Me.lblCompanyLicense.BackColor = System.Drawing.Color.Transparent
        Me.lblCompanyLicense.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.lblCompanyLicense.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblCompanyLicense.Location = New System.Drawing.Point(12, 71)
        Me.lblCompanyLicense.Name = "lblCompanyLicense"
        Me.lblCompanyLicense.Size = New System.Drawing.Size(211, 23)
        Me.lblCompanyLicense.TabIndex = 2
        Me.lblCompanyLicense.Text = "Company License for"
        '
        'lblCompanyName
        '
        Me.lblCompanyName.AutoSize = True
        Me.lblCompanyName.BackColor = System.Drawing.Color.Transparent
        Me.lblCompanyName.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.lblCompanyName.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblCompanyName.Location = New System.Drawing.Point(12, 96)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(52, 23)
        Me.lblCompanyName.TabIndex = 4
        Me.lblCompanyName.Text = "Fred"
        '
        'lblDevelopers
        '
        Me.lblDevelopers.AutoSize = True
        Me.lblDevelopers.BackColor = System.Drawing.Color.Transparent
        Me.lblDevelopers.Font = New System.Drawing.Font("Verdana", 14.25!)
        Me.lblDevelopers.ForeColor = System.Drawing.Color.MidnightBlue
        Me.lblDevelopers.Location = New System.Drawing.Point(12, 120)
        Me.lblDevelopers.Name = "lblDevelopers"
        Me.lblDevelopers.Size = New System.Drawing.Size(384, 23)
        Me.lblDevelopers.TabIndex = 3
        Me.lblDevelopers.Text = "on the basis of 32 software developers"
        '
        'frmSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(543, 167)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.lblDevelopers)
        Me.Controls.Add(Me.lblCompanyLicense)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSplash"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frmSplash"
        Me.TopMost = True
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents tmrUnload As System.Windows.Forms.Timer
    Friend WithEvents lblCompanyLicense As System.Windows.Forms.Label
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents lblDevelopers As System.Windows.Forms.Label
End Class
