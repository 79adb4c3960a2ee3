' Keeps the tool window's language list in step with the Language property of the active form
' designer. A change to the root component's Language selects the matching list entry, or asks the
' user whether to add the culture to the Multi-Language project. bInternalUpdate is set to True
' around each selection the code makes itself and around the question dialog. The Async Sub
' handlers store any exception and report it after the Try block.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLangCodeParser
Imports WizardBase
Imports System.ComponentModel.Design
Imports PowerCollections
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports System.Globalization
Imports MultiLangDteUtil
Imports MultiLangServices
Imports MultiLangOnline
Imports System.Reflection
Imports MultiLangBase
Imports MultiLangProjectDatabase
Imports System.Timers
Imports Microsoft.CodeAnalysis.FindSymbols
Imports Microsoft.VisualStudio.LanguageServices
Imports Microsoft.Win32
Imports MultiLangProject
Imports EnvDTE80
Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The exception is only stored inside Catch and awaited afterwards, because Visual Basic does
    ''' not allow Await inside a Catch block.
    ''' </summary>
    Private Async Sub GotoLineEv_Click_Async()
        Dim exError As Exception = Nothing
        Try
            Await GotoLineAsync()
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Sub

    Private Async Function ShowDesignerLanguageAsync(MLProject As ProjectInfoEx, ci As CultureInfo) As Task
        ' A Nothing culture, for example the designer's default language, is handled as the
        ' invariant culture.
        If ci Is Nothing Then
            ci = Globalization.CultureInfo.InvariantCulture
        End If

        ' Stays False unless some list item's culture equals ci.
        Dim complete As Boolean
        For Each cur In LanguageListItems
            If cur.CultureInfo.Equals(ci) Then
                bInternalUpdate = True
                LanguageListSelected = cur
                bInternalUpdate = False
                complete = True
                Exit For
            End If
        Next


        ' The culture is not in the language list yet, so the user is asked whether to add it.
        If Not complete Then
            bInternalUpdate = True
            Dim DLGRes = Await MultiLangServices.ErrorMessageService.ShowMessageAsync(MLString.ml_string(224, "Do you want to add") & vbCrLf &
                                                                                      ci.DisplayName & vbCrLf &
                                                                                      MLString.ml_string(225, "to the Multi-Language project?"),
                                                                                          MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            bInternalUpdate = False


            If DLGRes = DialogResult.Yes Then

                Await AddLanguageToProjectAsync(MLProject, ci)

                ' RootComponent is typed Object, so Language is written through its property
                ' descriptor once the language has been added and the window reinitialised.
                Dim codeElt As Object = iActiveDesigner.RootComponent
                Dim myProp = ComponentModel.TypeDescriptor.GetProperties(codeElt)
                myProp("Language").SetValue(codeElt, ci)
            Else
                ' If the user declines, the invariant entry is selected instead; if no entry
                ' matches, the selection stays unchanged.
                ci = Globalization.CultureInfo.InvariantCulture

                For Each cur In LanguageListItems
                    If cur.CultureInfo.Equals(ci) Then
                        bInternalUpdate = True
                        LanguageListSelected = cur
                        bInternalUpdate = False
                        Exit For
                    End If
                Next
            End If
        End If

    End Function

    Private Async Function AddLanguageToProjectAsync(MLProject As ProjectInfoEx, ci As CultureInfo) As Task
        ' Translator support is set up on the wrapper before it is stored in the project database,
        ' and the window is then reinitialised.
        Dim new_language_ext = New MyCultureInfo(ci)
        new_language_ext.InitMicrosoftTranslatorSupport()
        new_language_ext.InitGoogleTranslatorSupport()
        new_language_ext.InitDeepLTranslatorSupport()
        Await MLProject.Languages.AddToPdbAsync(new_language_ext, MLProject.TranslationStore)

        Await ReinitAfterAddingLanguageAsync(MLProject, True)
    End Function

    Private Async Sub OnComponentChanged(sender As Object, ce As ComponentChangedEventArgs)

        Dim exError As Exception = Nothing
        Try
            ' Only changes to a member named Language are handled; every other component change is
            ' ignored.
            If ce.Member IsNot Nothing AndAlso
                ce.Member.Name = "Language" Then

                Dim MLProject As ProjectInfoEx = Nothing
                If ActiveFoc IsNot Nothing Then MLProject = ActiveFoc.MLProject

                ' With Option Strict Off, NewValue is cast implicitly; a value that is not a
                ' CultureInfo throws, and the error is reported below.
                Dim ci As CultureInfo = ce.NewValue
                Await ShowDesignerLanguageAsync(MLProject, ci)
            End If
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Sub

End Class
