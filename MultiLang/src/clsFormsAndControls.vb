Imports EnvDTE
Imports EnvDTE80
Imports System.Text.RegularExpressions
Imports Microsoft.VisualStudio.VCCodeModel
Imports VSLangProj

Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject

''' <summary>
''' The list of forms, controls, pages and resource files for one project, rebuilt entirely by
''' Reinitialise. Until Reinitialise has run, Files is Nothing and GetPitByInternalName cannot be
''' used.
''' </summary>
Public Class clsFormsAndControls
  Inherits Generic.List(Of clsFormOrControl)

  ' Changed FindByMainFile so that it uses a delegate rather than the MainFile property
  ' to avoid reinitialisation each time the property is called (KB 3109921)

  ' Changed Reinitialise as follows: (KB 3177909)
  '   * Build a code model from code (using Roslyn's semantic model from MultiLangCodeParser)
  '   * If no Roslyn project is available, fall back to EnvDTE

  '-----------------------------------------------------------------------------------------------
  ' Change History
  '
  ' 10-Jan-2006   Create new class clsFormsAndControls, moving the form and control specific
  '                 functions (ClassNamesForUiClasses, UiClassNames, ReinitialiseGlobal and
  '                 FindByProjectItemName) into this class.
  '               Enhance ReinitialiseGlobal (renamed Reinitialise) so that it also detects
  '                 .resx files containing strings for forms and controls.
  '               Correct bug in ReinitialiseGlobal so that files containing strings for web
  '                 forms are detected (the .aspx file was not detected because it does not
  '                 contain a class definition).
  ' 13-Jan-2006   Remove redundant code
  ' 18-Jan-2006   Enhance FindByProjectItem so that it reinitialises if the item is not found
  '                (and AllowReinit is set to True).
  ' 23-Jan-2006   Add method FindByRelativePath
  ' 10-Aug-2006   Make AllowReinit a parameter for FindByProjectItem
  ' 10-May-2007   Add property AnySelected
  '

  '------------------------------------------------------------------------------------------------------------
  ' Private variables
  '

  Private RegExCultureResFile As New Regex(".*\.[a-z\-]*\.resx", RegexOptions.IgnoreCase)        ' www.regexlib.com: [a-z]{2}(-[a-z]{2})?\.resx
  Private ResxRegEx As New Regex("^.*?\.(?:(?<ietf>[^\.]+)\.)?resx$", RegexOptions.IgnoreCase)

  Private mFiles As clsFiles
  Private mFocForNameResources As clsFormOrControl
  ''' <summary>
  ''' Full names of the classes already handled by FindFormsAndControls during the current scan.
  ''' </summary>
  Private mClassNames As List(Of String)

  Private mProject As ProjectInfoEx
  Private mApplicationDefinitionPit As ProjectItem = Nothing

  '------------------------------------------------------------------------------------------------------------
  ' Constructors and Dispose
  '

  Public Sub New(ByVal Proj As ProjectInfoEx)

    mProject = Proj

  End Sub

  '------------------------------------------------------------------------------------------------------------
  ' Properties
  '

  Public ReadOnly Property Files() As clsFiles
    Get
      Return mFiles
    End Get
  End Property

  ''' <summary>
  ''' Returns a new list on every call, so the caller may change this collection while iterating
  ''' the result.
  ''' </summary>
  Public ReadOnly Property WithDesigner() As List(Of clsFormOrControl)
    Get
      ' Return a list which contains those members which have designer files
      Dim foc As clsFormOrControl
      Dim s As New List(Of clsFormOrControl)
      For Each foc In Me
        If foc.HasDesigner Then
          s.Add(foc)
        End If
      Next
      Return s
    End Get
  End Property

  Public ReadOnly Property Selected() As List(Of clsFormOrControl)
    Get
      ' Return a list which contains those members which are selected
      Dim foc As clsFormOrControl
      Dim s As New List(Of clsFormOrControl)
      For Each foc In Me
        If foc.Selected Then
          s.Add(foc)
        End If
      Next
      Return s
    End Get
  End Property

  Public ReadOnly Property WithDesignerSelected() As List(Of clsFormOrControl)
    Get
      ' Return a list which contains those members which have designer files and are selected
      Dim foc As clsFormOrControl
      Dim lst As New List(Of clsFormOrControl)
      For Each foc In Me
        If foc.HasDesigner AndAlso foc.Selected Then
          lst.Add(foc)
        End If
      Next
      Return lst
    End Get
  End Property

  Public ReadOnly Property Asp() As List(Of clsFormOrControl)
    Get
      ' Return a list which contains those members which are ASP.Net items
      Dim foc As clsFormOrControl
      Dim lst As New List(Of clsFormOrControl)
      For Each foc In Me
        If foc.IsAsp Then
          lst.Add(foc)
        End If
      Next
      Return lst
    End Get
  End Property

  ''' <summary>
  ''' Lazy query that is evaluated again on every enumeration. It must not be enumerated while
  ''' this list is being changed.
  ''' </summary>
  Public ReadOnly Property Wpf() As IEnumerable(Of clsFormOrControl)
    Get
      Return Me.Where(Function(p) IsWPF(p.UiType))
    End Get
  End Property

  Public ReadOnly Property GlobalResources() As IEnumerable(Of clsFormOrControl)
    Get
      Return Me.Where(Function(p) p.UiType = enumFormOrControl.GlobalResourceFile)
    End Get
  End Property

  ' Return enumerator to instances representing ASP.Net Core resource files
  Public ReadOnly Property AspCoreResourceFiles() As IEnumerable(Of clsFormOrControl)
    Get
      Return Me.Where(Function(p) p.UiType = enumFormOrControl.AspCoreResourceFile)
    End Get
  End Property

  Public ReadOnly Property SelectedCount() As Integer
    Get
      ' Return the number of members which are selected
      Return Me.Where(Function(p) p.Selected).Count
    End Get
  End Property

  Public ReadOnly Property WithDesignerCount() As Integer
    Get
      Dim foc As clsFormOrControl
      Dim Count As Integer = 0
      For Each foc In Me
        If foc.HasDesigner() Then
          Count += 1
        End If
      Next
      Return Count
    End Get
  End Property

  Public ReadOnly Property WithDesignerSelectedCount() As Integer
    Get
      Dim foc As clsFormOrControl
      Dim Count As Integer = 0
      For Each foc In Me
        If foc.HasDesigner AndAlso foc.Selected Then
          Count += 1
        End If
      Next
      Return Count
    End Get
  End Property

  Public ReadOnly Property AspCount() As Integer
    Get
      Dim foc As clsFormOrControl
      Dim Count As Integer = 0
      For Each foc In Me
        If foc.IsAsp Then
          Count += 1
        End If
      Next
      Return Count
    End Get
  End Property

  Public ReadOnly Property WpfCount() As Integer
    Get
      Dim foc As clsFormOrControl
      Dim Count As Integer = 0
      For Each foc In Me
        If IsWPF(foc.UiType) Then
          Count += 1
        End If
      Next
      Return Count
    End Get
  End Property

  Public ReadOnly Property AnySelected() As Boolean
    Get
      Dim foc As clsFormOrControl
      For Each foc In Me
        If foc.Selected Then
          Return True
        End If
      Next
      Return False
    End Get
  End Property

  ' Project Pit of the Windows Application's App.xaml file
  Public ReadOnly Property ApplicationDefinitionPit() As EnvDTE.ProjectItem
    Get
      Return mApplicationDefinitionPit
    End Get
  End Property

  ' Form or Control used for Name Resources
  Public Property FocForNameResources() As clsFormOrControl
    Get
      Return mFocForNameResources
    End Get
    Set(ByVal Value As clsFormOrControl)
      mFocForNameResources = Value
    End Set
  End Property


  '-----------------------------------------------------------------------------------------------
  ' Methods
  '
  Public Function FindByInternalName(ByVal InternalName As String) As clsFormOrControl

    Dim foc As clsFormOrControl

    For Each foc In Me
      ' Case-insensitive, and the first match wins. Nothing is returned when there is no match.
      If StrComp(InternalName, foc.InternalName, CompareMethod.Text) = 0 Then
        Return foc
      End If
    Next

    Log("FindByInternalName ( {0} ) failed", InternalName)
    Return Nothing

  End Function

  Public Function FindByRelativePath(ByVal RelativePath As String) As clsFormOrControl

    Dim foc As clsFormOrControl

    For Each foc In Me
      If StrComp(RelativePath, foc.RelativePath, CompareMethod.Text) = 0 Then
        Log("FindByRelativePath ( {0} ): Already in collection", RelativePath)
        Return foc
      End If
    Next

    Log("FindByRelativePath ( {0} ): Not yet in collection", RelativePath)
    Return Nothing

  End Function


  ''' <summary>
  ''' Matches the internal name of either the main file or the secondary file.
  ''' </summary>
  Public Function FindByInternalNameEx(ByVal InternalName As String) As clsFormOrControl

    Dim foc As clsFormOrControl

    For Each foc In Me
      If foc.MainFile IsNot Nothing Then
        If StrComp(InternalName, foc.MainFile.InternalName, CompareMethod.Text) = 0 Then
          Return foc
        End If
      End If
      If foc.SecondaryFile IsNot Nothing Then
        If StrComp(InternalName, foc.SecondaryFile.InternalName, CompareMethod.Text) = 0 Then
          Return foc
        End If
      End If
    Next

    Log("FindByInternalNameEx ( {0} ) failed", InternalName)
    Return Nothing

  End Function

  ''' <summary>
  ''' Matches by object identity rather than by path. A clsFile from before the last Reinitialise
  ''' never matches.
  ''' </summary>
  Public Function FindByMainFile(ByVal mf As clsFile) As clsFormOrControl

    ' Return the clsFormOrControl instance whose MainFile property is the specified clsFile instance
    Return Me.Where(Function(x) x.MainFile Is mf).FirstOrDefault

  End Function

  Public Function GetPitByInternalName(ByVal InternalName As String) As EnvDTE.ProjectItem

    Return mFiles.GetPitByInternalName(InternalName)

  End Function

  ' Select or deselect all items in the FormsAndControls collection
  Public Sub SelectAll(Optional ByVal NewValue As Boolean = True)
    Dim foc As clsFormOrControl

    For Each foc In Me
      foc.Selected = NewValue
    Next

  End Sub

  ' This routine adds the list of classes detected by Roslyn
  Private Sub AddFromRoslyn(RosClasses As List(Of MultiLangCodeParser.ClassInfo))

    ' The list of project items is built once and shared by all classes in the loop below.
    Dim ProjectItemList As New clsProjectItemArray(mProject.Project, clsProjectItemArray.enumFilter.AbsolutelyAllFiles)

    ' First we deal with all the non-WPF classes
    ' ... get a collection of MultiLangCodeParser.ClassInfo items grouped by ClassInfo.FullName:
    For Each FocClass As IGrouping(Of String, MultiLangCodeParser.ClassInfo) In _
        RosClasses.GroupBy(Function(x) x.FullName)

      ' ... we process each new class name:
      Dim FirstOurFocItem As Boolean = True
      Dim ClassName As String = FocClass.Key
      Dim MainFile, DesignerFile As clsFile
      Dim FileId As enumFormOrControl
      Dim BaseClassName As String

      MainFile = Nothing
      DesignerFile = Nothing
      BaseClassName = Nothing

      ' ... and we process each class for the current class name:
      For Each OurFocItem As MultiLangCodeParser.ClassInfo In FocClass

        ' WPF classes are skipped here. WPF items are added from the .xaml files during the
        ' project item walk.
        If Not IsWPF(OurFocItem.focType) Then

          ' Attempt to detect the project item for the class file
          Dim CurrentPit As EnvDTE.ProjectItem = ProjectItemList.FindByFullPath(OurFocItem.FileFullPath)

          If CurrentPit Is Nothing Then

            ' No PIT could be found.
            ' This applies to project items such as .xaml files.
            Log(String.Format("No ProjectItem found for class {0} file: {1}", ClassName, OurFocItem.FileFullPath))

          Else

            ' Attempt to find the file in Files collection:
            Dim ClassFile As clsFile = mFiles.AddProjectItem(mProject, CurrentPit)

            ' The first part that has a project item fixes the base class and the initial
            ' FileId. Later parts only replace FileId while it is still NoControl.
            If FirstOurFocItem Then

              ' ... first, the information which should be the same for all class parts:
              FileId = OurFocItem.focType
              BaseClassName = OurFocItem.BaseClassFullName

              Dim MainFileName As String = OurFocItem.FileFullPath
              Dim DesignerFileName As String = OurFocItem.FileFullPath

              ' Then the information for the first class part to be detected
              MainFile = ClassFile
              DesignerFile = ClassFile
              FirstOurFocItem = False

            Else

              ' 2nd, 3rd etc parts of the class
              ' The FileId can change according to the part of the class to which we are referring.
              ' In the xxx.designer.vb file, the FileID can be VbControl or VbFormDt (see KB 2624909)
              ' We choose the highest FileID category (see KB 2624909)
              If FileId = enumFormOrControl.NoneOfThem Then
                FileId = OurFocItem.focType
              End If

            End If

            ' A name without its extension that ends in ".designer" or ".xaml" marks a designer
            ' part, for example Form1.Designer.vb or MainWindow.xaml.cs. Any other part becomes
            ' the main file. If only a designer part exists, the first part found serves as
            ' both.
            Dim designerFileNameLower As String = IO.Path.GetFileNameWithoutExtension(OurFocItem.FileFullPath)
            If designerFileNameLower.ToLower.EndsWith(".designer") Then
              Dim DesignerFileName As String = OurFocItem.FileFullPath
              DesignerFile = ClassFile

            ElseIf designerFileNameLower.ToLower.EndsWith(".xaml") Then
              Dim DesignerFileName As String = OurFocItem.FileFullPath
              DesignerFile = ClassFile

            Else
              ' Must be a cs or vb file
              Dim MainFileName As String = OurFocItem.FileFullPath
              MainFile = ClassFile

            End If

          End If

        End If

      Next

      ' A group with no project item for any of its parts adds nothing. An entry that already
      ' exists for the same main file is not duplicated.
      If MainFile IsNot Nothing Then
        If FindByRelativePath(MainFile.RelativePath) Is Nothing Then
          Dim foc As New clsFormOrControl(MainFile, DesignerFile, FileId, mProject, False, False, BaseClassName)
          Me.Add(foc)
        End If
      End If

    Next

  End Sub

  ' This routine adds the list of classes detected by GetCodeElements.
  Private Sub FindFormsAndControls(ByVal ces As CodeElements)

    Dim CodeModelBaseClassName As String = Nothing
    Dim focType As enumFormOrControl

    If CodeElementsCount(ces) > 0 Then

      ' Test whether the code elements can be enumerated (this occasionally fails)
      Dim CanAccessCodeElements As Boolean = False
      ' Enumeration of the code elements sometimes throws. A failure skips these elements and
      ' everything below them without stopping the scan.
      Try
        ces.GetEnumerator()
        CanAccessCodeElements = True
      Catch ex As System.Exception
      End Try

      If CanAccessCodeElements Then

        ' Only elements defined in this project are classified. Elements from referenced
        ' assemblies are still passed to the Select below.
        For Each ce As CodeElement In ces

          ' ALL CLASSES WHOSE DECLARATION IS IN THE MAIN VB STARTUP FILE OF A PROJECT
          ' SEEM GET RECOGNISED HERE AS HAVING UITYPE enumFormOrControl.NoneOfThem (UNLESS THEY
          ' REFERENCE EITHER MY.FORMS OR MY.USERCONTROLS FROM WITHIN ANOTHER CLASS). HOWEVER, FOR
          ' VB, THE UITYPE SHOULD BE FOUND BY ANALYSING THE PROJECTITEMS CODE FILES.

          If ce.InfoLocation = vsCMInfoLocation.vsCMInfoLocationProject Then
            ' Found a class within the current project
            ' ==============================================================================
            ' Test whether this is code module of interest to this application
            focType = CodeElementFormOrControl(ce, CodeModelBaseClassName)

            ' Remove the namespace structure from the base class name - this will be important
            ' for the web applications
            ' ... replacing "::" with "." (can occur in c++):
            CodeModelBaseClassName = Replace(CodeModelBaseClassName, "::", ".")

            If focType <> enumFormOrControl.NoneOfThem Then

              Log("Detected class {0} with base class {1}",
                ce.FullName, CodeModelBaseClassName)

              ' A partial class reports one element for each part, and these recursive calls can
              ' reach it more than once. The class is only processed the first time its full
              ' name is seen.
              If mClassNames.Contains(ce.FullName) Then
                ' Adding an additional file definition for a previously detected form or control
                ' (e.g. it may be partitioned into a separate resx file in the Designer window).
                ' This code module has been found previously (e.g. it was the Designer code for a
                ' a WinForms form having its resx file separated).
                Log("Already detected (probably partial class)")
              Else
                mClassNames.Add(ce.FullName)

                If Not IsWPF(focType) Then
                  Dim codeClass As CodeClass2 = TryCast(ce, CodeClass2)
                  If codeClass IsNot Nothing Then
                    Try
                      ' Get the class's file
                      Dim classFilePart As CodeElement = Nothing
                      Dim classFileDesignerPart As CodeElement = Nothing

                      ' Search through CodeParts, looking for the main file and the designer file
                      For Each part As CodeElement In codeClass.Parts
                        Dim partFileName As String = part.ProjectItem.Name
                        Dim partFileNameWithoutExtn As String = IO.Path.GetFileNameWithoutExtension(partFileName)
                        Log("Part: {0}", partFileName)
                        ' A part named exactly like the class, such as Form1.vb for Form1,
                        ' always becomes the main file. An unrecognised part only fills the slot
                        ' while it is still empty.
                        If String.Compare(partFileNameWithoutExtn, ce.Name, True) = 0 Then
                          classFilePart = part
                        ElseIf partFileNameWithoutExtn.ToLower.EndsWith(".designer") Then
                          classFileDesignerPart = part
                        ElseIf partFileNameWithoutExtn.ToLower.EndsWith(".xaml") Then
                          classFileDesignerPart = part
                        Else
                          ' What *is* this file?
                          If classFilePart Is Nothing Then
                            classFilePart = part
                          End If
                        End If
                      Next
                      ' A class found only in a designer or .xaml file uses that file as its
                      ' main file, with no separate designer.
                      If classFilePart Is Nothing Then
                        classFilePart = classFileDesignerPart
                        classFileDesignerPart = Nothing
                      End If
                      If classFilePart IsNot Nothing Then
                        Dim classFile As clsFile = mFiles.AddProjectItem(mProject, classFilePart.ProjectItem)
                        Dim classFileDesigner As clsFile

                        If classFileDesignerPart Is Nothing Then
                          classFileDesignerPart = classFilePart
                          classFileDesigner = classFile
                        Else
                          ' Add the .Designer file
                          classFileDesigner = mFiles.AddProjectItem(mProject, classFileDesignerPart.ProjectItem)
                        End If

                        If FindByRelativePath(classFile.RelativePath) Is Nothing Then
                          Dim foc As New clsFormOrControl(classFile, classFileDesigner, focType, mProject, False, False, CodeModelBaseClassName)
                          Me.Add(foc)
                        End If

                      End If

                      ' Now add any additional class files
                      For Each part As CodeElement In codeClass.Parts
                        If part IsNot classFilePart AndAlso part IsNot classFileDesignerPart Then
                          Dim classPartFile As clsFile = mFiles.AddProjectItem(mProject, part.ProjectItem)
                          If FindByRelativePath(classPartFile.RelativePath) Is Nothing Then
                            Dim foc As New clsFormOrControl(classPartFile, classPartFile, enumFormOrControl.NoneOfThem, mProject, False, False, "")
                            Me.Add(foc)
                          End If
                        End If
                      Next

                    Catch ex As System.Exception
                    End Try
                  End If
                End If

              End If

            End If

          End If

          ' Classes and namespaces are searched again through their members, so nested classes
          ' and namespaced classes are also found.
          Select Case ce.Kind

            Case vsCMElement.vsCMElementClass
              ' ==============================================================================
              ' Check if current class is partial class (e.g. .NET 2005 separate resx file)

              If ce.InfoLocation = EnvDTE.vsCMInfoLocation.vsCMInfoLocationProject Then

                If TypeOf ce Is CodeClass Then
                  ' Use the OOP CodeClass members rather than the message oriented one for partial classes
                  Dim cs As CodeClass = CType(ce, CodeClass)
                  FindFormsAndControls(cs.Members)

                ElseIf TypeOf ce Is VCCodeClass Then
                  Dim cs As VCCodeClass = CType(ce, VCCodeClass)
                  FindFormsAndControls(cs.Members)

                End If
              End If

            Case vsCMElement.vsCMElementUsingStmt

              If ce.InfoLocation = EnvDTE.vsCMInfoLocation.vsCMInfoLocationProject Then

                If TypeOf ce Is CodeClass Then
                  ' Use the OOP CodeClass members rather than the message oriented one for partial classes
                  Dim cs As CodeClass = CType(ce, CodeClass)
                  FindFormsAndControls(cs.Members)

                End If
              End If

            Case vsCMElement.vsCMElementNamespace
              If TypeOf ce Is CodeNamespace Then
                Dim cns As CodeNamespace = CType(ce, CodeNamespace)
                FindFormsAndControls(cns.Members)

              ElseIf TypeOf ce Is VCCodeNamespace Then
                Dim cns As VCCodeNamespace = CType(ce, VCCodeNamespace)
                FindFormsAndControls(cns.Members)

              End If
          End Select

        Next

      End If

    End If

  End Sub


  ' Exclude resource files specific to a class of type clsFormOrControl if resources specific
  ' to that class are excluded.
  Private Sub ExcludeLocalResourceFiles()

    ' Needs the general resource entries added by AddChildren and the internal names assigned by
    ' SortAndAssignInternalNames, so it must run after both. It removes any general .resx entry
    ' that is really the local resource file of a form or control with a designer.
    For Each foc As clsFormOrControl In WithDesigner
      Dim ResFileName As String
      Dim ResFullName As String
      If mProject.WebProject Then
        ' For web projects the local resource lives in an App_LocalResources folder beside the
        ' page, and the .resx name keeps the page extension. For example, an internal name
        ' ending in Default.aspx gives App_LocalResources\Default.aspx.resx.
        Dim ResFldr As String = IO.Path.GetDirectoryName(foc.MainPit.FileNames(0)) & "\App_LocalResources"
        ResFileName = IO.Path.GetFileName(foc.InternalName) & ".resx"
        ResFullName = ResFldr & "\" & ResFileName
      Else
        ' Outside web projects the .resx sits beside the main file and the extension is dropped.
        ' For example, an internal name ending in Form1.vb gives Form1.resx in the same folder.
        Dim BaseDir As String = IO.Path.GetDirectoryName(foc.MainPit.FileNames(0))
        ResFileName = IO.Path.GetFileNameWithoutExtension(foc.InternalName) & ".resx"
        ResFullName = BaseDir & "\" & ResFileName
      End If

      ' Create a List of forms and controls with the file to remove
      Dim LstInstancesToRemove As New List(Of clsFormOrControl)
      ' GlobalResources is a lazy query over this list, so matches are gathered first and
      ' removed afterwards. Removing inside this loop would change the list while it is being
      ' enumerated. The outer WithDesigner loop is over a copied list, so removals do not
      ' disturb it.
      For Each foc2 As clsFormOrControl In GlobalResources
        If String.Compare(ResFullName, foc2.MainPit.FileNames(0), True) = 0 Then
          LstInstancesToRemove.Add(foc2)
        End If
      Next

      For Each foc2 As clsFormOrControl In LstInstancesToRemove
        MyBase.Remove(foc2)
      Next

    Next

  End Sub

  ''' <summary>
  ''' If the item is not found and AllowReinit is True, the whole collection is rebuilt before a
  ''' second search. Entries returned by earlier calls are then no longer members of it.
  ''' </summary>
  Public Async Function FindByProjectItem(ByVal Pit As EnvDTE.ProjectItem, Optional ByVal AllowReinit As Boolean = True) As Task(Of clsFormOrControl)

    For Each foc As clsFormOrControl In Me
      If foc.IsThisPit(Pit) Then Return foc
    Next

    If AllowReinit Then
      Await Reinitialise()
      For Each foc As clsFormOrControl In Me
        If foc.IsThisPit(Pit) Then Return foc
      Next

    End If

    Return Nothing

  End Function

  Public Async Function Reinitialise() As Task

    Dim MultiLangProject As EnvDTE.Project = mProject.Project

    '-----------------------------------------------------------------------
    ' Initialisation: Step 1
    '

    mFiles = New clsFiles()

    ' In this sub Forms and Controls are allocated according to two different methods
    ' 1. A Project's code model
    ' 2. Resource (.resx) files which directly contain strings for controls or forms
    mFocForNameResources = Nothing

    ' Everything is rebuilt from scratch. Entries and clsFile instances from an earlier scan are
    ' no longer part of this collection.
    Me.Clear()
    mApplicationDefinitionPit = Nothing

    ' Cleared here because FindFormsAndControls uses it to skip classes it has already seen.
    mClassNames = New List(Of String)

    '-----------------------------------------------------------------------
    ' Initialisation: Step 2
    '
    ' Find forms and controls with designers in code projects
    '

    Log("Detecting Forms and controls via ProjectItem structure")

    ' Exactly one of the two detection paths runs. The EnvDTE code model is used only when there
    ' is no Roslyn project.
    If mProject.RoslynProject IsNot Nothing Then
      Dim fc As New MultiLangCodeParser.FormsAndControls()
      Dim lst As List(Of MultiLangCodeParser.ClassInfo) = Await fc.GetClassesAsync(mProject.RoslynProject)
      AddFromRoslyn(lst)

    Else

      ' Use the project's EnvDTE code model
      Dim CodeMod As EnvDTE.CodeModel
      Try
        CodeMod = MultiLangProject.CodeModel
        If CodeMod IsNot Nothing Then
          FindFormsAndControls(CodeMod.CodeElements)
        End If
      Catch ex As Exception
        ' If the code model cannot be read, the scan goes on with the project item walk alone.
        Log("{0} accessing Project.CodeModel for project {1}", ex.GetType.ToString, MultiLangProject.Name)
      End Try
    End If

    ' Walk the project items to detect resource files and files without a detected class
    Await AddChildren(MultiLangProject.ProjectItems, Nothing, Nothing)

    ' Sort the files and assign their internal names
    mFiles.SortAndAssignInternalNames()

    'The following routine excludes resource files which only contain strings for local resources
    ExcludeLocalResourceFiles()

    ' Allow for the possiblity of ASP Core and exclude any ASP Core resouce files
    If mProject.AspNetCore Then
      ' Runs last among the exclusions, so it only sees general resources that survived
      ' ExcludeLocalResourceFiles.
      Await ExcludeAspCoreResourceFiles()
    End If

    ' Finally sort the forms and controls
    Sort()

    LogHorizontalLine()
    Log("Files collection")
    LogHorizontalLine()
    For Each fl As clsFile In mFiles
      Log("{0,-30} = {1}", fl.InternalName, fl.FullPath)
    Next
    LogHorizontalLine()
    Log("Forms and controls collection")
    LogHorizontalLine()

    For Each fc As clsFormOrControl In Me
      If fc.HasDesigner Then
        Log("-- {0} (with designer)", fc.MainFile.InternalName)
      Else
        Log("-- {0}", fc.InternalName)
      End If
      If fc.SecondaryFile IsNot Nothing AndAlso fc.SecondaryFile IsNot fc.MainFile Then
        Log("   {0}", fc.SecondaryFile.InternalName)
      End If
    Next
    LogHorizontalLine()

  End Function

  Private Async Function AddChildren(ByVal Pits As EnvDTE.ProjectItems, CultureForResources As Globalization.CultureInfo,
                                     ParentForLocalItems As clsFormOrControl) As Task
    '======================================================================================================
    ' Purpose: Recursively add all .resx resource files so that embedded forms and controls can be identified
    ' =====================================================================================================

    Dim pit As EnvDTE.ProjectItem
    For Each pit In Pits
      If pit IsNot Nothing Then

        'This test was failing at times when a Form code file was open in the code editing window
        '(so increased this timeout from 100 milliseconds.
        Await WaitABit()

        Select Case pit.Kind
          Case EnvDTE.Constants.vsProjectItemKindPhysicalFile

            Dim Extension As String = DotExtension(pit)
            Select Case Extension
              Case ".vb", ".cs"

                ' Autodetect the form or control using ProjectBuildAction
                Dim ProjectBuildAction As prjBuildAction
                Try
                  ' An item without a BuildAction property counts as None, so it is still
                  ' processed.
                  ProjectBuildAction = pit.Properties.Item("BuildAction").Value
                Catch
                  ProjectBuildAction = prjBuildAction.prjBuildActionNone
                End Try
                ' Files with these compound names are not added here. Their pages and windows
                ' are found through the .aspx, .ascx, .master and .xaml cases, which look up the
                ' code file by name. Items nested below a skipped file are not walked either.
                If ProjectBuildAction = prjBuildAction.prjBuildActionContent OrElse
                  ProjectItemNameContains(pit, ".aspx.") OrElse
                  ProjectItemNameContains(pit, ".ascx.") OrElse ProjectItemNameContains(pit, ".master.") OrElse
                  ProjectItemNameContains(pit, ".designer.") OrElse ProjectItemNameContains(pit, ".xaml.") OrElse
                  ProjectItemNameContains(pit, ".resx.") Then
                  'Do nothing

                Else
                  ' Add a .vb or .cs (non form or control) item to the collection, in case
                  ' resources for forms or controls are in this file.

                  Dim f As clsFile
                  Dim foc As clsFormOrControl
                  ' Web projects add every code file as a new entry. Otherwise an entry already
                  ' created by the code model pass is reused, so each file appears only once.
                  If mProject.WebProject Then
                    f = mFiles.AddProjectItem(mProject, pit)
                    foc = New clsFormOrControl(f, f, enumFormOrControl.NoneOfThem, mProject, False, False, "")
                    Me.Add(foc)

                  Else
                    f = mFiles.FindByProjectItem(pit)
                    ' 10-aug-2006: Make reinitialisation inherit-able by setting the second parameter of FindByProjectItem to False
                    If f Is Nothing Then
                      f = mFiles.AddProjectItem(mProject, pit)
                      foc = New clsFormOrControl(f, f, enumFormOrControl.NoneOfThem, mProject, False, False, "")
                      Me.Add(foc)

                    Else
                      ' AllowReinit must stay False here. Reinitialise calls AddChildren, so a
                      ' reinitialise at this point would clear this collection and start the
                      ' whole scan again in the middle of the walk.
                      foc = Await FindByProjectItem(pit, False)
                    End If

                  End If

                  ' Look for local resource files belonging to this item
                  If pit.ProjectItems IsNot Nothing Then Await AddChildren(pit.ProjectItems, CultureForResources, foc)

                End If

              Case ".h"
                ' Autodetect the form or control using ProjectBuildAction
                Dim ProjectBuildAction As prjBuildAction
                Try
                  ProjectBuildAction = pit.Properties.Item("BuildAction").Value
                Catch
                  ProjectBuildAction = prjBuildAction.prjBuildActionNone
                End Try
                If ProjectBuildAction <> prjBuildAction.prjBuildActionContent Then
                  ' Add a header (non form or control) item to the collection, in case
                  ' resources for forms or controls are in this file.
                  With mFiles
                    Dim resx As clsFile = .FindByProjectItem(pit)
                    If resx Is Nothing Then
                      resx = .AddProjectItem(mProject, pit)
                      Dim foc As New clsFormOrControl(resx, resx, enumFormOrControl.NoneOfThem, mProject, False, False, "")
                      Me.Add(foc)
                    End If
                  End With

                End If

              Case ".cpp"
                ' Autodetect the form or control using ProjectBuildAction
                Dim ProjectBuildAction As prjBuildAction
                Try
                  ProjectBuildAction = pit.Properties.Item("BuildAction").Value
                Catch
                  ProjectBuildAction = prjBuildAction.prjBuildActionNone
                End Try
                If ProjectBuildAction <> prjBuildAction.prjBuildActionContent Then
                  ' Add a cpp file to the File collection so that it is checked for
                  ' form or control resource references
                  Dim f As clsFile = mFiles.AddProjectItem(mProject, pit)
                  Dim foc As New clsFormOrControl(f, f, enumFormOrControl.NoneOfThem, mProject, False, False, "")
                  Me.Add(foc)
                End If


              Case ".rc"
                ' Autodetect the form or control using ProjectBuildAction
                Dim ProjectBuildAction As prjBuildAction
                Try
                  ProjectBuildAction = pit.Properties.Item("BuildAction").Value
                Catch
                  ProjectBuildAction = prjBuildAction.prjBuildActionNone
                End Try
                If ProjectBuildAction <> prjBuildAction.prjBuildActionContent Then
                  Dim f As clsFile
                  f = mFiles.AddProjectItem(mProject, pit)

                End If

              Case ".aspx", ".ascx", ".master"
                ' Autodetect the form or control using ProjectBuildAction
                Dim FindIt As Boolean = True

                ' Web projects skip the BuildAction test, so every page in them is added.
                If Not mProject.WebProject Then
                  Try
                    If CType(pit.Properties.Item("BuildAction").Value, prjBuildAction) = prjBuildAction.prjBuildActionContent Then
                      FindIt = False
                    End If
                  Catch
                  End Try
                End If
                If FindIt Then
                  Dim f As clsFile = mFiles.AddProjectItem(mProject, pit)
                  Dim DesignerPit As ProjectItem = Nothing
                  Dim DesignerFile As clsFile = Nothing
                  Dim FileNameComponent As String = pit.Name.ToLower
                  Dim FormOrControlName1 As String = FileNameComponent & ".vb"
                  Dim FormOrControlName2 As String = FileNameComponent & ".cs"


                  ' A problem here is that the Intellisense file for a .master file seems to be called
                  ' !<filenamewithoutextension>.master.cs
                  Dim TestName As String
                  ' The code file is searched for first among the siblings and then among the
                  ' nested items, comparing in lower case. For example, Default.aspx matches
                  ' default.aspx.vb or default.aspx.cs. If neither exists, DesignerFile stays
                  ' Nothing.
                  For Each DesignPit As ProjectItem In Pits
                    TestName = DesignPit.Name.ToLower
                    If TestName = FormOrControlName2 OrElse TestName = FormOrControlName1 Then
                      DesignerPit = DesignPit
                      DesignerFile = mFiles.AddProjectItem(mProject, DesignerPit)
                      Exit For
                    End If
                  Next

                  If DesignerFile Is Nothing AndAlso pit.ProjectItems IsNot Nothing Then
                    For Each DesignPit As ProjectItem In pit.ProjectItems
                      TestName = DesignPit.Name.ToLower
                      If TestName = FormOrControlName2 OrElse TestName = FormOrControlName1 Then
                        DesignerPit = DesignPit
                        DesignerFile = mFiles.AddProjectItem(mProject, DesignerPit)
                        Exit For
                      End If
                    Next
                  End If

                  ' Now we set the runtime UiType according to the file extension
                  Dim RuntimeUiType As enumFormOrControl
                  Select Case Extension
                    Case ".aspx"
                      RuntimeUiType = enumFormOrControl.WebPage

                    Case ".ascx"
                      RuntimeUiType = enumFormOrControl.WebControl

                    Case ".master"
                      RuntimeUiType = enumFormOrControl.MasterPage

                  End Select
                  Dim foc2 As New clsFormOrControl(f, DesignerFile, RuntimeUiType, mProject, True, True, "")
                  Me.Add(foc2)
                End If


              Case ".xaml"
                ' Get the reference to App.xaml
                Try
                  ' An item without an ItemType property throws, and that is ignored. If several
                  ' items qualify, the last one walked is kept.
                  If pit.Properties.Item("ItemType").Value = "ApplicationDefinition" Then
                    mApplicationDefinitionPit = pit
                  End If
                Catch ex As Exception
                End Try

                ' Autodetect the form or control using ProjectBuildAction
                Dim ProjectBuildAction As prjBuildAction
                Try
                  ProjectBuildAction = pit.Properties.Item("BuildAction").Value
                Catch
                  ProjectBuildAction = prjBuildAction.prjBuildActionNone
                End Try

                If ProjectBuildAction <> prjBuildAction.prjBuildActionContent Then

                  ' Get or add the form or control
                  ' *************************************************

                  mProject.WPFProject = True

                  Dim f As clsFile = mFiles.AddProjectItem(mProject, pit)
                  Dim DesignerPit As ProjectItem = Nothing
                  Dim DesignerFile As clsFile = Nothing
                  Dim FileNameComponent As String = pit.Name.ToLower
                  Dim FormOrControlName1 As String = FileNameComponent & ".vb"
                  Dim FormOrControlName2 As String = FileNameComponent & ".cs"

                  Dim TestName As String

                  ' Look for the code file of the form or control beside it
                  For Each FormPit As ProjectItem In Pits
                    TestName = FormPit.Name.ToLower
                    If TestName = FormOrControlName2 OrElse TestName = FormOrControlName1 Then
                      DesignerPit = FormPit
                      DesignerFile = mFiles.AddProjectItem(mProject, DesignerPit)
                      Exit For
                    End If
                  Next

                  ' In case the form code is nested below the .xaml file
                  If DesignerFile Is Nothing AndAlso pit.ProjectItems IsNot Nothing Then
                    For Each FormPit As ProjectItem In pit.ProjectItems
                      TestName = FormPit.Name.ToLower
                      If TestName = FormOrControlName2 OrElse TestName = FormOrControlName1 Then
                        DesignerPit = FormPit
                        DesignerFile = mFiles.AddProjectItem(mProject, DesignerPit)
                        Exit For
                      End If
                    Next
                  End If

                  ' Every non-content .xaml is recorded as WPFUserControl, whether it is a
                  ' window or a control.
                  Dim foc2 As New clsFormOrControl(f, DesignerFile, enumFormOrControl.WPFUserControl, mProject, True, True, "")
                  Me.Add(foc2)

                End If


              Case ".resx"
                ' Autodetect the form or control using ProjectBuildAction

                Dim FindIt As Boolean = True
                If Not mProject.WebProject Then
                  Try
                    If CType(pit.Properties.Item("BuildAction").Value, prjBuildAction) = prjBuildAction.prjBuildActionContent Then
                      FindIt = False
                    End If
                  Catch
                  End Try

                End If

                If FindIt Then
                  ' Files whose name starts with "MultiLang." never enter either collection.
                  If pit.Name.StartsWith("MultiLang.", System.StringComparison.OrdinalIgnoreCase) Then Exit Select
                  'IETF compliant file names, e.g. "frmMain.en-au.resx", are culture-specific
                  'resx files which are synonyms for compiled resources, e.g. "frmMain.resx"
                  Dim NameMatch As Match = ResxRegEx.Match(pit.Name)
                  Dim IsBaseResource As Boolean = True
                  If NameMatch.Success Then
                    Dim Ietf As String = NameMatch.Groups("ietf").Value
                    If String.IsNullOrEmpty(Ietf) Then
                      IsBaseResource = True
                    Else
                      Select Case Ietf
                        ' Page resources such as Default.aspx.resx capture "aspx" here. They are
                        ' treated as non-base and are never added.
                        Case "aspx", "ascx", "master"
                          'Invalid language values
                          IsBaseResource = False
                        Case Else
                          Try
                            ' The constructor throws for a name it does not recognise. Any
                            ' segment that is not a culture, such as "Designer", therefore falls
                            ' through to the catch and counts as a base resource.
                            If New Globalization.CultureInfo(Ietf) IsNot Nothing Then
                              'Is a Culture-specific resource file - not a base-class resource file
                              IsBaseResource = False
                            Else
                              IsBaseResource = True
                            End If
                          Catch ex As Exception
                            IsBaseResource = True
                          End Try
                      End Select
                    End If
                  End If

                  If IsBaseResource Then
                    Dim f As clsFile = mFiles.AddProjectItem(mProject, pit)
                    ' A base .resx nested under a .vb or .cs item becomes that item's local
                    ' resource file instead of a separate entry. If several are nested under the
                    ' same item, the last one replaces the others.
                    If ParentForLocalItems Is Nothing Then
                      Dim foc As New clsFormOrControl(f, f, enumFormOrControl.GlobalResourceFile, mProject, False, False, "")
                      Me.Add(foc)
                    Else
                      ParentForLocalItems.LocalResourceFile = f
                    End If
                  End If
                End If


              Case ".resw"

                ' .resw files are only picked up inside a folder whose name is the culture
                ' matching the project's OriginalIetfTag. At the top level CultureForResources
                ' is Nothing, so .resw files there are never added.
                If CultureForResources IsNot Nothing AndAlso mProject.OriginalIetfTag = CultureForResources.Name Then
                  Dim f As clsFile = mFiles.AddProjectItem(mProject, pit)
                  Dim foc As New clsFormOrControl(f, f, enumFormOrControl.GlobalResourceFile, mProject, False, False, "")
                  Me.Add(foc)
                End If


              Case ".cshtml", ".vbhtml" ' Razor files
                ' *************************************************************************
                ' Detect the existence of .cshtml and .vbhtml razor files
                ' *************************************************************************

                Dim f As clsFile = mFiles.AddProjectItem(mProject, pit)

              Case Else
                ' Items nested under other file types are walked with no parent, so any .resx
                ' below them becomes a general resource.
                If pit.ProjectItems IsNot Nothing Then Await AddChildren(pit.ProjectItems, CultureForResources, Nothing)

            End Select

          Case EnvDTE.Constants.vsProjectItemKindPhysicalFolder

            ' A folder whose name is a culture name holds resource files for that culture
            Dim NewCulture As Globalization.CultureInfo = Nothing
            Try
              ' The constructor throws for folder names that are not cultures. In that case the
              ' culture already in effect is kept.
              NewCulture = New Globalization.CultureInfo(pit.Name)
              CultureForResources = NewCulture
            Catch ex As Exception
            End Try

            If pit.ProjectItems IsNot Nothing Then
              Await AddChildren(pit.ProjectItems, CultureForResources, Nothing)
            End If


          Case Else
            ' Add the project item to the project's FormsAndControls if not already present
            If pit.ProjectItems IsNot Nothing Then Await AddChildren(pit.ProjectItems, CultureForResources, Nothing)

        End Select

      End If

    Next pit

  End Function

  Private Async Function ExcludeAspCoreResourceFiles() As Task
    ' ASP Core resource files must match https://docs.microsoft.com/en-us/aspnet/core/fundamentals/localization?view=aspnetcore-3.1
    ' For people.razor, the required resources files are Pages.People.razor.resx or Pages/People.razor.resx
    Dim ResourceClassNames As List(Of String) = Await modCodeModel.GetAllClassesInProject2(mProject)
    ' Two candidate paths are built for each class. With root namespace MyApp, class
    ' MyApp.Pages.People and resource directory Resources, they are Resources\Pages.People.resx
    ' (first variable) and Resources\Pages\People.resx (second variable).
    Dim FullResourceDir As String = IO.Path.Combine(mProject.BaseDirectory, mProject.AspNetCoreResourceDirectory)
    Dim BaseNamespace As String = mProject.RootNamespace & "."
    For Each ClassName As String In ResourceClassNames
      Dim RelativeClassName As String
      ' The root namespace prefix is removed without regard to case. Classes outside the root
      ' namespace keep their full name.
      If ClassName.StartsWith(BaseNamespace, True, Globalization.CultureInfo.InvariantCulture) Then
        RelativeClassName = ClassName.Substring(BaseNamespace.Length)
      Else
        RelativeClassName = ClassName
      End If
      Dim PathSlashRelClassName As String = Nothing
      Dim PathDotRelClassName As String = Nothing
      Dim InvalidPath As Boolean = False
      Dim ParamNameIs1 As Boolean = False
      Try
        PathSlashRelClassName = IO.Path.Combine(FullResourceDir, RelativeClassName) & ".resx"
        PathDotRelClassName = IO.Path.Combine(FullResourceDir, RelativeClassName.Replace("."c, "\"c)) & ".resx"
      Catch ex As ArgumentException
        Log($"Argument exception in ExcludeAspCoreResourceFiles: {ex.Message}")
        Log($"ResourcePath: {FullResourceDir}")
        Log($"RelativeClassName: {RelativeClassName}")
        InvalidPath = True
        ParamNameIs1 = ex.ParamName = "path1"
      End Try
      ' The resource directory is shared by every class. An exception naming path1 therefore
      ' ends the whole loop instead of just skipping this class.
      If ParamNameIs1 Then
        ' The resource directory itself is invalid
        Exit For
      End If
      If Not InvalidPath Then
        ' Now we can switch the relevant members
        Dim LstAspCoreResourceFiles As New List(Of clsFormOrControl)
        ' Only entries still recorded as general resources are candidates, so this must run
        ' after ExcludeLocalResourceFiles has removed the local ones.
        For Each AspCoreResourceFile As clsFormOrControl In GlobalResources
          If String.Compare(PathSlashRelClassName, AspCoreResourceFile.MainPit.FileNames(0), True) = 0 Then
            LstAspCoreResourceFiles.Add(AspCoreResourceFile)
          ElseIf String.Compare(PathDotRelClassName, AspCoreResourceFile.MainPit.FileNames(0), True) = 0 Then
            LstAspCoreResourceFiles.Add(AspCoreResourceFile)
          End If
        Next
        For Each AspCoreResourceFile As clsFormOrControl In LstAspCoreResourceFiles
          AspCoreResourceFile.SwitchToAspCoreResourceFile(ClassName)
        Next
      End If
    Next

  End Function

End Class
