Option Strict On
Option Explicit On
Option Infer Off
Imports MultiLangProject

''' <summary>
''' Used for the <see cref="frmCopy">Copy dialog</see>.
''' </summary>
Friend Structure typeCopyInfo

    ''' <summary>
    ''' Being a Structure, it is copied on assignment. A dialog that fills in its own copy leaves
    ''' the caller's fields unchanged unless the value is passed ByRef.
    ''' </summary>
    Public SourceSelect As enumCopySelect
    Public SourceLang As MyCultureInfo
    Public DestSelect As enumCopySelect
    Public DestLang As MyCultureInfo
    Public CurrentTab As enumTabNumbers
    Public StringID As Integer
    Public CurrentIndex As Integer
    Public CurrentNode As clsLanguageGridRow
    Public Scope1 As enumCopyScope
    Public Scope2 As enumSearchMode

    ''' <summary>
    ''' Needed to determine the <see cref="ProjectInfoEx.LCID">CultureInfo</see>.
    ''' </summary>
    Public ComponentName As String
    ''' <summary>
    ''' Needed to determine the <see cref="ProjectInfoEx.LCID">CultureInfo</see>.
    ''' </summary>
    Public MLProject As ProjectInfoEx

End Structure
