Partial Class ctlFileName
	Inherits System.Windows.Forms.UserControl

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not ( components Is Nothing ) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose( disposing )
	End Sub
	Friend WithEvents btBrowse As System.Windows.Forms.Button
	Friend WithEvents txtFileName As System.Windows.Forms.TextBox

	Friend WithEvents dlgFile As System.Windows.Forms.OpenFileDialog
	Private components As System.ComponentModel.IContainer
	<DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.btBrowse = New System.Windows.Forms.Button()
		Me.txtFileName = New System.Windows.Forms.TextBox()
		Me.dlgFile = New System.Windows.Forms.OpenFileDialog()
		Me.SuspendLayout()
		'
		'btBrowse
		'
		Me.btBrowse.Anchor = ((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
		 Or System.Windows.Forms.AnchorStyles.Right)
		Me.btBrowse.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.btBrowse.Location = New System.Drawing.Point(319, -1)
		Me.btBrowse.Margin = New System.Windows.Forms.Padding(0)
		Me.btBrowse.Name = "btBrowse"
		Me.btBrowse.Size = New System.Drawing.Size(24, 22)
		Me.btBrowse.TabIndex = 9
		Me.btBrowse.Text = "..."
		'
		'txtFileName
		'
		Me.txtFileName.Anchor = (((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
		 Or System.Windows.Forms.AnchorStyles.Left) _
		 Or System.Windows.Forms.AnchorStyles.Right)
		Me.txtFileName.Location = New System.Drawing.Point(0, 0)
		Me.txtFileName.Name = "txtFileName"
		Me.txtFileName.Size = New System.Drawing.Size(319, 20)
		Me.txtFileName.TabIndex = 8
		'
		'ctlFileName
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.Controls.Add(Me.txtFileName)
		Me.Controls.Add(Me.btBrowse)
		Me.Name = "ctlFileName"
		Me.Size = New System.Drawing.Size(344, 20)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
