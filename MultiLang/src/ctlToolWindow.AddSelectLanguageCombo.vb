' Tool window methods that edit an open ASP.NET markup document through the text view wrapper and
' keep the string-info objects in step with the edited text. One method copies a language-select
' control template and its code-behind into a web project, registers both files and regenerates
' the supported cultures list. The other methods wrap an HTML string in an asp:Literal, restore
' its original text, replace a script outer string, or add a meta:resourcekey attribute. Each
' editing method first calls EnsureHtmlVisible, and the replacing ones read the new positions back
' from the edit points before moving the selection and showing the tool window.
Option Strict Off

Imports MultiLangServices

Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangBase

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.IO
Imports EnvDTE

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region " Methods "

    ''' <summary>
    ''' Does nothing unless the project is a web project; the template and code-behind extension
    ''' follow the language of the first project item whose language value matches one of the two
    ''' known GUIDs.
    ''' </summary>
    Private Async Function AddSelectLanguageComboAsync(ByVal MLProject As ProjectInfoEx) As Task
        Dim VBFileOuterString As String = String.Empty

        Dim VBFileAdded As String = String.Empty
        Dim CSFileAdded As String = String.Empty
        Dim TargetVBAspx As String = String.Empty
        Dim TargetCSAspx As String = String.Empty
        Dim sAspFile As String = String.Empty
        ' Starts as OK so that paths where no prompt is shown still reach the add and regenerate
        ' steps.
        Dim dlgRes As DialogResult = DialogResult.OK

        Dim TempFiles As New TemplateFiles
        Dim sWebLanguage As String
        If MLProject.WebProject Then

            ' Exit For stops at the first matching item, so a project mixing both languages gets
            ' the template of whichever matching item comes first.
            For Each PI As ProjectItem In New clsProjectItemArray(MLProject.Project, clsProjectItemArray.enumFilter.AllExceptResX)
                sWebLanguage = modCodeModel.ComputerLanguage(PI)
                If sWebLanguage = "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}" Then
                    VBFileAdded = ".vb"
                    VBFileOuterString = TempFiles.Web_VBLangSelectTemplate
                    Exit For
                ElseIf sWebLanguage = "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}" Then
                    VBFileAdded = ".cs"
                    VBFileOuterString = TempFiles.Web_CSLangSelectTemplate
                    Exit For
                End If
            Next

            ' No item matched, for example in a project with no code files, so the VB template is
            ' used.
            If String.IsNullOrEmpty(VBFileAdded) Then
                VBFileAdded = ".vb"
                VBFileOuterString = TempFiles.Web_VBLangSelectTemplate
            End If

            ' The template's file name is both the lookup key for an existing control and the name
            ' of the copy in the project directory.
            sAspFile = Path.GetFileName(VBFileOuterString)
            ' When the control is already present nothing is copied, but dlgRes stays OK, so the
            ' cultures list is still regenerated at the end.
            If MLProject.FormsAndControls.GetPitByInternalName(sAspFile) Is Nothing = False Then
                Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(825, "Language Select Control already present in this project"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Else

                ' TargetVBAspx holds the markup target whatever the language; TargetCSAspx is the
                ' source code-behind (template path plus extension) and CSFileAdded its target,
                ' e.g. extension .cs gives template.cs copied to BaseDirectory\name.cs.
                TargetVBAspx = String.Concat(MLProject.BaseDirectory, "\", sAspFile)

                TargetCSAspx = String.Concat(VBFileOuterString, VBFileAdded)
                CSFileAdded = String.Concat(TargetVBAspx, VBFileAdded)

                ' Yes keeps the existing file, No overwrites it with the template, and Cancel
                ' leaves dlgRes as Cancel, which skips every later step.
                If File.Exists(TargetVBAspx) Then
                    dlgRes = Await ErrorMessageService.ShowMessageAsync(
                        String.Concat(sAspFile, MLString.ml_string(233, " already exists in your project directory."), vbCrLf,
                                      MLString.ml_string(234, "Do you want to use this file?")),
                        MessageBoxButtons.YesNoCancel,
                        MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                    Select Case dlgRes
                        Case DialogResult.Yes
                            dlgRes = DialogResult.OK
                        Case DialogResult.No
                            File.Copy(VBFileOuterString, TargetVBAspx, True)
                            dlgRes = DialogResult.OK
                    End Select

                Else
                    ' Plain copy without overwrite, since the target was just found not to exist.
                    File.Copy(VBFileOuterString, TargetVBAspx)
                End If

                ' The code-behind is only handled when the markup prompt was not cancelled, and it
                ' follows the same Yes, No and Cancel rules.
                If dlgRes <> DialogResult.Cancel Then
                    If File.Exists(CSFileAdded) Then
                        dlgRes = Await ErrorMessageService.ShowMessageAsync(
                            String.Concat(sAspFile, VBFileAdded, MLString.ml_string(233, " already exists in your project directory."), vbCrLf,
                                          MLString.ml_string(234, "Do you want to use this file?")),
                            MessageBoxButtons.YesNoCancel,
                            MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                        Select Case dlgRes
                            Case DialogResult.Yes
                                dlgRes = DialogResult.OK
                            Case DialogResult.No
                                File.Copy(TargetCSAspx, CSFileAdded, True)
                                dlgRes = DialogResult.OK
                        End Select
                    Else
                        File.Copy(TargetCSAspx, CSFileAdded)
                    End If
                End If

                ' Both files are added to the project only when neither prompt was cancelled.
                If dlgRes <> DialogResult.Cancel Then
                    MLProject.Project.ProjectItems.AddFromFile(TargetVBAspx)
                    MLProject.Project.ProjectItems.AddFromFile(CSFileAdded)

                    Await ErrorMessageService.ShowMessageAsync(
                        String.Format(MLString.ml_string(826, "{0} added to project."), sAspFile), MessageBoxButtons.OK,
                        MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
                End If
            End If

            If dlgRes <> DialogResult.Cancel Then
                Await MLProject.GenerateSupportedCulturesListAsync()
            End If

        End If
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Converts a string to an ASP literal control</summary>
    ''' <param name="ViewWrapper">
    '''   A reference to the text view</param>
    ''' <param name="hni">
    '''   A structure containing information about the string</param>
    ''' <param name="WithResKey">
    '''   True if a meta:resourcekey attribute is added to the literal,
    '''   false if not</param>
    ''' <param name="SelectString">
    '''   True if string in buffer is selected in the code editor window,
    '''   false if not (default = true)</param>
    ''' <remarks>
    '''   Example:
    ''' <code>  Hello from ASP.net!
    '''   
    ''' will be converted to</code>
    ''' <code>  <asp:Literal ID="TextID" runat="server">Hello from ASP.net!</asp:Literal></code>
    ''' </remarks>
    Private Async Function ConvertToAspLiteralAsync(ByVal ViewWrapper As TextViewWrapper,
                                      ByVal hni As HtmlStringInfo, ByVal WithResKey As Boolean,
                           Optional ByVal SelectString As Boolean = True) As Task

        Dim tp As EnvDTE.EditPoint
        Dim ep As EnvDTE.EditPoint

        Dim sStartTag As String = Nothing
        Dim sEndTag As String = Nothing
        Dim sReplaceString As String = Nothing
        Dim sText As String = Nothing

        ViewWrapper.EnsureHtmlVisible()

        ' With a resource key, the ID and the meta:resourcekey attribute both take
        ' hni.ResourceKey.
        If WithResKey Then
            sStartTag = String.Format("<asp:Literal ID=""{0}"" runat=""server"" meta:resourcekey=""{1}"">",
                hni.ResourceKey, hni.ResourceKey)
            sEndTag = "</asp:Literal>"
        Else
            sStartTag = String.Format("<asp:Literal ID=""{0}"" runat=""server"">", hni.ResourceKey)
            sEndTag = "</asp:Literal>"
        End If
        sText = hni.Text
        ' Setting this flag makes a later InsertMetaResourceKeyAsync call return at once, so the
        ' attribute is not added twice.
        If WithResKey Then
            hni.ResourceKeyPresent = True
        End If

        sReplaceString = String.Concat(sStartTag, sText, sEndTag)

        Dim tpStart As PosLineCol
        Dim tpEnd As PosLineCol

        ' For a plain text node only the inner range is replaced; for any other node the whole
        ' outer tag range is replaced.
        If hni.AspNodeType = enumAspNodeType.Text Then
            tpStart = hni.InnerPos
            tpEnd = hni.InnerEnd
        Else
            tpStart = hni.OuterPos
            tpEnd = hni.OuterEnd
        End If

        tp = ViewWrapper.EditPointAtLineAndOffset(tpStart.Line, tpStart.Column)
        ep = ViewWrapper.EditPointAtLineAndOffset(tpEnd.Line, tpEnd.Column)
        ' An empty outer text means there is nothing to replace, so the literal is inserted at the
        ' end point.
        If hni.OuterText.IsNullOrEmpty Then
            Await ViewWrapper.InsertAsync(ep, sReplaceString)
        Else
            Await ViewWrapper.ReplaceTextAsync(tp, ep, sReplaceString, 0)
        End If

        'if replacing a html text
        'remember the new inner and outer start position because we want to
        'insert the meta:resourcekey attribute in the opening tag

        tpStart = New PosLineCol(tp.AbsoluteCharOffset, tp.Line, tp.LineCharOffset)
        ' After the edit, tp and ep span the new literal, and their positions become the new tag
        ' range.
        tpEnd = New PosLineCol(ep.AbsoluteCharOffset, ep.Line, ep.LineCharOffset)

        hni.SetTagPositionAndText(tpStart, tpEnd, sReplaceString)

        ' The search for the attribute starts at the literal's start, then runs from there to the
        ' next '>'; the column difference is the length passed, which assumes both lie on one
        ' line.
        If WithResKey Then
            tp.FindPattern("meta:resourcekey=")
            ep.MoveToAbsoluteOffset(tp.AbsoluteCharOffset)
            ep.FindPattern(">")

            Dim ppResKey As New PosLineCol(tp.AbsoluteCharOffset, tp.Line, tp.LineCharOffset)
            hni.SetResourceKeyPosition(ppResKey, ep.LineCharOffset - tp.LineCharOffset)
        End If

        ' Moves the range inside the tags; for key Key1 without a resource key the start tag has
        ' 38 characters and the end tag 14, so the start column gains 38 and the end column loses
        ' 14.
        tpStart.AbsoluteOffset += sStartTag.Length
        tpStart.Column += sStartTag.Length

        tpEnd.AbsoluteOffset -= sEndTag.Length
        tpEnd.Column -= sEndTag.Length

        hni.SetInnerPositionAndText(tpStart, tpEnd, sText)

        ' Called only after the tag, key and inner positions are set, so the info object holds the
        ' literal's final layout.
        hni.ConvertToAspLiteral()

        ViewWrapper.SaveConditional()

        ' Selects the literal's inner text, from its start to its end, and brings the tool window
        ' forward.
        If SelectString Then

            Dim ts As TextSelection = ViewWrapper.TextDoc.Selection
            ts.MoveToLineAndOffset(tpStart.Line, tpStart.Column)
            ts.MoveToLineAndOffset(tpEnd.Line, tpEnd.Column, True)


            ShowToolWindow()

        End If
    End Function

    ''' <summary>
    ''' Puts the original text back over the whole literal tag and records the new range as both the
    ''' tag and the inner range, since plain text has no tags around it.
    ''' </summary>
    Private Async Function ConvertToHtmlTextAsync(ByVal ViewWrapper As TextViewWrapper, ByVal hni As HtmlStringInfo, Optional ByVal SelectString As Boolean = True) As Task

        Dim tp As EnvDTE.EditPoint
        Dim ep As EnvDTE.EditPoint

        Dim sReplaceString As String

        ViewWrapper.EnsureHtmlVisible()


        sReplaceString = hni.OriginalText


        Dim tpStart As PosLineCol
        Dim tpEnd As PosLineCol

        tpStart = hni.OuterPos
        tpEnd = hni.OuterEnd


        tp = ViewWrapper.EditPointAtLineAndOffset(tpStart.Line, tpStart.Column)
        ep = ViewWrapper.EditPointAtLineAndOffset(tpEnd.Line, tpEnd.Column)
        ' The outer range is always replaced here, whatever the node type.
        Await ViewWrapper.ReplaceTextAsync(tp, ep, sReplaceString, 0)

        tpStart = New PosLineCol(tp.AbsoluteCharOffset, tp.Line, tp.LineCharOffset)
        tpEnd = New PosLineCol(ep.AbsoluteCharOffset, ep.Line, ep.LineCharOffset)

        hni.SetTagPositionAndText(tpStart, tpEnd, sReplaceString)

        hni.ConvertToHtmlText()

        ' The inner range equals the tag range because the restored text is the entire
        ' replacement.
        hni.SetInnerPositionAndText(tpStart, tpEnd, sReplaceString)

        ViewWrapper.SaveConditional()

        If SelectString Then

            Dim ts As TextSelection = ViewWrapper.TextDoc.Selection
            ts.MoveToLineAndOffset(tpStart.Line, tpStart.Column)
            ts.MoveToLineAndOffset(tpEnd.Line, tpEnd.Column, True)


            ShowToolWindow()

        End If
    End Function

    ''' <summary>
    ''' Replaces the outer range of a script string with OuterString and stores the new start and
    ''' end on the info object; unlike the other editors, it does not call SaveConditional.
    ''' </summary>
    Private Async Function InsertAspScriptOuterStringAsync(ByVal ViewWrapper As TextViewWrapper,
                                            ByVal ssi As MultiLangCommon.SourceStringInfo,
                                            ByVal OuterString As String,
                                             Optional ByVal SelectString As Boolean = True) As Task

        Dim tp As EnvDTE.EditPoint
        Dim ep As EnvDTE.EditPoint

        ViewWrapper.EnsureHtmlVisible()

        tp = ViewWrapper.EditPointAtLineAndOffset(ssi.OuterLine, ssi.OuterChar)
        ep = ViewWrapper.EditPointAtLineAndOffset(ssi.OuterEndLine, ssi.OuterEndChar)

        Await ViewWrapper.ReplaceTextAsync(tp, ep, OuterString, 0)
        ssi.SetOuterPosStartEnd2(tp.Line, tp.LineCharOffset, ep.Line, ep.LineCharOffset, OuterString)

        If SelectString Then

            Dim ts As TextSelection = ViewWrapper.TextDoc.Selection
            ' Moves to the end first and extends back to the start, so the text is selected with
            ' the caret at its start.
            ts.MoveToLineAndOffset(ep.Line, ep.LineCharOffset)
            ts.MoveToLineAndOffset(tp.Line, tp.LineCharOffset, True)

            ShowToolWindow()

        End If
    End Function

    ''' <summary>
    ''' Returns without touching the document when the info object already records a resource key,
    ''' for example after ConvertToAspLiteralAsync ran with WithResKey.
    ''' </summary>
    Private Async Function InsertMetaResourceKeyAsync(ByVal ViewWrapper As TextViewWrapper, ByVal hni As HtmlStringInfo,
                                            Optional ByVal SelectString As Boolean = True) As Task
        If hni.ResourceKeyPresent Then
            Exit Function
        End If

        ViewWrapper.EnsureHtmlVisible()

        ' The attribute insertion and position bookkeeping are done by the info object itself.
        Await hni.InsertMetaResourceKeyAsync(ViewWrapper, True)

        ViewWrapper.SaveConditional()

    End Function

#End Region

End Class
