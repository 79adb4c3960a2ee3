Partial Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    'ctlToolWindow overrides dispose to clean up the component list.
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

    Friend WithEvents ilToolbar As System.Windows.Forms.ImageList
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents cmGrids As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiRemoveLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSetFontForLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiChangeLanguageIdentification As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiAdvancedCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiGotoNextMissingTranslation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiGotoNextOutOfDate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiGotoNextLineBreakConflict As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiCopyToCurrentText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiTranslationSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiSelectedSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiCopyFromCurrentText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiCopyFromResourceString As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiRemoveTranslation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSelectDifferentStringID As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSyncWithGlobalDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiTranslationMemory As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmCheckBox As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmSunMoon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiCBSelectProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiCBDeselectProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiCBSelectText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiCBDeselectText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSMHideProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSMShowProperty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSMPropertySep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiCBPropertySep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiSMHideAllNonSelected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSMTextSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiSMHideText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSMShowText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiContextGotoSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiIgnoreThisComponent As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiTranslationStatus As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiOriginalText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiEdited As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiGlobalDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiSpreadsheetImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiOnlineTranslation As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiImportedLocalization As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiFallback As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmiTranslationStatusSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmiLanguageMicrosoftTranslator As System.Windows.Forms.ToolStripMenuItem
End Class
