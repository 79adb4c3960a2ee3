' Adds code to a form, window or control class so that ml_UpdateControls is unsubscribed from
' MLRuntime.MLRuntime.LanguageChanged when the class is disposed, closed or unloaded, in Visual
' Basic, C# or C++. The method first picks the event, handler method name and delegate type from
' the project and component kind. It then searches the class text for an existing unsubscribe
' statement and stops with an "already present" status if one lies inside the class. Otherwise it
' either writes a new handler method before the class end or appends the statement to an existing
' one. For C#, and for C++ when a constructor exists, it also subscribes that handler to the event
' in the constructor. The outcome is reported through the list item's text and tristate status,
' and the document is saved after any edit.
Imports System.Text.RegularExpressions
Imports EnvDto = EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Host.Mef
Imports Microsoft.VisualBasic
Imports Microsoft.VisualStudio.Text
Imports MultiLang.MultiLangDteUtil
Imports MultiLang.MultiLangProject

Partial Module modCodeModel


    ''' <summary>
    ''' Nothing happens when ClassEl is Nothing; every other path sets ListItem.RemoveHandlerText
    ''' and RemoveHandlerStatus, or returns early after setting them.
    ''' </summary>
    Public Async Function AddRemoveHandlerStatementProjectItemAsync(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal ViewWrapper As TextViewWrapper, ByVal Pit As EnvDto.ProjectItem,
        ByVal ClassEl As EnvDto.CodeElement, ByVal ListItem As clsLanguageSwitchingCompListItem, ByVal CompType As MultiLangCommon.enumFormOrControl) As Task

        Dim IfaceMember As Boolean
        Dim EdpStart As EnvDto.EditPoint
        Dim HandlerTypeName, IfaceLn, BaseMemFunName, BaseMemFunLine As String
        Dim IfaceMemberName As String
        Dim ifaceOffsetLength As Integer
        ' The pattern always matches, possibly with zero length, so Match.Value is the line's
        ' leading whitespace and is used throughout as the indentation to copy.
        Dim Reg = New Regex("^\s*")
        If Not ClassEl Is Nothing Then

            ' A Windows Store project takes priority over CompType, so a Store window still gets
            ' Unloaded. For a class named Form1 that is neither a Window nor a WpfUserControl, the
            ' result is Form1_Disposed, the Disposed event and System.EventHandler.
            If MLProject.WindowsStoreApp Then
                IfaceMemberName = ClassEl.Name & "_Unloaded"
                BaseMemFunName = "Unloaded"
                HandlerTypeName = "RoutedEventHandler"
            ElseIf CompType = MultiLangCommon.enumFormOrControl.Window Then
                IfaceMemberName = ClassEl.Name & "_Closed"
                BaseMemFunName = "Closed"
                HandlerTypeName = "System.EventHandler"
            ElseIf CompType = MultiLangCommon.enumFormOrControl.WpfUserControl Then
                IfaceMemberName = ClassEl.Name & "_Unloaded"
                BaseMemFunName = "Unloaded"
                HandlerTypeName = "RoutedEventHandler"
            Else
                IfaceMemberName = ClassEl.Name & "_Disposed"
                BaseMemFunName = "Disposed"
                HandlerTypeName = "System.EventHandler"
            End If

            Dim ClassElStartPoint As EnvDTE.TextPoint = Nothing
            Dim ClassElEndPoint As EnvDTE.TextPoint = Nothing
            ' The start and end points come from whichever of the two class models ClassEl
            ' implements; the end point bounds the later search so a match in a following class is
            ' not counted.
            If TypeOf ClassEl Is EnvDTE.CodeClass Then
                Dim Cel = DirectCast(ClassEl, EnvDTE.CodeClass)
                Dim ClassElName As String = Cel.Name
                ClassElStartPoint = Cel.StartPoint
                ClassElEndPoint = Cel.EndPoint
            ElseIf TypeOf ClassEl Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
                Dim Cel = DirectCast(ClassEl, Microsoft.VisualStudio.VCCodeModel.VCCodeClass)
                Dim ClassElName As String = Cel.Name
                ClassElStartPoint = Cel.StartPoint
                ClassElEndPoint = Cel.EndPoint
            End If
            ' The search starts at the top of the class, so an unsubscribe statement anywhere in
            ' the class body is found.
            Dim EdpCurrent As EnvDTE.EditPoint = ClassElStartPoint.CreateEditPoint()
            Dim EdpEndPoint As EnvDTE.EditPoint = Nothing


            'Check if the handler has been added
            If MLProject.ProgrammingLanguage = MultiLangCommon.enumProgrammingLanguage.clVisualBasic Then
                ' FindPattern uses a regular expression here and returns the end of the match in
                ' EdpEndPoint. If the language is none of the three, IfaceMember stays False and
                ' the Select below reports the project type as unsupported.
                IfaceMember = EdpCurrent.FindPattern("RemoveHandler.*LanguageChanged",
                    CInt(EnvDTE.vsFindOptions.vsFindOptionsRegularExpression), EdpEndPoint, Nothing)
            ElseIf MLProject.ProgrammingLanguage = MultiLangCommon.enumProgrammingLanguage.clCSharp Then
                IfaceMember = EdpCurrent.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate",
                    CInt(EnvDTE.vsFindOptions.vsFindOptionsRegularExpression), EdpEndPoint, Nothing)
            ElseIf MLProject.ProgrammingLanguage = MultiLangCommon.enumProgrammingLanguage.clCpp Then
                IfaceMember = EdpCurrent.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate",
                    CInt(EnvDTE.vsFindOptions.vsFindOptionsRegularExpression), EdpEndPoint, Nothing)
            End If
            'If it was present before the END of the class
            If IfaceMember AndAlso EdpEndPoint.LessThan(ClassElEndPoint) Then
                ' AndAlso keeps EdpEndPoint from being read when nothing was found. A match that
                ' ends at or after the class end belongs to other code, so the insertion still
                ' goes ahead.
                ListItem.RemoveHandlerText = ml_string(845, "Already present")
                ListItem.RemoveHandlerStatus = enumTristate.IsTrue
                Exit Function
            Else
                Select Case MLProject.ProgrammingLanguage
                    Case MultiLangCommon.enumProgrammingLanguage.clVisualBasic
                        'search if it exists in some part of the code (normally would have to be added when the Object is defined)
                        Dim MemFun = FindMemberFunction(ClassEl, IfaceMemberName)
                        ' No handler method exists yet, so a complete Sub is written. The Handles
                        ' Me clause wires it to the event by itself, so unlike C# no constructor
                        ' change is needed.
                        If MemFun Is Nothing Then
                            'modify the base text
                            EdpStart = ClassEl.EndPoint.CreateEditPoint()
                            ' The edit point sits at the start of the class's closing line, so the
                            ' new lines go before it, indented two spaces deeper than that line.
                            EdpStart.StartOfLine()
                            BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                            Dim Match = Reg.Match(BaseMemFunLine)
                            IfaceLn = Match.Value & "  "
                            ' The Store variant differs only in taking RoutedEventArgs instead of
                            ' System.EventArgs.
                            If MLProject.WindowsStoreApp Then

                                Await ViewWrapper.InsertLineAsync(EdpStart)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "Private Sub " & IfaceMemberName & "(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me." & BaseMemFunName)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "End Sub")

                            Else
                                Await ViewWrapper.InsertLineAsync(EdpStart)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "Private Sub " & IfaceMemberName & "(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me." & BaseMemFunName)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "End Sub")
                            End If

                            ListItem.RemoveHandlerText = String.Format(ml_string(1116, "{0}() Added"), IfaceMemberName)
                            ListItem.RemoveHandlerStatus = enumTristate.IsTrue
                        Else
                            ' The function already exists. Simply add the MultiLanguage Routine needed
                            EdpStart = MemFun.EndPoint.CreateEditPoint()
                            EdpStart.StartOfLine()
                            Dim Match As System.Text.RegularExpressions.Match
                            ' Walks upward from the closing line until a line has non-whitespace
                            ' text, that is, until the match is shorter than the line. For
                            ' example, above "    End Sub" the line "        Foo()" has length 13
                            ' and a match of length 8, so 8 spaces are used. Blank lines in
                            ' between are skipped.
                            Do
                                EdpStart.LineUp()
                                BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                                Match = Reg.Match(BaseMemFunLine)
                            Loop While Match.Length >= EdpStart.LineLength
                            IfaceLn = Match.Value
                            ' Returns to the line after the one measured, so the statement lands
                            ' below the last non-blank line of the method.
                            EdpStart.LineDown()
                            Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls")
                            ListItem.RemoveHandlerText = ml_string(846, "Added")
                            ListItem.RemoveHandlerStatus = enumTristate.IsTrue
                        End If
                    Case MultiLangCommon.enumProgrammingLanguage.clCSharp

                        'search if it exists in some part of the code
                        Dim MemFun = FindMemberFunction(ClassEl, IfaceMemberName)
                        ' C# has no Handles clause, so creating the method is followed by a
                        ' separate subscription in the constructor. The Store variant is private
                        ' with RoutedEventArgs; the other is public with System.EventArgs.
                        If MemFun Is Nothing Then
                            'modify the base text
                            EdpStart = ClassEl.EndPoint.CreateEditPoint()
                            EdpStart.StartOfLine()
                            BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                            Dim Match = Reg.Match(BaseMemFunLine)
                            IfaceLn = Match.Value & "  "
                            If MLProject.WindowsStoreApp Then

                                Await ViewWrapper.InsertLineAsync(EdpStart)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "private void " & IfaceMemberName & " ( object sender, RoutedEventArgs e )")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "{")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  MLRuntime.MLRuntime.LanguageChanged -= new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "}")

                            Else
                                Await ViewWrapper.InsertLineAsync(EdpStart)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "public void " & IfaceMemberName & " ( object sender, System.EventArgs e )")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "{")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  MLRuntime.MLRuntime.LanguageChanged -= new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "}")
                            End If
                            ListItem.RemoveHandlerText = String.Format(ml_string(1116, "{0}() Added"), IfaceMemberName)
                            ListItem.RemoveHandlerStatus = enumTristate.IsTrue
                            ' Looks for a constructor, a member named like the class, to hold the
                            ' subscription, for example "this.Disposed += new System.EventHandler
                            ' ( this.Form1_Disposed );".
                            MemFun = FindMemberFunction(ClassEl, ClassEl.Name)
                            ' With no constructor, a new one is written that calls
                            ' InitializeComponent and then subscribes the handler, placed before
                            ' the class's closing line like the method above.
                            If MemFun Is Nothing Then

                                EdpStart = ClassEl.EndPoint.CreateEditPoint()
                                EdpStart.StartOfLine()
                                BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                                Match = Reg.Match(BaseMemFunLine)
                                IfaceLn = Match.Value & "  "
                                Await ViewWrapper.InsertLineAsync(EdpStart)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "public " & ClassEl.Name & "()")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "{")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  InitializeComponent() ;")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  this." & BaseMemFunName & " += new " & HandlerTypeName & " ( this." & IfaceMemberName & " );")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "}")

                            Else
                                'if the member exists anywhere in the code of the class, simply add the handler to it
                                EdpStart = MemFun.EndPoint.CreateEditPoint()
                                ' The subscription goes before the constructor's closing line,
                                ' indented two spaces deeper than that line.
                                EdpStart.StartOfLine()
                                BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                                Match = Reg.Match(BaseMemFunLine)
                                IfaceLn = Match.Value & "  "
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "this." & BaseMemFunName & " += new " & HandlerTypeName & " ( this." & IfaceMemberName & " );")
                            End If
                        Else
                            'if the member exists anywhere in the code of the class, simply add the handler to it
                            EdpStart = MemFun.EndPoint.CreateEditPoint()
                            EdpStart.StartOfLine()
                            BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                            Dim Match = Reg.Match(BaseMemFunLine)
                            IfaceLn = Match.Value

                            Dim TestString As String
                            EdpStart = MemFun.EndPoint.CreateEditPoint()
                            ' The counter starts at the length of the method's last line and drops
                            ' by one for each character stepped left, so when the scan stops at
                            ' "}" it holds the brace's column, provided the end point directly
                            ' follows the brace. For "    }" it starts at 5 and stops at 4.
                            ifaceOffsetLength = BaseMemFunLine.Length
                            Do
                                EdpStart.CharLeft()
                                ifaceOffsetLength -= 1
                                TestString = EdpStart.GetText(1)
                            Loop Until (TestString = "}" OrElse ifaceOffsetLength <= 0)
                            ' A column equal to the indentation length means the brace is alone on
                            ' its line, as in 4 = 4 for "    }". Otherwise, for example "
                            ' foo(); }", a new line and indentation are inserted first so the
                            ' statement starts on its own line.
                            If ifaceOffsetLength <> IfaceLn.Length Then
                                EdpStart.Insert(vbNewLine)
                                EdpStart.Insert(IfaceLn)
                            End If
                            ' Text is inserted at the brace position, and the trailing newline
                            ' plus indentation push the brace onto the next line at its original
                            ' indentation.
                            EdpStart.Insert("  MLRuntime.MLRuntime.LanguageChanged -= new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;")
                            EdpStart.Insert(vbNewLine)
                            EdpStart.Insert(IfaceLn)
                            ListItem.RemoveHandlerText = ml_string(846, "Added")
                            ListItem.RemoveHandlerStatus = enumTristate.IsTrue
                        End If

                    ' C++ handles the existing-method case first, using the same brace scan as C#
                    ' but with C++/CLI syntax.
                    Case MultiLangCommon.enumProgrammingLanguage.clCpp

                        'search if it exists in some part of the code
                        Dim MemFun = FindMemberFunction(ClassEl, IfaceMemberName)
                        'if the member exists anywhere in the code of the class, simply add the handler to it
                        If Not MemFun Is Nothing Then
                            EdpStart = MemFun.EndPoint.CreateEditPoint()
                            EdpStart.StartOfLine()
                            BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                            Dim Match = Reg.Match(BaseMemFunLine)
                            IfaceLn = Match.Value

                            Dim TestString As String
                            EdpStart = MemFun.EndPoint.CreateEditPoint()
                            ifaceOffsetLength = BaseMemFunLine.Length
                            Do
                                EdpStart.CharLeft()
                                ifaceOffsetLength -= 1
                                TestString = EdpStart.GetText(1)
                            Loop Until (TestString = "}" OrElse ifaceOffsetLength <= 0)
                            If ifaceOffsetLength <> IfaceLn.Length Then
                                EdpStart.Insert(vbNewLine)
                                EdpStart.Insert(IfaceLn)
                            End If
                            ' The delegate is built from this and a member pointer qualified with
                            ' the class name, for example &Form1::ml_UpdateControls.
                            EdpStart.Insert("  MLRuntime::MLRuntime::LanguageChanged -= gcnew MLRuntime::MLRuntime::LanguageChangedDelegate ( this, &" & ClassEl.Name & "::ml_UpdateControls ) ;")
                            EdpStart.Insert(vbNewLine)
                            EdpStart.Insert(IfaceLn)
                            ListItem.RemoveHandlerText = ml_string(846, "Added")
                            ListItem.RemoveHandlerStatus = enumTristate.IsTrue

                        Else
                            'modify the base text
                            EdpStart = ClassEl.EndPoint.CreateEditPoint()
                            EdpStart.StartOfLine()
                            BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                            Dim Match = Reg.Match(BaseMemFunLine)
                            IfaceLn = Match.Value & "  "
                            ' Only the Store and WPF user control cases give RoutedEventHandler,
                            ' so this picks the RoutedEventArgs signature for them and
                            ' System::EventArgs for every other case.
                            If HandlerTypeName = "RoutedEventHandler" Then
                                Await ViewWrapper.InsertLineAsync(EdpStart)

                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "private: System::Void  " & IfaceMemberName & " ( System::Object^ sender, RoutedEventArgs^ e )")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "{")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  MLRuntime::MLRuntime::LanguageChanged -= gcnew MLRuntime::MLRuntime::LanguageChangedDelegate ( this, &" & ClassEl.Name & "::ml_UpdateControls ) ;")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "}")

                            Else
                                Await ViewWrapper.InsertLineAsync(EdpStart)
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "private: System::Void  " & IfaceMemberName & " ( System::Object^ sender, System::EventArgs^ e )")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "{")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "  MLRuntime::MLRuntime::LanguageChanged -= gcnew MLRuntime::MLRuntime::LanguageChangedDelegate ( this, &" & ClassEl.Name & "::ml_UpdateControls ) ;")
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "}")
                            End If
                            ListItem.RemoveHandlerText = String.Format(ml_string(1116, "{0}() Added"), IfaceMemberName)
                            ListItem.RemoveHandlerStatus = enumTristate.IsTrue

                            ' Unlike the C# branch, when no constructor is found no constructor is
                            ' created here, so the new method stays unsubscribed from the event.
                            MemFun = FindMemberFunction(ClassEl, ClassEl.Name)
                            'if the member exists anywhere in the code of the class, simply add the handler to it
                            If Not MemFun Is Nothing Then

                                EdpStart = MemFun.EndPoint.CreateEditPoint()
                                EdpStart.StartOfLine()
                                BaseMemFunLine = EdpStart.GetText(EdpStart.LineLength)
                                Match = Reg.Match(BaseMemFunLine)
                                IfaceLn = Match.Value & "  "
                                ' The dotted .NET type name is turned into C++/CLI scope syntax,
                                ' so System.EventHandler becomes System::EventHandler, while
                                ' RoutedEventHandler has no dots and stays unchanged.
                                Await ViewWrapper.InsertLineAsync(EdpStart, IfaceLn & "this->" & BaseMemFunName & " += gcnew " & HandlerTypeName.Replace(".", "::") & "(this, &" & ClassEl.Name & "::" & IfaceMemberName & ");")
                            End If
                        End If
                    ' Languages other than the three above are reported as unsupported and return
                    ' before Save, so the document is left unchanged.
                    Case Else
                        ListItem.RemoveHandlerText = ml_string(841, "Not supported for this project type")
                        ListItem.RemoveHandlerStatus = enumTristate.IsFalse
                        Exit Function
                End Select

                ' Reached only after one of the three language branches has edited the text. The
                ' "already present" and unsupported paths return before this point.
                ViewWrapper.Save()
            End If
        End If
    End Function


End Module
