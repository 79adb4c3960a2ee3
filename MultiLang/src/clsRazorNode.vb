' A language-grid row for a string found in a Razor file, remembering its outer span as two
' SourceLocation values. InnerPos and InnerEnd derive the span of the text itself from that outer
' span, depending on the node type. Some types shift by one or three characters, and the rest
' return the outer positions unchanged. SetPositions replaces both outer positions together, and
' the inner values follow because they are computed on every read.
Imports System.Web.Razor.Text
Imports MultiLangProjectDatabase

''' ----------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsRazorNode
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' A Razor node
''' </summary>
''' ----------------------------------------------------------------------------
Friend Class clsRazorNode
    Inherits clsLanguageGridRow

    Private mOuterPos As SourceLocation
    Private mOuterEnd As SourceLocation
    Public Property OuterText As String
    ''' <summary>
    ''' A value of -1 means that no scan ID has been assigned.
    ''' </summary>
    Public Property SourceScanID As Integer = -1

    Public Sub New(NType As enumNodeType,
                   Project As MultiLangProject.ProjectInfoEx,
                   Name As String,
                   ComponentName As String,
                   FileObject As clsFile)

        MyBase.New(NType, Project, Name, ComponentName, FileObject, Nothing)
        ' A Razor node carries no extra info object, so the associated object is explicitly left
        ' empty.
        mAssociatedObject = Nothing
    End Sub

    Public Sub New(NType As enumNodeType,
                   Project As MultiLangProject.ProjectInfoEx,
                   Name As String,
                   ComponentName As String,
                   Text As String,
                   OuterPos As SourceLocation,
                   OuterEnd As SourceLocation,
                   FileObject As clsFile)

        ' Chains to the short constructor first, so the associated object is cleared before the
        ' positions and text are set.
        Me.New(NType, Project, Name, ComponentName, FileObject)
        mOuterPos = OuterPos
        mOuterEnd = OuterEnd
        OriginalText = Text
    End Sub

    Public ReadOnly Property OuterPos As SourceLocation
        Get
            Return mOuterPos
        End Get
    End Property

    Public ReadOnly Property OuterEnd As SourceLocation
        Get
            Return mOuterEnd
        End Get
    End Property

    Public ReadOnly Property InnerPos As SourceLocation
        Get
            Select Case NodeType
                Case enumNodeType.ntRazorCodeStringDisabled
                    If (IsHiddenString()) Then
                        ' A hidden string skips three leading characters and any other string
                        ' skips one. For example, an outer start at absolute 100, character 10
                        ' gives 103/13 or 101/11, while the line index is kept.
                        Return New SourceLocation(mOuterPos.AbsoluteIndex + 3, mOuterPos.LineIndex, mOuterPos.CharacterIndex + 3)
                    Else
                        Return New SourceLocation(mOuterPos.AbsoluteIndex + 1, mOuterPos.LineIndex, mOuterPos.CharacterIndex + 1)
                    End If
                Case enumNodeType.ntRazorCodeStringEnabled
                    Return mOuterPos
                Case enumNodeType.ntRazorHtmlStringDisabled
                    Return mOuterPos
                Case enumNodeType.ntRazorHtmlStringEnabled
                    ' An enabled HTML string skips one leading character, but InnerEnd leaves its
                    ' end unchanged, so its span is trimmed only at the front.
                    Return New SourceLocation(mOuterPos.AbsoluteIndex + 1, mOuterPos.LineIndex, mOuterPos.CharacterIndex + 1)
                Case Else
                    Return mOuterPos
            End Select
        End Get
    End Property

    Public ReadOnly Property InnerEnd As SourceLocation
        Get
            Select Case NodeType
                Case enumNodeType.ntRazorCodeStringDisabled
                    If (IsHiddenString()) Then
                        ' Mirrors InnerPos: an outer end at absolute 120 gives 117 for a hidden
                        ' string and 119 otherwise.
                        Return New SourceLocation(mOuterEnd.AbsoluteIndex - 3, mOuterEnd.LineIndex, mOuterEnd.CharacterIndex - 3)
                    Else
                        Return New SourceLocation(mOuterEnd.AbsoluteIndex - 1, mOuterEnd.LineIndex, mOuterEnd.CharacterIndex - 1)
                    End If
                Case enumNodeType.ntRazorCodeStringEnabled
                    Return mOuterEnd
                Case enumNodeType.ntRazorHtmlStringDisabled
                    Return mOuterEnd
                Case enumNodeType.ntRazorHtmlStringEnabled
                    Return mOuterEnd
                Case Else
                    Return mOuterEnd
            End Select
        End Get
    End Property

    Public Sub SetPositions(OuterPos As SourceLocation, OuterEnd As SourceLocation)
        mOuterPos = OuterPos
        mOuterEnd = OuterEnd
    End Sub

End Class
