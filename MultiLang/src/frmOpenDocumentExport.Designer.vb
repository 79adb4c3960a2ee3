<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmOpenDocumentExport
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If

                If Not (mTable Is Nothing) Then
                    mTable.Dispose()
                    mTable = Nothing
                End If

                If Not (mDoc Is Nothing) Then
                    mDoc.Dispose()
                    mDoc = Nothing
                End If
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpenDocumentExport))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btExport = New System.Windows.Forms.Button()
        Me.lblSelectLanguages = New System.Windows.Forms.Label()
        Me.lblSpreadsheetFile = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.lblOpenSource = New System.Windows.Forms.Label()
        Me.spProgress = New SmoothProgress()
        Me.fnSpreadsheetFile = New ctlFileName()
        Me.btLangInvert = New System.Windows.Forms.Button()
        Me.btLangNone = New System.Windows.Forms.Button()
        Me.btLangAll = New System.Windows.Forms.Button()
        Me.cbEscapeSequences = New System.Windows.Forms.CheckBox()
        Me.cbBackgroundColours = New System.Windows.Forms.CheckBox()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbOnlyForStatus = New System.Windows.Forms.CheckBox()
        Me.cbProjectDirectory = New System.Windows.Forms.CheckBox()
        Me.cbResourceFallback = New System.Windows.Forms.CheckBox()
        Me.dgvLanguages = New System.Windows.Forms.DataGridView()
        Me.Selected = New clsDgvCheckboxColumn()
        Me.Filter = New clsDgvFilterColumn()
        Me.colVisibleName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIetfTag = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.StatusSelection = New MultiLang.ctlStatusSelection()
        Me.gbProjects = New System.Windows.Forms.GroupBox()
        Me.lbProjects = New System.Windows.Forms.ListBox()
        Me.rbAllProjects = New System.Windows.Forms.RadioButton()
        Me.rbSingleProject = New System.Windows.Forms.RadioButton()
        Me.bsMyCultureInfo = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.dgvLanguages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbProjects.SuspendLayout()
        CType(Me.bsMyCultureInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 20.25!)
        Me.lblTitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTitle.Location = New System.Drawing.Point(8, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.HelpProvider1.SetShowHelp(Me.lblTitle, True)
        Me.lblTitle.Size = New System.Drawing.Size(404, 36)
        Me.lblTitle.TabIndex = 4
        Me.lblTitle.Text = "OpenDocument Export"
        '
        'lblSubtitle
        '
        Me.lblSubtitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSubtitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.lblSubtitle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSubtitle.Location = New System.Drawing.Point(8, 44)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.HelpProvider1.SetShowHelp(Me.lblSubtitle, True)
        Me.lblSubtitle.Size = New System.Drawing.Size(404, 20)
        Me.lblSubtitle.TabIndex = 5
        Me.lblSubtitle.Text = "in the OpenOffice Spreadsheet format (.ods)"
        '
        'btHelp
        '
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btHelp, "OpenDocument_Import_Export.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btHelp, System.Windows.Forms.HelpNavigator.Topic)
        Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btHelp.Location = New System.Drawing.Point(8, 593)
        Me.btHelp.Name = "btHelp"
        Me.HelpProvider1.SetShowHelp(Me.btHelp, True)
        Me.btHelp.Size = New System.Drawing.Size(104, 28)
        Me.btHelp.TabIndex = 22
        Me.btHelp.Text = "Help"
        '
        'btCancel
        '
        Me.btCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.HelpProvider1.SetHelpKeyword(Me.btCancel, "OpenDocument_Import_Export.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btCancel, System.Windows.Forms.HelpNavigator.Topic)
        Me.btCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btCancel.Location = New System.Drawing.Point(547, 593)
        Me.btCancel.Name = "btCancel"
        Me.HelpProvider1.SetShowHelp(Me.btCancel, True)
        Me.btCancel.Size = New System.Drawing.Size(104, 28)
        Me.btCancel.TabIndex = 21
        Me.btCancel.Text = "Cancel"
        '
        'btExport
        '
        Me.btExport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btExport, "OpenDocument_Import_Export.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.btExport, System.Windows.Forms.HelpNavigator.Topic)
        Me.btExport.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btExport.Location = New System.Drawing.Point(659, 592)
        Me.btExport.Name = "btExport"
        Me.HelpProvider1.SetShowHelp(Me.btExport, True)
        Me.btExport.Size = New System.Drawing.Size(104, 28)
        Me.btExport.TabIndex = 20
        Me.btExport.Text = "Export"
        '
        'lblSelectLanguages
        '
        Me.lblSelectLanguages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSelectLanguages.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblSelectLanguages.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSelectLanguages.Location = New System.Drawing.Point(278, 115)
        Me.lblSelectLanguages.Name = "lblSelectLanguages"
        Me.HelpProvider1.SetShowHelp(Me.lblSelectLanguages, True)
        Me.lblSelectLanguages.Size = New System.Drawing.Size(197, 24)
        Me.lblSelectLanguages.TabIndex = 19
        Me.lblSelectLanguages.Text = "Select Languages"
        '
        'lblSpreadsheetFile
        '
        Me.lblSpreadsheetFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpreadsheetFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.lblSpreadsheetFile.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSpreadsheetFile.Location = New System.Drawing.Point(8, 73)
        Me.lblSpreadsheetFile.Name = "lblSpreadsheetFile"
        Me.HelpProvider1.SetShowHelp(Me.lblSpreadsheetFile, True)
        Me.lblSpreadsheetFile.Size = New System.Drawing.Size(755, 14)
        Me.lblSpreadsheetFile.TabIndex = 17
        Me.lblSpreadsheetFile.Text = "Spreadsheet File"
        '
        'lblOpenSource
        '
        Me.lblOpenSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOpenSource.BackColor = System.Drawing.SystemColors.Control
        Me.lblOpenSource.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOpenSource.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Italic)
        Me.lblOpenSource.ForeColor = System.Drawing.Color.Navy
        Me.lblOpenSource.Location = New System.Drawing.Point(418, 9)
        Me.lblOpenSource.Name = "lblOpenSource"
        Me.HelpProvider1.SetShowHelp(Me.lblOpenSource, True)
        Me.lblOpenSource.Size = New System.Drawing.Size(345, 55)
        Me.lblOpenSource.TabIndex = 25
        Me.lblOpenSource.Text = "This function uses the AODL Library from the ODF Toolkit under the GNU Lesser Gen" &
    "eral Public License"
        '
        'spProgress
        '
        Me.spProgress.AccessibleDescription = ""
        Me.spProgress.AccessibleName = ""
        Me.spProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spProgress.Location = New System.Drawing.Point(8, 562)
        Me.spProgress.Maximum = 100
        Me.spProgress.Minimum = 0
        Me.spProgress.Name = "spProgress"
        Me.spProgress.ProgressBarColor = System.Drawing.SystemColors.Highlight
        Me.HelpProvider1.SetShowHelp(Me.spProgress, True)
        Me.spProgress.Size = New System.Drawing.Size(755, 21)
        Me.spProgress.TabIndex = 23
        Me.spProgress.Value = 0
        '
        'fnSpreadsheetFile
        '
        Me.fnSpreadsheetFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fnSpreadsheetFile.DialogTitle = "OpenDocument Spreadsheet Export"
        Me.fnSpreadsheetFile.FileName = ""
        Me.fnSpreadsheetFile.Filter = "OpenDocument spreadsheet files (*.ods)|*.ods|All files (*.*)|*.*"
        Me.HelpProvider1.SetHelpKeyword(Me.fnSpreadsheetFile, "OpenDocument_Import_Export.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.fnSpreadsheetFile, System.Windows.Forms.HelpNavigator.Topic)
        Me.fnSpreadsheetFile.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.fnSpreadsheetFile.Location = New System.Drawing.Point(1, 90)
        Me.fnSpreadsheetFile.Name = "fnSpreadsheetFile"
        Me.fnSpreadsheetFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fnSpreadsheetFile.SaveFileMode = True
        Me.HelpProvider1.SetShowHelp(Me.fnSpreadsheetFile, True)
        Me.fnSpreadsheetFile.Size = New System.Drawing.Size(737, 20)
        Me.fnSpreadsheetFile.TabIndex = 18
        '
        'btLangInvert
        '
        Me.btLangInvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btLangInvert.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btLangInvert, "")
        Me.HelpProvider1.SetHelpString(Me.btLangInvert, "")
        Me.btLangInvert.Image = ProjectResources.ToggleSelection
        Me.btLangInvert.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btLangInvert.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btLangInvert.Location = New System.Drawing.Point(673, 115)
        Me.btLangInvert.Name = "btLangInvert"
        Me.HelpProvider1.SetShowHelp(Me.btLangInvert, False)
        Me.btLangInvert.Size = New System.Drawing.Size(90, 24)
        Me.btLangInvert.TabIndex = 52
        Me.btLangInvert.Text = "Invert"
        Me.tt.SetToolTip(Me.btLangInvert, "Toggle language selection")
        '
        'btLangNone
        '
        Me.btLangNone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btLangNone.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btLangNone, "")
        Me.HelpProvider1.SetHelpString(Me.btLangNone, "")
        Me.btLangNone.Image = ProjectResources.SelectNone
        Me.btLangNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btLangNone.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btLangNone.Location = New System.Drawing.Point(577, 115)
        Me.btLangNone.Name = "btLangNone"
        Me.HelpProvider1.SetShowHelp(Me.btLangNone, False)
        Me.btLangNone.Size = New System.Drawing.Size(90, 24)
        Me.btLangNone.TabIndex = 51
        Me.btLangNone.Text = "None"
        Me.tt.SetToolTip(Me.btLangNone, "Deselect all languages")
        '
        'btLangAll
        '
        Me.btLangAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btLangAll.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.btLangAll, "")
        Me.HelpProvider1.SetHelpString(Me.btLangAll, "")
        Me.btLangAll.Image = ProjectResources.selectall
        Me.btLangAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btLangAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btLangAll.Location = New System.Drawing.Point(481, 115)
        Me.btLangAll.Name = "btLangAll"
        Me.HelpProvider1.SetShowHelp(Me.btLangAll, False)
        Me.btLangAll.Size = New System.Drawing.Size(90, 24)
        Me.btLangAll.TabIndex = 50
        Me.btLangAll.Text = "All"
        Me.tt.SetToolTip(Me.btLangAll, "Select all languages")
        '
        'cbEscapeSequences
        '
        Me.cbEscapeSequences.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.cbEscapeSequences, "The_Excel_Export_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.cbEscapeSequences, System.Windows.Forms.HelpNavigator.Topic)
        Me.cbEscapeSequences.Location = New System.Drawing.Point(8, 141)
        Me.cbEscapeSequences.Name = "cbEscapeSequences"
        Me.HelpProvider1.SetShowHelp(Me.cbEscapeSequences, True)
        Me.cbEscapeSequences.Size = New System.Drawing.Size(264, 20)
        Me.cbEscapeSequences.TabIndex = 53
        Me.cbEscapeSequences.Text = "Use escape sequences"
        Me.tt.SetToolTip(Me.cbEscapeSequences, "Convert non printable characters to " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "C-Syntax escape sequences," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for examp" &
        "le \n for new line.")
        Me.cbEscapeSequences.UseVisualStyleBackColor = True
        '
        'cbBackgroundColours
        '
        Me.cbBackgroundColours.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HelpProvider1.SetHelpKeyword(Me.cbBackgroundColours, "The_Excel_Export_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.cbBackgroundColours, System.Windows.Forms.HelpNavigator.Topic)
        Me.cbBackgroundColours.Location = New System.Drawing.Point(8, 303)
        Me.cbBackgroundColours.Name = "cbBackgroundColours"
        Me.HelpProvider1.SetShowHelp(Me.cbBackgroundColours, True)
        Me.cbBackgroundColours.Size = New System.Drawing.Size(264, 41)
        Me.cbBackgroundColours.TabIndex = 54
        Me.cbBackgroundColours.Text = "Indicate translation status with background colour"
        Me.cbBackgroundColours.UseVisualStyleBackColor = True
        '
        'cbOnlyForStatus
        '
        Me.cbOnlyForStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbOnlyForStatus.Location = New System.Drawing.Point(8, 167)
        Me.cbOnlyForStatus.Name = "cbOnlyForStatus"
        Me.cbOnlyForStatus.Size = New System.Drawing.Size(264, 40)
        Me.cbOnlyForStatus.TabIndex = 41
        Me.cbOnlyForStatus.Text = "Only translations with the status shown below:"
        Me.tt.SetToolTip(Me.cbOnlyForStatus, resources.GetString("cbOnlyForStatus.ToolTip"))
        Me.cbOnlyForStatus.UseVisualStyleBackColor = True
        '
        'cbProjectDirectory
        '
        Me.cbProjectDirectory.Appearance = System.Windows.Forms.Appearance.Button
        Me.cbProjectDirectory.Image = ProjectResources.ProjectDirectory
        Me.cbProjectDirectory.Location = New System.Drawing.Point(739, 89)
        Me.cbProjectDirectory.Name = "cbProjectDirectory"
        Me.cbProjectDirectory.Size = New System.Drawing.Size(24, 22)
        Me.cbProjectDirectory.TabIndex = 53
        Me.tt.SetToolTip(Me.cbProjectDirectory, "Use project directory or recent directory.")
        Me.cbProjectDirectory.UseVisualStyleBackColor = True
        '
        'cbResourceFallback
        '
        Me.cbResourceFallback.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbResourceFallback.Location = New System.Drawing.Point(8, 115)
        Me.cbResourceFallback.Name = "cbResourceFallback"
        Me.cbResourceFallback.Size = New System.Drawing.Size(234, 20)
        Me.cbResourceFallback.TabIndex = 26
        Me.cbResourceFallback.Text = "Use resource fallback"
        Me.cbResourceFallback.UseVisualStyleBackColor = True
        '
        'dgvLanguages
        '
        Me.dgvLanguages.AllowUserToAddRows = False
        Me.dgvLanguages.AllowUserToDeleteRows = False
        Me.dgvLanguages.AllowUserToResizeRows = False
        Me.dgvLanguages.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvLanguages.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvLanguages.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvLanguages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvLanguages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Selected, Me.Filter, Me.colVisibleName, Me.colIetfTag})
        Me.dgvLanguages.Location = New System.Drawing.Point(278, 145)
        Me.dgvLanguages.Name = "dgvLanguages"
        Me.dgvLanguages.RowHeadersVisible = False
        Me.dgvLanguages.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvLanguages.Size = New System.Drawing.Size(485, 405)
        Me.dgvLanguages.TabIndex = 42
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
        'Filter
        '
        Me.Filter.DataPropertyName = "Filtered"
        Me.Filter.HeaderText = ""
        Me.Filter.ImageFilter = CType(resources.GetObject("Filter.ImageFilter"), System.Drawing.Icon)
        Me.Filter.ImageUnfilter = CType(resources.GetObject("Filter.ImageUnfilter"), System.Drawing.Icon)
        Me.Filter.MinimumWidth = 21
        Me.Filter.Name = "Filter"
        Me.Filter.ShowRightBorder = False
        Me.Filter.Width = 21
        '
        'colVisibleName
        '
        Me.colVisibleName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colVisibleName.DataPropertyName = "VisibleName"
        Me.colVisibleName.HeaderText = "Language"
        Me.colVisibleName.Name = "colVisibleName"
        Me.colVisibleName.ReadOnly = True
        '
        'colIetfTag
        '
        Me.colIetfTag.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colIetfTag.DataPropertyName = "IetfTag"
        Me.colIetfTag.HeaderText = "IETF Tag"
        Me.colIetfTag.Name = "colIetfTag"
        Me.colIetfTag.ReadOnly = True
        '
        'StatusSelection
        '
        Me.StatusSelection.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.StatusSelection.Enabled = False
        Me.StatusSelection.Location = New System.Drawing.Point(8, 213)
        Me.StatusSelection.Name = "StatusSelection"
        Me.StatusSelection.Size = New System.Drawing.Size(264, 84)
        Me.StatusSelection.TabIndex = 43
        '
        'gbProjects
        '
        Me.gbProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gbProjects.Controls.Add(Me.lbProjects)
        Me.gbProjects.Controls.Add(Me.rbAllProjects)
        Me.gbProjects.Controls.Add(Me.rbSingleProject)
        Me.gbProjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbProjects.Location = New System.Drawing.Point(8, 350)
        Me.gbProjects.Name = "gbProjects"
        Me.gbProjects.Size = New System.Drawing.Size(263, 206)
        Me.gbProjects.TabIndex = 55
        Me.gbProjects.TabStop = False
        Me.gbProjects.Text = "Projects"
        '
        'lbProjects
        '
        Me.lbProjects.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbProjects.FormattingEnabled = True
        Me.lbProjects.IntegralHeight = False
        Me.lbProjects.ItemHeight = 16
        Me.lbProjects.Location = New System.Drawing.Point(6, 73)
        Me.lbProjects.Name = "lbProjects"
        Me.lbProjects.Size = New System.Drawing.Size(251, 127)
        Me.lbProjects.TabIndex = 2
        '
        'rbAllProjects
        '
        Me.rbAllProjects.Location = New System.Drawing.Point(6, 47)
        Me.rbAllProjects.Name = "rbAllProjects"
        Me.rbAllProjects.Size = New System.Drawing.Size(251, 20)
        Me.rbAllProjects.TabIndex = 1
        Me.rbAllProjects.TabStop = True
        Me.rbAllProjects.Text = "All projects"
        Me.rbAllProjects.UseVisualStyleBackColor = True
        '
        'rbSingleProject
        '
        Me.rbSingleProject.Location = New System.Drawing.Point(6, 21)
        Me.rbSingleProject.Name = "rbSingleProject"
        Me.rbSingleProject.Size = New System.Drawing.Size(251, 20)
        Me.rbSingleProject.TabIndex = 0
        Me.rbSingleProject.TabStop = True
        Me.rbSingleProject.Text = "Single project"
        Me.rbSingleProject.UseVisualStyleBackColor = True
        '
        'bsMyCultureInfo
        '
        Me.bsMyCultureInfo.DataSource = GetType(MultiLang.MyCultureInfo)
        '
        'frmOpenDocumentExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(771, 629)
        Me.Controls.Add(Me.cbProjectDirectory)
        Me.Controls.Add(Me.gbProjects)
        Me.Controls.Add(Me.cbBackgroundColours)
        Me.Controls.Add(Me.cbEscapeSequences)
        Me.Controls.Add(Me.btLangInvert)
        Me.Controls.Add(Me.btLangNone)
        Me.Controls.Add(Me.btLangAll)
        Me.Controls.Add(Me.StatusSelection)
        Me.Controls.Add(Me.dgvLanguages)
        Me.Controls.Add(Me.cbOnlyForStatus)
        Me.Controls.Add(Me.cbResourceFallback)
        Me.Controls.Add(Me.lblOpenSource)
        Me.Controls.Add(Me.spProgress)
        Me.Controls.Add(Me.btHelp)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btExport)
        Me.Controls.Add(Me.lblSelectLanguages)
        Me.Controls.Add(Me.lblSpreadsheetFile)
        Me.Controls.Add(Me.fnSpreadsheetFile)
        Me.Controls.Add(Me.lblSubtitle)
        Me.Controls.Add(Me.lblTitle)
        Me.HelpProvider1.SetHelpKeyword(Me, "OpenDocument_Import_Export.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmOpenDocumentExport"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "OpenDocument Export"
        CType(Me.dgvLanguages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbProjects.ResumeLayout(False)
        CType(Me.bsMyCultureInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSubtitle As Label
    Friend WithEvents spProgress As SmoothProgress
    Friend WithEvents btHelp As Button
    Friend WithEvents btCancel As Button
    Friend WithEvents btExport As Button
    Friend WithEvents lblSelectLanguages As Label
    Friend WithEvents lblSpreadsheetFile As Label
    Friend WithEvents fnSpreadsheetFile As ctlFileName
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents tt As ToolTip
    Friend WithEvents lblOpenSource As Label
    Friend WithEvents cbResourceFallback As CheckBox
    Friend WithEvents cbOnlyForStatus As CheckBox
    Friend WithEvents dgvLanguages As DataGridView
    Friend WithEvents StatusSelection As ctlStatusSelection
    Friend WithEvents btLangInvert As Button
    Friend WithEvents btLangNone As Button
    Friend WithEvents btLangAll As Button
    Friend WithEvents cbEscapeSequences As CheckBox
    Friend WithEvents cbBackgroundColours As CheckBox
    Friend WithEvents gbProjects As GroupBox
    Friend WithEvents lbProjects As ListBox
    Friend WithEvents rbAllProjects As RadioButton
    Friend WithEvents rbSingleProject As RadioButton
    Friend WithEvents bsMyCultureInfo As BindingSource
    Friend WithEvents Selected As clsDgvCheckboxColumn
    Friend WithEvents Filter As clsDgvFilterColumn
    Friend WithEvents colVisibleName As DataGridViewTextBoxColumn
    Friend WithEvents colIetfTag As DataGridViewTextBoxColumn
    Friend WithEvents cbProjectDirectory As CheckBox
End Class
