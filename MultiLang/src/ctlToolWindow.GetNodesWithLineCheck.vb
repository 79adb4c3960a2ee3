' Gathers the grid rows for one string ID from every active project that shares a translation
' store, and corrects their recorded line numbers against the current files. Source-code rows are
' checked per project and per file, through the Roslyn document when one matches, otherwise
' through a text view. ASP rows are checked only in web projects, against their form or control.
' If any line number changed, the rows are read again from each project's string index.
' SetOutOfDateAsync separately marks a string's translations out of date and keeps its previous
' text in the comment.
Imports System.Collections.Concurrent
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Threading
Imports MultiLang.CodeParser
Imports MultiLang.CSScriptParser
Imports MultiLang.JScriptParser
Imports MultiLang.VBScriptParser
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUtil
Imports VB = Microsoft.VisualBasic
Imports VSLangProj

Partial Public Class ctlToolWindow
  Inherits System.Windows.Forms.UserControl
  Implements ComponentModel.INotifyPropertyChanged

  Private Async Function SetOutOfDateAsync(TransStore As ITranslationStore, StringId As Integer, OriginalText As String) As Task
    Log("Setting status us out of date for StringID {0}", StringId)

    ' Each translation of the string is set to out of date in turn, awaiting each store call
    ' before the next.
    For Each trans In TransStore.TranslationsForID(StringId)
      Await TransStore.SetTranslationStatusAsync(trans, ITranslation.enumTranslationStatus.tsOutOfDate)
    Next

    Dim StrID = TransStore.GetStringID(StringId)
    Dim Comment = StrID.Comment
    ' Only one "Previous text:" block is kept, because everything from the marker onward is
    ' dropped. For example, "Check wording" followed by an old "Previous text: Save" becomes
    ' "Check wording", a CRLF, then "Previous text: " plus OriginalText.
    Dim Index = Comment.IndexOf("Previous text:")
    If Index <> -1 Then Comment = Comment.Substring(0, Index).TrimEnd()
    ' An empty comment gets no leading line break, so the result starts directly with the marker.
    If Comment.Length > 0 Then Comment &= vbCrLf
    Comment &= "Previous text: " & OriginalText

    TransStore.SetComment(StrID, Comment)
  End Function

  Friend Async Function GetNodesForStringIdWithLineCheckAsync(TransStore As ITranslationStore,
                                                              StringId As Integer,
                                                              ByVal OriginalNode As Ref(Of clsLanguageGridRow)) As Task(Of List(Of clsLanguageGridRow))

    'Find all nodes for the StringID
    Dim Nodes = New List(Of clsLanguageGridRow)
    ' Several projects can use the same store, so the rows of all of them are combined.
    For Each proj In ActiveProjects.Where(Function(x) x.TranslationStore Is TransStore)
      Nodes.AddRange(proj.StringIDIndex()(StringId))
    Next

    Dim NodesList = Nodes.Where(Function(n) IsOptionalEnabledTranslation(n.NodeType)).ToList
    Dim OriginalIndex = -1
    ' OriginalIndex stays -1 when no original row is given or it was filtered out.
    If OriginalNode.Value IsNot Nothing Then OriginalIndex = NodesList.IndexOf(OriginalNode.Value)

    Dim LinesChanged = False

    'See if we need lookup for design files
    Dim ProjectsWithDesigner = NodesList.Where(Function(n) IsSourceCode(n.NodeType)).Select(Function(n) n.MLProject).ToHashset

    For Each proj In ProjectsWithDesigner
      ' The HashSet gives each file of this project once, however many rows it holds.
      Dim FilesWithDesigner = NodesList.Where(Function(n) n.MLProject Is proj).Where(Function(n) IsSourceCode(n.NodeType)).Select(Function(n) n.File).ToHashset

      For Each f In FilesWithDesigner
        Dim prj = f.Pit
        Dim pi = f.InternalName
        CheckOutProjectItem(prj)

        'Ensure we have the latest code
        Dim RoslynProject = proj.RoslynProject
        Dim RoslynDocument As Microsoft.CodeAnalysis.Document = Nothing
        If RoslynProject IsNot Nothing Then
          ' File paths are matched case-insensitively against the project's Roslyn documents.
          RoslynDocument = RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(f.FullPath, StringComparison.InvariantCultureIgnoreCase))
        End If
        If RoslynDocument IsNot Nothing Then
          Dim CodeTree = Await RoslynDocument.GetSyntaxTreeAsync
          Dim CodeModel = CodeTree.GetRoot()
          Dim SourceText = Await RoslynDocument.GetTextAsync

          ' Or, unlike OrElse, evaluates both sides, so correction still runs for each file after
          ' LinesChanged is already True.
          LinesChanged = LinesChanged Or Await LineNumberCorrectMultipleRoslynAsync(NodesList, proj, pi, f, CodeTree, CodeModel, SourceText, True)

          'Redo document
          RoslynDocument = proj.RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(f.FullPath, StringComparison.InvariantCultureIgnoreCase))
        Else
          'Fall back to Textview
          Using wrapper = New TextViewWrapper(prj, False)
            ' This path runs when the project has no Roslyn project or no document matches the
            ' file.
            LinesChanged = LinesChanged Or Await LineNumberCorrectMultipleAsync(NodesList, proj, f.InternalName, wrapper, f, False)
          End Using
        End If
      Next
    Next

    'See if we need lookup for HTML files
    Dim WebProjects = NodesList.Where(Function(n) IsAsp(n.NodeType)).Select(Function(n) n.MLProject).ToHashset

    For Each proj In WebProjects
      ' ASP rows in projects that are not web projects are left unchecked.
      If Not proj.WebProject Then Continue For

      Dim FilesWithDesigner = NodesList.Where(Function(n) n.MLProject Is proj).Where(Function(n) IsAsp(n.NodeType)).Select(Function(n) n.File).ToHashset

      For Each f In FilesWithDesigner
        Dim prj = f.Pit
        Dim InternalName = f.InternalName

        Dim FormOrControl = proj.FormsAndControls.FindByInternalName(InternalName)
        ' Files with no matching form or control are skipped before any checkout.
        If FormOrControl Is Nothing Then Continue For

        CheckOutProjectItem(prj)
        Using wrapper = New TextViewWrapper(prj, False)
          LinesChanged = LinesChanged Or Await LineNumberCorrectHtmlMultipleAsync(NodesList, InternalName, wrapper, FormOrControl, True)
        End Using
      Next
    Next

    ' The caller's reference is reset to the row at its old position in the list the correction
    ' routines left.
    If OriginalIndex >= 0 AndAlso OriginalIndex < NodesList.Count Then
      OriginalNode.Value = NodesList(OriginalIndex)
    End If

    ' Corrections can change the string index, so the rows are rebuilt with the same filter.
    If LinesChanged Then
      Nodes = New List(Of clsLanguageGridRow)
      For Each proj In ActiveProjects.Where(Function(x) x.TranslationStore Is TransStore)
        Nodes.AddRange(proj.StringIDIndex()(StringId))
      Next

      NodesList = Nodes.Where(Function(n) IsOptionalEnabledTranslation(n.NodeType)).ToList
    End If

    Return NodesList
  End Function

End Class
