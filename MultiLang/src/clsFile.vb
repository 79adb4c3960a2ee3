' Wraps one Visual Studio project item and derives the file details the rest of the program relies
' on: name, full and relative path, lower-cased extension and programming language. The
' constructor calls Reinit, and Reinit can be called again to recompute everything from the
' current project item, for example after it was renamed. The language starts from the project's
' default and is replaced when the extension is known. Analysis state such as alias map, using
' list, class name, localizer settings and the parent form or control is held here for other code
' to set and read.
Imports System.IO
Imports EnvDTE
Imports MultiLang.clsStringUtil
Imports MultiLangCommon
Imports MultiLangProject
Imports System.Collections.Generic
Imports MultiLangDteUtil
Imports MultiLang.clsFormOrControl

Public Class clsFile
  Implements IComparable
  Private mPit As ProjectItem
  Private mInternalName As String
  Private mRelativePath As String
  Private mDotExtension As String
  Private mFullPath As String
  Private mMLProject As ProjectInfoEx
  ''' <summary>
  ''' Both start as Nothing and are only filled by callers, so readers must check for Nothing.
  ''' </summary>
  Private mAliasMap As Dictionary(Of String, String) = Nothing
  Private mUsingList As List(Of String) = Nothing
  Public Sub New(Project As ProjectInfoEx, Pit As ProjectItem)
    mMLProject = Project
    mPit = Pit
    Reinit()
  End Sub
  Public ReadOnly Property Pit As ProjectItem
    Get
      Return mPit
    End Get
  End Property
  Public Property InternalName As String
    Get
      Return mInternalName
    End Get
    Set(value As String)
      mInternalName = value
    End Set
  End Property
  Public ReadOnly Property RelativePath As String
    Get
      Return mRelativePath
    End Get
  End Property
  Public ReadOnly Property FullPath As String
    Get
      Return mFullPath
    End Get
  End Property
  Public ReadOnly Property DotExtension As String
    Get
      Return mDotExtension
    End Get
  End Property
  Public ReadOnly Property CodeFile As Boolean
    Get
      ' The compare ignores case, although Reinit already lowers the extension; Razor files
      ' (.vbhtml, .cshtml) are not counted as code files here.
      Return String.Compare(mDotExtension, ".vb", True) = 0 OrElse
             String.Compare(mDotExtension, ".cs", True) = 0 OrElse
             String.Compare(mDotExtension, ".c", True) = 0 OrElse
             String.Compare(mDotExtension, ".cpp", True) = 0 OrElse
             String.Compare(mDotExtension, ".h", True) = 0 OrElse
             String.Compare(mDotExtension, ".hpp", True) = 0
    End Get
  End Property
  Private _ProgLang As enumProgrammingLanguage
  Private _RoslynLanguageName As String = ""
  Public ReadOnly Property ProgLang As enumProgrammingLanguage
    Get
      Return _ProgLang
    End Get
  End Property
  Public ReadOnly Property RoslynLanguageName As String
    Get
      Return _RoslynLanguageName
    End Get
  End Property
  Public ReadOnly Property RazorFile As Boolean
    Get
      Select Case _ProgLang
        Case enumProgrammingLanguage.clCsHtml, enumProgrammingLanguage.clVbHtml
          Return True
        Case Else
          Return False
      End Select
    End Get
  End Property
  Public ReadOnly Property MLProject As ProjectInfoEx
    Get
      Return mMLProject
    End Get
  End Property
  Public Property AliasMap As Dictionary(Of String, String)
    Get
      Return mAliasMap
    End Get
    Set(value As Dictionary(Of String, String))
      mAliasMap = value
    End Set
  End Property
  Public Property UsingList As List(Of String)
    Get
      Return mUsingList
    End Get
    Set(value As List(Of String))
      mUsingList = value
    End Set
  End Property
  Public Property FullClassName As String = Nothing
  Public Property LocalizerRelativeNamespace As String = Nothing
  Public Property RazorLocalizer As String = Nothing
  ' .the form or user control that contains the file (local variable = Me) and all children
  Public Property ParentFOC As clsFormOrControl = Nothing
  ''' <summary>
  ''' Reads the project item's "FullPath" property instead of the cached path; any exception, such
  ''' as a missing property, returns False rather than propagating.
  ''' </summary>
  Public Function FileExists() As Boolean
    Try
      Return File.Exists(CType(mPit.Properties.Item("FullPath").Value, String))
    Catch ex As Exception
      Return False
    End Try
  End Function

  Public Sub Reinit()
    ' Overwrites any InternalName set earlier through the property with the project item's name.
    mInternalName = mPit.Name
    Log("File: {0}", mInternalName)
    Try
      mFullPath = mPit.FileNames(0)
    Catch ex As Exception
      ' no FullPath property when File is missing from disk
      mFullPath = mInternalName
    End Try
    mRelativePath = mMLProject.GetRelativePath(mFullPath)
    ' Lower-casing lets the Select Case match regardless of case: "Main.CS" gives ".cs", then
    ' clCSharp, then "C#".
    mDotExtension = Path.GetExtension(mFullPath).ToLower()
    _ProgLang = mMLProject.ProgrammingLanguage
    Select Case mDotExtension
      Case ".vb"
        _ProgLang = enumProgrammingLanguage.clVisualBasic
      Case ".cs"
        _ProgLang = enumProgrammingLanguage.clCSharp
      Case ".cpp", ".c", ".hpp", ".h"
        _ProgLang = enumProgrammingLanguage.clCpp
      Case ".vbhtml"
        _ProgLang = enumProgrammingLanguage.clVbHtml
      Case ".cshtml"
        _ProgLang = enumProgrammingLanguage.clCsHtml
    End Select
    ' Only Visual Basic and C# receive a Roslyn language name; no other language assigns it here.
    Select Case _ProgLang
      Case enumProgrammingLanguage.clVisualBasic
        _RoslynLanguageName = "Visual Basic"
      Case enumProgrammingLanguage.clCSharp
        _RoslynLanguageName = "C#"
    End Select
  End Sub
  Public Overrides Function ToString() As String
    Return InternalName
  End Function
  ''' <summary>
  ''' Sorts files by internal name using the culture-sensitive String.CompareTo; obj must be a
  ''' clsFile, or the cast throws.
  ''' </summary>
  Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
    Dim f As clsFile = CType(obj, clsFile)
    Return mInternalName.CompareTo(f.mInternalName)
  End Function
End Class
