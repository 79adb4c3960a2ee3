<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGlobalSyncString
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGlobalSyncString))
        Me.ilSync = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.cmdSynchronize = New System.Windows.Forms.Button
        Me.cmdToProject = New System.Windows.Forms.Button
        Me.cmdNoAction = New System.Windows.Forms.Button
        Me.cmdToGlobal = New System.Windows.Forms.Button
        Me.lblOrClickOnAnIcon = New System.Windows.Forms.Label
        Me.lblCopyDirection = New System.Windows.Forms.Label
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdNewEntry = New System.Windows.Forms.Button
        Me.cmdOtherMatches = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.tgvAlternatives = New TreeGridViewVirtual.TreeGridView
        Me.colGlobalLanguage = New TreeGridViewVirtual.TreeGridColumn
        Me.colGlobalText = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAction = New System.Windows.Forms.DataGridViewImageColumn
        Me.colProjectText = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colProjectLanguage = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cmPopup = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiAddAsAlternativeTranslation = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1.SuspendLayout()
        CType(Me.tgvAlternatives, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmPopup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ilSync
        '
        Me.ilSync.ImageStream = CType(resources.GetObject("ilSync.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilSync.TransparentColor = System.Drawing.Color.Magenta
        Me.ilSync.Images.SetKeyName(0, "imEquals")
        Me.ilSync.Images.SetKeyName(1, "imGreyEquals")
        Me.ilSync.Images.SetKeyName(2, "imLeft")
        Me.ilSync.Images.SetKeyName(3, "imNew")
        Me.ilSync.Images.SetKeyName(4, "imNoAction")
        Me.ilSync.Images.SetKeyName(5, "imNotEquals")
        Me.ilSync.Images.SetKeyName(6, "imPlus")
        Me.ilSync.Images.SetKeyName(7, "imRight")
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Info
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.cmdSynchronize)
        Me.Panel1.Controls.Add(Me.cmdToProject)
        Me.Panel1.Controls.Add(Me.cmdNoAction)
        Me.Panel1.Controls.Add(Me.cmdToGlobal)
        Me.Panel1.Controls.Add(Me.lblOrClickOnAnIcon)
        Me.Panel1.Controls.Add(Me.lblCopyDirection)
        Me.Panel1.Location = New System.Drawing.Point(4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(496, 92)
        Me.Panel1.TabIndex = 2
        '
        'cmdSynchronize
        '
        Me.cmdSynchronize.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSynchronize.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSynchronize.Location = New System.Drawing.Point(394, 20)
        Me.cmdSynchronize.Name = "cmdSynchronize"
        Me.cmdSynchronize.Size = New System.Drawing.Size(92, 48)
        Me.cmdSynchronize.TabIndex = 5
        Me.cmdSynchronize.Text = "Copy Now"
        Me.cmdSynchronize.UseVisualStyleBackColor = False
        '
        'cmdToProject
        '
        Me.cmdToProject.BackColor = System.Drawing.SystemColors.Control
        Me.cmdToProject.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdToProject.ImageIndex = 7
        Me.cmdToProject.ImageList = Me.ilSync
        Me.cmdToProject.Location = New System.Drawing.Point(207, 21)
        Me.cmdToProject.Name = "cmdToProject"
        Me.cmdToProject.Size = New System.Drawing.Size(92, 48)
        Me.cmdToProject.TabIndex = 4
        Me.cmdToProject.Text = "to Project"
        Me.cmdToProject.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdToProject.UseVisualStyleBackColor = False
        '
        'cmdNoAction
        '
        Me.cmdNoAction.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNoAction.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdNoAction.ImageIndex = 4
        Me.cmdNoAction.ImageList = Me.ilSync
        Me.cmdNoAction.Location = New System.Drawing.Point(108, 20)
        Me.cmdNoAction.Name = "cmdNoAction"
        Me.cmdNoAction.Size = New System.Drawing.Size(92, 48)
        Me.cmdNoAction.TabIndex = 3
        Me.cmdNoAction.Text = "don't copy"
        Me.cmdNoAction.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdNoAction.UseVisualStyleBackColor = False
        '
        'cmdToGlobal
        '
        Me.cmdToGlobal.BackColor = System.Drawing.SystemColors.Control
        Me.cmdToGlobal.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdToGlobal.ImageIndex = 2
        Me.cmdToGlobal.ImageList = Me.ilSync
        Me.cmdToGlobal.Location = New System.Drawing.Point(8, 20)
        Me.cmdToGlobal.Name = "cmdToGlobal"
        Me.cmdToGlobal.Size = New System.Drawing.Size(92, 48)
        Me.cmdToGlobal.TabIndex = 2
        Me.cmdToGlobal.Text = "to Global"
        Me.cmdToGlobal.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdToGlobal.UseVisualStyleBackColor = False
        '
        'lblOrClickOnAnIcon
        '
        Me.lblOrClickOnAnIcon.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOrClickOnAnIcon.Location = New System.Drawing.Point(4, 72)
        Me.lblOrClickOnAnIcon.Name = "lblOrClickOnAnIcon"
        Me.lblOrClickOnAnIcon.Size = New System.Drawing.Size(474, 16)
        Me.lblOrClickOnAnIcon.TabIndex = 1
        Me.lblOrClickOnAnIcon.Text = "or click on an icon in the grid, to cycle through the options."
        '
        'lblCopyDirection
        '
        Me.lblCopyDirection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCopyDirection.Location = New System.Drawing.Point(4, 4)
        Me.lblCopyDirection.Name = "lblCopyDirection"
        Me.lblCopyDirection.Size = New System.Drawing.Size(474, 16)
        Me.lblCopyDirection.TabIndex = 0
        Me.lblCopyDirection.Text = "Select the copy direction"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Location = New System.Drawing.Point(508, 4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(92, 28)
        Me.cmdHelp.TabIndex = 3
        Me.cmdHelp.Text = "Help"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(604, 4)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(92, 28)
        Me.cmdClose.TabIndex = 4
        Me.cmdClose.Text = "Close"
        '
        'cmdNewEntry
        '
        Me.cmdNewEntry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdNewEntry.Location = New System.Drawing.Point(508, 36)
        Me.cmdNewEntry.Name = "cmdNewEntry"
        Me.cmdNewEntry.Size = New System.Drawing.Size(188, 28)
        Me.cmdNewEntry.TabIndex = 5
        Me.cmdNewEntry.Text = "New Translation"
        '
        'cmdOtherMatches
        '
        Me.cmdOtherMatches.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOtherMatches.Location = New System.Drawing.Point(508, 68)
        Me.cmdOtherMatches.Name = "cmdOtherMatches"
        Me.cmdOtherMatches.Size = New System.Drawing.Size(188, 28)
        Me.cmdOtherMatches.TabIndex = 6
        Me.cmdOtherMatches.Text = "Other Matches"
        '
        'tgvAlternatives
        '
        Me.tgvAlternatives.AllowUserToAddRows = False
        Me.tgvAlternatives.AllowUserToDeleteRows = False
        Me.tgvAlternatives.AllowUserToResizeRows = False
        Me.tgvAlternatives.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)  _
                    Or System.Windows.Forms.AnchorStyles.Left)  _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tgvAlternatives.BackgroundColor = System.Drawing.SystemColors.Window
        Me.tgvAlternatives.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.tgvAlternatives.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colGlobalLanguage, Me.colGlobalText, Me.colAction, Me.colProjectText, Me.colProjectLanguage})
        Me.tgvAlternatives.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.tgvAlternatives.ImageList = Nothing
        Me.tgvAlternatives.Location = New System.Drawing.Point(4, 102)
        Me.tgvAlternatives.Name = "tgvAlternatives"
        Me.tgvAlternatives.RowHeadersVisible = False
        Me.tgvAlternatives.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.tgvAlternatives.ShowHiddenNodes = False
        Me.tgvAlternatives.Size = New System.Drawing.Size(691, 374)
        Me.tgvAlternatives.TabIndex = 7
        '
        'colGlobalLanguage
        '
        Me.colGlobalLanguage.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colGlobalLanguage.DefaultNodeImage = Nothing
        Me.colGlobalLanguage.HeaderText = "Global Language"
        Me.colGlobalLanguage.Name = "colGlobalLanguage"
        Me.colGlobalLanguage.ReadOnly = True
        Me.colGlobalLanguage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colGlobalText
        '
        Me.colGlobalText.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colGlobalText.HeaderText = "Global Text"
        Me.colGlobalText.Name = "colGlobalText"
        Me.colGlobalText.ReadOnly = True
        Me.colGlobalText.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colAction
        '
        Me.colAction.HeaderText = ""
        Me.colAction.MinimumWidth = 21
        Me.colAction.Name = "colAction"
        Me.colAction.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colAction.Width = 21
        '
        'colProjectText
        '
        Me.colProjectText.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colProjectText.HeaderText = "Project Text"
        Me.colProjectText.Name = "colProjectText"
        Me.colProjectText.ReadOnly = True
        Me.colProjectText.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'colProjectLanguage
        '
        Me.colProjectLanguage.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colProjectLanguage.HeaderText = "Project Language"
        Me.colProjectLanguage.Name = "colProjectLanguage"
        Me.colProjectLanguage.ReadOnly = True
        Me.colProjectLanguage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'cmPopup
        '
        Me.cmPopup.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiAddAsAlternativeTranslation})
        Me.cmPopup.Name = "cmPopup"
        Me.cmPopup.Size = New System.Drawing.Size(228, 26)
        '
        'cmiAddAsAlternativeTranslation
        '
        Me.cmiAddAsAlternativeTranslation.Image = ProjectResources.Sync_New
        Me.cmiAddAsAlternativeTranslation.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.cmiAddAsAlternativeTranslation.Name = "cmiAddAsAlternativeTranslation"
        Me.cmiAddAsAlternativeTranslation.Size = New System.Drawing.Size(227, 22)
        Me.cmiAddAsAlternativeTranslation.Text = "Add as alternative translation"
        '
        'frmGlobalSyncString
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 482)
        Me.Controls.Add(Me.tgvAlternatives)
        Me.Controls.Add(Me.cmdOtherMatches)
        Me.Controls.Add(Me.cmdNewEntry)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Panel1)
        Me.HelpProvider1.SetHelpKeyword(Me, "Compare_a_translation_with_the_Global_Database.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGlobalSyncString"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Compare to Global Database"
        Me.Panel1.ResumeLayout(False)
        CType(Me.tgvAlternatives, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmPopup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ilSync As System.Windows.Forms.ImageList
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblCopyDirection As System.Windows.Forms.Label
    Friend WithEvents lblOrClickOnAnIcon As System.Windows.Forms.Label
    Friend WithEvents cmdToGlobal As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdNoAction As System.Windows.Forms.Button
    Friend WithEvents cmdToProject As System.Windows.Forms.Button
    Friend WithEvents cmdSynchronize As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdNewEntry As System.Windows.Forms.Button
    Friend WithEvents cmdOtherMatches As System.Windows.Forms.Button
    Friend WithEvents tgvAlternatives As TreeGridViewVirtual.TreeGridView
    Friend WithEvents colGlobalLanguage As TreeGridViewVirtual.TreeGridColumn
    Friend WithEvents colGlobalText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colAction As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colProjectText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colProjectLanguage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiAddAsAlternativeTranslation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
