' Scans one designer-hosted form or control and fills its node in the controls tree. It first
' checks the host and document, then reads the bracket characters from the code-model language. It
' reads invariant-culture resources when the root is localizable and set to a specific culture,
' and copies string translations from each non-original language's resx. Each component in the
' designer container is then named, scoped and passed to AddPropertyNodesAsync, which adds
' property nodes under ComponentNode. Duplicates are removed, resx translations are attached to
' each property node by resource name, progress is completed to ten steps and required resources
' are marked.
Option Explicit On

Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports EnvDTE
Imports MultiLangProject
Imports MultiLangServices
Imports Prodige.Drawing
Imports TreeGridViewVirtual

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' When ScanResourceNames is True, a new component node is built with NewComponentNode instead
    ''' of reusing the existing node under RootNodeControls. The flag is also copied into the scan
    ''' info that AddPropertyNodesAsync receives.
    ''' </summary>
    Private Async Function ScanControlsSingleComponentAsync(foc As clsFormOrControl, oHost As IDesignerHost, oDoc As EnvDTE.Document,
                                                            Optional ScanResourceNames As Boolean = False) As Task
        Dim pit As EnvDTE.ProjectItem

        Dim oCompObject As Object
        Dim strCompName As String
        Dim strCompNameDotted As String
        Dim cControlsScanInfo As typeControlsScanInfo
        Dim ComponentNode As clsLanguageGridRow

        Dim ErrMessage As String

        ' Checks run in order and the first missing object sets the message. The scan is then only
        ' logged and abandoned, with no dialog.
        ErrMessage = Nothing
        pit = foc.MainPit
        Dim mlProject = foc.MLProject
        If pit Is Nothing Then
            ErrMessage = "Pit is Nothing"
        ElseIf oHost Is Nothing Then
            ErrMessage = "oHost is Nothing"
        ElseIf oDoc Is Nothing Then
            ErrMessage = "oDoc is Nothing"
        ElseIf pit.FileCodeModel Is Nothing Then
            ErrMessage = "Pit.FileCodeModel is Nothing"
        ElseIf oHost.RootComponent Is Nothing Then
            ErrMessage = "oHost.RootComponent is Nothing"
        ElseIf oHost.Container Is Nothing Then
            ErrMessage = "oHost.Container is Nothing"
        ElseIf oHost.Container.Components Is Nothing Then
            ErrMessage = "oHost.Container.Components is Nothing"
        End If

        If ErrMessage IsNot Nothing Then
            Log("ScanControlsSingleComponent(): " & ErrMessage)
            Exit Function
        Else
            ErrMessage = "Unhandled Error"
        End If

        ' Exceptions are stored and the dialog is awaited after the Try block, because Visual
        ' Basic does not allow Await inside a Catch block.
        Dim exUnhandled As Exception = Nothing

        Try
            '*** Initialize Structure for finding Controls
            '
            Log("ScanControlsSingleComponent() for " & foc.InternalName)

            Dim sCodeLanguage As String = pit.FileCodeModel.Language
            ' Each recognized code-model language GUID picks the bracket pair stored in the scan
            ' info. Any other GUID leaves both bracket fields at their default value.
            Select Case sCodeLanguage
                Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
                    cControlsScanInfo.LeftBracket = "("c
                    cControlsScanInfo.RightBracket = ")"c
                Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}"
                    cControlsScanInfo.LeftBracket = "["c
                    cControlsScanInfo.RightBracket = "]"c
                Case "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
                    cControlsScanInfo.LeftBracket = "["c
                    cControlsScanInfo.RightBracket = "]"c
            End Select

            cControlsScanInfo.ResSet = Nothing
            cControlsScanInfo.ScanResourceNames = ScanResourceNames

            Dim ex1 As Exception = Nothing

            Try
                If (RootIsFormControlWebPage(oHost)) Then
                    Dim RootComponent As Object = oHost.RootComponent
                    ' If the root has no Localizable or Language property, the indexer yields
                    ' Nothing. GetValue then throws NullReferenceException, which the handler
                    ' below only logs.
                    If CBool(TypeDescriptor.GetProperties(RootComponent)("Localizable").GetValue(RootComponent)) Then
                        Dim ci As CultureInfo = TryCast(TypeDescriptor.GetProperties(RootComponent)("Language").GetValue(RootComponent), CultureInfo)
                        ' ResSet stays Nothing unless the designer is editing a specific culture
                        ' other than the invariant one. In that case the invariant-culture
                        ' resources are read through the host's IResourceService.
                        If ci IsNot Nothing AndAlso ci IsNot CultureInfo.InvariantCulture Then
                            Dim rr As IResourceReader = DirectCast(
                                oHost.GetService(GetType(IResourceService)),
                                IResourceService).
                                GetResourceReader(CultureInfo.InvariantCulture)
                            Dim rs As ResourceSet = New ResourceSet(rr)
                            cControlsScanInfo.ResSet = rs
                        End If
                    End If
                End If

            Catch ex As NullReferenceException
                Log("NullReferenceException reading Localizable or Language property")
            Catch ex As Exception
                ex1 = ex
            End Try

            ' Any other failure is shown after the Try block, and the scan still continues without
            ' ResSet.
            If ex1 IsNot Nothing Then
                Await ErrorMessageService.ShowErrorDialogAsync(ex1, "Error reading Localizable or Language property")
            End If

            Dim sPath As String = foc.MainFile.FullPath
            ' The resx base path is the main file's path without its extension, so Forms\Form1.vb
            ' gives Forms\Form1. OpenResourceSet receives this base path for each language.
            Dim sResxPath As String = Path.Combine(Path.GetDirectoryName(sPath),
                                    Path.GetFileNameWithoutExtension(sPath))
            cControlsScanInfo.TranslationsFromResx = New Dictionary(Of String, Dictionary(Of String, String))
            ' The original language is skipped. Only languages whose resource set opens get an
            ' entry keyed by IetfTag, so later lookups must check ContainsKey first.
            For Each Lang As MyCultureInfo In mlProject.Languages
                If Lang.IetfTag = mlProject.OriginalIetfTag Then
                    Continue For
                End If
                Lang.OpenResourceSet(sResxPath, mlProject.TypeResolver)
                If Lang.ResourceSet IsNot Nothing Then
                    Dim TranslationsFromResx As New Dictionary(Of String, String)
                    cControlsScanInfo.TranslationsFromResx.Add(Lang.IetfTag, TranslationsFromResx)
                    For Each Entry As DictionaryEntry In Lang.ResourceSet
                        ' Only string values are kept, and keys starting with ">>" are skipped. In
                        ' WinForms resx files those keys hold designer metadata rather than
                        ' translatable text.
                        If (TypeOf Entry.Value Is String) AndAlso
                            Not Entry.Key.StartsWith(">>") Then
                            TranslationsFromResx.Add(Entry.Key.ToString(), Entry.Value.ToString())
                        End If
                    Next
                    ' Each resource set is closed as soon as its strings are copied into the
                    ' dictionary.
                    Lang.CloseResourceSet()
                End If
            Next

            If ScanResourceNames Then
                ComponentNode = clsLanguageGridRow.NewComponentNode(mlProject, foc.MainFile)
            Else

                ' The existing node for this file is reused, or an empty one is created, and then
                ' collapsed on the main thread before scanning refills it.
                ComponentNode = FindOrCreateEmptyComponentNode(mlProject.RootNodeControls.Nodes, foc.MainFile)
                SetComponentNodeImageControls(ComponentNode, foc.BaseClassName)

                Await modGlobal.CollapseOnMainThreadAsync(ComponentNode)
            End If

            '*** Scan all Components in this Form or UserControl
            '
            Dim allComponents As New List(Of Object)
            ' The count is read once. If the container shrinks during the scan, the indexer throws
            ' ArgumentOutOfRangeException and the loop ends early.
            Dim nComponents As Integer = oHost.Container.Components.Count
            Dim numProgressUpdates As Integer = 0
            ' The progress bar gets ten increments per scanned file, spread evenly over the
            ' components.
            Const numProgressUpdatesExpected As Integer = 10
            For i = 0 To nComponents - 1
                '*** Get basic Component info
                '
                Try
                    oCompObject = oHost.Container.Components(i)

                Catch ex As ArgumentOutOfRangeException
                    Log($"oHost.Container.Components({i}) generates ArgumentOutOfRangeException, Count = {nComponents}")
                    Exit For
                End Try

                ' Skipped components jump to ComponentScanCompletion so that progress still
                ' advances for them.
                If oCompObject Is Nothing Then
                    Log("oHost.Container.Components({0}) Is Nothing", i)
                    GoTo ComponentScanCompletion
                End If

                Dim sObjectType As String = oCompObject.GetType.ToString
                ' Only IComponent objects and Element objects are scanned; every other object is
                ' skipped.
                If Not TypeOf oCompObject Is IComponent AndAlso
                    Not TypeOf oCompObject Is Element Then
                    GoTo ComponentScanCompletion
                End If

                ' This fallback name is kept when the component has no Site.
                strCompName = MLString.ml_string(834, "Unknown")
                If TypeOf oCompObject Is IComponent Then
                    Dim comp = DirectCast(oCompObject, IComponent)
                    If comp Is Nothing Then
                        Log("(IComponent)CompObject Is Nothing")
                    Else
                        If comp.Site Is Nothing Then
                            Log("((IComponent)CompObject).Site Is Nothing")
                        Else
                            strCompName = comp.Site.Name
                        End If
                    End If
                ElseIf TypeOf oCompObject Is Element Then
                    Dim E = DirectCast(oCompObject, Element)
                    If E Is Nothing Then
                        Log("(Prodige.Drawing.Element)CompObject Is Nothing")
                    ElseIf E.Site Is Nothing Then
                        Log("((Prodige.Drawing.Element)CompObject).Site Is Nothing")
                    Else
                        strCompName = E.Site.Name
                    End If
                End If

                If modGlobal.AddInSettings.ShowDetailedProgress Then
                    ProgressBarService.GetService().ProgressText = $"{foc.InternalName} - {strCompName}"
                End If

                strCompNameDotted = strCompName & "."

                '*** Scan all non Ignored Properties of this Component
                '
                Dim strCompScopedCode As String
                Dim cScanScope As Char

                ' The root component is addressed as "$this" with scope 'A'. Any other component
                ' uses its site name and scope 'B', so a button sited as btnOk gets the prefix
                ' "btnOk.".
                If oCompObject Is oHost.RootComponent Then
                    strCompScopedCode = "$this"
                Else
                    strCompScopedCode = strCompName
                End If
                If oCompObject Is oHost.RootComponent Then
                    cScanScope = "A"c
                Else
                    cScanScope = "B"c
                End If

                Dim strCodeRefPrefix As String = strCompScopedCode & "."

                ' The prefix check ignores case, and these flags are only ever set to True here,
                ' never cleared.
                If (sObjectType.StartsWith("Infragistics", True, Nothing)) Then
                    mlProject.UsesInfragistics = True
                End If

                If (sObjectType.StartsWith("Telerik", True, Nothing)) Then
                    mlProject.UsesTelerik = True
                End If

                ' allComponents is shared by every call in this loop, so AddPropertyNodesAsync
                ' sees what earlier components added. It is cleared after the loop.
                Await AddPropertyNodesAsync(allComponents, strCompNameDotted, foc.BaseClassName,
                                            ComponentNode, oCompObject, foc, strCompScopedCode & ".",
                                            cScanScope, strCodeRefPrefix, cControlsScanInfo)

ComponentScanCompletion:
                ' With 4 components: i=0 gives 2.5, floored to 2 increments; i=1 gives 5, so 3
                ' more; i=2 gives 7.5 (2 more); i=3 gives 10 (3 more). That totals ten.
                Dim progress = (CDbl((i + 1) * (numProgressUpdatesExpected))) / nComponents
                While numProgressUpdates < Math.Floor(progress)
                    numProgressUpdates += 1
                    modProgress.IncrementProgressBar()
                End While

            Next i

            allComponents.Clear()
            allComponents = Nothing

            Dim ex2 As Exception = Nothing
            Try
                ' A failure here is reported in a dialog but does not stop the translation and
                ' marking steps that follow.
                RemoveDuplicateProperties(ComponentNode)
            Catch ex3 As Exception
                ex2 = ex3
            End Try
            If (ex2 IsNot Nothing) Then
                Await ErrorMessageService.ShowErrorDialogAsync(ex2, "Error removing duplicate properties")
            End If

            ' Each clsControlsNode child gets a fresh OriginalTexts map from IetfTag to the resx
            ' string whose key equals its ResourceName. Languages without a resx, and names
            ' missing from it, are left out, and other child types are skipped.
            For Each vNode As Object In ComponentNode.Nodes
                Dim PropertyNode As clsControlsNode
                PropertyNode = TryCast(vNode, clsControlsNode)
                If PropertyNode Is Nothing Then
                    Continue For

                End If
                PropertyNode.OriginalTexts = New Dictionary(Of String, String)
                For Each Lang As MyCultureInfo In mlProject.Languages
                    If Lang.IetfTag = mlProject.OriginalIetfTag Then
                        Continue For
                    End If
                    If cControlsScanInfo.TranslationsFromResx.ContainsKey(Lang.IetfTag) Then
                        Dim TranslationsFromResx As Dictionary(Of String, String)
                        TranslationsFromResx = cControlsScanInfo.TranslationsFromResx(Lang.IetfTag)
                        If TranslationsFromResx.ContainsKey(PropertyNode.ResourceName) Then
                            PropertyNode.OriginalTexts.Add(Lang.IetfTag, TranslationsFromResx(PropertyNode.ResourceName))
                        End If
                    End If
                Next
            Next

            '*** Show the ScanControls() scan result
            '
            ' Make sure Progress Bar is complete
            While numProgressUpdates < 10
                ' This completes the ten steps when the loop ended early through Exit For or when
                ' the container had no components.
                numProgressUpdates += 1
                modProgress.IncrementProgressBar()
            End While

            '*** Expand TreeView depending on User Preferences
            '
            tgvControlsGlobal.ShowHiddenNodes = modGlobal.AddInSettings.ShowHiddenProperties
            ' Runs last, after OriginalTexts are filled and hidden-node visibility is set from the
            ' user setting.
            MarkRequiredResourcesLocal(mlProject, foc, False)

        Catch ex As Exception

            exUnhandled = ex

        End Try

        ' Anything thrown after the initial checks ends up here and is shown as a single dialog
        ' once the Try block has finished.
        If exUnhandled IsNot Nothing Then
            Await ErrorMessageService.ShowErrorDialogAsync(exUnhandled, "Unhandled error")
        End If
    End Function

End Class
