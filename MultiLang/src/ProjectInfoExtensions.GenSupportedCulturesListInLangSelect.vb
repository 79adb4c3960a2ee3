' Two extension methods on ProjectInfoEx edit project source files through the DTE text model. One
' finds the C++ precompiled header (stdafx.h or pch.h), looks for the given header name in it, and
' deletes the line where it is found before saving. The other picks a language-selection template
' file from the project kind (WPF, unmanaged with or without MFC, smart device, or plain managed)
' and language. It then finds the project item with that file name and replaces the
' SupportedCultures variable's text with a freshly generated definition. Both edit the item
' through a TextViewWrapper that the Using block disposes on every exit path, including early
' returns.
Imports System.Collections.Immutable
Imports System.Diagnostics.CodeAnalysis
Imports System.Linq
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.CodeActions
Imports Microsoft.CodeAnalysis.CodeFixes
Imports Microsoft.CodeAnalysis.CodeRefactorings
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.LanguageServices
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Threading
Imports System.IO
Imports System.Threading.Tasks
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangDteUtil
Imports MultiLangServices
Imports MultiLangBase
Imports MultiLangUtil

Partial Public Module ProjectInfoExtensions
#Region "{Member}"
    ''' <summary>
    ''' Remove #include "mlheader.h" from the stdafx.h or pch.h file of a C++ project
    ''' </summary>
    ''' <param name="p">ProjectInfoEx</param>
    ''' <param name="MLHeaderName">mlHeader.h</param>
    <Extension()>
    Public Async Function RemoveIncludeMlHeaderFileAsync(p As ProjectInfoEx, MLHeaderName As String) As Task
        ' If the project has neither header, the function returns without touching anything.
        Dim pit As EnvDTE.ProjectItem = Await p.Find_StdAfx_h_or_pch_h_ProjectItemAsync
        If pit Is Nothing Then Return
        Using doc As TextViewWrapper = New TextViewWrapper(pit, False)
            Dim tp As EditPoint = doc.StartEditPoint
            ' The search starts at the document start with no find options, so only the first
            ' match counts; on success tp sits on that match.
            If tp.FindPattern(MLHeaderName, CInt(vsFindOptions.vsFindOptionsNone)) Then
                ' The path is wrapped in quotes so a path containing spaces stays a single command
                ' argument.
                oDte.ExecuteCommand("File.OpenFile """ & pit.FileNames(0) & """", "")
                tp.StartOfLine()
                Dim tp2 = tp.CreateEditPoint
                tp2.LineDown(1)
                Await doc.DeleteAsync(tp, tp2)
                doc.Save()
            End If
        End Using
    End Function

    ''' <summary>
    ''' Replace the SupportedCultures definition in the language selection file of the project, based on the project type
    ''' </summary>
    <Extension()>
    Private Async Function GenSupportedCulturesListInLangSelectAsync(p As ProjectInfoEx) As Task
        ' The DTE project and code-model objects used below are reached only after switching to
        ' the main thread.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
        Dim FileHeaderComment As String = String.Empty
        Dim t = New TemplateFiles
        Select Case p.ProgrammingLanguage
            Case enumProgrammingLanguage.clVisualBasic
                FileHeaderComment = " '" & p.MlHideCommentString
            Case enumProgrammingLanguage.clCSharp
                FileHeaderComment = " //" & p.MlHideCommentString
            Case enumProgrammingLanguage.clCpp
                FileHeaderComment = " //" & p.MlHideCommentString
        End Select
        Dim FileName As String = Nothing
        ' WPF is tested first, so it wins over the managed and smart-device branches; in the
        ' unmanaged branch the language is ignored, and a language with no Case there leaves
        ' FileName as Nothing.
        If p.WPFProject Then
            Select Case p.ProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic : FileName = t.WpfVbLangSelectTemplate
                Case enumProgrammingLanguage.clCSharp : FileName = t.WpfCsLangSelectTemplate
            End Select
        ElseIf Not p.ManagedCode Then
            If p.CppMfcProject Then
                FileName = t.Unmanaged_SelectTemplate_cpp
            Else
                FileName = t.Win32_SelectTemplate_cpp
            End If
        Else
            If p.SmartDeviceProject Then
                Select Case p.ProgrammingLanguage
                    Case enumProgrammingLanguage.clVisualBasic : FileName = t.SD_VBLangSelectTemplate
                    Case enumProgrammingLanguage.clCSharp : FileName = t.SD_CSLangSelectTemplate
                End Select
            Else
                Select Case p.ProgrammingLanguage
                    Case enumProgrammingLanguage.clVisualBasic : FileName = t.VBLangSelectTemplate
                    Case enumProgrammingLanguage.clCSharp : FileName = t.CSLangSelectTemplate
                    Case enumProgrammingLanguage.clCpp : FileName = t.CPPLangSelectTemplate_h
                End Select
            End If
        End If
        ' Only the bare file name is used to find the project item, so the template's folder does
        ' not matter.
        Dim FileNameOnly As String = Path.GetFileName(FileName)
        Dim pit As EnvDTE.ProjectItem = Await p.GetPitAsync(FileNameOnly)
        If pit Is Nothing Then Return

        ' The item is checked out before it is opened for editing.
        CheckOutProjectItem(pit)
        'Open file, do a search and replace, and save
        Using doc As TextViewWrapper = New TextViewWrapper(pit, False)

            ' Without a code model the SupportedCultures element cannot be located, so the user is
            ' told and the file stays unchanged.
            If pit.FileCodeModel Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1044, "Can't access code model for {0}. Sometimes this means that the Build Action for the project item is not set to Compile."), FileNameOnly), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                Return
            Else
                ' This is a recursive search through the file's elements, including those inside
                ' classes, for a non-shared variable named SupportedCultures.
                Dim ce = RecursiveFindCodeElement("SupportedCultures", vsCMElement.vsCMElementVariable, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                ' If no such variable exists, the file is left as it was and nothing is saved.
                If ce IsNot Nothing Then
                    Dim sp As EditPoint = ce.StartPoint.CreateEditPoint
                    ' The whole declaration span, from its start point to its end point, is
                    ' replaced by the generated text.
                    Await doc.ReplaceTextAsync(sp, ce.EndPoint, SupportedCulturesDefinition(p, True), 0)
                    doc.SaveConditional()
                End If
            End If
        End Using
    End Function
#End Region
End Module
