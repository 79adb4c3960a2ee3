' Makes sure C# and C++ source files reference the MultiLang runtime, and adds or removes the
' generated ml_UpdateControls member of a form or control's designer class. When a required using
' or include line is absent, it is inserted at the start edit point of a TextViewWrapper.
' Overloads taking a ProjectItem open their own wrapper, delegate to the wrapper overloads and
' save, while wrapper overloads leave saving to the caller. Adding the member first deletes any
' existing ml_UpdateControls and then inserts freshly generated text at the same spot with the
' same indentation.
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports VSLangProj80
Imports VB = Microsoft.VisualBasic
Imports System.Threading.Tasks
Imports Microsoft.VisualStudio.VCCodeModel
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangOnline
Imports MultiLangBase
Imports MultiLang.MultiLangUI

Partial Module modCodeModel

  Friend Async Function CheckForUsingMultiLangUsingTextDocumentAsync _
     (ByVal Pit As ProjectItem) As Task(Of Boolean)

    ' Result is True only when a line was inserted, and False when the statement already existed.
    Dim bSuccess As Boolean = False

    Using vw As New TextViewWrapper(Pit, False)

      Dim ep As EditPoint = vw.StartEditPoint

      ' The pattern needs the statement alone at the start of a line, so forms such as an alias or
      ' a nested namespace do not count and a plain line is added.
      If ep.FindPattern("^[ \t]*using[ \t]+MultiLang[ \t]*;", vsFindOptions.vsFindOptionsRegularExpression) Then

        ' Found a using MultiLang statement.

      Else

        ' No MultiLang using statement found.

        Await vw.InsertLineAsync(ep, "using MultiLang;")

        bSuccess = True

      End If

      ' Called whether or not anything was inserted.
      vw.SaveConditional()

    End Using

    Return bSuccess

  End Function

  Friend Async Function CheckForIncludeStatement _
    (ByVal ViewWrapper As TextViewWrapper, ByVal FileName As String) _
    As Task(Of Boolean)

    Dim bSuccess As Boolean = False

    Dim vw As TextViewWrapper = ViewWrapper

    Dim ep As EditPoint = vw.StartEditPoint

    ' For MlString.h this matches a line such as two spaces then #include "MlString.h", while an
    ' angle-bracket form of the same include does not match and a quoted one is added.
    Dim Regx = String.Format("^\s*#include\s+""{0}""", FileName)
    If ep.FindPattern(Regx, vsFindOptions.vsFindOptionsRegularExpression) Then

      ' Found include statement.

    Else

      ' No include statement found.

      Await vw.InsertLineAsync(ep, String.Format("#include ""{0}""", FileName))

      bSuccess = True

    End If

    Return bSuccess

  End Function

  Friend Async Function CheckForIncludeStatement _
      (ByVal Pit As ProjectItem, ByVal FileName As String) As Task(Of Boolean)

    Dim bSuccess As Boolean = False

    Using ViewWrapper As New TextViewWrapper(Pit, False)

      bSuccess = Await modCodeModel.CheckForIncludeStatement(ViewWrapper, FileName)

      ' Saves only when a line was inserted, so an unchanged document is not saved.
      If bSuccess Then
        ViewWrapper.SaveConditional()
      End If

    End Using

    Return bSuccess

  End Function

  Friend Async Function CheckForInclude_MlString_dot_hAsync _
    (ByVal Pit As ProjectItem) _
    As Task(Of Boolean)

    Const FileName As String = "MlString.h"

    Return Await modCodeModel.CheckForIncludeStatement(Pit, FileName)

  End Function

  Friend Async Function CheckForInclude_MlString_dot_hAsync _
      (ByVal ViewWrapper As TextViewWrapper) As Task(Of Boolean)

    Const FileName As String = "MlString.h"

    Return Await modCodeModel.CheckForIncludeStatement(ViewWrapper, FileName)

  End Function

  Friend Async Function AddMlUpdateControlsProjectItemExAsync _
    (ByVal ViewWrapper As TextViewWrapper,
     ByVal foc As clsFormOrControl,
     ByVal DesignerClass As CodeElement) _
     As Task

    ' WPF returns here without clearing the dirty flag.
    If IsWPF(foc.UiType) Then

      ' WPF. Nothing to do here

    Else

      Dim rLeadWhitespace As New Regex("^\s*")

      Dim ProjectItem As ProjectItem = foc.UserCodePit

      Dim UiName As String = foc.InternalName
      Dim ProjectInfo As ProjectInfoEx = foc.MLProject
      Dim MlUpdateControlsMode = foc.EffectiveUpdateControlsMode

      ' Cleared before the null checks, so the flag is reset even when nothing can be generated.
      foc.MlUpdateControlsDirty = False

      If Not DesignerClass Is Nothing AndAlso Not ProjectItem Is Nothing Then

        Dim sDesignerClassName As String
        If TypeOf DesignerClass Is CodeClass Then

          sDesignerClassName = DirectCast(DesignerClass, CodeClass).Name

        ElseIf TypeOf DesignerClass Is VCCodeClass Then

          sDesignerClassName = DirectCast(DesignerClass, VCCodeClass).Name

        End If

        Dim cmf As CodeElement
        cmf = modCodeModel.FindMemberFunction(DesignerClass, "ml_UpdateControls")

        Dim ep1 As EditPoint
        Dim sLeadwsc As String

        If Not cmf Is Nothing Then

          ' Member function found.

          ep1 = cmf.StartPoint.CreateEditPoint
          ' The function's own leading whitespace is reused so the regenerated text sits at the
          ' original indentation.
          ep1.StartOfLine()
          Dim sLine As String = ep1.GetText(ep1.LineLength)
          Dim mtc As Match = rLeadWhitespace.Match(sLine)
          sLeadwsc = mtc.Value

          Dim ep2 As EditPoint = cmf.EndPoint.CreateEditPoint
          ep2.StartOfLine()
          ' Moving ep2 to the start of the line after the function makes the delete remove whole
          ' lines, leaving ep1 at the insertion point.
          ep2.LineDown(1)
          Await ViewWrapper.DeleteAsync(ep1, ep2)

        Else

          ' Member function is missing

          ep1 = DesignerClass.EndPoint.CreateEditPoint
          ep1.StartOfLine()
          Dim sLine As String = ep1.GetText(ep1.LineLength)
          Dim mtc As Match = rLeadWhitespace.Match(sLine)
          ' The new member goes just before the class's closing line, two spaces deeper; a closing
          ' line indented four spaces gives six.
          sLeadwsc = mtc.Value & "  "

          ' For this language GUID, which the code marks as C++, an access label is inserted
          ' first, at the new member's indentation.
          If ProjectItem.FileCodeModel.Language = "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}" Then

            ' C++.

            Await ViewWrapper.InsertLineAsync(ep1, sLeadwsc & "private:")

          End If

        End If


        ' The generator receives the indentation so every generated line lines up with the
        ' surrounding members.
        Dim sFunctionText As String = modCodeModel.GenerateMlUpdateControls(foc, sLeadwsc)

        Await ViewWrapper.InsertAsync(ep1, sFunctionText)

        ' Runs on the project item through a separately opened wrapper, after the member text is
        ' inserted.
        If ProjectInfo.ProgrammingLanguage = enumProgrammingLanguage.clCSharp _
           AndAlso ProjectInfo.SourceCodeSupport = enumSourceCodeSupport.MLString Then

          ' Check for "using MultiLang", but only for C# projects that also
          ' support wrapping of code.

          Await CheckForUsingMultiLangUsingTextDocumentAsync(ProjectItem)

        End If

        ' Saved unconditionally once the member has been regenerated.
        ViewWrapper.Save()

      End If

    End If

  End Function

  Public Async Function RemoveMlUpdateControlsProjectItemAsync _
    (ByVal ViewWrapper As TextViewWrapper,
     ByVal ClassEl As CodeElement,
     ByVal ListItem As clsLanguageSwitchingCompListItem) _
     As Task

    Try

      ' With no class element the list item is left unchanged.
      If Not ClassEl Is Nothing Then

        Dim cmf As CodeElement = modCodeModel.FindMemberFunction(ClassEl, "ml_UpdateControls")

        If Not cmf Is Nothing Then

          ' Member function found.

          Dim ep1 As EditPoint = cmf.StartPoint.CreateEditPoint
          ep1.StartOfLine()
          Dim ep2 As EditPoint = cmf.EndPoint.CreateEditPoint
          ' Same whole-line range as in the add path: from the function's first line up to the
          ' line after its end.
          ep2.StartOfLine()
          ep2.LineDown(1)
          Await ViewWrapper.DeleteAsync(ep1, ep2)

          ListItem.MlUpdateControlsText = MLString.ml_string(798, "Removed")
          ListItem.MlUpdateControlsStatus = enumTristate.IsFalse

        Else

          ' Member function is missing

          ListItem.MlUpdateControlsText = MLString.ml_string(829, "Missing")
          ' A missing member is reported with the same false status as a removed one; only the
          ' text differs.
          ListItem.MlUpdateControlsStatus = enumTristate.IsFalse

        End If

      End If

    Catch ex As Exception

      ' Exceptions are logged and recorded on the list item rather than propagated, with an
      ' undefined status.
      modGlobal.Log(ex.GetType.ToString)
      modGlobal.Log(ex.Message)
      modGlobal.Log(ex.StackTrace)

      ListItem.MlUpdateControlsText = "Exception"
      ListItem.MlUpdateControlsStatus = enumTristate.Undefined

    End Try

  End Function

End Module
