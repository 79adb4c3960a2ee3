' Adds or removes a line that subscribes a class to the MLRuntime LanguageChanged event, producing
' Visual Basic, C# or C++/CLI syntax through EnvDTE edit points and a TextViewWrapper. Adding
' first searches for an existing subscription and stops if one lies before the wrapper's end
' point; otherwise it finds the constructor with FindMemberFunction and appends the statement at
' the end of its body, or, for Visual Basic and C#, generates a new constructor at the end of the
' class. Removing deletes the whole line of the first match inside the class. Both functions
' report the outcome only through the list item's AddHandlerText and AddHandlerStatus. Option
' Strict Off lets a CodeElement be assigned straight to a CodeClass or VCCodeClass variable.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports VSLangProj
Imports VSLangProj80
Imports System.Diagnostics
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.VCCodeModel
Imports MultiLangCommon
Imports MultiLangProject
Imports Microsoft.VisualStudio
Imports EnvDTE80
Imports System.Text.RegularExpressions

Partial Module modCodeModel
    ''' <summary>
    ''' Does nothing when ClassEl is Nothing. The duplicate check is bounded by the view wrapper's
    ''' start and end points rather than by the class's own points, which the remove function uses.
    ''' </summary>
    Public Async Function AddAddHandlerStatementProjectItemAsync(ByVal MLProject As ProjectInfoEx, ByVal ViewWrapper As TextViewWrapper, ByVal Pit As ProjectItem, ByVal ClassEl As EnvDTE.CodeElement, ByVal ListItem As clsLanguageSwitchingCompListItem, ByVal IsWpf As Boolean) As Task

        Dim el As CodeElement
        ' This pattern always matches, possibly with an empty string, so m.Value is the leading
        ' indentation of whatever line is tested; for "    End Class" it is four spaces.
        Dim re As New Regex("^\s*")
        If Not ClassEl Is Nothing Then
            Dim spStart As TextPoint = ViewWrapper.StartTextPoint
            Dim spEnd As TextPoint = ViewWrapper.EndTextPoint
            Dim epSearch As EditPoint = spStart.CreateEditPoint
            Dim epFound As EditPoint = Nothing
            Dim status As Boolean
            ' For a language not listed, status stays False, so the search is skipped and the Case
            ' Else further down reports the language as unsupported.
            Select Case MLProject.ProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    ' FindPattern searches forward from the start point and can match beyond the
                    ' range of interest, so the match is tested against spEnd below.
                    status = epSearch.FindPattern("AddHandler.*LanguageChanged", vsFindOptions.vsFindOptionsRegularExpression, epFound)
                Case enumProgrammingLanguage.clCSharp
                    status = epSearch.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate", vsFindOptions.vsFindOptionsRegularExpression, epFound)
                Case enumProgrammingLanguage.clCpp
                    status = epSearch.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate", vsFindOptions.vsFindOptionsRegularExpression, epFound)
            End Select
            ' AndAlso matters here, since epFound stays Nothing when no match was found.
            If status AndAlso epFound.LessThan(spEnd) Then
                ListItem.AddHandlerStatus = enumTristate.IsTrue
                ListItem.AddHandlerText = ml_string(845, "Already present")
                Exit Function
            End If
            Select Case MLProject.ProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    ' A Visual Basic constructor is always named New, while the C# and C++
                    ' branches look it up by the class name.
                    el = FindMemberFunction(ClassEl, "New")
                    If el Is Nothing Then
                        ' no constructor found, add an empty constructor

                        Dim Ep As EditPoint
                        Dim t As String
                        Dim m As Match
                        Dim wsp As String

                        ' The class end point lies on its "End Class" line. Moving to column one
                        ' makes the new lines go above that line, and two spaces are added to its
                        ' indent, so a four-space "End Class" gives a six-space constructor.
                        Ep = ClassEl.EndPoint.CreateEditPoint
                        Ep.StartOfLine()

                        t = Ep.GetText(Ep.LineLength)
                        m = re.Match(t)
                        wsp = m.Value & "  "

                        Await ViewWrapper.InsertLineAsync(Ep)
                        ' The constructor lines are passed in top-to-bottom order, all at the same
                        ' edit point.
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "Public Sub New")
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "  InitializeComponent()")
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "  AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls")
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "End Sub")

                        ListItem.AddHandlerText = ml_string(843, "New() Added")
                        ListItem.AddHandlerStatus = enumTristate.IsTrue
                    Else
                        ' constructor found, add AddHandler statement
                        Dim Ep As EditPoint
                        Dim t As String
                        Dim m As Match
                        Dim wsp As String

                        ' Start from the constructor's "End Sub" line and walk upward past lines
                        ' that hold only whitespace; a line counts as blank when the indentation
                        ' match covers its whole length.
                        Ep = el.EndPoint.CreateEditPoint
                        Ep.StartOfLine()
                        Do
                            Ep.LineUp(1)
                            t = Ep.GetText(Ep.LineLength)
                            m = re.Match(t)
                        Loop While m.Length >= Ep.LineLength
                        ' The indent is copied from the last non-blank line found, which is the
                        ' header line if the body is empty. LineDown then returns to the line just
                        ' below it, where the statement is inserted.
                        wsp = m.Value
                        Ep.LineDown(1)

                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls")

                        ListItem.AddHandlerText = ml_string(846, "Added")
                        ListItem.AddHandlerStatus = enumTristate.IsTrue
                    End If
                    ' Saving happens after either Visual Basic path, so an added constructor and
                    ' an added statement are both written out.
                    ViewWrapper.Save()

                Case enumProgrammingLanguage.clCSharp
                    el = FindMemberFunction(ClassEl, ClassEl.Name)
                    If el Is Nothing Then
                        ' no constructor found, add an empty constructor

                        Dim Ep As EditPoint
                        Dim t As String
                        Dim m As Match
                        Dim wsp As String

                        ' Same placement as the Visual Basic case: the new constructor goes above
                        ' the line holding the class's closing brace, indented two spaces deeper.
                        Ep = ClassEl.EndPoint.CreateEditPoint
                        Ep.StartOfLine()

                        t = Ep.GetText(Ep.LineLength)
                        m = re.Match(t)
                        wsp = m.Value & "  "

                        Await ViewWrapper.InsertLineAsync(Ep)
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "public " & ClassEl.Name & "()")
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "{")
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "  InitializeComponent() ;")
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "  MLRuntime.MLRuntime.LanguageChanged += new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;")
                        Await ViewWrapper.InsertLineAsync(Ep, wsp & "}")

                        ListItem.AddHandlerText = ml_string(844, "Constructor added")
                        ListItem.AddHandlerStatus = enumTristate.IsTrue
                    Else
                        ' constructor found, add AddHandler statement
                        Dim Ep As EditPoint
                        Dim t As String
                        Dim m As Match
                        Dim wsp As String
                        Dim c As String

                        ' t is the full line holding the constructor's end point, and wsp is its
                        ' indentation, taken to be the indentation of the closing brace.
                        Ep = el.EndPoint.CreateEditPoint
                        Ep.StartOfLine()
                        t = Ep.GetText(Ep.LineLength)
                        m = re.Match(t)
                        wsp = m.Value

                        ' A fresh edit point at the end point itself. The loop moves left one
                        ' character at a time until it sits before "}", counting i down from the
                        ' line length. i therefore tracks the brace's column only when the end
                        ' point is at the end of its line.
                        Ep = el.EndPoint.CreateEditPoint
                        Dim i As Integer = t.Length
                        Do
                            Ep.CharLeft(1)
                            i -= 1
                            c = Ep.GetText(1)
                        Loop While c <> "}" AndAlso i > 0
                        ' Example: in "    }" the brace is found at i = 4, equal to the indent, so
                        ' it stands alone and nothing is added. In "    x(); }" i ends at 9, so a
                        ' line break and the indent are inserted first, moving the brace onto its
                        ' own line.
                        If i <> wsp.Length Then
                            Ep.Insert(ControlChars.NewLine)
                            Ep.Insert(wsp)
                        End If

                        ' These edits go through Ep.Insert directly rather than
                        ' ViewWrapper.InsertLineAsync. The two leading spaces indent the statement
                        ' one step past the brace, and the following line break plus wsp put the
                        ' brace back at its original indentation.
                        Ep.Insert("  MLRuntime.MLRuntime.LanguageChanged += new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;")
                        Ep.Insert(ControlChars.NewLine)
                        Ep.Insert(wsp)

                        ListItem.AddHandlerText = ml_string(846, "Added")
                        ListItem.AddHandlerStatus = enumTristate.IsTrue
                    End If
                    ViewWrapper.Save()

                Case enumProgrammingLanguage.clCpp
                    ' For C++ no constructor is generated. A missing constructor is only reported,
                    ' with IsFalse status.
                    el = FindMemberFunction(ClassEl, ClassEl.Name)
                    If el Is Nothing Then
                        ' no constructor found
                        ListItem.AddHandlerText = ml_string(831, "Constructor not found")
                        ListItem.AddHandlerStatus = enumTristate.IsFalse
                    Else
                        ' constructor found, add AddHandler statement
                        Dim Ep As EditPoint
                        Dim t As String
                        Dim m As Match
                        Dim wsp As String
                        Dim c As String

                        Ep = el.EndPoint.CreateEditPoint
                        Ep.StartOfLine()
                        t = Ep.GetText(Ep.LineLength)
                        m = re.Match(t)
                        wsp = m.Value

                        Ep = el.EndPoint.CreateEditPoint
                        Dim i As Integer = t.Length
                        Do
                            Ep.CharLeft(1)
                            i -= 1
                            c = Ep.GetText(1)
                        Loop While c <> "}" AndAlso i > 0
                        If i <> wsp.Length Then
                            Ep.Insert(ControlChars.NewLine)
                            Ep.Insert(wsp)
                        End If

                        ' This emits C++/CLI syntax: a gcnew delegate bound to this and to the
                        ' member pointer qualified with the class name.
                        Ep.Insert("  MLRuntime::MLRuntime::LanguageChanged += gcnew MLRuntime::MLRuntime::LanguageChangedDelegate ( this, &" & ClassEl.Name & "::ml_UpdateControls ) ;")
                        Ep.Insert(ControlChars.NewLine)
                        Ep.Insert(wsp)
                        ViewWrapper.Save()

                        ListItem.AddHandlerText = ml_string(846, "Added")
                        ListItem.AddHandlerStatus = enumTristate.IsTrue
                    End If

                ' Reached for any other language, in which case the duplicate search above also
                ' never ran.
                Case Else
                    ListItem.AddHandlerText = ml_string(841, "Not supported for this project type")
                    ListItem.AddHandlerStatus = enumTristate.IsFalse
            End Select
        End If

    End Function

    ''' <summary>
    ''' Unlike adding, the search range here is the class's own start and end points. These are read
    ''' through the VB code model interface or, for C++ code, through VCCodeClass.
    ''' </summary>
    Public Async Function RemoveAddHandlerStatementProjectItemAsync(ByVal MLProject As ProjectInfoEx, ByVal ViewWrapper As TextViewWrapper, ByVal ClassEl As EnvDTE.CodeElement, ByVal ListItem As clsLanguageSwitchingCompListItem) As Task
        Try

            If Not ClassEl Is Nothing Then
                Dim spStart As TextPoint = Nothing
                Dim spEnd As TextPoint = Nothing
                If TypeOf ClassEl Is EnvDTE.CodeClass Then
                    Dim cc As EnvDTE.CodeClass = ClassEl
                    Dim Name As String = cc.Name
                    spStart = cc.StartPoint
                    spEnd = cc.EndPoint
                ElseIf TypeOf ClassEl Is VCCodeClass Then
                    Dim cc As VCCodeClass = ClassEl
                    Dim Name As String = cc.Name
                    spStart = cc.StartPoint
                    spEnd = cc.EndPoint
                End If
                Dim epSearch As EditPoint = spStart.CreateEditPoint
                Dim epFound As EditPoint = Nothing
                Dim epFoundTo As EditPoint = Nothing
                Dim status As Boolean
                Select Case MLProject.ProgrammingLanguage
                    Case enumProgrammingLanguage.clVisualBasic
                        status = epSearch.FindPattern("AddHandler.*LanguageChanged", vsFindOptions.vsFindOptionsRegularExpression, epFound)
                    Case enumProgrammingLanguage.clCSharp
                        status = epSearch.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate", vsFindOptions.vsFindOptionsRegularExpression, epFound)
                    Case enumProgrammingLanguage.clCpp
                        status = epSearch.FindPattern("LanguageChanged.*\+=.*LanguageChangedDelegate", vsFindOptions.vsFindOptionsRegularExpression, epFound)
                End Select

                ' Only the first match inside the class is removed. Any later subscription stays
                ' in place.
                If status AndAlso epFound.LessThan(spEnd) Then
                    ' The deletion runs from the start of the matched line to the start of the
                    ' next one, so the whole line, including its line break, is removed.
                    epFound.StartOfLine()
                    epFoundTo = epFound.CreateEditPoint
                    epFoundTo.LineDown(1)

                    Await ViewWrapper.DeleteAsync(epFound, epFoundTo)

                    ListItem.AddHandlerText = ml_string(798, "Removed")
                    ListItem.AddHandlerStatus = enumTristate.IsFalse
                Else
                    ListItem.AddHandlerText = ml_string(847, "Not found")
                    ListItem.AddHandlerStatus = enumTristate.IsFalse
                End If
            End If

        Catch Ex As System.Exception
            ' Any exception is logged as type, message and stack trace, and the list item gets the
            ' unlocalized text "Exception" and Undefined status instead of the exception
            ' propagating.
            Log(Ex.GetType.ToString)
            Log(Ex.Message)
            Log(Ex.StackTrace)
            ListItem.AddHandlerText = "Exception"
            ListItem.AddHandlerStatus = enumTristate.Undefined
        End Try
    End Function

End Module
