Partial Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    Friend WithEvents cmiIsLangSep As ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents cmiUseBackgroundColours As ToolStripMenuItem
    Friend WithEvents cmiRescanThisModule As ToolStripMenuItem
    Friend WithEvents cmiContextSourceOnlySep As ToolStripSeparator
    Friend WithEvents cmiSelectAllNonHidden As ToolStripMenuItem
    Friend WithEvents cmiHideAllNonSelected As ToolStripMenuItem
    Friend WithEvents cmiFilterUsingRegex As ToolStripMenuItem
    Friend WithEvents cmiCBSourceOnlySep As ToolStripSeparator
    Friend WithEvents cmiCBFilterRegEx As ToolStripMenuItem
    Friend WithEvents cmiSMSourceOnlySep As ToolStripSeparator
    Friend WithEvents cmiSMFilterRegEx As ToolStripMenuItem
    Friend WithEvents cmiLanguageOriginal As ToolStripMenuItem
    Friend WithEvents cmiLanguageGoogleTranslator As ToolStripMenuItem
    Friend WithEvents cmiUseStatusTooltip As ToolStripMenuItem
    Friend WithEvents cmiOutOfDate As ToolStripMenuItem
    Friend WithEvents cmiLanguageAddToProject As ToolStripMenuItem
    Friend WithEvents cmiDeleteResource As ToolStripMenuItem
    Friend WithEvents cmiLanguageGoToNextMissingTranslation As ToolStripMenuItem
    Friend WithEvents cmiSMHideIndividualString As ToolStripMenuItem
    Friend WithEvents cmiSMHideLine As ToolStripMenuItem
    Friend WithEvents cmiSMHideSpecificMethodSep As ToolStripSeparator
    Friend WithEvents cmiConflicted As ToolStripMenuItem
End Class
