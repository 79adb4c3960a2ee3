<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetLocalizable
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetLocalizable))
        Me.dgvComponents = New System.Windows.Forms.DataGridView()
        Me.colComponent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colLocalizable = New clsDgvBooleanColumn()
        Me.colStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbTitle = New System.Windows.Forms.Label()
        CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dgvComponents
        '
        Me.dgvComponents.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvComponents.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvComponents.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colComponent, Me.colLocalizable, Me.colStatus})
        Me.dgvComponents.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvComponents.Location = New System.Drawing.Point(0, 63)
        Me.dgvComponents.Name = "dgvComponents"
        Me.dgvComponents.RowHeadersVisible = False
        Me.dgvComponents.Size = New System.Drawing.Size(382, 379)
        Me.dgvComponents.TabIndex = 0
        '
        'colComponent
        '
        Me.colComponent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colComponent.DataPropertyName = "ComponentName"
        Me.colComponent.HeaderText = "Component"
        Me.colComponent.Name = "colComponent"
        '
        'colLocalizable
        '
        Me.colLocalizable.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colLocalizable.DataPropertyName = "IsLocalizable"
        Me.colLocalizable.FillWeight = 30.0!
        Me.colLocalizable.HeaderText = "Localizable"
        Me.colLocalizable.ImageFalse = CType(resources.GetObject("colLocalizable.ImageFalse"), System.Drawing.Icon)
        Me.colLocalizable.ImageTrue = CType(resources.GetObject("colLocalizable.ImageTrue"), System.Drawing.Icon)
        Me.colLocalizable.Name = "colLocalizable"
        Me.colLocalizable.ShowRightBorder = True
        '
        'colStatus
        '
        Me.colStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colStatus.DataPropertyName = "StatusText"
        Me.colStatus.FillWeight = 30.0!
        Me.colStatus.HeaderText = "Status"
        Me.colStatus.Name = "colStatus"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ComponentName"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Component"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "StatusText"
        Me.DataGridViewTextBoxColumn2.FillWeight = 30.0!
        Me.DataGridViewTextBoxColumn2.HeaderText = "Status"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbTitle)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(382, 63)
        Me.Panel1.TabIndex = 1
        '
        'lbTitle
        '
        Me.lbTitle.BackColor = System.Drawing.SystemColors.Control
        Me.lbTitle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbTitle.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbTitle.Location = New System.Drawing.Point(0, 0)
        Me.lbTitle.Name = "lbTitle"
        Me.lbTitle.Size = New System.Drawing.Size(382, 63)
        Me.lbTitle.TabIndex = 0
        Me.lbTitle.Text = "Setting Localizable Property for Forms and Controls"
        '
        'frmSetLocalizable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(382, 442)
        Me.Controls.Add(Me.dgvComponents)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSetLocalizable"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Setting Localizable"
        CType(Me.dgvComponents, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dgvComponents As System.Windows.Forms.DataGridView
    Friend WithEvents colComponent As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colLocalizable As clsDgvBooleanColumn
    Friend WithEvents colStatus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbTitle As System.Windows.Forms.Label

End Class
