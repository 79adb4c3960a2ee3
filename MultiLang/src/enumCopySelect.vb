''' <summary>
''' Source and destination of frmCopy: the current text, the selected language, all languages,
''' the preview, the resources, the source code or the resource files.
''' </summary>
Public Enum enumCopySelect
    ctCurrentText
    ctSelectedLang
    ctAllLanguages
    ctCopyToPreview
    ctResources
    ctCopySource
    ctCopyResourceFiles
End Enum
