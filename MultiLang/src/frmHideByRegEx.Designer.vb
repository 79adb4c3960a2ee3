Partial Friend Class frmHideByRegEx
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblRegExCaption As System.Windows.Forms.Label
    Friend WithEvents cboRegEx As System.Windows.Forms.ComboBox
    Friend WithEvents frameAction As System.Windows.Forms.GroupBox
    Friend WithEvents frameSearch As System.Windows.Forms.GroupBox
    Friend WithEvents optHide As System.Windows.Forms.RadioButton
    Friend WithEvents optShow As System.Windows.Forms.RadioButton
    Friend WithEvents optSelect As System.Windows.Forms.RadioButton
    Friend WithEvents optUnselect As System.Windows.Forms.RadioButton
    Friend WithEvents optCodeLine As System.Windows.Forms.RadioButton
    Friend WithEvents optString As System.Windows.Forms.RadioButton
    Friend WithEvents chkCaseSensitive As System.Windows.Forms.CheckBox
    Friend WithEvents chkFullString As System.Windows.Forms.CheckBox
    Friend WithEvents chkPrompted As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmHideByRegEx))
        Me.lblRegExCaption = New System.Windows.Forms.Label()
        Me.cboRegEx = New System.Windows.Forms.ComboBox()
        Me.frameAction = New System.Windows.Forms.GroupBox()
        Me.optUnselect = New System.Windows.Forms.RadioButton()
        Me.optSelect = New System.Windows.Forms.RadioButton()
        Me.optShow = New System.Windows.Forms.RadioButton()
        Me.optHide = New System.Windows.Forms.RadioButton()
        Me.frameSearch = New System.Windows.Forms.GroupBox()
        Me.optString = New System.Windows.Forms.RadioButton()
        Me.optCodeLine = New System.Windows.Forms.RadioButton()
        Me.chkCaseSensitive = New System.Windows.Forms.CheckBox()
        Me.chkFullString = New System.Windows.Forms.CheckBox()
        Me.chkPrompted = New System.Windows.Forms.CheckBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.frameAction.SuspendLayout()
        Me.frameSearch.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblRegExCaption
        '
        Me.lblRegExCaption.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRegExCaption.Location = New System.Drawing.Point(8, 8)
        Me.lblRegExCaption.Name = "lblRegExCaption"
        Me.lblRegExCaption.Size = New System.Drawing.Size(504, 16)
        Me.lblRegExCaption.TabIndex = 0
        Me.lblRegExCaption.Text = "Search string using regular expressions"
        '
        'cboRegEx
        '
        Me.cboRegEx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboRegEx.Location = New System.Drawing.Point(8, 24)
        Me.cboRegEx.Name = "cboRegEx"
        Me.cboRegEx.Size = New System.Drawing.Size(504, 21)
        Me.cboRegEx.TabIndex = 1
        '
        'frameAction
        '
        Me.frameAction.Controls.Add(Me.optUnselect)
        Me.frameAction.Controls.Add(Me.optSelect)
        Me.frameAction.Controls.Add(Me.optShow)
        Me.frameAction.Controls.Add(Me.optHide)
        Me.frameAction.ForeColor = System.Drawing.Color.Black
        Me.frameAction.Location = New System.Drawing.Point(8, 56)
        Me.frameAction.Name = "frameAction"
        Me.frameAction.Size = New System.Drawing.Size(248, 120)
        Me.frameAction.TabIndex = 2
        Me.frameAction.TabStop = False
        Me.frameAction.Text = "Action"
        '
        'optUnselect
        '
        Me.optUnselect.Location = New System.Drawing.Point(12, 92)
        Me.optUnselect.Name = "optUnselect"
        Me.optUnselect.Size = New System.Drawing.Size(228, 20)
        Me.optUnselect.TabIndex = 3
        Me.optUnselect.Text = "DESELECT string for translaton"
        '
        'optSelect
        '
        Me.optSelect.Location = New System.Drawing.Point(12, 68)
        Me.optSelect.Name = "optSelect"
        Me.optSelect.Size = New System.Drawing.Size(228, 20)
        Me.optSelect.TabIndex = 2
        Me.optSelect.Text = "SELECT string for translation"
        '
        'optShow
        '
        Me.optShow.Location = New System.Drawing.Point(12, 44)
        Me.optShow.Name = "optShow"
        Me.optShow.Size = New System.Drawing.Size(228, 20)
        Me.optShow.TabIndex = 1
        Me.optShow.Text = "SHOW the source code string"
        '
        'optHide
        '
        Me.optHide.Location = New System.Drawing.Point(12, 20)
        Me.optHide.Name = "optHide"
        Me.optHide.Size = New System.Drawing.Size(228, 20)
        Me.optHide.TabIndex = 0
        Me.optHide.Text = "HIDE the source code string "
        '
        'frameSearch
        '
        Me.frameSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameSearch.Controls.Add(Me.optString)
        Me.frameSearch.Controls.Add(Me.optCodeLine)
        Me.frameSearch.ForeColor = System.Drawing.Color.Black
        Me.frameSearch.Location = New System.Drawing.Point(264, 56)
        Me.frameSearch.Name = "frameSearch"
        Me.frameSearch.Size = New System.Drawing.Size(248, 120)
        Me.frameSearch.TabIndex = 3
        Me.frameSearch.TabStop = False
        Me.frameSearch.Text = "Compare to"
        '
        'optString
        '
        Me.optString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optString.Location = New System.Drawing.Point(12, 20)
        Me.optString.Name = "optString"
        Me.optString.Size = New System.Drawing.Size(228, 20)
        Me.optString.TabIndex = 2
        Me.optString.Text = "String only"
        '
        'optCodeLine
        '
        Me.optCodeLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left)  _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optCodeLine.Location = New System.Drawing.Point(12, 44)
        Me.optCodeLine.Name = "optCodeLine"
        Me.optCodeLine.Size = New System.Drawing.Size(228, 20)
        Me.optCodeLine.TabIndex = 1
        Me.optCodeLine.Text = "Source code line"
        '
        'chkCaseSensitive
        '
        Me.chkCaseSensitive.Location = New System.Drawing.Point(20, 188)
        Me.chkCaseSensitive.Name = "chkCaseSensitive"
        Me.chkCaseSensitive.Size = New System.Drawing.Size(224, 20)
        Me.chkCaseSensitive.TabIndex = 4
        Me.chkCaseSensitive.Text = "Case Sensitive"
        '
        'chkFullString
        '
        Me.chkFullString.Location = New System.Drawing.Point(20, 212)
        Me.chkFullString.Name = "chkFullString"
        Me.chkFullString.Size = New System.Drawing.Size(224, 20)
        Me.chkFullString.TabIndex = 5
        Me.chkFullString.Text = "Full string only"
        '
        'chkPrompted
        '
        Me.chkPrompted.Location = New System.Drawing.Point(20, 256)
        Me.chkPrompted.Name = "chkPrompted"
        Me.chkPrompted.Size = New System.Drawing.Size(224, 20)
        Me.chkPrompted.TabIndex = 6
        Me.chkPrompted.Text = "Prompted"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(408, 268)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(104, 28)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "Search"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(408, 232)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(104, 28)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(408, 196)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(104, 28)
        Me.cmdHelp.TabIndex = 9
        Me.cmdHelp.Text = "Help"
        '
        'frmHideByRegEx
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(520, 305)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.chkPrompted)
        Me.Controls.Add(Me.chkFullString)
        Me.Controls.Add(Me.chkCaseSensitive)
        Me.Controls.Add(Me.frameSearch)
        Me.Controls.Add(Me.frameAction)
        Me.Controls.Add(Me.cboRegEx)
        Me.Controls.Add(Me.lblRegExCaption)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Filter_using_Regular_Expressions_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmHideByRegEx"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Filter using regular expressions"
        Me.frameAction.ResumeLayout(False)
        Me.frameSearch.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
