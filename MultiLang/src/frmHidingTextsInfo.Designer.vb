<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHidingTextsInfo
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
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.optHideLineWithComment = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optHideWithDoubleBrackets = New System.Windows.Forms.RadioButton()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.cbDontShowAgain = New System.Windows.Forms.CheckBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(12, 9)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(550, 40)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "Different ways to hide texts"
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(13, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(549, 51)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "New in version 6.01." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Multi-language supports two different wa" & _
    "ys to hide texts in the program source code." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'optHideLineWithComment
        '
        Me.optHideLineWithComment.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optHideLineWithComment.Location = New System.Drawing.Point(16, 103)
        Me.optHideLineWithComment.Name = "optHideLineWithComment"
        Me.optHideLineWithComment.Size = New System.Drawing.Size(542, 28)
        Me.optHideLineWithComment.TabIndex = 4
        Me.optHideLineWithComment.TabStop = True
        Me.optHideLineWithComment.Text = "Add the comment MLHIDE to the end of the line, for example:"
        Me.optHideLineWithComment.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(32, 134)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(498, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Query = ""SELECT * FROM MyTable"" ;           //MLHIDE"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Courier New", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(32, 189)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(498, 21)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Path.Combine ( LogDirectory, ((""MyApp.log"")) ) ;"
        '
        'optHideWithDoubleBrackets
        '
        Me.optHideWithDoubleBrackets.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optHideWithDoubleBrackets.Location = New System.Drawing.Point(16, 158)
        Me.optHideWithDoubleBrackets.Name = "optHideWithDoubleBrackets"
        Me.optHideWithDoubleBrackets.Size = New System.Drawing.Size(542, 28)
        Me.optHideWithDoubleBrackets.TabIndex = 6
        Me.optHideWithDoubleBrackets.TabStop = True
        Me.optHideWithDoubleBrackets.Text = "Enclose the text in double brackets, for example:"
        Me.optHideWithDoubleBrackets.UseVisualStyleBackColor = True
        '
        'btHelp
        '
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btHelp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btHelp.Location = New System.Drawing.Point(12, 272)
        Me.btHelp.Name = "btHelp"
        Me.btHelp.Size = New System.Drawing.Size(238, 39)
        Me.btHelp.TabIndex = 8
        Me.btHelp.Text = "Read more in the Help File"
        Me.btHelp.UseVisualStyleBackColor = True
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btOK.Location = New System.Drawing.Point(419, 272)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(143, 39)
        Me.btOK.TabIndex = 9
        Me.btOK.Text = "OK"
        Me.btOK.UseVisualStyleBackColor = True
        '
        'cbDontShowAgain
        '
        Me.cbDontShowAgain.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbDontShowAgain.Location = New System.Drawing.Point(16, 245)
        Me.cbDontShowAgain.Name = "cbDontShowAgain"
        Me.cbDontShowAgain.Size = New System.Drawing.Size(215, 21)
        Me.cbDontShowAgain.TabIndex = 13
        Me.cbDontShowAgain.Text = "Don't show again"
        Me.cbDontShowAgain.UseVisualStyleBackColor = True
        '
        'frmHidingTextsInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(574, 323)
        Me.Controls.Add(Me.cbDontShowAgain)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.optHideWithDoubleBrackets)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.optHideLineWithComment)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        HelpProvider1.SetHelpKeyword(Me, "Hiding_Lines_in_the_Source_Code.htm")
        HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "frmHidingTextsInfo"
        HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Info about hiding texts"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitle As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents optHideLineWithComment As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents optHideWithDoubleBrackets As RadioButton
    Friend WithEvents btHelp As Button
    Friend WithEvents btOK As Button
    Friend WithEvents cbDontShowAgain As CheckBox
    Friend WithEvents HelpProvider1 As HelpProvider
End Class
