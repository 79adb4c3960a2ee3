Imports DocumentFormat.OpenXml.Office2013.WebExtension
Imports MultiLangUtil

Public Class vmModifiedTexts

    ''' <summary>
    ''' Back-reference set by the wndModifiedTexts constructor.
    ''' </summary>
    Property win As wndModifiedTexts

End Class
