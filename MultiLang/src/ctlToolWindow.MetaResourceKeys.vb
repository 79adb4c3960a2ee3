' Adds and removes meta resource keys for ASP and HTML nodes shown in the language grid, rewrites
' the project's string module so string IDs get an underscore prefix, and runs a resource-name
' pass over forms that have a designer selected. The two Ex methods choose their action from the
' node's enabled type and walk up HtmlStringInfo parents to the enclosing tag.
' RemoveMetaResourceKeyExAsync hands tag-level removal to RemoveMetaResourceKeyAsync. That method
' edits the text first and then drops the stored properties.
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.UI
Imports MultiLanguage
Imports MultiLang.VSPackage.PkgCmdIDList
Imports System.Runtime.InteropServices
Imports VSLangProj80
Imports MultiLangCodeParser
Imports MultiLangProject
Imports MultiLangCommon
Imports PowerCollections
Imports System.Windows.Controls
Imports EnvDTE
Imports System.Collections.Immutable
Imports Microsoft.VisualStudio.Threading
Imports EnvDTE80
Imports System.Runtime.ExceptionServices

Partial Public Class ctlToolWindow
  Inherits System.Windows.Forms.UserControl
  Implements System.ComponentModel.INotifyPropertyChanged


''' <summary>
''' When ForHiddenNode is true, tags that already have a valid database name are left alone. Every
''' node that does get a key takes its FullName from the resulting DatabaseName.
''' </summary>
Private Async Function InsertMetaResourceKeyExAsync(Node As clsLanguageGridRow,
                                                  ForHiddenNode As Boolean,
                                                  ViewWrapper As TextViewWrapper) As Task
  Dim hni = CType(Node.AssociatedObject, HtmlStringInfo)
  Select Case modGlobal.Enabled(Node.NodeType)
    Case enumNodeType.ntHtmlStringEnabled
      Dim pi = Node.MLProject.FormsAndControls.GetPitByInternalName(Node.ComponentName)
      Await ConvertToAspLiteralAsync(ViewWrapper, hni, Not ForHiddenNode, True)
      Node.FullName = hni.DatabaseName
    Case enumNodeType.ntAspTag, enumNodeType.ntAspTagInferredText
      If Not ForHiddenNode OrElse Not hni.DatabaseNameValid Then
        Dim pi = Node.MLProject.FormsAndControls.GetPitByInternalName(Node.ComponentName)
        Await InsertMetaResourceKeyAsync(ViewWrapper, hni, True)
        Node.FullName = hni.DatabaseName
      End If
    Case enumNodeType.ntAspAttribute, enumNodeType.ntAspInferredAttrib
      Dim ParentPit = hni.Parent
      ' Climbs to the nearest AspTag or None ancestor. If none exists, the climb stops at the
      ' root, which may be another node type, and the Select below then does nothing.
      While ParentPit.AspNodeType <> enumAspNodeType.AspTag _
              AndAlso ParentPit.AspNodeType <> enumAspNodeType.None
        If ParentPit.Parent Is Nothing Then
          Exit While
        End If

        ParentPit = ParentPit.Parent
      End While
      ' The key goes on the enclosing tag, but FullName is still read from the attribute's own
      ' DatabaseName.
      Select Case ParentPit.AspNodeType
        Case enumAspNodeType.None,
             enumAspNodeType.AspTag
          If Not (ForHiddenNode AndAlso ParentPit.DatabaseNameValid) Then
            Dim pi = Node.MLProject.FormsAndControls.GetPitByInternalName(Node.ComponentName)
            Await InsertMetaResourceKeyAsync(ViewWrapper, ParentPit, True)
            Node.FullName = hni.DatabaseName
          End If
      End Select
  End Select
End Function

''' <summary>
''' The text edit and save happen before any property cleanup. The tool window is shown again after
''' the save.
''' </summary>
Private Async Function RemoveMetaResourceKeyAsync(MLProject As ProjectInfoEx, ComponentName As String, ViewWrapper As TextViewWrapper, hni As HtmlStringInfo) As Task
  ViewWrapper.EnsureHtmlVisible()
  Await hni.RemoveMetaResourceKeyAsync(ViewWrapper)

  ViewWrapper.SaveConditional()

  ShowToolWindow()

  Dim ControlName = hni.DatabaseControlName
  ' Without a control name there are no stored properties to remove, so only the text edit takes
  ' effect.
  If hni.DatabaseControlName Is Nothing Then Exit Function
  Await MLProject.ProjectInfo.RemovePropertiesAsync(ComponentName, ControlName)
End Function

Private Async Function RemoveMetaResourceKeyExAsync(Node As clsLanguageGridRow, ViewWrapper As TextViewWrapper) As Task
  Dim hni = CType(Node.AssociatedObject, HtmlStringInfo)
  Select Case modGlobal.Enabled(Node.NodeType)
    Case enumNodeType.ntAspTagInferredText
      ' The inferred text is kept before the edit. It is written back as an explicit text
      ' attribute, and then the node is marked disabled rather than removed.
      Dim InferredText = hni.Text
      hni.LoadEditPositions(ViewWrapper)
      Await hni.InsertTextAttributeAsync(ViewWrapper, InferredText)
      hni.SaveEditPositions()
      Node.NodeType = enumNodeType.ntAspTagDisabled
    Case enumNodeType.ntHtmlStringEnabled
      Await ConvertToHtmlTextAsync(ViewWrapper, hni, True)
    Case Else
      Dim ParentPit = hni
      While ParentPit IsNot Nothing
        Select Case ParentPit.AspNodeType
          ' This is a range over enum values, so the loop stops at the first ancestor whose type
          ' falls between None and AspTag inclusive.
          Case enumAspNodeType.None To enumAspNodeType.AspTag
            Exit While
        End Select
        ParentPit = ParentPit.Parent
      End While
      ' If the tag still needs its resource key, the key is kept. The argument is True when the
      ' node has no tag ID attribute.
      If ParentPit.ResourceTagRequired(hni.TagIdAttribute Is Nothing) Then
        Exit Function
      End If

      Await RemoveMetaResourceKeyAsync(Node.MLProject, Node.ComponentName, ViewWrapper, ParentPit)
  End Select
End Function

Private Async Function UpdateMlStringToUseUnderscoreAsync(MLProject As ProjectInfoEx) As Task
  ' The flag makes this a one-time rewrite per project. It is set at the end even when the module
  ' is missing or the language has no case.
  If MLProject.ProjectInfo.GetBooleanAttribute("QueryUseUnderscore", False) Then Exit Function

  ' Editing the text document below is done on the main thread.
  Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

  Dim strMLSTringModuleName = MLProject.MlStringModuleName
  Dim pitMlString = Await MLProject.GetPitAsync(strMLSTringModuleName)
  If pitMlString IsNot Nothing Then
    Using vwMlString As TextViewWrapper = New TextViewWrapper(pitMlString, False)
      Dim docMlString = vwMlString.TextDoc
      If docMlString IsNot Nothing Then
        Select Case MLProject.ProgrammingLanguage
          Case enumProgrammingLanguage.clVisualBasic
            ' The pattern matches "(StringID.ToString())" with any whitespace inside the
            ' parentheses. For example, "( StringID.ToString() )" becomes "( "_" &
            ' StringID.ToString() )".
            docMlString.ReplacePattern("\([ \f\n\r\t\v]*StringID\.ToString\(\)[ \f\n\r\t\v]*\)",
                                       "( ""_"" & StringID.ToString() )",
                                       vsFindOptions.vsFindOptionsRegularExpression, Nothing)
          Case enumProgrammingLanguage.clCSharp
            docMlString.ReplacePattern("\([ \f\n\r\t\v]*StringID\.ToString\(\)[ \f\n\r\t\v]*\)",
                                       "( ""_"" + StringID.ToString() )",
                                       vsFindOptions.vsFindOptionsRegularExpression, Nothing)
          Case enumProgrammingLanguage.clCpp
            docMlString.ReplacePattern("\([ \f\n\r\t\v]*StringID\.ToString\(\)[ \f\n\r\t\v]*\)",
                                       "( String::Concat ( S""_"", StringID.ToString() ) )",
                                       vsFindOptions.vsFindOptionsRegularExpression, Nothing)
        End Select
        vwMlString.SaveConditional()
      End If
    End Using
  End If

  Await MLProject.ProjectInfo.SetBooleanAttributeAsync("QueryUseUnderscore", True)
End Function

Private Async Function FixInfragisticsResourecNamesAsync(MLProject As ProjectInfoEx) As Task
  ' Both bulk-update counters are raised before the loop and lowered after it, so the stores are
  ' updated in bulk rather than once per form.
  ActionPreScanControlsProgressBar(MLProject, ml_string(915, "Determining Resource Names"), True)
  MLProject.TranslationStore.IncrementBulkUpdate()
  MLProject.ProjectInfo.IncrementBulkUpdate()

  ' Any failure is held here so that both decrements still run.
  Dim CoreError As Exception = Nothing
  Try
    For Each Form As clsFormOrControl In MLProject.FormsAndControls.WithDesignerSelected
      Await FixInfragisticsResourecNamesCoreAsync(Form)
    Next
  Catch ex As Exception
    CoreError = ex
  End Try

  Await MLProject.TranslationStore.DecrementBulkUpdateAsync()
  Await MLProject.ProjectInfo.DecrementBulkUpdateAsync()
  ' ExceptionDispatchInfo rethrows the original exception with its original stack trace.
  If CoreError IsNot Nothing Then ExceptionDispatchInfo.Capture(CoreError).Throw()
End Function

End Class
