' Builds per-file indexes of code elements and their line ranges from the Visual Studio automation
' code model. InitFromProjectCodeModel walks a whole project and returns one instance per source
' file, keyed by the lowercased file path. InitFromFileCodeModel scans a single file
' asynchronously and also records classes, whether each derives from the ASP.NET Core Controller,
' and its IStringLocalizer fields. GetClass, GetFunctionInfo and GetFunction then map a line
' number to the enclosing class or to the nearest element that starts at or before it. Each
' ClassInfo can lazily open a matching .resx resource set, which Dispose closes.
Imports EnvDTE
Imports System.Resources
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports Microsoft.VisualStudio
Imports MultiLangBase
Imports MultiLangProject

Public Class clsFileCodeInfo
    Implements IDisposable
    ''' <summary>
    ''' Elements named InitializeComponent or ml_UpdateControls, matched without regard to case.
    ''' NameAndLines does not override Equals, so the set compares references.
    ''' </summary>
    Public Blocked As New HashSet(Of NameAndLines)
    ''' <summary>
    ''' Keyed by each element's first line and kept in key order. Despite the name, it also holds
    ''' classes, fields, properties and other recorded kinds. When two elements start on the same
    ''' line, only the first one found is kept.
    ''' </summary>
    Public Functions As New Wintellect.PowerCollections.OrderedDictionary(Of Integer, FunctionInfo)()
    ''' <summary>
    ''' Filled in scan order. GetClass stops at the first class that starts after the requested
    ''' line, so it relies on this list being ordered by FirstLine.
    ''' </summary>
    Public Classes As New List(Of ClassInfo)()
    ''' <summary>
    ''' Shared across all instances. It caches the index of the last hit so that lookups for
    ''' ascending line numbers can resume instead of rescanning; the bounds and key checks in
    ''' GetFunctionInfo decide whether it can be reused.
    ''' </summary>
    Private Shared LastFuncIndex As Integer = -1
    ''' <summary>
    ''' A value of -1 in either line field means the range was never set.
    ''' </summary>
    Public Class NameAndLines
        Public Name As String = String.Empty
        Public FirstLine As Integer = -1
        Public LastLine As Integer = -1
    End Class
    ''' <summary>
    ''' Parent is set only by the single-file scan and stays Nothing for entries built by the
    ''' project walk.
    ''' </summary>
    Public Class FunctionInfo
        Inherits NameAndLines
        Public Parent As ClassInfo = Nothing
    End Class
    Public Class ClassInfo
        Inherits NameAndLines
        Implements IDisposable
        ''' <summary>
        ''' Full name with any generic suffix cut off, used to locate the .resx file.
        ''' </summary>
        Public FullName As String = String.Empty
        ''' <summary>
        ''' Names of fields in this class whose type is IStringLocalizer&lt;...&gt;.
        ''' </summary>
        Public ReadOnly Property Localizers As New List(Of String)()
        Public Property IsController As Boolean = False

#Region "Resource strings"

        Private mResSet As ResourceSet
        ''' <summary>
        ''' True once an open has been attempted, even if no file was found or reading it failed.
        ''' This stops CheckOpenResourceSet from retrying until CloseResourceSet clears it.
        ''' </summary>
        Private mResSetChecked As Boolean = False

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseResourceSet()
        End Sub
        Public Sub CheckOpenResourceSet(MLProject As ProjectInfoEx)
            If Not mResSetChecked Then
                OpenResourceSet(MLProject)
            End If
        End Sub
        ''' <summary>
        ''' Looks for the .resx first with the dotted class name as a file name, then with the dots
        ''' turned into folders. For example, with RootNamespace "MyApp", resource directory
        ''' "Resources" and FullName "MyApp.Controllers.Home", it tries
        ''' Resources\Controllers.Home.resx, then Resources\Controllers\Home.resx. The namespace
        ''' prefix is stripped without regard to case.
        ''' </summary>
        Public Sub OpenResourceSet(MLProject As ProjectInfoEx)
            ' Releases any previously opened set so that reopening does not leave the old one
            ' alive.
            CloseResourceSet()
            mResSetChecked = True
            Dim ResxDir As String = IO.Path.Combine(MLProject.BaseDirectory, MLProject.AspNetCoreResourceDirectory)
            Dim Pr As String = MLProject.RootNamespace & "."
            Dim ClsName = FullName
            If ClsName.StartsWith(Pr, True, CultureInfo.InvariantCulture) Then
                ClsName = ClsName.Substring(Pr.Length)
            End If
            Dim ResxFile1 = IO.Path.Combine(ResxDir, ClsName) & ".resx"
            Dim ResxFile2 = IO.Path.Combine(ResxDir, ClsName.Replace("."c, "\"c)) & ".resx"
            Dim ResxFile As String = Nothing
            If File.Exists(ResxFile1) Then
                ResxFile = ResxFile1
            ElseIf File.Exists(ResxFile2) Then
                ResxFile = ResxFile2
            Else
                ResxFile = Nothing
            End If
            If ResxFile.HasContent Then
                Using Rdr As ResXResourceReader = New ResXResourceReader(ResxFile, MLProject.TypeResolver)
                    If Rdr IsNot Nothing Then
                        ' Makes relative file references inside the .resx resolve against the
                        ' folder that holds the .resx.
                        Rdr.BasePath = Path.GetDirectoryName(ResxFile)
                        Try
                            ' The ResourceSet constructor reads every resource from the reader up
                            ' front, so the reader can be disposed at End Using. Parse errors
                            ' surface here and leave mResSet as Nothing with the checked flag
                            ' still set.
                            mResSet = New ResourceSet(Rdr)
                            modGlobal.Log("Resx file opened: {0}", ResxFile)
                        Catch ex As Exception
                            mResSet = Nothing
                            modGlobal.Log("Exception reading resx file: {0}", ResxFile)
                            modGlobal.Log(ex.GetType().ToString())
                            modGlobal.Log(ex.Message)
                            modGlobal.Log(ex.StackTrace)
                        End Try
                    Else
                        modGlobal.Log("Failed to open resx file: {0}", ResxFile)
                    End If
                End Using
            End If
        End Sub
        ''' <summary>
        ''' Also resets the checked flag, so the next CheckOpenResourceSet reads the file again.
        ''' </summary>
        Public Sub CloseResourceSet()
            If mResSet IsNot Nothing Then
                mResSet.Dispose()
                mResSet = Nothing
            End If
            mResSetChecked = False
        End Sub
        ''' <summary>
        ''' Returns Nothing when no set is open, when the name is not found, or when the resource
        ''' exists but is not a string.
        ''' </summary>
        Public Function GetStringFromResourceSet(ResourceName As String) As String
            If mResSet IsNot Nothing Then
                Try
                    GetStringFromResourceSet = mResSet.GetString(ResourceName)
                Catch ex As InvalidOperationException
                    modGlobal.Log("Resource {0} is not a string", ResourceName)
                    GetStringFromResourceSet = Nothing
                End Try
            Else
                GetStringFromResourceSet = Nothing
            End If
        End Function
#End Region

    End Class
    ''' <summary>
    ''' Each class's resource set is closed before the collections are emptied.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each C In Classes
            C.Dispose()
        Next
        Blocked.Clear()
        Functions.Clear()
        Classes.Clear()
    End Sub
    ''' <summary>
    ''' If the project's CodeElements cannot be fetched, the error is logged and the walk is
    ''' skipped.
    ''' </summary>
    Public Shared Function InitFromProjectCodeModel(prj As Project) As Dictionary(Of String, clsFileCodeInfo)
        Dim Dic As New Dictionary(Of String, clsFileCodeInfo)
        Dim Elements As CodeElements = Nothing
        Try
            Elements = prj.CodeModel.CodeElements
        Catch ex As Exception
            Elements = Nothing
            modGlobal.Log("Exception fetching CodeElements for project {0}", prj.Name)
            modGlobal.Log(ex.GetType().ToString())
            modGlobal.Log(ex.Message)
            modGlobal.Log(ex.StackTrace)
        End Try
        If CodeElementsCount(Elements) > 0 Then
            RecursiveFindFunctions(Dic, Elements)
        End If
        Return Dic
    End Function
    ''' <summary>
    ''' Prefix carries the dotted path of enclosing recorded elements. Recursion descends only into
    ''' classes and namespaces and stops at depth 20.
    ''' </summary>
    Friend Shared Sub RecursiveFindFunctions(Dic As Dictionary(Of String, clsFileCodeInfo), Elements As CodeElements, Optional Prefix As String = "", Optional Depth As Integer = 0)

        If CodeElementsCount(Elements) <= 0 Then Exit Sub

        Dim IsOK As Boolean = False
        ' Some code-model collections throw when enumerated. Such a collection is skipped without
        ' logging instead of failing the For Each below.
        Try
            Dim t As Object = Elements.GetEnumerator()
            IsOK = True
        Catch ex As Exception
        End Try
        If Not IsOK Then Exit Sub

        For Each ce As CodeElement In Elements

            ' Only namespaces and elements located in the project itself are processed; elements
            ' from referenced code are skipped entirely.
            If ce.Kind = vsCMElement.vsCMElementNamespace OrElse ce.InfoLocation = vsCMInfoLocation.vsCMInfoLocationProject Then
                Dim CurPrefix As String = Prefix
                ' Other kinds, including namespaces, jump straight to their children with the
                ' prefix unchanged. For namespace N holding class C with method M, the recorded
                ' names are therefore "C" and "C.M", with no "N.".
                Select Case ce.Kind
                    Case vsCMElement.vsCMElementClass,
                         vsCMElement.vsCMElementFunction,
                         vsCMElement.vsCMElementVariable,
                         vsCMElement.vsCMElementProperty,
                         vsCMElement.vsCMElementInterface,
                         vsCMElement.vsCMElementStruct,
                         vsCMElement.vsCMElementUnion,
                         vsCMElement.vsCMElementTypeDef,
                         vsCMElement.vsCMElementModule
                    Case Else
                        GoTo Skip_To_Children
                End Select
                ' Reading StartPoint or EndPoint can throw for some elements. Both are needed, so
                ' a failure on either skips recording the element.
                Dim Pt1 As TextPoint = Nothing
                Dim Pt2 As TextPoint = Nothing
                Try
                    Pt1 = ce.StartPoint
                Catch ex As Exception
                    Pt1 = Nothing
                End Try
                Try
                    Pt2 = ce.EndPoint
                Catch ex As Exception
                    Pt2 = Nothing
                End Try
                If Pt1 IsNot Nothing AndAlso Pt2 IsNot Nothing Then
                    Dim pit As ProjectItem = Nothing
                    Try
                        pit = ce.ProjectItem
                    Catch ex As Exception
                        pit = Nothing
                    End Try
                    If pit IsNot Nothing Then
                        ' Entries are grouped by the element's own first file name. Lowercasing
                        ' makes the key insensitive to path case.
                        Dim Key As String = pit.FileNames(0).ToLower()
                        Dim CodeInfo As clsFileCodeInfo = Nothing
                        If Dic.ContainsKey(Key) Then
                            CodeInfo = Dic(Key)
                        Else
                            CodeInfo = New clsFileCodeInfo()
                            Dic.Add(Key, CodeInfo)
                        End If
                        CurPrefix &= ce.Name
                        Dim Fi As New FunctionInfo()
                        Fi.Name = CurPrefix
                        Fi.FirstLine = Pt1.Line
                        Fi.LastLine = Pt2.Line
                        If Not CodeInfo.Functions.ContainsKey(Fi.FirstLine) Then
                            CodeInfo.Functions.Add(Fi.FirstLine, Fi)
                        End If
                        ' The prefix grows only when the element was actually recorded. If its
                        ' points or project item are unavailable, its children keep the parent's
                        ' prefix.
                        CurPrefix &= "."
                        If ce.Kind = vsCMElement.vsCMElementFunction Then
                            If String.Compare(ce.Name, "InitializeComponent", True) = 0 OrElse
                               String.Compare(ce.Name, "ml_UpdateControls", True) = 0 Then
                                CodeInfo.Blocked.Add(Fi)
                            End If
                        End If
                    End If
                End If

Skip_To_Children:

                If Depth < 20 Then
                    Dim cc As CodeElements = Nothing
                    Select Case ce.Kind
                        Case vsCMElement.vsCMElementClass
                            If TypeOf ce Is CodeClass Then
                                cc = TryCast(ce, CodeClass).Members
                            ElseIf TypeOf ce Is VCCodeModel.VCCodeClass Then
                                cc = TryCast(ce, VCCodeModel.VCCodeClass).Members
                            End If
                        Case vsCMElement.vsCMElementUsingStmt
                            If TypeOf ce Is CodeClass Then
                                cc = TryCast(ce, CodeClass).Members
                            End If
                        Case vsCMElement.vsCMElementNamespace
                            If TypeOf ce Is CodeNamespace Then
                                cc = TryCast(ce, CodeNamespace).Members
                            ElseIf TypeOf ce Is VCCodeModel.VCCodeNamespace Then
                                cc = TryCast(ce, VCCodeModel.VCCodeNamespace).Members
                            End If
                    End Select
                    If CodeElementsCount(cc) > 0 Then
                        RecursiveFindFunctions(Dic, cc, CurPrefix, Depth + 1)
                    End If
                End If
            End If

        Next

    End Sub
    Public Function GetClass(LineNumber As Integer) As ClassInfo
        Dim CI As ClassInfo = Nothing
        For Each C In Classes
            If C.FirstLine > LineNumber Then Exit For
            If C.LastLine >= LineNumber Then CI = C
        Next
        If CI Is Nothing Then CI = New ClassInfo()
        Return CI
    End Function
    Public Function GetFunctionInfo(LineNumber As Integer) As FunctionInfo
        Dim FirstLine As Integer = -1
        Dim i As Integer = 0
        ' The cached index is reused only if it is in range and its key does not pass the
        ' requested line. Otherwise the scan restarts at 0.
        If LastFuncIndex >= 0 AndAlso
           LastFuncIndex < Functions.Count AndAlso
           Functions.Keys(LastFuncIndex) <= LineNumber Then
            i = LastFuncIndex
        End If
        Do While i < Functions.Count
            If Functions.Keys(i) > LineNumber Then Exit Do
            FirstLine = i
            i += 1
        Loop
        LastFuncIndex = FirstLine
        If FirstLine >= 0 Then
            Return Functions.Values(FirstLine)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Reports -1 and an empty name when no element starts at or before the line.
    ''' </summary>
    Public Sub GetFunction(LineNumber As Integer, ByRef FirstLine As Integer, ByRef ElementName As String)
        Dim atfi As FunctionInfo = GetFunctionInfo(LineNumber)
        If atfi Is Nothing Then
            FirstLine = -1
            ElementName = ""
        Else
            FirstLine = atfi.FirstLine
            ElementName = atfi.Name
        End If
    End Sub

    Public Async Function InitFromFileCodeModel(
           MLProject As ProjectInfoEx, Pit As ProjectItem) As Task

        If SupportsFileCodeModel(Pit) Then
            Dim FCM As FileCodeModel = Nothing
            ' Reading FileCodeModel can throw for some items. In that case, as with Nothing, the
            ' file is left unscanned without logging.
            Try
                FCM = Pit.FileCodeModel
            Catch ex As Exception
                FCM = Nothing
            End Try
            If FCM Is Nothing Then Exit Function
            Dim Elts As CodeElements = Nothing
            Try
                Elts = FCM.CodeElements
            Catch ex As Exception
                Elts = Nothing
                modGlobal.Log("Exception fetching CodeElements from {0}", Pit.Name)
                modGlobal.Log(ex.GetType().ToString())
                modGlobal.Log(ex.Message)
                modGlobal.Log(ex.StackTrace)
            End Try
            ' Called even when fetching the elements failed; the recursive scan returns at once
            ' when it finds no elements.
            Await RecursiveScanFileCodeModel(MLProject, Elts, Nothing)
        End If

    End Function
    ''' <summary>
    ''' CurrentClass is the innermost enclosing class found so far. Unlike the project walk, this
    ''' descends through Children of every element, up to depth 20.
    ''' </summary>
    Private Async Function RecursiveScanFileCodeModel(
            MLProject As ProjectInfoEx,
            Elements As CodeElements,
            CurrentClass As ClassInfo,
            Optional Depth As Integer = 0) As Task

        If CodeElementsCount(Elements) <= 0 Then Exit Function

        Dim IsOK As Boolean = False
        Try
            Dim t As Object = Elements.GetEnumerator()
            IsOK = True
        Catch ex As Exception
        End Try
        If Not IsOK Then Exit Function

        For Each el As CodeElement In Elements
            Await WaitABit()
            ' Children of a class receive the new ClassInfo, while the class's own entry in
            ' Functions gets the outer class as its Parent.
            Dim CurrentClassToUse As ClassInfo = CurrentClass

            If el.Kind = vsCMElement.vsCMElementNamespace OrElse
               el.InfoLocation = vsCMInfoLocation.vsCMInfoLocationProject Then

                If el.Kind = vsCMElement.vsCMElementClass AndAlso
                   el.StartPoint IsNot Nothing AndAlso el.EndPoint IsNot Nothing Then
                    Dim cn = el.FullName
                    ' Cuts the name at the first character from CharactersInGenericClassName,
                    ' dropping any type-parameter text that follows.
                    Dim k = cn.IndexOfAny(modGlobal.CharactersInGenericClassName)
                    If k >= 0 Then cn = cn.Substring(0, k)
                    Dim ci As New ClassInfo()
                    ci.Name = el.Name
                    ci.FullName = cn
                    ci.FirstLine = el.StartPoint.Line
                    ci.LastLine = el.EndPoint.Line
                    Classes.Add(ci)
                    Dim cc = TryCast(el, CodeClass)
                    If cc IsNot Nothing Then
                        ci.IsController = cc.IsDerivedFrom("Microsoft.AspNetCore.Mvc.Controller")
                    End If
                    CurrentClassToUse = ci
                End If

                ' Only in ASP.NET Core projects, a field whose full type name matches
                ' IStringLocalizer<...> is added to the enclosing class. The non-generic
                ' IStringLocalizer does not match. Any exception while reading the type is
                ' ignored.
                If MLProject.AspNetCore AndAlso el.Kind = vsCMElement.vsCMElementVariable AndAlso CurrentClass IsNot Nothing Then
                    Dim cv = TryCast(el, CodeVariable)
                    If cv IsNot Nothing AndAlso
                       cv.Type IsNot Nothing AndAlso
                       cv.Name IsNot Nothing Then
                        Try
                            Dim ct = cv.Type
                            Dim rx As New Regex("^Microsoft\.Extensions\.Localization\.IStringLocalizer<(?<class>.*)>$")
                            Dim m = rx.Match(ct.AsFullName)
                            If m.Success Then
                                CurrentClass.Localizers.Add(cv.Name)
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If

                ' Same kinds as the project walk, but Name is the bare element name with no dotted
                ' prefix.
                Select Case el.Kind
                    Case vsCMElement.vsCMElementClass,
                         vsCMElement.vsCMElementFunction,
                         vsCMElement.vsCMElementVariable,
                         vsCMElement.vsCMElementProperty,
                         vsCMElement.vsCMElementInterface,
                         vsCMElement.vsCMElementStruct,
                         vsCMElement.vsCMElementUnion,
                         vsCMElement.vsCMElementTypeDef,
                         vsCMElement.vsCMElementModule
                    Case Else
                        GoTo Skip_To_Children
                End Select
                If el.StartPoint IsNot Nothing AndAlso el.EndPoint IsNot Nothing Then
                    Dim Fi As New FunctionInfo()
                    Fi.Name = el.Name
                    Fi.FirstLine = el.StartPoint.Line
                    Fi.LastLine = el.EndPoint.Line
                    Fi.Parent = CurrentClass
                    If Not Functions.ContainsKey(Fi.FirstLine) Then
                        Functions.Add(Fi.FirstLine, Fi)
                    End If
                    If el.Kind = vsCMElement.vsCMElementFunction Then
                        If String.Compare(el.Name, "InitializeComponent", True) = 0 OrElse
                           String.Compare(el.Name, "ml_UpdateControls", True) = 0 Then
                            Blocked.Add(Fi)
                        End If
                    End If
                End If
            End If

Skip_To_Children:

            ' If Children cannot be read, the error is logged and the recursive call returns at
            ' once on the Nothing collection.
            If Depth < 20 Then
                Dim cc As CodeElements = Nothing
                Try
                    cc = el.Children
                Catch ex As Exception
                    cc = Nothing
                    modGlobal.Log("Exception fetching CodeElements from {0}", el.Name)
                End Try
                Await RecursiveScanFileCodeModel(MLProject, cc, CurrentClassToUse, Depth + 1)
            End If

        Next

    End Function
End Class
