<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectProjects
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectProjects))
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.dgvProjects = New System.Windows.Forms.DataGridView()
        Me.colComponentSelected = New MultiLang.clsDgvCheckboxColumn()
        Me.colProjectName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colOriginalLanguage = New MultiLang.clsDgvCultureInfoColumn()
        Me.colRescanControls = New MultiLang.clsDgvCheckboxColumn()
        Me.colRescanSource = New MultiLang.clsDgvCheckboxColumn()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOK = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btInvert = New System.Windows.Forms.Button()
        Me.btNone = New System.Windows.Forms.Button()
        Me.btAll = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbSupportSourceCode = New System.Windows.Forms.CheckBox()
        Me.cbSupportControls = New System.Windows.Forms.CheckBox()
        Me.lblBasicSupport = New System.Windows.Forms.Label()
        Me.ClsDgvCheckboxColumn1 = New MultiLang.clsDgvCheckboxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClsDgvCultureInfoColumn1 = New MultiLang.clsDgvCultureInfoColumn()
        Me.gbOriginalLanguage = New System.Windows.Forms.GroupBox()
        Me.cbCppOption = New System.Windows.Forms.ComboBox()
        Me.cbSourceCodeOption = New System.Windows.Forms.ComboBox()
        Me.cbLanguages = New System.Windows.Forms.ComboBox()
        Me.lblCppCli = New System.Windows.Forms.Label()
        Me.lblSourceCode = New System.Windows.Forms.Label()
        Me.lblOriginalLanguage = New System.Windows.Forms.Label()
        CType(Me.dgvProjects, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOriginalLanguage.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvProjects
        '
        Me.dgvProjects.AllowUserToAddRows = False
        Me.dgvProjects.AllowUserToDeleteRows = False
        Me.dgvProjects.AllowUserToResizeRows = False
        Me.dgvProjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvProjects.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvProjects.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvProjects.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvProjects.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colComponentSelected, Me.colProjectName, Me.colOriginalLanguage, Me.colRescanControls, Me.colRescanSource})
        Me.dgvProjects.Location = New System.Drawing.Point(8, 161)
        Me.dgvProjects.Name = "dgvProjects"
        Me.dgvProjects.RowHeadersVisible = False
        Me.dgvProjects.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvProjects.Size = New System.Drawing.Size(665, 325)
        Me.dgvProjects.TabIndex = 50
        '
        'colComponentSelected
        '
        Me.colComponentSelected.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponentSelected.DataPropertyName = "Selected"
        Me.colComponentSelected.FillWeight = 25.0!
        Me.colComponentSelected.HeaderText = "Select"
        Me.colComponentSelected.ImageChecked = CType(resources.GetObject("colComponentSelected.ImageChecked"), System.Drawing.Icon)
        Me.colComponentSelected.ImageUnchecked = CType(resources.GetObject("colComponentSelected.ImageUnchecked"), System.Drawing.Icon)
        Me.colComponentSelected.MinimumWidth = 21
        Me.colComponentSelected.Name = "colComponentSelected"
        Me.colComponentSelected.ShowRightBorder = False
        '
        'colProjectName
        '
        Me.colProjectName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colProjectName.DataPropertyName = "ProjectName"
        Me.colProjectName.HeaderText = "Project"
        Me.colProjectName.Name = "colProjectName"
        Me.colProjectName.ReadOnly = True
        '
        'colOriginalLanguage
        '
        Me.colOriginalLanguage.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colOriginalLanguage.DataPropertyName = "OriginalCultureInfo"
        Me.colOriginalLanguage.DefaultLanguage = Nothing
        Me.colOriginalLanguage.HeaderText = "Original Language"
        Me.colOriginalLanguage.Name = "colOriginalLanguage"
        Me.colOriginalLanguage.ReadOnly = True
        Me.colOriginalLanguage.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'colRescanControls
        '
        Me.colRescanControls.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colRescanControls.DataPropertyName = "AlwaysRescanControls"
        Me.colRescanControls.FillWeight = 25.0!
        Me.colRescanControls.HeaderText = "Rescan Controls"
        Me.colRescanControls.ImageChecked = CType(resources.GetObject("colRescanControls.ImageChecked"), System.Drawing.Icon)
        Me.colRescanControls.ImageUnchecked = CType(resources.GetObject("colRescanControls.ImageUnchecked"), System.Drawing.Icon)
        Me.colRescanControls.MinimumWidth = 21
        Me.colRescanControls.Name = "colRescanControls"
        Me.colRescanControls.ShowRightBorder = False
        '
        'colRescanSource
        '
        Me.colRescanSource.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colRescanSource.DataPropertyName = "AlwaysRescanSource"
        Me.colRescanSource.FillWeight = 25.0!
        Me.colRescanSource.HeaderText = "Rescan Source"
        Me.colRescanSource.ImageChecked = CType(resources.GetObject("colRescanSource.ImageChecked"), System.Drawing.Icon)
        Me.colRescanSource.ImageUnchecked = CType(resources.GetObject("colRescanSource.ImageUnchecked"), System.Drawing.Icon)
        Me.colRescanSource.MinimumWidth = 21
        Me.colRescanSource.Name = "colRescanSource"
        Me.colRescanSource.ShowRightBorder = False
        '
        'btHelp
        '
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btHelp.Location = New System.Drawing.Point(8, 492)
        Me.btHelp.Name = "btHelp"
        Me.btHelp.Size = New System.Drawing.Size(100, 28)
        Me.btHelp.TabIndex = 49
        Me.btHelp.Text = "Help"
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(465, 492)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(100, 28)
        Me.btCancel.TabIndex = 45
        Me.btCancel.Text = "Cancel"
        '
        'btOK
        '
        Me.btOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOK.Location = New System.Drawing.Point(573, 492)
        Me.btOK.Name = "btOK"
        Me.btOK.Size = New System.Drawing.Size(100, 28)
        Me.btOK.TabIndex = 44
        Me.btOK.Text = "OK"
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!)
        Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(285, 36)
        Me.lblTitle.TabIndex = 43
        Me.lblTitle.Text = "Select projects"
        '
        'btInvert
        '
        Me.btInvert.AccessibleDescription = ""
        Me.btInvert.AccessibleName = ""
        Me.btInvert.Image = ProjectResources.ToggleSelection
        Me.btInvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btInvert.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btInvert.Location = New System.Drawing.Point(203, 129)
        Me.btInvert.Name = "btInvert"
        Me.btInvert.Size = New System.Drawing.Size(90, 26)
        Me.btInvert.TabIndex = 48
        Me.btInvert.Text = "Invert"
        '
        'btNone
        '
        Me.btNone.AccessibleDescription = ""
        Me.btNone.AccessibleName = ""
        Me.btNone.Image = ProjectResources.SelectNone
        Me.btNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btNone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btNone.Location = New System.Drawing.Point(107, 129)
        Me.btNone.Name = "btNone"
        Me.btNone.Size = New System.Drawing.Size(90, 26)
        Me.btNone.TabIndex = 47
        Me.btNone.Text = "None"
        '
        'btAll
        '
        Me.btAll.AccessibleDescription = ""
        Me.btAll.AccessibleName = ""
        Me.btAll.Image = ProjectResources.selectall
        Me.btAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btAll.Location = New System.Drawing.Point(11, 129)
        Me.btAll.Name = "btAll"
        Me.btAll.Size = New System.Drawing.Size(90, 26)
        Me.btAll.TabIndex = 46
        Me.btAll.Text = "All"
        '
        'cbSupportSourceCode
        '
        Me.cbSupportSourceCode.AutoSize = True
        Me.cbSupportSourceCode.Location = New System.Drawing.Point(149, 123)
        Me.cbSupportSourceCode.Name = "cbSupportSourceCode"
        Me.cbSupportSourceCode.Size = New System.Drawing.Size(128, 17)
        Me.cbSupportSourceCode.TabIndex = 9
        Me.cbSupportSourceCode.Text = "Support source code"
        Me.ToolTip1.SetToolTip(Me.cbSupportSourceCode, resources.GetString("cbSupportSourceCode.ToolTip"))
        Me.cbSupportSourceCode.UseVisualStyleBackColor = True
        '
        'cbSupportControls
        '
        Me.cbSupportControls.AutoSize = True
        Me.cbSupportControls.Location = New System.Drawing.Point(149, 100)
        Me.cbSupportControls.Name = "cbSupportControls"
        Me.cbSupportControls.Size = New System.Drawing.Size(77, 17)
        Me.cbSupportControls.TabIndex = 8
        Me.cbSupportControls.Text = "Support UI"
        Me.ToolTip1.SetToolTip(Me.cbSupportControls, resources.GetString("cbSupportControls.ToolTip"))
        Me.cbSupportControls.UseVisualStyleBackColor = True
        '
        'lblBasicSupport
        '
        Me.lblBasicSupport.Location = New System.Drawing.Point(8, 100)
        Me.lblBasicSupport.Name = "lblBasicSupport"
        Me.lblBasicSupport.Size = New System.Drawing.Size(135, 40)
        Me.lblBasicSupport.TabIndex = 10
        Me.lblBasicSupport.Text = "Basic Support" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Recommended)"
        Me.ToolTip1.SetToolTip(Me.lblBasicSupport, resources.GetString("lblBasicSupport.ToolTip"))
        '
        'ClsDgvCheckboxColumn1
        '
        Me.ClsDgvCheckboxColumn1.DataPropertyName = "Selected"
        Me.ClsDgvCheckboxColumn1.HeaderText = ""
        Me.ClsDgvCheckboxColumn1.ImageChecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageChecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn1.ImageUnchecked = CType(resources.GetObject("ClsDgvCheckboxColumn1.ImageUnchecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn1.MinimumWidth = 21
        Me.ClsDgvCheckboxColumn1.Name = "ClsDgvCheckboxColumn1"
        Me.ClsDgvCheckboxColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ClsDgvCheckboxColumn1.ShowRightBorder = False
        Me.ClsDgvCheckboxColumn1.Width = 21
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ProjectName"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Project"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'ClsDgvCultureInfoColumn1
        '
        Me.ClsDgvCultureInfoColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ClsDgvCultureInfoColumn1.DataPropertyName = "OriginalCultureInfo"
        Me.ClsDgvCultureInfoColumn1.DefaultLanguage = Nothing
        Me.ClsDgvCultureInfoColumn1.HeaderText = "Original Language"
        Me.ClsDgvCultureInfoColumn1.Name = "ClsDgvCultureInfoColumn1"
        Me.ClsDgvCultureInfoColumn1.ReadOnly = True
        Me.ClsDgvCultureInfoColumn1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'gbOriginalLanguage
        '
        Me.gbOriginalLanguage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbOriginalLanguage.Controls.Add(Me.lblBasicSupport)
        Me.gbOriginalLanguage.Controls.Add(Me.cbSupportSourceCode)
        Me.gbOriginalLanguage.Controls.Add(Me.cbSupportControls)
        Me.gbOriginalLanguage.Controls.Add(Me.cbCppOption)
        Me.gbOriginalLanguage.Controls.Add(Me.cbSourceCodeOption)
        Me.gbOriginalLanguage.Controls.Add(Me.cbLanguages)
        Me.gbOriginalLanguage.Controls.Add(Me.lblCppCli)
        Me.gbOriginalLanguage.Controls.Add(Me.lblSourceCode)
        Me.gbOriginalLanguage.Controls.Add(Me.lblOriginalLanguage)
        Me.gbOriginalLanguage.Location = New System.Drawing.Point(304, 7)
        Me.gbOriginalLanguage.Name = "gbOriginalLanguage"
        Me.gbOriginalLanguage.Size = New System.Drawing.Size(365, 148)
        Me.gbOriginalLanguage.TabIndex = 53
        Me.gbOriginalLanguage.TabStop = False
        Me.gbOriginalLanguage.Text = "Options for new projects"
        '
        'cbCppOption
        '
        Me.cbCppOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCppOption.FormattingEnabled = True
        Me.cbCppOption.Location = New System.Drawing.Point(149, 73)
        Me.cbCppOption.Name = "cbCppOption"
        Me.cbCppOption.Size = New System.Drawing.Size(210, 21)
        Me.cbCppOption.TabIndex = 7
        '
        'cbSourceCodeOption
        '
        Me.cbSourceCodeOption.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSourceCodeOption.FormattingEnabled = True
        Me.cbSourceCodeOption.Location = New System.Drawing.Point(149, 46)
        Me.cbSourceCodeOption.Name = "cbSourceCodeOption"
        Me.cbSourceCodeOption.Size = New System.Drawing.Size(210, 21)
        Me.cbSourceCodeOption.TabIndex = 6
        '
        'cbLanguages
        '
        Me.cbLanguages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguages.FormattingEnabled = True
        Me.cbLanguages.Location = New System.Drawing.Point(149, 19)
        Me.cbLanguages.Name = "cbLanguages"
        Me.cbLanguages.Size = New System.Drawing.Size(210, 21)
        Me.cbLanguages.TabIndex = 5
        '
        'lblCppCli
        '
        Me.lblCppCli.Location = New System.Drawing.Point(8, 76)
        Me.lblCppCli.Name = "lblCppCli"
        Me.lblCppCli.Size = New System.Drawing.Size(135, 19)
        Me.lblCppCli.TabIndex = 4
        Me.lblCppCli.Text = "C++/CLI option"
        '
        'lblSourceCode
        '
        Me.lblSourceCode.Location = New System.Drawing.Point(8, 49)
        Me.lblSourceCode.Name = "lblSourceCode"
        Me.lblSourceCode.Size = New System.Drawing.Size(135, 19)
        Me.lblSourceCode.TabIndex = 3
        Me.lblSourceCode.Text = "Source code option"
        '
        'lblOriginalLanguage
        '
        Me.lblOriginalLanguage.Location = New System.Drawing.Point(8, 22)
        Me.lblOriginalLanguage.Name = "lblOriginalLanguage"
        Me.lblOriginalLanguage.Size = New System.Drawing.Size(135, 19)
        Me.lblOriginalLanguage.TabIndex = 2
        Me.lblOriginalLanguage.Text = "Original Language"
        '
        'frmSelectProjects
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(681, 528)
        Me.Controls.Add(Me.gbOriginalLanguage)
        Me.Controls.Add(Me.btInvert)
        Me.Controls.Add(Me.btNone)
        Me.Controls.Add(Me.dgvProjects)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.btAll)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOK)
        Me.Controls.Add(Me.lblTitle)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Multiple_Projects_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelectProjects"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select projects"
        CType(Me.dgvProjects, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOriginalLanguage.ResumeLayout(False)
        Me.gbOriginalLanguage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btInvert As System.Windows.Forms.Button
    Friend WithEvents btNone As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents dgvProjects As System.Windows.Forms.DataGridView
    Friend WithEvents btHelp As System.Windows.Forms.Button
    Friend WithEvents btAll As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ClsDgvCheckboxColumn1 As MultiLang.clsDgvCheckboxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClsDgvCultureInfoColumn1 As MultiLang.clsDgvCultureInfoColumn
    Friend WithEvents gbOriginalLanguage As System.Windows.Forms.GroupBox
    Friend WithEvents colComponentSelected As MultiLang.clsDgvCheckboxColumn
    Friend WithEvents colProjectName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colOriginalLanguage As MultiLang.clsDgvCultureInfoColumn
    Friend WithEvents colRescanControls As MultiLang.clsDgvCheckboxColumn
    Friend WithEvents colRescanSource As MultiLang.clsDgvCheckboxColumn
    Friend WithEvents lblOriginalLanguage As Label
    Friend WithEvents lblSourceCode As Label
    Friend WithEvents cbCppOption As ComboBox
    Friend WithEvents cbSourceCodeOption As ComboBox
    Friend WithEvents cbLanguages As ComboBox
    Friend WithEvents lblCppCli As Label
    Friend WithEvents cbSupportSourceCode As CheckBox
    Friend WithEvents cbSupportControls As CheckBox
    Friend WithEvents lblBasicSupport As Label
End Class
