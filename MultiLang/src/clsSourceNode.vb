Imports MultiLangCommon
Imports MultiLangProjectDatabase

''' ----------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsSourceNode
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' A node representing a source code project (CS, VB, Razor, etc.)
''' </summary>
''' ----------------------------------------------------------------------------
Friend Class clsSourceNode
    Inherits clsLanguageGridRow

    Public Property IsInterpolatedString As Boolean = False
    Public Property IsController As Boolean = False
    Public Property ParserInfo As SourceStringInfo = Nothing ' Contains the variableName and startLine and startIndexOnLine for localizations.
    ''' <summary>
    ''' Positions start at -1, which lies outside any real line or index.
    ''' </summary>
    Public Property LineNumber As Integer = -1
    Public Property IndexOnLine As Integer = -1
    Public Property SourceScanID As Integer = -1
    Public Property FunctionName As String = Nothing
    Public Property RelativeLineNumber As Integer = -1

    Public Sub New(NType As enumNodeType,
                   Project As MultiLangProject.ProjectInfoEx,
                   Name As String,
                   ComponentName As String,
                   FileObject As clsFile)

        ' The base receives Nothing, and the associated object is cleared again. Source nodes
        ' keep their data in the properties above.
        MyBase.New(NType, Project, Name, ComponentName, FileObject, Nothing)
        mAssociatedObject = Nothing
    End Sub

End Class
