' Wraps one regex match of a localization call found in a source file, keeping the owning file,
' the match and the key captured by its "param" group. The resource text and the flag saying
' whether the resources hold that key start empty and false. Callers fill them in later through
' the writable properties, after looking the key up in the resources.
Option Explicit On
Option Infer Off
Option Strict On
Imports System
Imports MultiLang.modGlobal
Imports MultiLangDteUtil.clsStringUtil
Imports EnvDTE
Imports System.Drawing.Color
Imports System.CodeDom.Compiler
Imports System.Text.RegularExpressions
Imports MultiLang.clsFormOrControl
Imports MultiLang.clsOneTextFragment

Friend Class clsExistingLocalization
  Private mFile As clsFile
  Private mMatch As Match
  Private mParam As String ' the "key" in _.Localize("key")
  Private mResourceText As String
  ''' <summary>
  ''' Set from outside once the key has been searched for in the resources; it stays False until
  ''' then, so a new instance never claims the key exists.
  ''' </summary>
  Private mResourceExists As Boolean ' resources contain a string "key"
  Public Sub New(File As clsFile, mat As Match)
    mFile = File
    mMatch = mat
    ' The regex used to find the call must define a group named "param"; with no such group the
    ' .NET group collection returns an unsuccessful group, and the key becomes an empty string.
    Dim g As Group = mat.Groups.Item("param")
    mParam = g.Value
    mResourceText = ""
    mResourceExists = False
  End Sub
  Public ReadOnly Property Pit As ProjectItem
    Get
      Return mFile.Pit
    End Get
  End Property
  Public ReadOnly Property Match As Match
    Get
      Return mMatch
    End Get
  End Property
  Public Property ResourceText As String
    Get
      Return mResourceText
    End Get
    Set(value As String)
      mResourceText = value
    End Set
  End Property
  Public Property ResourceExists As Boolean
    Get
      Return mResourceExists
    End Get
    Set(value As Boolean)
      mResourceExists = value
    End Set
  End Property
  Public ReadOnly Property File As String
    Get
      ' Returns the file's internal name at the time of the call, so it follows any later rename
      ' made through clsFile.InternalName.
      Return mFile.InternalName
    End Get
  End Property
  Public ReadOnly Property Text As String
    Get
      Return mMatch.Value
    End Get
  End Property
  Public ReadOnly Property Param As String
    Get
      Return mParam
    End Get
  End Property
End Class
