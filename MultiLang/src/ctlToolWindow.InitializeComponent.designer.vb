Option Explicit On
Option Strict Off

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlToolWindow))
        Me.ilToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.cmGrids = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiTranslationStatus = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiOriginalText = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiEdited = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiGlobalDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSpreadsheetImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiOnlineTranslation = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiImportedLocalization = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiOutOfDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiFallback = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiConflicted = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiUseBackgroundColours = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiUseStatusTooltip = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiTranslationStatusSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiRemoveLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSetFontForLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiChangeLanguageIdentification = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiLanguageMicrosoftTranslator = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiLanguageGoogleTranslator = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiLanguageDeepLTranslator = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiLanguageOriginal = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiLanguageAddToProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiLanguageGoToNextMissingTranslation = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiIsLangSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiCopyToCurrentText = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiCopyFromCurrentText = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiCopyFromResourceString = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiRemoveTranslation = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiDeleteResource = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiTranslationMemory = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiTranslationSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSelectDifferentStringID = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSyncWithGlobalDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSelectedSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiRescanThisModule = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiAdvancedCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiGotoNextMissingTranslation = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiGotoNextOutOfDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiGotoNextLineBreakConflict = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiContextGotoSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSelectAllNonHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiHideAllNonSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiFilterUsingRegex = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiContextSourceOnlySep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiIgnoreThisComponent = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmCheckBox = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiCBSelectProperty = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiCBDeselectProperty = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiCBPropertySep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiCBSelectText = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiCBDeselectText = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiCBSourceOnlySep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiCBFilterRegEx = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmSunMoon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiSMHideProperty = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSMShowProperty = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSMPropertySep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSMHideAllNonSelected = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSMTextSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSMHideText = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSMShowText = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSMSourceOnlySep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSMFilterRegEx = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSMHideSpecificMethodSep = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiSMHideIndividualString = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmiSMHideLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmGrids.SuspendLayout()
        Me.cmCheckBox.SuspendLayout()
        Me.cmSunMoon.SuspendLayout()
        Me.SuspendLayout()
        '
        'ilToolbar
        '
        Me.ilToolbar.ImageStream = CType(resources.GetObject("ilToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolbar.TransparentColor = System.Drawing.Color.Silver
        Me.ilToolbar.Images.SetKeyName(0, "")
        Me.ilToolbar.Images.SetKeyName(1, "")
        Me.ilToolbar.Images.SetKeyName(2, "")
        Me.ilToolbar.Images.SetKeyName(3, "")
        Me.ilToolbar.Images.SetKeyName(4, "")
        Me.ilToolbar.Images.SetKeyName(5, "")
        Me.ilToolbar.Images.SetKeyName(6, "")
        Me.ilToolbar.Images.SetKeyName(7, "")
        Me.ilToolbar.Images.SetKeyName(8, "")
        Me.ilToolbar.Images.SetKeyName(9, "")
        Me.ilToolbar.Images.SetKeyName(10, "")
        Me.ilToolbar.Images.SetKeyName(11, "")
        Me.ilToolbar.Images.SetKeyName(12, "AddDialog.bmp")
        Me.ilToolbar.Images.SetKeyName(13, "")
        Me.ilToolbar.Images.SetKeyName(14, "")
        Me.ilToolbar.Images.SetKeyName(15, "")
        Me.ilToolbar.Images.SetKeyName(16, "")
        Me.ilToolbar.Images.SetKeyName(17, "")
        Me.ilToolbar.Images.SetKeyName(18, "")
        Me.ilToolbar.Images.SetKeyName(19, "")
        Me.ilToolbar.Images.SetKeyName(20, "")
        Me.ilToolbar.Images.SetKeyName(21, "")
        Me.ilToolbar.Images.SetKeyName(22, "")
        Me.ilToolbar.Images.SetKeyName(23, "")
        Me.ilToolbar.Images.SetKeyName(24, "")
        Me.ilToolbar.Images.SetKeyName(25, "")
        Me.ilToolbar.Images.SetKeyName(26, "")
        Me.ilToolbar.Images.SetKeyName(27, "")
        Me.ilToolbar.Images.SetKeyName(28, "")
        Me.ilToolbar.Images.SetKeyName(29, "")
        Me.ilToolbar.Images.SetKeyName(30, "")
        Me.ilToolbar.Images.SetKeyName(31, "")
        Me.ilToolbar.Images.SetKeyName(32, "Form_16_16_2005_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(33, "")
        Me.ilToolbar.Images.SetKeyName(34, "")
        Me.ilToolbar.Images.SetKeyName(35, "")
        Me.ilToolbar.Images.SetKeyName(36, "")
        Me.ilToolbar.Images.SetKeyName(37, "")
        Me.ilToolbar.Images.SetKeyName(38, "")
        Me.ilToolbar.Images.SetKeyName(39, "")
        Me.ilToolbar.Images.SetKeyName(40, "")
        Me.ilToolbar.Images.SetKeyName(41, "")
        Me.ilToolbar.Images.SetKeyName(42, "")
        Me.ilToolbar.Images.SetKeyName(43, "")
        Me.ilToolbar.Images.SetKeyName(44, "")
        Me.ilToolbar.Images.SetKeyName(45, "")
        Me.ilToolbar.Images.SetKeyName(46, "")
        Me.ilToolbar.Images.SetKeyName(47, "")
        Me.ilToolbar.Images.SetKeyName(48, "")
        Me.ilToolbar.Images.SetKeyName(49, "")
        Me.ilToolbar.Images.SetKeyName(50, "")
        Me.ilToolbar.Images.SetKeyName(51, "")
        Me.ilToolbar.Images.SetKeyName(52, "")
        Me.ilToolbar.Images.SetKeyName(53, "")
        Me.ilToolbar.Images.SetKeyName(54, "excelExport2.bmp")
        Me.ilToolbar.Images.SetKeyName(55, "excelImport2.bmp")
        Me.ilToolbar.Images.SetKeyName(56, "Cleanup16Colour.bmp")
        Me.ilToolbar.Images.SetKeyName(57, "RefreshSelected.bmp")
        Me.ilToolbar.Images.SetKeyName(58, "RefreshCurrent.bmp")
        Me.ilToolbar.Images.SetKeyName(59, "World_Grey.bmp")
        Me.ilToolbar.Images.SetKeyName(60, "fishing.bmp")
        Me.ilToolbar.Images.SetKeyName(61, "Squirrel.bmp")
        Me.ilToolbar.Images.SetKeyName(62, "webconfig_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(63, "filter.bmp")
        Me.ilToolbar.Images.SetKeyName(64, "HtmlPage_16_16_2005.bmp")
        Me.ilToolbar.Images.SetKeyName(65, "AddDialog3.bmp")
        Me.ilToolbar.Images.SetKeyName(66, "AddCombo3.bmp")
        Me.ilToolbar.Images.SetKeyName(67, "AddCombo.bmp")
        Me.ilToolbar.Images.SetKeyName(68, "AddSwitch.bmp")
        Me.ilToolbar.Images.SetKeyName(69, "RuntimeSupport.bmp")
        Me.ilToolbar.Images.SetKeyName(70, "Attrib.bmp")
        Me.ilToolbar.Images.SetKeyName(71, "Canvas.bmp")
        Me.ilToolbar.Images.SetKeyName(72, "OpenOfficeCalc.bmp")
        Me.ilToolbar.Images.SetKeyName(73, "ResourceResx.bmp")
        Me.ilToolbar.Images.SetKeyName(74, "XtraReport_16_16_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(75, "stars_16_16.bmp")
        Me.ilToolbar.Images.SetKeyName(76, "RcFileExport.bmp")
        Me.ilToolbar.Images.SetKeyName(77, "WrapText_Grey.bmp")
        Me.ilToolbar.Images.SetKeyName(78, "WrapText_Border.bmp")
        Me.ilToolbar.Images.SetKeyName(79, "WrapText_Conflict.bmp")
        Me.ilToolbar.Images.SetKeyName(80, "RcFileImport.bmp")
        Me.ilToolbar.Images.SetKeyName(81, "Control_16_16_2005_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(82, "WebControl_16_16_2005_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(83, "WebPage_16_16_2005_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(84, "MasterPage_16_16_2005_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(85, "Menu_16_16_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(86, "OpenFolder_16_16_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(87, "ClosedFolder_16_16_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(88, "UnChecked_16_16_Grey.bmp")
        Me.ilToolbar.Images.SetKeyName(89, "Checked_16_16_Grey.bmp")
        Me.ilToolbar.Images.SetKeyName(90, "Default_grey.bmp")
        Me.ilToolbar.Images.SetKeyName(91, "ColumnSizeMode.bmp")
        Me.ilToolbar.Images.SetKeyName(92, "sunset2.bmp")
        Me.ilToolbar.Images.SetKeyName(93, "NoEntry_16_16.bmp")
        Me.ilToolbar.Images.SetKeyName(94, "VisualStudio.bmp")
        Me.ilToolbar.Images.SetKeyName(95, "University.bmp")
        Me.ilToolbar.Images.SetKeyName(96, "wizard.bmp")
        Me.ilToolbar.Images.SetKeyName(97, "traffic_light.bmp")
        Me.ilToolbar.Images.SetKeyName(98, "speech_bubble_text.bmp")
        Me.ilToolbar.Images.SetKeyName(99, "WpfPage.bmp")
        Me.ilToolbar.Images.SetKeyName(100, "WpfUserControl.bmp")
        Me.ilToolbar.Images.SetKeyName(101, "WpfWindow.bmp")
        Me.ilToolbar.Images.SetKeyName(102, "WpfXmlFile.bmp")
        Me.ilToolbar.Images.SetKeyName(103, "UnChecked_Attribute.bmp")
        Me.ilToolbar.Images.SetKeyName(104, "Checked_Attribute.bmp")
        Me.ilToolbar.Images.SetKeyName(105, "Attribute2.bmp")
        Me.ilToolbar.Images.SetKeyName(106, "BingTranslator.gif")
        Me.ilToolbar.Images.SetKeyName(107, "google.gif")
        Me.ilToolbar.Images.SetKeyName(108, "CheckedDisabled.gif")
        Me.ilToolbar.Images.SetKeyName(109, "MvcViewPage.gif")
        '
        'cmGrids
        '
        Me.cmGrids.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiTranslationStatus, Me.cmiTranslationStatusSep, Me.cmiLanguage, Me.cmiIsLangSep, Me.cmiCopyToCurrentText, Me.cmiCopyFromCurrentText, Me.cmiCopyFromResourceString, Me.cmiRemoveTranslation, Me.cmiDeleteResource, Me.cmiTranslationMemory, Me.cmiTranslationSep, Me.cmiSelectDifferentStringID, Me.cmiSyncWithGlobalDatabase, Me.cmiSelectedSep, Me.cmiRescanThisModule, Me.cmiAdvancedCopy, Me.cmiGotoNextMissingTranslation, Me.cmiGotoNextOutOfDate, Me.cmiGotoNextLineBreakConflict, Me.cmiContextGotoSep, Me.cmiSelectAllNonHidden, Me.cmiHideAllNonSelected, Me.cmiFilterUsingRegex, Me.cmiContextSourceOnlySep, Me.cmiIgnoreThisComponent})
        Me.cmGrids.Name = "cmControlsLangNonSelected"
        Me.HelpProvider1.SetShowHelp(Me.cmGrids, True)
        Me.cmGrids.Size = New System.Drawing.Size(318, 458)
        '
        'cmiTranslationStatus
        '
        Me.cmiTranslationStatus.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiOriginalText, Me.cmiEdited, Me.cmiGlobalDatabase, Me.cmiSpreadsheetImport, Me.cmiOnlineTranslation, Me.cmiImportedLocalization, Me.cmiOutOfDate, Me.cmiFallback, Me.cmiConflicted, Me.ToolStripSeparator2, Me.cmiUseBackgroundColours, Me.cmiUseStatusTooltip})
        Me.cmiTranslationStatus.Image = Global.MultiLang.ProjectResources.traffic_light
        Me.cmiTranslationStatus.Name = "cmiTranslationStatus"
        Me.cmiTranslationStatus.Size = New System.Drawing.Size(317, 22)
        Me.cmiTranslationStatus.Text = "Translation status"
        '
        'cmiOriginalText
        '
        Me.cmiOriginalText.Name = "cmiOriginalText"
        Me.cmiOriginalText.Size = New System.Drawing.Size(202, 22)
        Me.cmiOriginalText.Text = "Original Text"
        '
        'cmiEdited
        '
        Me.cmiEdited.Name = "cmiEdited"
        Me.cmiEdited.Size = New System.Drawing.Size(202, 22)
        Me.cmiEdited.Text = "Edited"
        '
        'cmiGlobalDatabase
        '
        Me.cmiGlobalDatabase.Name = "cmiGlobalDatabase"
        Me.cmiGlobalDatabase.Size = New System.Drawing.Size(202, 22)
        Me.cmiGlobalDatabase.Text = "Global database"
        '
        'cmiSpreadsheetImport
        '
        Me.cmiSpreadsheetImport.Name = "cmiSpreadsheetImport"
        Me.cmiSpreadsheetImport.Size = New System.Drawing.Size(202, 22)
        Me.cmiSpreadsheetImport.Text = "Spreadsheet import"
        '
        'cmiOnlineTranslation
        '
        Me.cmiOnlineTranslation.Name = "cmiOnlineTranslation"
        Me.cmiOnlineTranslation.Size = New System.Drawing.Size(202, 22)
        Me.cmiOnlineTranslation.Text = "Online translation"
        '
        'cmiImportedLocalization
        '
        Me.cmiImportedLocalization.Name = "cmiImportedLocalization"
        Me.cmiImportedLocalization.Size = New System.Drawing.Size(202, 22)
        Me.cmiImportedLocalization.Text = "Imported localization"
        '
        'cmiOutOfDate
        '
        Me.cmiOutOfDate.Name = "cmiOutOfDate"
        Me.cmiOutOfDate.Size = New System.Drawing.Size(202, 22)
        Me.cmiOutOfDate.Text = "Out of date"
        '
        'cmiFallback
        '
        Me.cmiFallback.Enabled = False
        Me.cmiFallback.Name = "cmiFallback"
        Me.cmiFallback.Size = New System.Drawing.Size(202, 22)
        Me.cmiFallback.Text = "Fallback"
        '
        'cmiConflicted
        '
        Me.cmiConflicted.Enabled = False
        Me.cmiConflicted.Name = "cmiConflicted"
        Me.cmiConflicted.Size = New System.Drawing.Size(202, 22)
        Me.cmiConflicted.Text = "Conflicted"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(199, 6)
        '
        'cmiUseBackgroundColours
        '
        Me.cmiUseBackgroundColours.Name = "cmiUseBackgroundColours"
        Me.cmiUseBackgroundColours.Size = New System.Drawing.Size(202, 22)
        Me.cmiUseBackgroundColours.Text = "Use background colours"
        Me.cmiUseBackgroundColours.ToolTipText = "Indicate the translation status with the background colour."
        '
        'cmiUseStatusTooltip
        '
        Me.cmiUseStatusTooltip.Name = "cmiUseStatusTooltip"
        Me.cmiUseStatusTooltip.Size = New System.Drawing.Size(202, 22)
        Me.cmiUseStatusTooltip.Text = "Show status as tooltip"
        Me.cmiUseStatusTooltip.ToolTipText = "If selected:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- The tooltip on a cell shows the translation status." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If not select" &
    "ed:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "- If the cell text is truncated of wrapped around," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "  then the complete text is shown as" &
    " a tooltip."
        '
        'cmiTranslationStatusSep
        '
        Me.cmiTranslationStatusSep.Name = "cmiTranslationStatusSep"
        Me.cmiTranslationStatusSep.Size = New System.Drawing.Size(314, 6)
        '
        'cmiLanguage
        '
        Me.cmiLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiRemoveLanguage, Me.cmiSetFontForLanguage, Me.cmiChangeLanguageIdentification, Me.cmiLanguageMicrosoftTranslator, Me.cmiLanguageGoogleTranslator, Me.cmiLanguageDeepLTranslator, Me.cmiLanguageOriginal, Me.cmiLanguageAddToProject, Me.cmiLanguageGoToNextMissingTranslation})
        Me.cmiLanguage.Image = Global.MultiLang.ProjectResources.speech_bubble_text
        Me.cmiLanguage.Name = "cmiLanguage"
        Me.cmiLanguage.Size = New System.Drawing.Size(317, 22)
        Me.cmiLanguage.Text = "Language"
        '
        'cmiRemoveLanguage
        '
        Me.cmiRemoveLanguage.Image = Global.MultiLang.ProjectResources.RemoveLanguage
        Me.cmiRemoveLanguage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiRemoveLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiRemoveLanguage.Name = "cmiRemoveLanguage"
        Me.cmiRemoveLanguage.Size = New System.Drawing.Size(243, 22)
        Me.cmiRemoveLanguage.Text = "Remove Language"
        '
        'cmiSetFontForLanguage
        '
        Me.cmiSetFontForLanguage.Image = Global.MultiLang.ProjectResources.font
        Me.cmiSetFontForLanguage.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiSetFontForLanguage.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSetFontForLanguage.Name = "cmiSetFontForLanguage"
        Me.cmiSetFontForLanguage.Size = New System.Drawing.Size(243, 22)
        Me.cmiSetFontForLanguage.Text = "Set Font for Language"
        '
        'cmiChangeLanguageIdentification
        '
        Me.cmiChangeLanguageIdentification.Image = Global.MultiLang.ProjectResources.ChangeLanguage
        Me.cmiChangeLanguageIdentification.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiChangeLanguageIdentification.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiChangeLanguageIdentification.Name = "cmiChangeLanguageIdentification"
        Me.cmiChangeLanguageIdentification.Size = New System.Drawing.Size(243, 22)
        Me.cmiChangeLanguageIdentification.Text = "Change Language Identification"
        '
        'cmiLanguageMicrosoftTranslator
        '
        Me.cmiLanguageMicrosoftTranslator.Image = Global.MultiLang.ProjectResources.BingTranslator
        Me.cmiLanguageMicrosoftTranslator.Name = "cmiLanguageMicrosoftTranslator"
        Me.cmiLanguageMicrosoftTranslator.Size = New System.Drawing.Size(243, 22)
        Me.cmiLanguageMicrosoftTranslator.Text = "Microsoft Translator (online)"
        '
        'cmiLanguageGoogleTranslator
        '
        Me.cmiLanguageGoogleTranslator.Image = Global.MultiLang.ProjectResources.google
        Me.cmiLanguageGoogleTranslator.Name = "cmiLanguageGoogleTranslator"
        Me.cmiLanguageGoogleTranslator.Size = New System.Drawing.Size(243, 22)
        Me.cmiLanguageGoogleTranslator.Text = "Google Translator (online)"
        '
        'cmiLanguageDeepLTranslator
        '
        Me.cmiLanguageDeepLTranslator.Image = Global.MultiLang.ProjectResources.DeepL_16_16
        Me.cmiLanguageDeepLTranslator.Name = "cmiLanguageDeepLTranslator"
        Me.cmiLanguageDeepLTranslator.Size = New System.Drawing.Size(243, 22)
        Me.cmiLanguageDeepLTranslator.Text = "DeepL Translator (online)"
        '
        'cmiLanguageOriginal
        '
        Me.cmiLanguageOriginal.Name = "cmiLanguageOriginal"
        Me.cmiLanguageOriginal.Size = New System.Drawing.Size(243, 22)
        Me.cmiLanguageOriginal.Text = "Original language of project"
        '
        'cmiLanguageAddToProject
        '
        Me.cmiLanguageAddToProject.Image = Global.MultiLang.ProjectResources.AddLanguage
        Me.cmiLanguageAddToProject.Name = "cmiLanguageAddToProject"
        Me.cmiLanguageAddToProject.Size = New System.Drawing.Size(243, 22)
        Me.cmiLanguageAddToProject.Text = "Add language to project"
        '
        'cmiLanguageGoToNextMissingTranslation
        '
        Me.cmiLanguageGoToNextMissingTranslation.Image = Global.MultiLang.ProjectResources.Down_16_16
        Me.cmiLanguageGoToNextMissingTranslation.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiLanguageGoToNextMissingTranslation.Name = "cmiLanguageGoToNextMissingTranslation"
        Me.cmiLanguageGoToNextMissingTranslation.Size = New System.Drawing.Size(243, 22)
        Me.cmiLanguageGoToNextMissingTranslation.Text = "Go to next missing translation"
        '
        'cmiIsLangSep
        '
        Me.cmiIsLangSep.Name = "cmiIsLangSep"
        Me.cmiIsLangSep.Size = New System.Drawing.Size(314, 6)
        '
        'cmiCopyToCurrentText
        '
        Me.cmiCopyToCurrentText.Image = Global.MultiLang.ProjectResources.CopyFromCurrent
        Me.cmiCopyToCurrentText.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiCopyToCurrentText.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCopyToCurrentText.Name = "cmiCopyToCurrentText"
        Me.cmiCopyToCurrentText.Size = New System.Drawing.Size(317, 22)
        Me.cmiCopyToCurrentText.Text = "Copy TO current text"
        '
        'cmiCopyFromCurrentText
        '
        Me.cmiCopyFromCurrentText.Image = Global.MultiLang.ProjectResources.CopyToCurrent
        Me.cmiCopyFromCurrentText.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiCopyFromCurrentText.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCopyFromCurrentText.Name = "cmiCopyFromCurrentText"
        Me.cmiCopyFromCurrentText.Size = New System.Drawing.Size(317, 22)
        Me.cmiCopyFromCurrentText.Text = "Copy FROM current text"
        '
        'cmiCopyFromResourceString
        '
        Me.cmiCopyFromResourceString.Image = Global.MultiLang.ProjectResources.Resource
        Me.cmiCopyFromResourceString.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiCopyFromResourceString.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCopyFromResourceString.Name = "cmiCopyFromResourceString"
        Me.cmiCopyFromResourceString.Size = New System.Drawing.Size(317, 22)
        Me.cmiCopyFromResourceString.Text = "Copy FROM Resource String"
        '
        'cmiRemoveTranslation
        '
        Me.cmiRemoveTranslation.Image = Global.MultiLang.ProjectResources.RemoveTrans
        Me.cmiRemoveTranslation.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiRemoveTranslation.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiRemoveTranslation.Name = "cmiRemoveTranslation"
        Me.cmiRemoveTranslation.Size = New System.Drawing.Size(317, 22)
        Me.cmiRemoveTranslation.Text = "Remove translation"
        '
        'cmiDeleteResource
        '
        Me.cmiDeleteResource.Image = Global.MultiLang.ProjectResources.redcross
        Me.cmiDeleteResource.Name = "cmiDeleteResource"
        Me.cmiDeleteResource.Size = New System.Drawing.Size(317, 22)
        Me.cmiDeleteResource.Text = "Delete resource"
        '
        'cmiTranslationMemory
        '
        Me.cmiTranslationMemory.Image = Global.MultiLang.ProjectResources.fishing
        Me.cmiTranslationMemory.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiTranslationMemory.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiTranslationMemory.Name = "cmiTranslationMemory"
        Me.cmiTranslationMemory.Size = New System.Drawing.Size(317, 22)
        Me.cmiTranslationMemory.Text = "Translation Memory (F3 or F12 during edit)"
        '
        'cmiTranslationSep
        '
        Me.cmiTranslationSep.Name = "cmiTranslationSep"
        Me.cmiTranslationSep.Size = New System.Drawing.Size(314, 6)
        '
        'cmiSelectDifferentStringID
        '
        Me.cmiSelectDifferentStringID.Image = Global.MultiLang.ProjectResources.StringId
        Me.cmiSelectDifferentStringID.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiSelectDifferentStringID.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSelectDifferentStringID.Name = "cmiSelectDifferentStringID"
        Me.cmiSelectDifferentStringID.Size = New System.Drawing.Size(317, 22)
        Me.cmiSelectDifferentStringID.Text = "Select a different String ID"
        '
        'cmiSyncWithGlobalDatabase
        '
        Me.cmiSyncWithGlobalDatabase.Image = Global.MultiLang.ProjectResources.World_Grey
        Me.cmiSyncWithGlobalDatabase.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiSyncWithGlobalDatabase.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSyncWithGlobalDatabase.Name = "cmiSyncWithGlobalDatabase"
        Me.cmiSyncWithGlobalDatabase.Size = New System.Drawing.Size(317, 22)
        Me.cmiSyncWithGlobalDatabase.Text = "Synchronise with Global DB"
        '
        'cmiSelectedSep
        '
        Me.cmiSelectedSep.Name = "cmiSelectedSep"
        Me.cmiSelectedSep.Size = New System.Drawing.Size(314, 6)
        '
        'cmiRescanThisModule
        '
        Me.cmiRescanThisModule.Image = Global.MultiLang.ProjectResources.Refresh
        Me.cmiRescanThisModule.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiRescanThisModule.Name = "cmiRescanThisModule"
        Me.cmiRescanThisModule.Size = New System.Drawing.Size(317, 22)
        Me.cmiRescanThisModule.Text = "Rescan this module"
        '
        'cmiAdvancedCopy
        '
        Me.cmiAdvancedCopy.Image = CType(resources.GetObject("cmiAdvancedCopy.Image"), System.Drawing.Image)
        Me.cmiAdvancedCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiAdvancedCopy.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiAdvancedCopy.Name = "cmiAdvancedCopy"
        Me.cmiAdvancedCopy.Size = New System.Drawing.Size(317, 22)
        Me.cmiAdvancedCopy.Text = "Advanced Copy"
        '
        'cmiGotoNextMissingTranslation
        '
        Me.cmiGotoNextMissingTranslation.Image = Global.MultiLang.ProjectResources.Down_16_16
        Me.cmiGotoNextMissingTranslation.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiGotoNextMissingTranslation.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiGotoNextMissingTranslation.Name = "cmiGotoNextMissingTranslation"
        Me.cmiGotoNextMissingTranslation.Size = New System.Drawing.Size(317, 22)
        Me.cmiGotoNextMissingTranslation.Text = "Go to next missing translation"
        '
        'cmiGotoNextOutOfDate
        '
        Me.cmiGotoNextOutOfDate.Image = Global.MultiLang.ProjectResources.Down_16_16
        Me.cmiGotoNextOutOfDate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiGotoNextOutOfDate.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiGotoNextOutOfDate.Name = "cmiGotoNextOutOfDate"
        Me.cmiGotoNextOutOfDate.Size = New System.Drawing.Size(317, 22)
        Me.cmiGotoNextOutOfDate.Text = "Go to next 'out of date' translation"
        '
        'cmiGotoNextLineBreakConflict
        '
        Me.cmiGotoNextLineBreakConflict.Image = Global.MultiLang.ProjectResources.WrapText_Conflict
        Me.cmiGotoNextLineBreakConflict.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.cmiGotoNextLineBreakConflict.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiGotoNextLineBreakConflict.Name = "cmiGotoNextLineBreakConflict"
        Me.cmiGotoNextLineBreakConflict.Size = New System.Drawing.Size(317, 22)
        Me.cmiGotoNextLineBreakConflict.Text = "Go to next line-break conflict"
        '
        'cmiContextGotoSep
        '
        Me.cmiContextGotoSep.Name = "cmiContextGotoSep"
        Me.cmiContextGotoSep.Size = New System.Drawing.Size(314, 6)
        '
        'cmiSelectAllNonHidden
        '
        Me.cmiSelectAllNonHidden.Image = Global.MultiLang.ProjectResources.sun_checked
        Me.cmiSelectAllNonHidden.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSelectAllNonHidden.Name = "cmiSelectAllNonHidden"
        Me.cmiSelectAllNonHidden.Size = New System.Drawing.Size(317, 22)
        Me.cmiSelectAllNonHidden.Text = "Select all non-hidden strings"
        '
        'cmiHideAllNonSelected
        '
        Me.cmiHideAllNonSelected.Image = Global.MultiLang.ProjectResources.moon_16_16_unchecked
        Me.cmiHideAllNonSelected.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiHideAllNonSelected.Name = "cmiHideAllNonSelected"
        Me.cmiHideAllNonSelected.Size = New System.Drawing.Size(317, 22)
        Me.cmiHideAllNonSelected.Text = "Hide all non-selected strings"
        '
        'cmiFilterUsingRegex
        '
        Me.cmiFilterUsingRegex.Image = Global.MultiLang.ProjectResources.filter
        Me.cmiFilterUsingRegex.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiFilterUsingRegex.Name = "cmiFilterUsingRegex"
        Me.cmiFilterUsingRegex.Size = New System.Drawing.Size(317, 22)
        Me.cmiFilterUsingRegex.Text = "Filter using regular expressions"
        '
        'cmiContextSourceOnlySep
        '
        Me.cmiContextSourceOnlySep.Name = "cmiContextSourceOnlySep"
        Me.cmiContextSourceOnlySep.Size = New System.Drawing.Size(314, 6)
        '
        'cmiIgnoreThisComponent
        '
        Me.cmiIgnoreThisComponent.Image = Global.MultiLang.ProjectResources.NoEntry_16_16
        Me.cmiIgnoreThisComponent.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiIgnoreThisComponent.Name = "cmiIgnoreThisComponent"
        Me.cmiIgnoreThisComponent.Size = New System.Drawing.Size(317, 22)
        Me.cmiIgnoreThisComponent.Text = "Ignore this component (Control+Shift+Space)"
        '
        'cmCheckBox
        '
        Me.cmCheckBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiCBSelectProperty, Me.cmiCBDeselectProperty, Me.cmiCBPropertySep, Me.cmiCBSelectText, Me.cmiCBDeselectText, Me.cmiCBSourceOnlySep, Me.cmiCBFilterRegEx})
        Me.cmCheckBox.Name = "cmControlsCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.cmCheckBox, True)
        Me.cmCheckBox.Size = New System.Drawing.Size(252, 126)
        '
        'cmiCBSelectProperty
        '
        Me.cmiCBSelectProperty.Image = Global.MultiLang.ProjectResources.Checked_16_16_Grey
        Me.cmiCBSelectProperty.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCBSelectProperty.Name = "cmiCBSelectProperty"
        Me.cmiCBSelectProperty.Size = New System.Drawing.Size(251, 22)
        Me.cmiCBSelectProperty.Text = "Select this property everywhere"
        '
        'cmiCBDeselectProperty
        '
        Me.cmiCBDeselectProperty.Image = Global.MultiLang.ProjectResources.UnChecked_16_16_Grey
        Me.cmiCBDeselectProperty.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCBDeselectProperty.Name = "cmiCBDeselectProperty"
        Me.cmiCBDeselectProperty.Size = New System.Drawing.Size(251, 22)
        Me.cmiCBDeselectProperty.Text = "Deselect this property everywhere"
        '
        'cmiCBPropertySep
        '
        Me.cmiCBPropertySep.Name = "cmiCBPropertySep"
        Me.cmiCBPropertySep.Size = New System.Drawing.Size(248, 6)
        '
        'cmiCBSelectText
        '
        Me.cmiCBSelectText.Image = Global.MultiLang.ProjectResources.Checked_16_16_Grey
        Me.cmiCBSelectText.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCBSelectText.Name = "cmiCBSelectText"
        Me.cmiCBSelectText.Size = New System.Drawing.Size(251, 22)
        Me.cmiCBSelectText.Text = "Select this text everywhere"
        '
        'cmiCBDeselectText
        '
        Me.cmiCBDeselectText.Image = Global.MultiLang.ProjectResources.UnChecked_16_16_Grey
        Me.cmiCBDeselectText.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCBDeselectText.Name = "cmiCBDeselectText"
        Me.cmiCBDeselectText.Size = New System.Drawing.Size(251, 22)
        Me.cmiCBDeselectText.Text = "Deselect this text everywhere"
        '
        'cmiCBSourceOnlySep
        '
        Me.cmiCBSourceOnlySep.Name = "cmiCBSourceOnlySep"
        Me.cmiCBSourceOnlySep.Size = New System.Drawing.Size(248, 6)
        '
        'cmiCBFilterRegEx
        '
        Me.cmiCBFilterRegEx.Image = Global.MultiLang.ProjectResources.filter
        Me.cmiCBFilterRegEx.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiCBFilterRegEx.Name = "cmiCBFilterRegEx"
        Me.cmiCBFilterRegEx.Size = New System.Drawing.Size(251, 22)
        Me.cmiCBFilterRegEx.Text = "Filter using regular expressions"
        '
        'cmSunMoon
        '
        Me.cmSunMoon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiSMHideProperty, Me.cmiSMShowProperty, Me.cmiSMPropertySep, Me.cmiSMHideAllNonSelected, Me.cmiSMTextSep, Me.cmiSMHideText, Me.cmiSMShowText, Me.cmiSMSourceOnlySep, Me.cmiSMFilterRegEx, Me.cmiSMHideSpecificMethodSep, Me.cmiSMHideIndividualString, Me.cmiSMHideLine})
        Me.cmSunMoon.Name = "cmControlsSunMoon"
        Me.HelpProvider1.SetShowHelp(Me.cmSunMoon, True)
        Me.cmSunMoon.Size = New System.Drawing.Size(263, 204)
        '
        'cmiSMHideProperty
        '
        Me.cmiSMHideProperty.Image = Global.MultiLang.ProjectResources.moon_16_16
        Me.cmiSMHideProperty.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSMHideProperty.Name = "cmiSMHideProperty"
        Me.cmiSMHideProperty.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMHideProperty.Text = "Hide this property everywhere"
        '
        'cmiSMShowProperty
        '
        Me.cmiSMShowProperty.Image = Global.MultiLang.ProjectResources.sun_16_16
        Me.cmiSMShowProperty.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSMShowProperty.Name = "cmiSMShowProperty"
        Me.cmiSMShowProperty.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMShowProperty.Text = "Show this property everywhere"
        '
        'cmiSMPropertySep
        '
        Me.cmiSMPropertySep.Name = "cmiSMPropertySep"
        Me.cmiSMPropertySep.Size = New System.Drawing.Size(259, 6)
        '
        'cmiSMHideAllNonSelected
        '
        Me.cmiSMHideAllNonSelected.Image = Global.MultiLang.ProjectResources.moon_16_16_unchecked
        Me.cmiSMHideAllNonSelected.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSMHideAllNonSelected.Name = "cmiSMHideAllNonSelected"
        Me.cmiSMHideAllNonSelected.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMHideAllNonSelected.Text = "Hide all non selected properties"
        '
        'cmiSMTextSep
        '
        Me.cmiSMTextSep.Name = "cmiSMTextSep"
        Me.cmiSMTextSep.Size = New System.Drawing.Size(259, 6)
        '
        'cmiSMHideText
        '
        Me.cmiSMHideText.Image = Global.MultiLang.ProjectResources.moon_16_16
        Me.cmiSMHideText.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSMHideText.Name = "cmiSMHideText"
        Me.cmiSMHideText.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMHideText.Text = "Hide this text everywhere"
        '
        'cmiSMShowText
        '
        Me.cmiSMShowText.Image = Global.MultiLang.ProjectResources.sun_16_16
        Me.cmiSMShowText.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSMShowText.Name = "cmiSMShowText"
        Me.cmiSMShowText.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMShowText.Text = "Show this text everywhere"
        '
        'cmiSMSourceOnlySep
        '
        Me.cmiSMSourceOnlySep.Name = "cmiSMSourceOnlySep"
        Me.cmiSMSourceOnlySep.Size = New System.Drawing.Size(259, 6)
        '
        'cmiSMFilterRegEx
        '
        Me.cmiSMFilterRegEx.Image = Global.MultiLang.ProjectResources.filter
        Me.cmiSMFilterRegEx.ImageTransparentColor = System.Drawing.Color.Silver
        Me.cmiSMFilterRegEx.Name = "cmiSMFilterRegEx"
        Me.cmiSMFilterRegEx.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMFilterRegEx.Text = "Filter using regular expressions"
        '
        'cmiSMHideSpecificMethodSep
        '
        Me.cmiSMHideSpecificMethodSep.Name = "cmiSMHideSpecificMethodSep"
        Me.cmiSMHideSpecificMethodSep.Size = New System.Drawing.Size(259, 6)
        '
        'cmiSMHideIndividualString
        '
        Me.cmiSMHideIndividualString.Image = Global.MultiLang.ProjectResources.solar_eclipse_6
        Me.cmiSMHideIndividualString.Name = "cmiSMHideIndividualString"
        Me.cmiSMHideIndividualString.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMHideIndividualString.Text = "Hide with double brackets ((""Text""))"
        '
        'cmiSMHideLine
        '
        Me.cmiSMHideLine.Image = Global.MultiLang.ProjectResources.moon_16_16
        Me.cmiSMHideLine.Name = "cmiSMHideLine"
        Me.cmiSMHideLine.Size = New System.Drawing.Size(262, 22)
        Me.cmiSMHideLine.Text = "Hide with comment MLHIDE"
        '
        'ctlToolWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.HelpProvider1.SetHelpKeyword(Me, "The_Main_Window.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.HelpProvider1.SetHelpString(Me, "")
        Me.Name = "ctlToolWindow"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(724, 440)
        Me.cmGrids.ResumeLayout(False)
        Me.cmCheckBox.ResumeLayout(False)
        Me.cmSunMoon.ResumeLayout(False)
        Me.ResumeLayout(False)

End Sub

End Class
