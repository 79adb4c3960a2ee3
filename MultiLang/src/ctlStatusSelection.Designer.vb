<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ctlStatusSelection
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cbMissing = New System.Windows.Forms.CheckBox()
        Me.cbOriginal = New System.Windows.Forms.CheckBox()
        Me.cbEdited = New System.Windows.Forms.CheckBox()
        Me.cbGlobalDatabase = New System.Windows.Forms.CheckBox()
        Me.cbOutOfDate = New System.Windows.Forms.CheckBox()
        Me.cbImported = New System.Windows.Forms.CheckBox()
        Me.cbOnlineTranslation = New System.Windows.Forms.CheckBox()
        Me.cbExcelImport = New System.Windows.Forms.CheckBox()
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'cbMissing
        '
        Me.cbMissing.BackColor = System.Drawing.Color.White
        Me.cbMissing.Location = New System.Drawing.Point(2, 2)
        Me.cbMissing.Name = "cbMissing"
        Me.cbMissing.Size = New System.Drawing.Size(109, 18)
        Me.cbMissing.TabIndex = 0
        Me.cbMissing.Text = "Missing"
        Me.tt.SetToolTip(Me.cbMissing, "Missing translation")
        Me.cbMissing.UseVisualStyleBackColor = False
        '
        'cbOriginal
        '
        Me.cbOriginal.BackColor = System.Drawing.Color.LightBlue
        Me.cbOriginal.Location = New System.Drawing.Point(117, 2)
        Me.cbOriginal.Name = "cbOriginal"
        Me.cbOriginal.Size = New System.Drawing.Size(109, 18)
        Me.cbOriginal.TabIndex = 1
        Me.cbOriginal.Text = "Original"
        Me.tt.SetToolTip(Me.cbOriginal, "The original text from the project")
        Me.cbOriginal.UseVisualStyleBackColor = False
        '
        'cbEdited
        '
        Me.cbEdited.BackColor = System.Drawing.Color.White
        Me.cbEdited.Location = New System.Drawing.Point(232, 2)
        Me.cbEdited.Name = "cbEdited"
        Me.cbEdited.Size = New System.Drawing.Size(109, 18)
        Me.cbEdited.TabIndex = 2
        Me.cbEdited.Text = "Edited"
        Me.tt.SetToolTip(Me.cbEdited, "The translation has been edited in Multi-Language")
        Me.cbEdited.UseVisualStyleBackColor = False
        '
        'cbGlobalDatabase
        '
        Me.cbGlobalDatabase.BackColor = System.Drawing.Color.Khaki
        Me.cbGlobalDatabase.Location = New System.Drawing.Point(347, 2)
        Me.cbGlobalDatabase.Name = "cbGlobalDatabase"
        Me.cbGlobalDatabase.Size = New System.Drawing.Size(109, 18)
        Me.cbGlobalDatabase.TabIndex = 3
        Me.cbGlobalDatabase.Text = "Global database"
        Me.tt.SetToolTip(Me.cbGlobalDatabase, "The translation was copied from Multi-Language's global database (translation mem" & _
                "ory)")
        Me.cbGlobalDatabase.UseVisualStyleBackColor = False
        '
        'cbOutOfDate
        '
        Me.cbOutOfDate.BackColor = System.Drawing.Color.White
        Me.cbOutOfDate.Location = New System.Drawing.Point(347, 26)
        Me.cbOutOfDate.Name = "cbOutOfDate"
        Me.cbOutOfDate.Size = New System.Drawing.Size(109, 18)
        Me.cbOutOfDate.TabIndex = 7
        Me.cbOutOfDate.Text = "Out of date"
        Me.tt.SetToolTip(Me.cbOutOfDate, "The translation is out of date, because the " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "original text in the project has been mod" & _
                "ified")
        Me.cbOutOfDate.UseVisualStyleBackColor = False
        '
        'cbImported
        '
        Me.cbImported.BackColor = System.Drawing.Color.White
        Me.cbImported.Location = New System.Drawing.Point(232, 26)
        Me.cbImported.Name = "cbImported"
        Me.cbImported.Size = New System.Drawing.Size(109, 18)
        Me.cbImported.TabIndex = 6
        Me.cbImported.Text = "Imported"
        Me.tt.SetToolTip(Me.cbImported, "The translation was imported from previous" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "localization of the project (" & _
                "without Multi-Language)")
        Me.cbImported.UseVisualStyleBackColor = False
        '
        'cbOnlineTranslation
        '
        Me.cbOnlineTranslation.BackColor = System.Drawing.Color.LightCoral
        Me.cbOnlineTranslation.Location = New System.Drawing.Point(117, 26)
        Me.cbOnlineTranslation.Name = "cbOnlineTranslation"
        Me.cbOnlineTranslation.Size = New System.Drawing.Size(109, 18)
        Me.cbOnlineTranslation.TabIndex = 5
        Me.cbOnlineTranslation.Text = "Online translation"
        Me.tt.SetToolTip(Me.cbOnlineTranslation, "The translation was generated automatically" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "using online translation")
        Me.cbOnlineTranslation.UseVisualStyleBackColor = False
        '
        'cbExcelImport
        '
        Me.cbExcelImport.BackColor = System.Drawing.Color.PaleGreen
        Me.cbExcelImport.Location = New System.Drawing.Point(2, 26)
        Me.cbExcelImport.Name = "cbExcelImport"
        Me.cbExcelImport.Size = New System.Drawing.Size(109, 18)
        Me.cbExcelImport.TabIndex = 4
        Me.cbExcelImport.Text = "Excel Import"
        Me.tt.SetToolTip(Me.cbExcelImport, "The translation was imported from Excel" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(or from an Open Document Spreadsheet" & _
                ")")
        Me.cbExcelImport.UseVisualStyleBackColor = False
        '
        'ctlStatusSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.cbOutOfDate)
        Me.Controls.Add(Me.cbImported)
        Me.Controls.Add(Me.cbOnlineTranslation)
        Me.Controls.Add(Me.cbExcelImport)
        Me.Controls.Add(Me.cbGlobalDatabase)
        Me.Controls.Add(Me.cbEdited)
        Me.Controls.Add(Me.cbOriginal)
        Me.Controls.Add(Me.cbMissing)
        Me.Name = "ctlStatusSelection"
        Me.Size = New System.Drawing.Size(458, 48)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbMissing As System.Windows.Forms.CheckBox
    Friend WithEvents cbOriginal As System.Windows.Forms.CheckBox
    Friend WithEvents cbEdited As System.Windows.Forms.CheckBox
    Friend WithEvents cbGlobalDatabase As System.Windows.Forms.CheckBox
    Friend WithEvents cbOutOfDate As System.Windows.Forms.CheckBox
    Friend WithEvents cbImported As System.Windows.Forms.CheckBox
    Friend WithEvents cbOnlineTranslation As System.Windows.Forms.CheckBox
    Friend WithEvents cbExcelImport As System.Windows.Forms.CheckBox
    Friend WithEvents tt As System.Windows.Forms.ToolTip
End Class
