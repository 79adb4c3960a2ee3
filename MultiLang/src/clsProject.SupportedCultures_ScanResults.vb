' Generates culture and namespace declarations in the user's project and keeps three XML-backed
' scan-result caches in the data directory. GenerateSupportedCulturesList runs the language-select
' generator and then the string-module generator. Each generator finds a project item by file name
' with GetPit, checks it out and opens it through TextViewWrapper. It then replaces an existing
' declaration found in the code model, or inserts a new line just inside the end of a container
' element. The scan caches load lazily on the first Get call, which also seeds the ID counter that
' the Next*ID methods increment; the Find and Save methods use whatever set that call has loaded.
Option Explicit On

Imports System.Windows.Forms
Imports System.ComponentModel
Imports MultiLangCommon

Partial Class clsProject : Implements IEditableObject, INotifyPropertyChanged

    ''' <summary>
    ''' Builds one declaration in the project's language listing every culture name in mLanguages,
    ''' in list order and quoted. IsPrivate picks the access keyword in every branch except
    ''' unmanaged C++, which has none. Example: for C# with en-US and de-DE and IsPrivate True the
    ''' text is `private static string[] SupportedCultures = { "en-US", "de-DE" } ;`. An empty
    ''' mLanguages gives `{  }`, and a language matched by no Case gives an empty string.
    ''' </summary>
    Private Function SupportedCulturesDefinition(ByVal IsPrivate As Boolean) As String
        Dim Cult As MyCultureInfo
        Dim Result As New System.Text.StringBuilder
        ' Suppresses the ", " separator before the first element. One flag serves all branches
        ' because only one branch runs per call.
        Dim First As Boolean = True

        Select Case mProgrammingLanguage
            Case enumProgrammingLanguage.VisualBasic
                ' The Visual Basic form declares an array field, for example `Public
                ' SupportedCultures() As String = { "en-US" }`.
                Result.Append(If(IsPrivate, "Private ", "Public "))
                Result.Append("SupportedCultures() As String = { ")
                For Each Cult In mLanguages
                    If Not First Then
                        Result.Append(", ")
                    Else
                        First = False
                    End If
                    Result.Append("""")
                    Result.Append(Cult.CultureInfo.Name)
                    Result.Append("""")
                Next
                Result.Append(" }")
            Case enumProgrammingLanguage.CSharp
                Result.Append(If(IsPrivate, "private ", "public "))
                Result.Append("static string[] SupportedCultures = { ")
                For Each Cult In mLanguages
                    If Not First Then
                        Result.Append(", ")
                    Else
                        First = False
                    End If
                    Result.Append("""")
                    Result.Append(Cult.CultureInfo.Name)
                    Result.Append("""")
                Next
                Result.Append(" } ;")
            Case enumProgrammingLanguage.VC
                ' Managed C++ gets a CLI array with an access label; unmanaged C++ gets a plain
                ' TCHAR pointer array.
                If mManagedCode Then
                    Result.Append(If(IsPrivate, "private: ", "public: "))
                    Result.Append("static array<String^>^ SupportedCultures = { ")
                    For Each Cult In mLanguages
                        If Not First Then
                            Result.Append(", ")
                        Else
                            First = False
                        End If
                        Result.Append("""")
                        Result.Append(Cult.CultureInfo.Name)
                        Result.Append("""")
                    Next
                    Result.Append(" } ;")
                Else
                    ' Each name is wrapped in the _T macro, so en-US becomes `_T("en-US")`.
                    ' IsPrivate has no effect on this form.
                    Result.Append("const TCHAR*  SupportedCultures[] = { ")
                    For Each Cult In mLanguages
                        If Not First Then
                            Result.Append(", ")
                        Else
                            First = False
                        End If
                        Result.Append("_T(" & """" & Cult.CultureInfo.Name & """" & ")")
                    Next
                    Result.Append(" } ;")
                End If
        End Select

        Return Result.ToString()
    End Function

    ''' <summary>
    ''' Builds a collection of CultureInfo objects with one `New CultureInfo("name")` per culture in
    ''' mLanguages. For example, VB with fr-FR gives `Public SupportedCultureObjects As New
    ''' ObservableCollection(Of CultureInfo)() From { New CultureInfo("fr-FR") }`. Only VB and C#
    ''' are handled; any other language returns an empty string.
    ''' </summary>
    Private Function SupportedCultureObjectsDefinition() As String
        Dim Cult As MyCultureInfo
        Dim Result As New System.Text.StringBuilder
        Dim First As Boolean = True
        Select Case mProgrammingLanguage
            Case enumProgrammingLanguage.VisualBasic
                Result.Append("Public SupportedCultureObjects As New ObservableCollection(Of CultureInfo)() From { ")
                For Each Cult In mLanguages
                    If Not First Then
                        Result.Append(", ")
                    Else
                        First = False
                    End If
                    Result.Append("New CultureInfo(""")
                    Result.Append(Cult.CultureInfo.Name)
                    Result.Append(""")")
                Next
                Result.Append(" }")
            Case enumProgrammingLanguage.CSharp
                Result.Append("public static ObservableCollection<CultureInfo> SupportedCultureObjects = new ObservableCollection<CultureInfo> { ")
                For Each Cult In mLanguages
                    If Not First Then
                        Result.Append(", ")
                    Else
                        First = False
                    End If
                    Result.Append("new CultureInfo(""")
                    Result.Append(Cult.CultureInfo.Name)
                    Result.Append(""")")
                Next
                Result.Append(" } ;")
        End Select
        Return Result.ToString()
    End Function

    ''' <summary>
    ''' Chooses a template setting by project kind, finds the project item with that template's file
    ''' name, and overwrites an existing SupportedCultures variable with a private declaration. When
    ''' the variable is absent, nothing is inserted and the item is not saved. This differs from
    ''' GenSupportedCulturesListInMlStringModule.
    ''' </summary>
    Private Sub GenSupportedCulturesListInLangSelect()
        Dim Comment As String = String.Empty
        Dim Template As String
        Dim Pit As EnvDTE.ProjectItem
        Dim ce As EnvDTE.CodeElement
        Dim ep As EnvDTE.EditPoint
        Dim s As String


        Select Case mProgrammingLanguage
            Case enumProgrammingLanguage.VisualBasic
                Comment = " '" & mMlHideString
            Case enumProgrammingLanguage.CSharp
                Comment = " //" & mMlHideString
            Case enumProgrammingLanguage.VC
                Comment = " //" & mMlHideString
        End Select

        ' Template stays Nothing when no case matches, for example a WPF project in C++.
        Template = Nothing
        If mWPFProject Then
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic
                    Template = modGlobal.AddInSettings.WpfVbLangSelectTemplate
                Case enumProgrammingLanguage.CSharp
                    Template = modGlobal.AddInSettings.WpfCsLangSelectTemplate
            End Select
        Else
            ' The unmanaged test comes before the smart-device test, so unmanaged projects always
            ' use the C++ select template.
            If Not mManagedCode Then
                Template = modGlobal.AddInSettings.Unmanaged_SelectTemplate_cpp
            Else

                If mSmartDeviceProject Then
                    Select Case mProgrammingLanguage
                        Case enumProgrammingLanguage.VisualBasic
                            Template = modGlobal.AddInSettings.SD_VBLangSelectTemplate
                        Case enumProgrammingLanguage.CSharp
                            Template = modGlobal.AddInSettings.SD_CSLangSelectTemplate
                    End Select
                Else
                    Select Case mProgrammingLanguage
                        Case enumProgrammingLanguage.VisualBasic
                            Template = modGlobal.AddInSettings.VBLangSelectTemplate
                        Case enumProgrammingLanguage.CSharp
                            Template = modGlobal.AddInSettings.CSLangSelectTemplate
                        Case enumProgrammingLanguage.VC
                            Template = modGlobal.AddInSettings.CPPLangSelectTemplate_h
                    End Select
                End If
            End If
        End If

        ' Only the file name is passed to GetPit, so the folder part of the configured template
        ' path plays no role in the lookup.
        s = IO.Path.GetFileName(Template)

        ' A project without this item ends the method with no message and no edit.
        Pit = GetPit(s)
        If Pit Is Nothing Then
            Return
        End If

        ' The item is checked out before the wrapper opens it, so every later edit lands in a
        ' checked-out file.
        modGlobal.CheckOutProjectItem(Pit)

        Using IVF As New TextViewWrapper(Pit, False)

            ' Without a code model no element can be located. The message names the file, and the
            ' early Return still disposes the wrapper through Using.
            If Pit.FileCodeModel Is Nothing Then
                clsMessage.ShowMessage(String.Format(MLString.ml_string(1044, "Can't access code model for {0}. Sometimes this means that the Build Action for the project item is not set to Compile."), s), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                Return

            End If

            ' Looks for a variable named SupportedCultures among the file's code elements,
            ' including those nested in classes.
            ce = modCodeModel.RecursiveFindCodeElement("SupportedCultures", EnvDTE.vsCMElement.vsCMElementVariable, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
            If Not ce Is Nothing Then
                ep = ce.StartPoint.CreateEditPoint()

                ' Replacing the span from the element's start point to its end point overwrites
                ' the whole old declaration, initializer included. Running the generator again
                ' therefore rewrites the same declaration instead of adding another.
                IVF.ReplaceText(ep, ce.EndPoint, SupportedCulturesDefinition(True), 0)

                ' The save is reached only when a declaration was replaced.
                IVF.SaveConditional()
            End If

        End Using
    End Sub

    ''' <summary>
    ''' Updates up to three declarations in the string module inside one wrapper: the public
    ''' SupportedCultures array, RootNamespace when one is known, and SupportedCultureObjects for
    ''' Windows Store apps. Each declaration is replaced where it already exists, or otherwise
    ''' inserted before the closing line of a per-language container element. A single
    ''' SaveConditional at the end covers all the edits.
    ''' </summary>
    Private Sub GenSupportedCulturesListInMlStringModule()
        Dim Comment As String = String.Empty

        ' The comment suffix joins the language's line-comment prefix with mMlHideString. It is
        ' appended only to newly inserted lines, never to replaced declarations.
        Select Case mProgrammingLanguage
            Case enumProgrammingLanguage.VisualBasic
                Comment = " '" & mMlHideString
            Case enumProgrammingLanguage.CSharp
                Comment = " //" & mMlHideString
            Case enumProgrammingLanguage.VC
                Comment = " //" & mMlHideString
        End Select

        ' The module name serves both as the file name for the project-item lookup and as the name
        ' shown in messages.
        Dim ControlName = MlStringModuleName
        Dim Pit As EnvDTE.ProjectItem = GetPit(ControlName)

        ' A missing module item skips all generation silently.
        If Not Pit Is Nothing Then
            Dim ce As EnvDTE.CodeElement = Nothing
            Dim ceModule As EnvDTE.CodeElement = Nothing
            Dim ep As EnvDTE.EditPoint = Nothing

            modGlobal.CheckOutProjectItem(Pit)

            Using IVF As New TextViewWrapper(Pit, False)

                If Pit.FileCodeModel Is Nothing Then

                    clsMessage.ShowMessage(String.Format(MLString.ml_string(1044, "Can't access code model for {0}. Sometimes this means that the Build Action for the project item is not set to Compile."), ControlName), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                Else

                    ce = modCodeModel.RecursiveFindCodeElement("SupportedCultures", EnvDTE.vsCMElement.vsCMElementVariable, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                    If Not ce Is Nothing Then
                        ep = ce.StartPoint.CreateEditPoint()

                        ' The string module gets a public array (IsPrivate False), while the
                        ' language-select file gets a private one.
                        IVF.ReplaceText(ep, ce.EndPoint, SupportedCulturesDefinition(False), 0)

                    Else

                        ' Container lookup rules: for VB, a module named MLString with ml as the
                        ' fallback; for C# and managed C++, a class named ml; for unmanaged C++, a
                        ' namespace named MultiLang.
                        Select Case mProgrammingLanguage
                            Case enumProgrammingLanguage.VisualBasic
                                ceModule = modCodeModel.RecursiveFindCodeElement("MLString", EnvDTE.vsCMElement.vsCMElementModule, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                If ceModule Is Nothing Then
                                    ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementModule, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                End If
                            Case enumProgrammingLanguage.CSharp
                                ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementClass, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                            Case enumProgrammingLanguage.VC
                                If mManagedCode Then
                                    ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementClass, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                Else
                                    ceModule = modCodeModel.RecursiveFindCodeElement("MultiLang", EnvDTE.vsCMElement.vsCMElementNamespace, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                End If
                        End Select

                        ' A missing container only produces a warning. Processing continues with
                        ' RootNamespace and the final save.
                        If ceModule Is Nothing Then
                            clsMessage.ShowMessage(String.Format("Failed to find position in ""{0}"" at which to insert the SupportedCultures array.", ControlName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Else
                            ' The container's end point lies on its closing line, such as `End
                            ' Module` or `}`. Moving to the start of that line places the new
                            ' declaration just above the closing line, inside the container.
                            ep = ceModule.EndPoint.CreateEditPoint()
                            ep.StartOfLine()
                            ' The leading whitespace of the closing line is reused for the new
                            ' line. Example: a closing line of four spaces plus `End Module`
                            ' yields a six-space indent for the inserted declaration.
                            Dim Reg As New System.Text.RegularExpressions.Regex("^\s*")
                            Dim Text As String = ep.GetText(ep.LineLength)
                            Dim Match As System.Text.RegularExpressions.Match = Reg.Match(Text)
                            Dim Whitespace As String = Match.Value & "  " ' <--------------- Assume 2 space indent
                            IVF.InsertLine(ep, Whitespace & SupportedCulturesDefinition(False) & Comment)
                        End If

                    End If

                    ' Generate root namespace

                    Dim RootNamespace = Me.RootNamespace
                    ' Without a root namespace no RootNamespace declaration is written or
                    ' replaced. Example for VB with root namespace MyApp: `Private RootNamespace
                    ' As String = "MyApp"`.
                    If RootNamespace IsNot Nothing Then
                        Dim NamespaceDeclaration As String
                        Select Case mProgrammingLanguage

                            Case enumProgrammingLanguage.VisualBasic
                                NamespaceDeclaration = "Private RootNamespace As String = """ & RootNamespace & """"


                            Case enumProgrammingLanguage.CSharp
                                NamespaceDeclaration = "private static string RootNamespace = """ & RootNamespace & """ ;"

                            Case enumProgrammingLanguage.VC
                                If mManagedCode Then
                                    NamespaceDeclaration = "private: static String^ RootNamespace = """ & RootNamespace & """ ;"
                                Else
                                    ' Unmanaged C++ wraps the namespace text in _T in the same way
                                    ' as the culture names.
                                    NamespaceDeclaration = "const TCHAR*  RootNamespace = _T(""" & RootNamespace & """) ;"
                                End If


                            Case Else
                                NamespaceDeclaration = ""
                        End Select

                        ' Uses the same replace-or-insert logic as SupportedCultures, with the
                        ' same container search repeated below. A change to container names must
                        ' be made in all three searches.
                        ce = modCodeModel.RecursiveFindCodeElement("RootNamespace", EnvDTE.vsCMElement.vsCMElementVariable, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                        If Not ce Is Nothing Then
                            ep = ce.StartPoint.CreateEditPoint()

                            IVF.ReplaceText(ep, ce.EndPoint, NamespaceDeclaration, 0)


                        Else
                            Select Case mProgrammingLanguage
                                Case enumProgrammingLanguage.VisualBasic
                                    ceModule = modCodeModel.RecursiveFindCodeElement("MLString", EnvDTE.vsCMElement.vsCMElementModule, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    If ceModule Is Nothing Then
                                        ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementModule, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    End If
                                Case enumProgrammingLanguage.CSharp
                                    ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementClass, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                Case enumProgrammingLanguage.VC
                                    If mManagedCode Then
                                        ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementClass, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    Else
                                        ceModule = modCodeModel.RecursiveFindCodeElement("MultiLang", EnvDTE.vsCMElement.vsCMElementNamespace, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    End If
                            End Select

                            If ceModule Is Nothing Then
                                ' As before, a missing container only warns, and the Windows Store
                                ' step still runs.
                                clsMessage.ShowMessage(String.Format("Failed to find position in ""{0}"" at which to insert the RootNamespace name.", ControlName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Else
                                ep = ceModule.EndPoint.CreateEditPoint()
                                ep.StartOfLine()
                                Dim Reg As New System.Text.RegularExpressions.Regex("^\s*")
                                Dim Text As String = ep.GetText(ep.LineLength)
                                Dim Match As System.Text.RegularExpressions.Match = Reg.Match(Text)
                                Dim Whitespace As String = Match.Value & "  " ' <--------------- Assume 2 space indent
                                IVF.InsertLine(ep, Whitespace & NamespaceDeclaration & Comment)
                            End If
                        End If


                    End If

                    ' if in Windows Store generate SupportedCultureObjects as well

                    If Me.mWindowsStoreApp Then

                        ' Runs only for Windows Store apps. For C++ the generated text is empty
                        ' because SupportedCultureObjectsDefinition handles VB and C# only.
                        ce = modCodeModel.RecursiveFindCodeElement("SupportedCultureObjects", EnvDTE.vsCMElement.vsCMElementVariable, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                        If Not ce Is Nothing Then
                            ep = ce.StartPoint.CreateEditPoint()

                            IVF.ReplaceText(ep, ce.EndPoint, SupportedCultureObjectsDefinition(), 0)

                        Else
                            Select Case mProgrammingLanguage
                                Case enumProgrammingLanguage.VisualBasic
                                    ceModule = modCodeModel.RecursiveFindCodeElement("MLString", EnvDTE.vsCMElement.vsCMElementModule, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    If ceModule Is Nothing Then
                                        ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementModule, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    End If
                                Case enumProgrammingLanguage.CSharp
                                    ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementClass, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                Case enumProgrammingLanguage.VC
                                    If mManagedCode Then
                                        ceModule = modCodeModel.RecursiveFindCodeElement("ml", EnvDTE.vsCMElement.vsCMElementClass, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    Else
                                        ceModule = modCodeModel.RecursiveFindCodeElement("MultiLang", EnvDTE.vsCMElement.vsCMElementNamespace, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    End If
                            End Select

                            If ceModule Is Nothing Then
                                clsMessage.ShowMessage(String.Format("Failed to find position in ""{0}"" at which to insert the SupportedCultureObjects collection.", ControlName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Else
                                ep = ceModule.EndPoint.CreateEditPoint()
                                ep.StartOfLine()
                                Dim Reg As New System.Text.RegularExpressions.Regex("^\s*")
                                Dim Text As String = ep.GetText(ep.LineLength)
                                Dim Match As System.Text.RegularExpressions.Match = Reg.Match(Text)
                                Dim Whitespace As String = Match.Value & "  " ' <--------------- Assume 2 space indent
                                ' The inserted line uses the same indent rule as the other two
                                ' insertions, based on the container's closing line.
                                IVF.InsertLine(ep, Whitespace & SupportedCultureObjectsDefinition() & Comment)
                            End If

                        End If
                    End If

                End If

                ' This call is reached even when the code model was unavailable. It follows every
                ' path inside the Using block.
                IVF.SaveConditional()

            End Using

        End If
    End Sub

    ''' <summary>
    ''' Writes a private shared RootNamespace field into the WPF language-extension file. Projects
    ''' that are not WPF get no change. Existing fields are replaced; otherwise the field is
    ''' inserted just inside the class named LangExtension, whatever the language.
    ''' GenerateSupportedCulturesList does not call this method.
    ''' </summary>
    Public Sub GenRootNamespaceInLangExtensionModule()
        Dim Comment As String = String.Empty
        Dim Template As String
        Dim Pit As EnvDTE.ProjectItem
        Dim s As String


        Select Case mProgrammingLanguage
            Case enumProgrammingLanguage.VisualBasic
                Comment = " '" & mMlHideString
            Case enumProgrammingLanguage.CSharp
                Comment = " //" & mMlHideString
            Case enumProgrammingLanguage.VC
                Comment = " //" & mMlHideString
        End Select

        Template = Nothing
        ' The whole body is inside this test, so for other project kinds the method does nothing.
        If mWPFProject Then
            Select Case mProgrammingLanguage
                Case enumProgrammingLanguage.VisualBasic
                    Template = modGlobal.AddInSettings.VBLangExtensionTemplate
                Case enumProgrammingLanguage.CSharp
                    Template = modGlobal.AddInSettings.CSLangExtensionTemplate
            End Select

            ' In a WPF project using C++, Template stays Nothing, so the lookup has no file name.
            s = IO.Path.GetFileName(Template)

            Pit = GetPit(s)
            If Pit Is Nothing Then
                Return
            End If

            modGlobal.CheckOutProjectItem(Pit)

            Dim ce As EnvDTE.CodeElement = Nothing
            Dim cem As EnvDTE.CodeElement = Nothing
            Dim ep As EnvDTE.EditPoint = Nothing

            Using IVF As New TextViewWrapper(Pit, False)


                If Pit.FileCodeModel Is Nothing Then

                    clsMessage.ShowMessage(String.Format(MLString.ml_string(1044, "Can't access code model for {0}. Sometimes this means that the Build Action for the project item is not set to Compile."), s), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

                Else

                    ' Generate root namespace

                    Dim RootNamespace = Me.RootNamespace
                    If RootNamespace IsNot Nothing Then
                        Dim NamespaceDeclaration As String
                        Select Case mProgrammingLanguage

                            Case enumProgrammingLanguage.VisualBasic
                                ' The VB form here is Shared, unlike the instance-level field the
                                ' string module receives.
                                NamespaceDeclaration = "Private Shared RootNamespace As String = """ & RootNamespace & """"


                            Case enumProgrammingLanguage.CSharp
                                NamespaceDeclaration = "private static string RootNamespace = """ & RootNamespace & """ ;"

                            ' Languages other than VB and C# get an empty declaration text.
                            Case Else
                                NamespaceDeclaration = ""
                        End Select

                        ce = modCodeModel.RecursiveFindCodeElement("RootNamespace", EnvDTE.vsCMElement.vsCMElementVariable, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                        If Not ce Is Nothing Then
                            ep = ce.StartPoint.CreateEditPoint()

                            IVF.ReplaceText(ep, ce.EndPoint, NamespaceDeclaration, 0)


                        Else
                            ' The insertion container is found only by the class name
                            ' LangExtension, with no per-language choice.
                            cem = modCodeModel.RecursiveFindCodeElement("LangExtension", EnvDTE.vsCMElement.vsCMElementClass, Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                            If cem Is Nothing Then
                                clsMessage.ShowMessage(String.Format("Failed to find position in ""{0}"" at which to insert the RootNamespace name.", s), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Else
                                ep = cem.EndPoint.CreateEditPoint()
                                ep.StartOfLine()
                                Dim Reg As New System.Text.RegularExpressions.Regex("^\s*")
                                Dim Text As String = ep.GetText(ep.LineLength)
                                Dim Match As System.Text.RegularExpressions.Match = Reg.Match(Text)
                                ' The indent is the closing line's leading whitespace plus the
                                ' fixed extra spaces, as in the string-module insertions.
                                Dim Whitespace As String = Match.Value & "  " ' <--------------- Assume 2 space indent
                                IVF.InsertLine(ep, Whitespace & NamespaceDeclaration & Comment)
                            End If
                        End If


                    End If

                End If

                ' This save runs after the code-model check whatever its outcome, as long as the
                ' project item was found.
                IVF.SaveConditional()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Runs the language-select update first and the string-module update second. Each opens and
    ''' saves its own file, so a failure message in one does not stop the other.
    ''' </summary>
    Public Sub GenerateSupportedCulturesList()

        GenSupportedCulturesListInLangSelect()
        GenSupportedCulturesListInMlStringModule()

    End Sub

    ''' <summary>
    ''' Only checks whether the cache file exists; nothing is loaded.
    ''' </summary>
    Public Function SourceScanResultsAvailable() As Boolean
        Return System.IO.File.Exists(mDataDirectory & "\ml_temp_SourceScan.xml")
    End Function

    ''' <summary>
    ''' On the first call, creates the dataset, reads the XML file if present, and sets
    ''' mSourceResultsMaxID to the largest stored ID. Later calls return the cached table without
    ''' rereading the file. Example: stored IDs 3, 7 and 12 set the counter to 12, so
    ''' NextSourceScanID then returns 13.
    ''' </summary>
    Public Function GetSourceScanResults() As SourceScanResultsCache.SourceScanResultsDataTable
        Dim Table As SourceScanResultsCache.SourceScanResultsDataTable = Nothing
        If mSourceResultsSet Is Nothing Then
            mSourceResultsSet = New SourceScanResultsCache
            Table = mSourceResultsSet.SourceScanResults
            Dim XmlFile As String = mDataDirectory & "\ml_temp_SourceScan.xml"

            If System.IO.File.Exists(XmlFile) Then
                Try
                    ' On a ConstraintException the data is passed to FixConstraintsInSourceResults
                    ' before the row count is taken.
                    mSourceResultsSet.ReadXml(XmlFile)
                Catch exc As System.Data.ConstraintException
                    ' Problems with datatype, trying to repair previous versions
                    FixConstraintsInSourceResults()

                End Try
            End If

            ' An empty table starts the counter at 0, so the first ID handed out is 1.
            If Table.Count = 0 Then
                mSourceResultsMaxID = 0
            Else
                ' Compute returns an Object holding the column maximum; CInt converts it for the
                ' counter.
                mSourceResultsMaxID = CInt(Table.Compute("Max(SourceScanID)", String.Empty))
            End If
        Else
            Table = mSourceResultsSet.SourceScanResults
        End If
        Return Table
    End Function

    ''' <summary>
    ''' Reads mSourceResultsSet directly, so GetSourceScanResults must have run first; until then
    ''' the set is Nothing.
    ''' </summary>
    Public Function FindBySourceScanID(ByVal SourceScanID As Integer) As SourceScanResultsCache.SourceScanResultsRow
        Return mSourceResultsSet.SourceScanResults.FindBySourceScanID(SourceScanID)
    End Function

    ''' <summary>
    ''' Goes through GetSourceScanResults so the set exists before clearing. The file keeps its old
    ''' rows until SaveSourceScanResults writes the empty table.
    ''' </summary>
    Public Function ClearSourceScanResults() As SourceScanResultsCache.SourceScanResultsDataTable
        Dim Table As SourceScanResultsCache.SourceScanResultsDataTable = GetSourceScanResults()
        Table.Clear()
        mSourceResultsMaxID = 0
        Return Table
    End Function

    ''' <summary>
    ''' Writes only a set that has been loaded or created. The directory is created, the file is
    ''' checked out and its read-only flag is cleared, so WriteXml can replace it.
    ''' </summary>
    Public Sub SaveSourceScanResults()
        If Not mSourceResultsSet Is Nothing Then
            System.IO.Directory.CreateDirectory(mDataDirectory)
            Dim File As String = mDataDirectory & "\ml_temp_SourceScan.xml"
            modGlobal.CheckOutFile(File)
            modGlobal.RemoveReadOnlyIfFileExists(File)
            mSourceResultsSet.WriteXml(File)
        End If
    End Sub

    ''' <summary>
    ''' The counter lives only in memory. After a reload it is rebuilt from the largest stored ID,
    ''' so IDs handed out without being saved can be reused.
    ''' </summary>
    Public Function NextSourceScanID() As Integer
        mSourceResultsMaxID += 1
        Return mSourceResultsMaxID
    End Function

    ''' <summary>
    ''' WPF and web projects always report no controls results, even when the cache file exists.
    ''' </summary>
    Public Function ControlsScanResultsAvailable() As Boolean
        If mWPFProject Then
            Return False
        ElseIf mWebProject Then
            Return False
        Else
            Return System.IO.File.Exists(mDataDirectory & "\ml_temp_ControlsScan.xml")
        End If
    End Function

    ''' <summary>
    ''' Same lazy load as the source cache: the first call reads ml_temp_ControlsScan.xml and seeds
    ''' mControlsResultsMaxID from the largest ControlsScanID.
    ''' </summary>
    Public Function GetControlsScanResults() As ControlsScanResultsCache.ControlsScanResultsDataTable
        Dim Table As ControlsScanResultsCache.ControlsScanResultsDataTable
        If mControlsResultsSet Is Nothing Then
            mControlsResultsSet = New ControlsScanResultsCache
            Table = mControlsResultsSet.ControlsScanResults
            Dim XmlFile As String = mDataDirectory & "\ml_temp_ControlsScan.xml"

            If System.IO.File.Exists(XmlFile) Then
                Try
                    mControlsResultsSet.ReadXml(XmlFile)
                Catch exc As System.Data.ConstraintException
                    ' Problems with datatype, trying to repair previous versions
                    FixConstraintsInControlsResults()

                End Try
            End If
            If Table.Count = 0 Then
                mControlsResultsMaxID = 0
            Else
                mControlsResultsMaxID = CInt(Table.Compute("Max(ControlsScanID)", String.Empty))
            End If
        Else
            Table = mControlsResultsSet.ControlsScanResults
        End If
        Return Table
    End Function

    Public Function FindByControlsScanID(ByVal ControlsScanID As Integer) As ControlsScanResultsCache.ControlsScanResultsRow
        ' Requires GetControlsScanResults to have run, since mControlsResultsSet stays Nothing
        ' before that.
        Return mControlsResultsSet.ControlsScanResults.FindByControlsScanID(ControlsScanID)
    End Function

    ''' <summary>
    ''' Resets the counter to 0, so IDs restart at 1 after the clear.
    ''' </summary>
    Public Function ClearControlsScanResults() As ControlsScanResultsCache.ControlsScanResultsDataTable
        Dim Table As ControlsScanResultsCache.ControlsScanResultsDataTable = GetControlsScanResults()
        Table.Clear()
        mControlsResultsMaxID = 0
        Return Table
    End Function

    Public Sub SaveControlsScanResults()
        If Not mControlsResultsSet Is Nothing Then
            System.IO.Directory.CreateDirectory(mDataDirectory)
            Dim File As String = mDataDirectory & "\ml_temp_ControlsScan.xml"
            modGlobal.CheckOutFile(File)
            modGlobal.RemoveReadOnlyIfFileExists(File)
            mControlsResultsSet.WriteXml(File)
        End If
    End Sub

    ''' <summary>
    ''' Increments and returns the in-memory counter seeded by GetControlsScanResults.
    ''' </summary>
    Public Function NextControlsScanID() As Integer
        mControlsResultsMaxID += 1
        Return mControlsResultsMaxID
    End Function


    ''' <summary>
    ''' Stores each component's selection state in the controls cache, but only when the
    ''' CacheAdditionalInformation setting is on. The set is loaded first so its SelectedComponents
    ''' table exists. The table is rebuilt from mFacs, and the whole controls file is then
    ''' rewritten, scan results included.
    ''' </summary>
    Public Sub SaveSelectedComponents()
        Dim tbl As ControlsScanResultsCache.SelectedComponentsDataTable
        If modGlobal.AddInSettings.CacheAdditionalInformation Then
            GetControlsScanResults()

            tbl = mControlsResultsSet.SelectedComponents
            tbl.Clear()

            For Each cl As clsFormOrControl In mFacs
                ' Skips a name that already has a row, so a repeated InternalName keeps the
                ' Selected value of its first occurrence.
                If tbl.FindByComponent(cl.InternalName) Is Nothing Then
                    tbl.AddSelectedComponentsRow(cl.InternalName, cl.Selected)
                End If
            Next
            SaveControlsScanResults()
        End If
    End Sub

    ''' <summary>
    ''' Applies stored selection states back to the components in mFacs. Components with no stored
    ''' row keep their current Selected value, and nothing happens when the setting is off.
    ''' </summary>
    Public Sub RestoreSelectedComponents()
        Dim tbl As ControlsScanResultsCache.SelectedComponentsDataTable
        If modGlobal.AddInSettings.CacheAdditionalInformation Then
            GetControlsScanResults()

            tbl = mControlsResultsSet.SelectedComponents

            For Each cl As clsFormOrControl In mFacs
                Dim r As ControlsScanResultsCache.SelectedComponentsRow = tbl.FindByComponent(cl.InternalName)
                If Not r Is Nothing Then
                    cl.Selected = r.IsSelected
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Same lazy load as the other caches, but there is no ID counter to seed. The cached table is
    ''' returned on every later call.
    ''' </summary>
    Public Function GetHtmlScanResults() As HtmlScanResultsCache.HtmlScanResultsDataTable
        If mHtmlResultsSet Is Nothing Then
            mHtmlResultsSet = New HtmlScanResultsCache
            Dim XmlFile As String = mDataDirectory & "\ml_temp_HtmlScan.xml"

            If System.IO.File.Exists(XmlFile) Then
                Try
                    mHtmlResultsSet.ReadXml(XmlFile)
                Catch exc As System.Data.ConstraintException
                    ' Problems with datatype, trying to repair previous versions
                    FixConstraintsInHtmlResults()

                End Try
            End If

        End If
        Return mHtmlResultsSet.HtmlScanResults
    End Function

    ''' <summary>
    ''' Loads the set if needed and empties the table in memory; SaveHtmlScanResults must run to
    ''' persist the change.
    ''' </summary>
    Public Function ClearHtmlScanResults() As HtmlScanResultsCache.HtmlScanResultsDataTable
        Dim Table As HtmlScanResultsCache.HtmlScanResultsDataTable = GetHtmlScanResults()
        Table.Clear()
        Return Table
    End Function

    ''' <summary>
    ''' As with the other caches, the file is written only when the set has been loaded, after
    ''' checkout and clearing read-only.
    ''' </summary>
    Public Sub SaveHtmlScanResults()
        If Not mHtmlResultsSet Is Nothing Then
            System.IO.Directory.CreateDirectory(mDataDirectory)
            Dim File As String = mDataDirectory & "\ml_temp_HtmlScan.xml"
            modGlobal.CheckOutFile(File)
            modGlobal.RemoveReadOnlyIfFileExists(File)
            mHtmlResultsSet.WriteXml(File)
        End If
    End Sub

    ''' <summary>
    ''' Finds the first culture in mLanguages whose IETF tag equals the argument and makes it the
    ''' original language. When no culture matches, nothing changes. The RC files are updated before
    ''' mOriginalCulture is overwritten, because that call needs the previous original culture.
    ''' </summary>
    Public Sub ChangeOriginalLanguage(ByVal NewOriginalIetfTag As String)
        For Each Cult As MyCultureInfo In mLanguages
            If Cult.IetfTag = NewOriginalIetfTag Then

                If Not mRcUtil.RcFiles Is Nothing Then
                    mRcUtil.ChangeOriginalLanguage(mOriginalCulture, Cult)
                End If

                ' The new tag is stored in the project info before the in-memory fields change.
                mProjectInfo.SetStringAttribute("OriginalLanguageIetfTag", NewOriginalIetfTag)
                mProjectInfo.RemoveAttribute("OriginalLanguage") ' <------ translates old projects
                ' The culture object, its CultureInfo and its tag are updated together so the
                ' three fields stay consistent.
                mOriginalCulture = Cult
                mOriginalCultureInfo = Cult.CultureInfo
                mOriginalIetfTag = Cult.IetfTag
                Exit For
            End If
        Next
    End Sub


    Public Function GetPit(ByVal FileName As String) As EnvDTE.ProjectItem
        ' Searches the project's item tree by file name. Every caller in this class treats a
        ' Nothing result as "item not in the project".
        Return modVSNetUtil.GetPitRecursive(mProj.ProjectItems, FileName)
    End Function

    Public Sub ReinitResourcePrefix(ByVal Pit As EnvDTE.ProjectItem)
        ' Recomputes the resource prefix from the given project item and keeps it in
        ' mNamespaceForNamedResources.
        mNamespaceForNamedResources = GetResourcePrefix(Pit)
    End Sub

    Public Sub CheckPreviousTextComment(ByVal StringID As Integer)
        ' Hands the string ID to the module-level routine together with this project's translation
        ' store.
        modTranslationStoreUtil.CheckPreviousTextComment(mTranslationStore, StringID)
    End Sub

End Class
