' Builds the starting checklist of steps for adding the Language-Selection Form to a Visual Basic
' or C# project, by inspecting the project through the EnvDTE automation model. Each method
' appends clsActionListItem entries to Hits and marks each step done or Required from what already
' exists. It looks for the form's project item, ApplicationEvents.vb, a start-up handler or main
' routine, calls inside that routine, and the StartupObject setting. Along the way both methods
' leave StartupObject, LSTemplate, LSCompName, SubMain or StartupHandler, and SubMainCodeElWrap
' set on the form for other members of the partial class.
Imports EnvDTE
Imports System.IO
Imports MultiLangCodeParser
Imports VSLangProj
Imports MultiLangServices

Imports MultiLangDteUtil
Imports ResFileUtil
Imports MultiLangBase
Imports MultiLangCS

Partial Class frmAddLanguageSelect2
    Inherits System.Windows.Forms.Form

    Dim ProjectCodeModel As CodeModel

    ''' <summary>
    ''' Picks one of two checklists from the StartupObject value. Projects using the VB application
    ''' framework get steps around ApplicationEvents.vb and MyApplication_Startup; all others get
    ''' steps around Sub Main.
    ''' </summary>
    Private Async Function InitForVBAsync() As Task(Of Boolean)

        Dim ResFileBindings As clsActionListItem
        Dim AppEventsBindings As clsActionListItem
        Dim StartupBindings As clsActionListItem

        StartupObject = mMLProject.Project.Properties.Item("StartupObject").Value
        ' Smart-device projects use a separate template. Only the template's file name is used
        ' below, as LSCompName, to look for an existing project item.
        If mMLProject.SmartDeviceProject Then
            LSTemplate = _Templates.SD_VBLangSelectTemplate
        Else
            LSTemplate = _Templates.VBLangSelectTemplate
        End If

        ' A start-up object ending in .MyApplication, compared without regard to case, marks the
        ' application framework. For example, MyProj.My.MyApplication takes this branch, while
        ' MyProj.Form1 or Sub Main falls to the Else branch.
        If StartupObject.EndsWith(".MyApplication", StringComparison.OrdinalIgnoreCase) Then
            ' No initial state is set on this ac_NoAction item; it records which project kind was
            ' detected.
            Hits.Add(New clsActionListItem(clsActionListItem.enumActionCode.ac_NoAction,
                                           ml_string(998, "VB.NET project using application framework")
                                           ))
            ResFileBindings = New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddForm,
                                                               ml_string(55, "Add the Language-Selection Form to the project."))
            ' The template's file name without its folder is both the name searched for in the
            ' project and the value kept in LSCompName. A found item makes the step start as done.
            LSCompName = IO.Path.GetFileName(LSTemplate)
            Dim temp As ProjectItem = Await mMLProject.GetPitAsync(LSCompName)
            If temp Is Nothing Then
                ResFileBindings.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
            Else
                ResFileBindings.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
            End If
            Hits.Add(ResFileBindings)

            ' This is a presence check by internal name only; the file's content is not examined.
            Dim AppEventFile = Await mMLProject.FormsAndControls.Files.FindByInternalName("ApplicationEvents.vb")

            AppEventsBindings = New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppEventsVB,
                                                                 ml_string(1001, "Add file ApplicationEvents.vb to the project"))
            If AppEventFile Is Nothing Then
                AppEventsBindings.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
            Else
                AppEventsBindings.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
            End If
            Hits.Add(AppEventsBindings)

            ' The handler is searched for across the whole code model with IsNotShared and
            ' enumScanClasses.Yes. The result, StartupHandler, decides both this step and the next
            ' one.
            StartupHandler = RecursiveFindCodeElement("MyApplication_Startup", vsCMElement.vsCMElementFunction, _
                                            mMLProject.Project.CodeModel.CodeElements, enumShared.IsNotShared, _
                                            enumScanClasses.Yes, False, 0)
            StartupBindings = New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddStartupHandler,
                                                                 ml_string(1002, "Add event handler MyApplication_Startup to the project"))
            If StartupHandler Is Nothing Then
                StartupBindings.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
            Else
                StartupBindings.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
            End If
            Hits.Add(StartupBindings)

            Dim ShowFromStartupHandlerBindings = _
                New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_ShowFromStartupHandler, _
                                      ml_string(1003, "Show the Language-Selection Form from MyApplication_Startup"))
            ' Without a handler there is nothing to search, so showing the form from it is
            ' Required as well.
            If StartupHandler Is Nothing Then
                ShowFromStartupHandlerBindings.SetInitialState(clsActionListItem.enumActionState.asNotDone, _
                                                               ml_string(1000, "Required"))
            Else
                ' On this path SubMainCodeElWrap wraps the file holding the start-up handler.
                SubMainCodeElWrap = New TextViewWrapper(StartupHandler.ProjectItem, False)
                Dim SubMainEditPoint = StartupHandler.StartPoint.CreateEditPoint()
                If SubMainEditPoint.FindPattern("frmLang.LoadSettingsAndShow") _
                    AndAlso SubMainEditPoint.Line <= StartupHandler.EndPoint.Line Then
                    ShowFromStartupHandlerBindings.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
                Else
                    ShowFromStartupHandlerBindings.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
                End If
            End If
            Hits.Add(ShowFromStartupHandlerBindings)
            Return True
        Else
            ' Without the framework, the project needs its own Sub Main that shows the form and
            ' then starts the former start-up object, with the start-up setting pointed at Sub
            ' Main.
            Hits.Add(New clsActionListItem(clsActionListItem.enumActionCode.ac_NoAction,
                                           ml_string(1004, "VB.NET project without application framework")
                                           ))
            Dim LSFormBinding As clsActionListItem = New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddForm,
                                                                 ml_string(55, "Add the Language-Selection Form to the project."))
            LSCompName = IO.Path.GetFileName(LSTemplate)
            Dim temp As ProjectItem = Await mMLProject.GetPitAsync(LSCompName)
            If temp Is Nothing Then
                LSFormBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
            Else
                LSFormBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
            End If
            Hits.Add(LSFormBinding)

            ' Add function Main() to the project
            SubMain = RecursiveFindCodeElement("Main", vsCMElement.vsCMElementFunction, _
                                            mMLProject.Project.CodeModel.CodeElements, enumShared.DontCare, _
                                            enumScanClasses.OneLevelOnly, False, 0)
            ' Main was searched for with DontCare and OneLevelOnly. Whether it was found decides
            ' this step and the two that follow.
            Dim SubMainBinding = _
                New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddSubMain, ml_string(1005, "Add a Sub Main to the project"))
            If SubMain Is Nothing Then
                SubMainBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
            Else
                SubMainBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
            End If
            Hits.Add(SubMainBinding)

            ' Show the Language-Selection Form from Sub Main.
            Dim ShowFromSubMainBinding = _
                New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_ShowFromSubMain, _
                                      ml_string(57, "Show the Language-Selection Form from Sub Main."))
            ' Show the previous Start-up Object from Sub Main.
            Dim StartupBinding = _
                New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_StartApplication, _
                                      ml_string(59, "Show the previous Start-up Object from Sub Main."))
            ' Both follow-on steps live inside Sub Main, so without it both are Required and no
            ' text search is done.
            If SubMain Is Nothing Then
                ShowFromSubMainBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
                StartupBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
            Else
                SubMainCodeElWrap = New TextViewWrapper(SubMain.ProjectItem, False)
                Dim SubMainEditPoint = SubMain.StartPoint.CreateEditPoint()
                If SubMainEditPoint.FindPattern("frmLang.LoadSettingsAndShow") _
                    AndAlso SubMainEditPoint.Line <= SubMain.EndPoint.Line Then
                    ShowFromSubMainBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
                Else
                    ShowFromSubMainBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, _
                         ml_string(1000, "Required"))
                End If

                ' A fresh edit point is needed because the previous FindPattern may have moved
                ' this one to its match. The Application.Run search would then start partway
                ' through Sub Main or past its end.
                SubMainEditPoint = SubMain.StartPoint.CreateEditPoint()
                ' Application.Run inside Sub Main is taken to mean the previous start-up object is
                ' already launched; other ways of starting it are not recognised.
                If SubMainEditPoint.FindPattern("Application.Run") _
                    AndAlso SubMainEditPoint.Line <= SubMain.EndPoint.Line Then
                    StartupBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
                Else
                    StartupBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
                End If
            End If
            Hits.Add(ShowFromSubMainBinding)
            Hits.Add(StartupBinding)

            ' Sub Main() should be the start-up object.
            Dim SubMainStartupBinding = _
                New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_SubMainStartup, _
                                      ml_string(58, "Make Sub Main the Start-up Object."))
            ' An empty start-up object, or Sub Main in any letter case, counts as done. A value
            ' such as MyProj.Form1 makes the step Required.
            If StartupObject.IsNullOrEmpty Then
                SubMainStartupBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(1009, "Already done"))
            ElseIf String.Compare(StartupObject, "Sub Main", True) = 0 Then
                SubMainStartupBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(1009, "Already done"))
            Else
                SubMainStartupBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
            End If
            Hits.Add(SubMainStartupBinding)

            Return True
        End If

    End Function


    ''' <summary>
    ''' The C# checklist is shorter: the form, a main() function, and the call that shows the form
    ''' from it. Here the start-up object only narrows the search for main.
    ''' </summary>
    Private Async Function InitForCSAsync() As Task(Of Boolean)

        Await modGlobal.WaitABit()
        Hits.Add(New clsActionListItem(clsActionListItem.enumActionCode.ac_NoAction,
            ml_string(1011, "C# project")
            ))

        If mMLProject.SmartDeviceProject Then
            LSTemplate = _Templates.SD_CSLangSelectTemplate
        Else
            LSTemplate = _Templates.CSLangSelectTemplate
        End If

        Dim LSFormBinding As clsActionListItem = _
            New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddForm, ml_string(55, "Add the Language-Selection Form to the project."))
        LSCompName = IO.Path.GetFileName(LSTemplate)
        Dim temp As ProjectItem = Await mMLProject.GetPitAsync(LSCompName)
        If temp Is Nothing Then
            LSFormBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            LSFormBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
        End If
        Hits.Add(LSFormBinding)

        ' Unlike the VB path, this value is checked for Nothing and zero length before it is used
        ' as a class name.
        StartupObject = mMLProject.Project.Properties.Item("StartupObject").Value
        Dim theClass As CodeClass
        If Not StartupObject Is Nothing AndAlso StartupObject.Length > 0 Then
            theClass = RecursiveFindCodeElementEx(StartupObject, vsCMElement.vsCMElementClass, _
                                         mMLProject.Project.CodeModel.CodeElements)
        Else
            theClass = Nothing
        End If
        ' When the start-up object resolves to a class, main is searched for only among that
        ' class's children, so a main in another class is ignored. When it does not resolve, the
        ' whole code model is scanned.
        If Not theClass Is Nothing Then
            SubMain = RecursiveFindCodeElementInChildren("main", vsCMElement.vsCMElementFunction, _
                                                         theClass, enumShared.DontCare, enumScanClasses.Yes, False, 0)
        Else
            SubMain = RecursiveFindCodeElement("main", vsCMElement.vsCMElementFunction, _
                                                             mMLProject.Project.CodeModel.CodeElements, enumShared.DontCare, _
                                                             enumScanClasses.Yes, False, 0)
        End If

        Dim SubMainBinding = _
            New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddSubMain, _
                                  ml_string(1012, "Add a main() function to the project"))
        If SubMain Is Nothing Then
            SubMainBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            SubMainBinding.SetInitialState(clsActionListItem.enumActionState.asDone, ml_string(845, "Already present"))
        End If
        Hits.Add(SubMainBinding)

        Dim ShowFromSubMainBinding = _
             New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_ShowFromSubMain, _
                                   ml_string(1013, "Show the Language-Selection Form from the main() function"))

        If SubMain Is Nothing Then
            ShowFromSubMainBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, _
                ml_string(1000, "Required"))
        Else
            SubMainCodeElWrap = New TextViewWrapper(SubMain.ProjectItem, False)
            Dim SubMainEditPoint = SubMain.StartPoint.CreateEditPoint()
            ' This uses the same bounded search as the VB paths: a match counts only if it lies at
            ' or before main's last line.
            If SubMainEditPoint.FindPattern("frmLang.LoadSettingsAndShow") _
                AndAlso SubMainEditPoint.Line <= SubMain.EndPoint.Line Then
                ShowFromSubMainBinding.SetInitialState(clsActionListItem.enumActionState.asDone, _
                ml_string(845, "Already present"))
            Else
                ShowFromSubMainBinding.SetInitialState(clsActionListItem.enumActionState.asNotDone, _
                    ml_string(1000, "Required"))
            End If
        End If
        Hits.Add(ShowFromSubMainBinding)
        ' Both methods end every path with True; the checklist in Hits is the real output.
        Return True
    End Function

End Class
