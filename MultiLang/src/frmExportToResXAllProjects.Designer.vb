<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportToResXAllProjects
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportToResXAllProjects))
        Me.groupComponents = New System.Windows.Forms.GroupBox()
        Me.tgvProjects = New TreeGridViewVirtual.TreeGridView()
        Me.colComponentName2 = New TreeGridViewVirtual.TreeGridColumn()
        Me.colProjectType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btCompInvert = New System.Windows.Forms.Button()
        Me.btCompNone = New System.Windows.Forms.Button()
        Me.btCompAll = New System.Windows.Forms.Button()
        Me.dgvLanguages = New System.Windows.Forms.DataGridView()
        Me.Selected = New clsDgvCheckboxColumn()
        Me.colVisibleName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.groupLanguages = New System.Windows.Forms.GroupBox()
        Me.btLangInvert = New System.Windows.Forms.Button()
        Me.btLangNone = New System.Windows.Forms.Button()
        Me.btLangAll = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbCleanStringResources = New System.Windows.Forms.CheckBox()
        Me.cbScanResourceNames = New System.Windows.Forms.CheckBox()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btExport = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ClsDgvCheckboxColumn1 = New clsDgvCheckboxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClsDgvCheckboxColumn2 = New clsDgvCheckboxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.groupComponents.SuspendLayout()
        CType(Me.tgvProjects, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvLanguages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupLanguages.SuspendLayout()
        Me.SuspendLayout()
        '
        'groupComponents
        '
        Me.groupComponents.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.groupComponents.Controls.Add(Me.tgvProjects)
        Me.groupComponents.Controls.Add(Me.btCompInvert)
        Me.groupComponents.Controls.Add(Me.btCompNone)
        Me.groupComponents.Controls.Add(Me.btCompAll)
        Me.groupComponents.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.groupComponents.ForeColor = System.Drawing.Color.Black
        Me.groupComponents.Location = New System.Drawing.Point(4, 42)
        Me.groupComponents.Name = "groupComponents"
        Me.groupComponents.Size = New System.Drawing.Size(308, 332)
        Me.groupComponents.TabIndex = 21
        Me.groupComponents.TabStop = False
        Me.groupComponents.Text = "Select Components"
        '
        'tgvProjects
        '
        Me.tgvProjects.AllowUserToAddRows = False
        Me.tgvProjects.AllowUserToDeleteRows = False
        Me.tgvProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tgvProjects.BackgroundColor = System.Drawing.SystemColors.Window
        Me.tgvProjects.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.tgvProjects.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tgvProjects.ColumnHeadersVisible = False
        Me.tgvProjects.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colComponentName2, Me.colProjectType})
        Me.tgvProjects.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.tgvProjects.ImageList = Nothing
        Me.tgvProjects.Location = New System.Drawing.Point(11, 63)
        Me.tgvProjects.Name = "tgvProjects"
        Me.tgvProjects.RowHeadersVisible = False
        Me.tgvProjects.ShowHiddenNodes = False
        Me.tgvProjects.Size = New System.Drawing.Size(282, 255)
        Me.tgvProjects.TabIndex = 42
        '
        'colComponentName2
        '
        Me.colComponentName2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponentName2.DefaultNodeImage = Nothing
        Me.colComponentName2.HeaderText = "Components"
        Me.colComponentName2.Name = "colComponentName2"
        Me.colComponentName2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colProjectType
        '
        Me.colProjectType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colProjectType.HeaderText = "Project Type"
        Me.colProjectType.Name = "colProjectType"
        Me.colProjectType.ReadOnly = True
        Me.colProjectType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'btCompInvert
        '
        Me.btCompInvert.AccessibleDescription = ""
        Me.btCompInvert.AccessibleName = ""
        Me.btCompInvert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCompInvert.Image = ProjectResources.ToggleSelection
        Me.btCompInvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btCompInvert.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCompInvert.Location = New System.Drawing.Point(203, 31)
        Me.btCompInvert.Name = "btCompInvert"
        Me.btCompInvert.Size = New System.Drawing.Size(90, 24)
        Me.btCompInvert.TabIndex = 24
        Me.btCompInvert.Text = "Invert"
        '
        'btCompNone
        '
        Me.btCompNone.AccessibleDescription = ""
        Me.btCompNone.AccessibleName = ""
        Me.btCompNone.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCompNone.Image = ProjectResources.SelectNone
        Me.btCompNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btCompNone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCompNone.Location = New System.Drawing.Point(107, 31)
        Me.btCompNone.Name = "btCompNone"
        Me.btCompNone.Size = New System.Drawing.Size(90, 24)
        Me.btCompNone.TabIndex = 23
        Me.btCompNone.Text = "None"
        '
        'btCompAll
        '
        Me.btCompAll.AccessibleDescription = ""
        Me.btCompAll.AccessibleName = ""
        Me.btCompAll.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCompAll.Image = ProjectResources.selectall
        Me.btCompAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btCompAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCompAll.Location = New System.Drawing.Point(11, 31)
        Me.btCompAll.Name = "btCompAll"
        Me.btCompAll.Size = New System.Drawing.Size(90, 24)
        Me.btCompAll.TabIndex = 22
        Me.btCompAll.Text = "All"
        '
        'dgvLanguages
        '
        Me.dgvLanguages.AllowUserToAddRows = False
        Me.dgvLanguages.AllowUserToDeleteRows = False
        Me.dgvLanguages.AllowUserToResizeRows = False
        Me.dgvLanguages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.dgvLanguages.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLanguages.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvLanguages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLanguages.ColumnHeadersVisible = False
        Me.dgvLanguages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Selected, Me.colVisibleName})
        Me.dgvLanguages.Location = New System.Drawing.Point(11, 63)
        Me.dgvLanguages.Name = "dgvLanguages"
        Me.dgvLanguages.RowHeadersVisible = False
        Me.dgvLanguages.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLanguages.Size = New System.Drawing.Size(282, 256)
        Me.dgvLanguages.TabIndex = 40
        '
        'Selected
        '
        Me.Selected.DataPropertyName = "Selected"
        Me.Selected.HeaderText = ""
        Me.Selected.ImageChecked = CType(resources.GetObject("Selected.ImageChecked"), System.Drawing.Icon)
        Me.Selected.ImageUnchecked = CType(resources.GetObject("Selected.ImageUnchecked"), System.Drawing.Icon)
        Me.Selected.MinimumWidth = 21
        Me.Selected.Name = "Selected"
        Me.Selected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Selected.ShowRightBorder = False
        Me.Selected.Width = 21
        '
        'colVisibleName
        '
        Me.colVisibleName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colVisibleName.DataPropertyName = "VisibleName"
        Me.colVisibleName.HeaderText = "Language"
        Me.colVisibleName.Name = "colVisibleName"
        Me.colVisibleName.ReadOnly = True
        '
        'groupLanguages
        '
        Me.groupLanguages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupLanguages.Controls.Add(Me.dgvLanguages)
        Me.groupLanguages.Controls.Add(Me.btLangInvert)
        Me.groupLanguages.Controls.Add(Me.btLangNone)
        Me.groupLanguages.Controls.Add(Me.btLangAll)
        Me.groupLanguages.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.groupLanguages.ForeColor = System.Drawing.Color.Black
        Me.groupLanguages.Location = New System.Drawing.Point(320, 42)
        Me.groupLanguages.Name = "groupLanguages"
        Me.groupLanguages.Size = New System.Drawing.Size(308, 332)
        Me.groupLanguages.TabIndex = 20
        Me.groupLanguages.TabStop = False
        Me.groupLanguages.Text = "Select Languages"
        '
        'btLangInvert
        '
        Me.btLangInvert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btLangInvert, "")
        Me.HelpProvider1.SetHelpString(Me.btLangInvert, "")
        Me.btLangInvert.Image = ProjectResources.ToggleSelection
        Me.btLangInvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btLangInvert.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btLangInvert.Location = New System.Drawing.Point(203, 31)
        Me.btLangInvert.Name = "btLangInvert"
        Me.HelpProvider1.SetShowHelp(Me.btLangInvert, False)
        Me.btLangInvert.Size = New System.Drawing.Size(90, 24)
        Me.btLangInvert.TabIndex = 9
        Me.btLangInvert.Text = "Invert"
        '
        'btLangNone
        '
        Me.btLangNone.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btLangNone, "")
        Me.HelpProvider1.SetHelpString(Me.btLangNone, "")
        Me.btLangNone.Image = ProjectResources.SelectNone
        Me.btLangNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btLangNone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btLangNone.Location = New System.Drawing.Point(107, 31)
        Me.btLangNone.Name = "btLangNone"
        Me.HelpProvider1.SetShowHelp(Me.btLangNone, False)
        Me.btLangNone.Size = New System.Drawing.Size(90, 24)
        Me.btLangNone.TabIndex = 8
        Me.btLangNone.Text = "None"
        '
        'btLangAll
        '
        Me.btLangAll.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btLangAll, "")
        Me.HelpProvider1.SetHelpString(Me.btLangAll, "")
        Me.btLangAll.Image = ProjectResources.selectall
        Me.btLangAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btLangAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btLangAll.Location = New System.Drawing.Point(11, 31)
        Me.btLangAll.Name = "btLangAll"
        Me.HelpProvider1.SetShowHelp(Me.btLangAll, False)
        Me.btLangAll.Size = New System.Drawing.Size(90, 24)
        Me.btLangAll.TabIndex = 7
        Me.btLangAll.Text = "All"
        '
        'cbCleanStringResources
        '
        Me.cbCleanStringResources.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbCleanStringResources.Location = New System.Drawing.Point(4, 380)
        Me.cbCleanStringResources.Name = "cbCleanStringResources"
        Me.cbCleanStringResources.Size = New System.Drawing.Size(308, 20)
        Me.cbCleanStringResources.TabIndex = 19
        Me.cbCleanStringResources.Text = "Clean up string resources"
        Me.ToolTip1.SetToolTip(Me.cbCleanStringResources, "Removes all existing resource strings before exporting" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "the new resource strings." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Other resources, e." &
        "g. images, are not affected.")
        Me.cbCleanStringResources.UseVisualStyleBackColor = True
        '
        'cbScanResourceNames
        '
        Me.cbScanResourceNames.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cbScanResourceNames.Location = New System.Drawing.Point(4, 400)
        Me.cbScanResourceNames.Name = "cbScanResourceNames"
        Me.cbScanResourceNames.Size = New System.Drawing.Size(308, 20)
        Me.cbScanResourceNames.TabIndex = 18
        Me.cbScanResourceNames.Text = "Determine resource names"
        Me.ToolTip1.SetToolTip(Me.cbScanResourceNames, "Perform an extra step to determine the names of the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "resource strings used for each property." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "This option is required to " &
        "support controls from Infragistics.")
        Me.cbScanResourceNames.UseVisualStyleBackColor = True
        '
        'btHelp
        '
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btHelp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btHelp, "")
        Me.HelpProvider1.SetHelpString(Me.btHelp, "")
        Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btHelp.Location = New System.Drawing.Point(8, 428)
        Me.btHelp.Name = "btHelp"
        Me.HelpProvider1.SetShowHelp(Me.btHelp, False)
        Me.btHelp.Size = New System.Drawing.Size(96, 32)
        Me.btHelp.TabIndex = 17
        Me.btHelp.Text = "Help"
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btCancel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btCancel, "")
        Me.HelpProvider1.SetHelpString(Me.btCancel, "")
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(428, 428)
        Me.btCancel.Name = "btCancel"
        Me.HelpProvider1.SetShowHelp(Me.btCancel, False)
        Me.btCancel.Size = New System.Drawing.Size(96, 32)
        Me.btCancel.TabIndex = 16
        Me.btCancel.Text = "Cancel"
        '
        'btExport
        '
        Me.btExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btExport.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btExport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btExport, "")
        Me.HelpProvider1.SetHelpString(Me.btExport, "")
        Me.btExport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btExport.Location = New System.Drawing.Point(532, 428)
        Me.btExport.Name = "btExport"
        Me.HelpProvider1.SetShowHelp(Me.btExport, False)
        Me.btExport.Size = New System.Drawing.Size(96, 32)
        Me.btExport.TabIndex = 15
        Me.btExport.Text = "Export"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.SystemColors.Info
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.Label1, "")
        Me.HelpProvider1.SetHelpString(Me.Label1, "")
        Me.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.HelpProvider1.SetShowHelp(Me.Label1, False)
        Me.Label1.Size = New System.Drawing.Size(624, 33)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Export to ResX files"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "VisibleName"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Language"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'ClsDgvCheckboxColumn2
        '
        Me.ClsDgvCheckboxColumn2.DataPropertyName = "Selected"
        Me.ClsDgvCheckboxColumn2.HeaderText = ""
        Me.ClsDgvCheckboxColumn2.ImageChecked = CType(resources.GetObject("ClsDgvCheckboxColumn2.ImageChecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn2.ImageUnchecked = CType(resources.GetObject("ClsDgvCheckboxColumn2.ImageUnchecked"), System.Drawing.Icon)
        Me.ClsDgvCheckboxColumn2.MinimumWidth = 21
        Me.ClsDgvCheckboxColumn2.Name = "ClsDgvCheckboxColumn2"
        Me.ClsDgvCheckboxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.ClsDgvCheckboxColumn2.ShowRightBorder = False
        Me.ClsDgvCheckboxColumn2.Width = 21
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "InternalName"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Language"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'frmExportToResXAllProjects
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(638, 466)
        Me.Controls.Add(Me.groupComponents)
        Me.Controls.Add(Me.groupLanguages)
        Me.Controls.Add(Me.cbCleanStringResources)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btExport)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cbScanResourceNames)
        Me.Name = "frmExportToResXAllProjects"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export to ResX files - all projects"
        Me.groupComponents.ResumeLayout(False)
        CType(Me.tgvProjects, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvLanguages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupLanguages.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents colVisibleName As DataGridViewTextBoxColumn
    Friend WithEvents Selected As clsDgvCheckboxColumn
    Friend WithEvents groupComponents As GroupBox
    Friend WithEvents btCompInvert As Button
    Friend WithEvents btCompNone As Button
    Friend WithEvents btCompAll As Button
    Friend WithEvents dgvLanguages As DataGridView
    Friend WithEvents groupLanguages As GroupBox
    Friend WithEvents btLangInvert As Button
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents btLangNone As Button
    Friend WithEvents btLangAll As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents cbCleanStringResources As CheckBox
    Friend WithEvents cbScanResourceNames As CheckBox
    Friend WithEvents btHelp As Button
    Friend WithEvents btCancel As Button
    Friend WithEvents btExport As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents tgvProjects As TreeGridViewVirtual.TreeGridView
    Friend WithEvents ClsDgvCheckboxColumn1 As clsDgvCheckboxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents ClsDgvCheckboxColumn2 As clsDgvCheckboxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents colComponentName2 As TreeGridViewVirtual.TreeGridColumn
    Friend WithEvents colProjectType As DataGridViewTextBoxColumn
End Class
