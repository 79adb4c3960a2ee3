<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProjectProperties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProjectProperties))
        Me.btCancel = New System.Windows.Forms.Button()
        Me.btOk = New System.Windows.Forms.Button()
        Me.btHelp = New System.Windows.Forms.Button()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.PrjProps = New ctlProjectProperties()
        Me.Tabber = New System.Windows.Forms.TabControl()
        Me.tpSettings = New System.Windows.Forms.TabPage()
        Me.tpProjectDatabase = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblTranslationStore = New System.Windows.Forms.Label()
        Me.lblProjectInfo = New System.Windows.Forms.Label()
        Me.optAccessDatabase = New System.Windows.Forms.RadioButton()
        Me.lblProjectDatabaseAccess = New System.Windows.Forms.Label()
        Me.optSingleXmlFile = New System.Windows.Forms.RadioButton()
        Me.lblProjectDatabaseXml = New System.Windows.Forms.Label()
        Me.optSolutionLevel = New System.Windows.Forms.RadioButton()
        Me.lblSolutionStoreFile = New System.Windows.Forms.Label()
        Me.lblProjectInfoFile = New System.Windows.Forms.Label()
        Me.optSQLCompact = New System.Windows.Forms.RadioButton()
        Me.lblProjectDatabaseCompact = New System.Windows.Forms.Label()
        Me.optDatabaseServer = New System.Windows.Forms.RadioButton()
        Me.lblCentralServer = New System.Windows.Forms.Label()
        Me.lblProjectInfoForServer = New System.Windows.Forms.Label()
        Me.lblProjectDatabaseTitle = New System.Windows.Forms.Label()
        Me.Tabber.SuspendLayout()
        Me.tpSettings.SuspendLayout()
        Me.tpProjectDatabase.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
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
        Me.btCancel.Location = New System.Drawing.Point(298, 613)
        Me.btCancel.Name = "btCancel"
        Me.HelpProvider1.SetShowHelp(Me.btCancel, False)
        Me.btCancel.Size = New System.Drawing.Size(100, 28)
        Me.btCancel.TabIndex = 9
        Me.btCancel.Text = "Cancel"
        '
        'btOk
        '
        Me.btOk.AccessibleDescription = ""
        Me.btOk.AccessibleName = ""
        Me.btOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.HelpProvider1.SetHelpKeyword(Me.btOk, "")
        Me.HelpProvider1.SetHelpString(Me.btOk, "")
        Me.btOk.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btOk.Location = New System.Drawing.Point(404, 613)
        Me.btOk.Name = "btOk"
        Me.HelpProvider1.SetShowHelp(Me.btOk, False)
        Me.btOk.Size = New System.Drawing.Size(100, 28)
        Me.btOk.TabIndex = 8
        Me.btOk.Text = "OK"
        '
        'btHelp
        '
        Me.btHelp.AccessibleDescription = ""
        Me.btHelp.AccessibleName = ""
        Me.btHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HelpProvider1.SetHelpKeyword(Me.btHelp, "")
        Me.HelpProvider1.SetHelpString(Me.btHelp, "")
        Me.btHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btHelp.Location = New System.Drawing.Point(7, 613)
        Me.btHelp.Name = "btHelp"
        Me.HelpProvider1.SetShowHelp(Me.btHelp, False)
        Me.btHelp.Size = New System.Drawing.Size(100, 28)
        Me.btHelp.TabIndex = 7
        Me.btHelp.Text = "Help"
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = ""
        '
        'PrjProps
        '
        Me.PrjProps.AccessibleDescription = ""
        Me.PrjProps.AccessibleName = ""
        Me.PrjProps.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PrjProps.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PrjProps.Location = New System.Drawing.Point(3, 3)
        Me.PrjProps.Name = "PrjProps"
        Me.PrjProps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.HelpProvider1.SetShowHelp(Me.PrjProps, False)
        Me.PrjProps.Size = New System.Drawing.Size(481, 553)
        Me.PrjProps.TabIndex = 11
        '
        'Tabber
        '
        Me.Tabber.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Tabber.Controls.Add(Me.tpSettings)
        Me.Tabber.Controls.Add(Me.tpProjectDatabase)
        Me.Tabber.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tabber.Location = New System.Drawing.Point(8, 8)
        Me.Tabber.MinimumSize = New System.Drawing.Size(495, 469)
        Me.Tabber.Name = "Tabber"
        Me.Tabber.Padding = New System.Drawing.Point(16, 6)
        Me.Tabber.SelectedIndex = 0
        Me.Tabber.Size = New System.Drawing.Size(495, 596)
        Me.Tabber.TabIndex = 11
        '
        'tpSettings
        '
        Me.tpSettings.Controls.Add(Me.PrjProps)
        Me.tpSettings.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpSettings.Location = New System.Drawing.Point(4, 33)
        Me.tpSettings.Name = "tpSettings"
        Me.tpSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSettings.Size = New System.Drawing.Size(487, 559)
        Me.tpSettings.TabIndex = 0
        Me.tpSettings.Text = "Settings"
        Me.tpSettings.UseVisualStyleBackColor = True
        '
        'tpProjectDatabase
        '
        Me.tpProjectDatabase.Controls.Add(Me.TableLayoutPanel1)
        Me.tpProjectDatabase.Controls.Add(Me.lblProjectDatabaseTitle)
        Me.tpProjectDatabase.Font = New System.Drawing.Font("Verdana", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tpProjectDatabase.Location = New System.Drawing.Point(4, 33)
        Me.tpProjectDatabase.Name = "tpProjectDatabase"
        Me.tpProjectDatabase.Padding = New System.Windows.Forms.Padding(3)
        Me.tpProjectDatabase.Size = New System.Drawing.Size(487, 535)
        Me.tpProjectDatabase.TabIndex = 1
        Me.tpProjectDatabase.Text = "Project Database"
        Me.tpProjectDatabase.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33332!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblTranslationStore, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProjectInfo, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.optAccessDatabase, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProjectDatabaseAccess, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.optSingleXmlFile, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProjectDatabaseXml, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.optSolutionLevel, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblSolutionStoreFile, 1, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProjectInfoFile, 2, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.optSQLCompact, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProjectDatabaseCompact, 1, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.optDatabaseServer, 0, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblCentralServer, 1, 5)
        Me.TableLayoutPanel1.Controls.Add(Me.lblProjectInfoForServer, 2, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(3, 76)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(481, 456)
        Me.TableLayoutPanel1.TabIndex = 4
        '
        'lblTranslationStore
        '
        Me.lblTranslationStore.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTranslationStore.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTranslationStore.Location = New System.Drawing.Point(164, 2)
        Me.lblTranslationStore.Name = "lblTranslationStore"
        Me.lblTranslationStore.Size = New System.Drawing.Size(151, 73)
        Me.lblTranslationStore.TabIndex = 0
        Me.lblTranslationStore.Text = "Languages and Translations"
        Me.lblTranslationStore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProjectInfo
        '
        Me.lblProjectInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProjectInfo.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectInfo.Location = New System.Drawing.Point(323, 2)
        Me.lblProjectInfo.Name = "lblProjectInfo"
        Me.lblProjectInfo.Size = New System.Drawing.Size(153, 73)
        Me.lblProjectInfo.TabIndex = 1
        Me.lblProjectInfo.Text = "Project Information"
        Me.lblProjectInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optAccessDatabase
        '
        Me.optAccessDatabase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optAccessDatabase.Location = New System.Drawing.Point(5, 80)
        Me.optAccessDatabase.Name = "optAccessDatabase"
        Me.optAccessDatabase.Size = New System.Drawing.Size(151, 67)
        Me.optAccessDatabase.TabIndex = 2
        Me.optAccessDatabase.TabStop = True
        Me.optAccessDatabase.Text = "Access Database"
        Me.optAccessDatabase.UseVisualStyleBackColor = True
        '
        'lblProjectDatabaseAccess
        '
        Me.lblProjectDatabaseAccess.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblProjectDatabaseAccess, 2)
        Me.lblProjectDatabaseAccess.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProjectDatabaseAccess.Location = New System.Drawing.Point(164, 77)
        Me.lblProjectDatabaseAccess.Name = "lblProjectDatabaseAccess"
        Me.lblProjectDatabaseAccess.Size = New System.Drawing.Size(312, 73)
        Me.lblProjectDatabaseAccess.TabIndex = 6
        Me.lblProjectDatabaseAccess.Text = "<project name>_ml.mlb"
        Me.lblProjectDatabaseAccess.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optSingleXmlFile
        '
        Me.optSingleXmlFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optSingleXmlFile.Location = New System.Drawing.Point(5, 155)
        Me.optSingleXmlFile.Name = "optSingleXmlFile"
        Me.optSingleXmlFile.Size = New System.Drawing.Size(151, 67)
        Me.optSingleXmlFile.TabIndex = 3
        Me.optSingleXmlFile.TabStop = True
        Me.optSingleXmlFile.Text = "Single XML File"
        Me.optSingleXmlFile.UseVisualStyleBackColor = True
        '
        'lblProjectDatabaseXml
        '
        Me.lblProjectDatabaseXml.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblProjectDatabaseXml, 2)
        Me.lblProjectDatabaseXml.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProjectDatabaseXml.Location = New System.Drawing.Point(164, 152)
        Me.lblProjectDatabaseXml.Name = "lblProjectDatabaseXml"
        Me.lblProjectDatabaseXml.Size = New System.Drawing.Size(312, 73)
        Me.lblProjectDatabaseXml.TabIndex = 8
        Me.lblProjectDatabaseXml.Text = "<project name>_ml.xml"
        Me.lblProjectDatabaseXml.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optSolutionLevel
        '
        Me.optSolutionLevel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optSolutionLevel.Location = New System.Drawing.Point(5, 230)
        Me.optSolutionLevel.Name = "optSolutionLevel"
        Me.optSolutionLevel.Size = New System.Drawing.Size(151, 67)
        Me.optSolutionLevel.TabIndex = 14
        Me.optSolutionLevel.TabStop = True
        Me.optSolutionLevel.Text = "Solution level"
        Me.optSolutionLevel.UseVisualStyleBackColor = True
        '
        'lblSolutionStoreFile
        '
        Me.lblSolutionStoreFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSolutionStoreFile.Location = New System.Drawing.Point(164, 227)
        Me.lblSolutionStoreFile.Name = "lblSolutionStoreFile"
        Me.lblSolutionStoreFile.Size = New System.Drawing.Size(151, 73)
        Me.lblSolutionStoreFile.TabIndex = 15
        Me.lblSolutionStoreFile.Text = "<solution name>_mlt.xml"
        Me.lblSolutionStoreFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProjectInfoFile
        '
        Me.lblProjectInfoFile.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProjectInfoFile.Location = New System.Drawing.Point(323, 227)
        Me.lblProjectInfoFile.Name = "lblProjectInfoFile"
        Me.lblProjectInfoFile.Size = New System.Drawing.Size(153, 73)
        Me.lblProjectInfoFile.TabIndex = 16
        Me.lblProjectInfoFile.Text = "<project name>_mlp.xml"
        Me.lblProjectInfoFile.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optSQLCompact
        '
        Me.optSQLCompact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optSQLCompact.Location = New System.Drawing.Point(5, 305)
        Me.optSQLCompact.Name = "optSQLCompact"
        Me.optSQLCompact.Size = New System.Drawing.Size(151, 67)
        Me.optSQLCompact.TabIndex = 12
        Me.optSQLCompact.TabStop = True
        Me.optSQLCompact.Text = "SQL Server Compact Database"
        Me.optSQLCompact.UseVisualStyleBackColor = True
        '
        'lblProjectDatabaseCompact
        '
        Me.lblProjectDatabaseCompact.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblProjectDatabaseCompact, 2)
        Me.lblProjectDatabaseCompact.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProjectDatabaseCompact.Location = New System.Drawing.Point(164, 302)
        Me.lblProjectDatabaseCompact.Name = "lblProjectDatabaseCompact"
        Me.lblProjectDatabaseCompact.Size = New System.Drawing.Size(312, 73)
        Me.lblProjectDatabaseCompact.TabIndex = 13
        Me.lblProjectDatabaseCompact.Text = "<project name>_ml.sdf"
        Me.lblProjectDatabaseCompact.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'optDatabaseServer
        '
        Me.optDatabaseServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.optDatabaseServer.Enabled = False
        Me.optDatabaseServer.Location = New System.Drawing.Point(5, 380)
        Me.optDatabaseServer.Name = "optDatabaseServer"
        Me.optDatabaseServer.Size = New System.Drawing.Size(151, 71)
        Me.optDatabaseServer.TabIndex = 11
        Me.optDatabaseServer.TabStop = True
        Me.optDatabaseServer.Text = "Server"
        Me.optDatabaseServer.UseVisualStyleBackColor = True
        '
        'lblCentralServer
        '
        Me.lblCentralServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblCentralServer.Location = New System.Drawing.Point(164, 377)
        Me.lblCentralServer.Name = "lblCentralServer"
        Me.lblCentralServer.Size = New System.Drawing.Size(151, 77)
        Me.lblCentralServer.TabIndex = 10
        Me.lblCentralServer.Text = "Central Database"
        Me.lblCentralServer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProjectInfoForServer
        '
        Me.lblProjectInfoForServer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblProjectInfoForServer.Location = New System.Drawing.Point(323, 377)
        Me.lblProjectInfoForServer.Name = "lblProjectInfoForServer"
        Me.lblProjectInfoForServer.Size = New System.Drawing.Size(153, 77)
        Me.lblProjectInfoForServer.TabIndex = 9
        Me.lblProjectInfoForServer.Text = "<project name>_ml.xml"
        Me.lblProjectInfoForServer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblProjectDatabaseTitle
        '
        Me.lblProjectDatabaseTitle.BackColor = System.Drawing.SystemColors.Info
        Me.lblProjectDatabaseTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProjectDatabaseTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblProjectDatabaseTitle.Font = New System.Drawing.Font("Verdana", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProjectDatabaseTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblProjectDatabaseTitle.Name = "lblProjectDatabaseTitle"
        Me.lblProjectDatabaseTitle.Size = New System.Drawing.Size(481, 73)
        Me.lblProjectDatabaseTitle.TabIndex = 0
        Me.lblProjectDatabaseTitle.Text = "How should Multi-Language for Visual Studio store data for your project?"
        Me.lblProjectDatabaseTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmProjectProperties
        '
        Me.AccessibleDescription = ""
        Me.AccessibleName = ""
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(510, 650)
        Me.Controls.Add(Me.Tabber)
        Me.Controls.Add(Me.btCancel)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.btHelp)
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Project_Properties_Dialog.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, "")
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 400)
        Me.Name = "frmProjectProperties"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Project Properties"
        Me.Tabber.ResumeLayout(False)
        Me.tpSettings.ResumeLayout(False)
        Me.tpProjectDatabase.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btCancel As Button
    Friend WithEvents btOk As Button
    Friend WithEvents btHelp As Button
    Friend WithEvents HelpProvider1 As HelpProvider
    Friend WithEvents Tabber As TabControl
    Friend WithEvents tpSettings As TabPage
    Friend WithEvents PrjProps As ctlProjectProperties
    Friend WithEvents lblProjectDatabaseTitle As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents lblTranslationStore As Label
    Friend WithEvents lblProjectInfo As Label
    Friend WithEvents optAccessDatabase As RadioButton
    Friend WithEvents optSingleXmlFile As RadioButton
    Friend WithEvents lblProjectDatabaseAccess As Label
    Friend WithEvents lblProjectDatabaseXml As Label
    Friend WithEvents optDatabaseServer As RadioButton
    Friend WithEvents lblCentralServer As Label
    Friend WithEvents lblProjectInfoForServer As Label
    Friend WithEvents optSQLCompact As RadioButton
    Friend WithEvents lblProjectDatabaseCompact As Label
    Friend WithEvents tpProjectDatabase As TabPage
    Friend WithEvents lblProjectInfoFile As Label
    Friend WithEvents lblSolutionStoreFile As Label
    Friend WithEvents optSolutionLevel As RadioButton
End Class
