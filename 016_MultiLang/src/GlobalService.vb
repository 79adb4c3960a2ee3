''' <summary>
''' Holds Multilanguage services
''' Must be specified when PackageSpec is defined, this way they are shared
''' </summary>
Public Class GlobalService
    ''' <summary>
    ''' The Multilanguage Dte Service
    ''' </summary>
    Shared service As DteService

    ''' <summary>
    ''' Stays Nothing until the tool window is opened and stores itself here. Dialogs read it to
    ''' find their owner.
    ''' </summary>
    Shared _WPFToolWindow As wndMultipleLanguageToolWindow

    ''' <summary>
    ''' When the Xaml Toolview is opened, its wndMultipleLanguageToolWindow is stored here
    ''' </summary>
    Shared Property WPFToolWindow As wndMultipleLanguageToolWindow
        Get
            Return _WPFToolWindow
        End Get
        Set(value As wndMultipleLanguageToolWindow)
            _WPFToolWindow = value
        End Set
    End Property

End Class
