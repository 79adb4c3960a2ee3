' Handles settings-change notifications for the tool window by reinitializing it from the setup
' options, and resolves the StringID for a grid row's original text. The two settings handlers are
' Async Sub entry points, so each catches its own exceptions and reports them through
' ShowErrorAndCleanUpAsync instead of letting them escape. FindOrCreateStringIDAsync reuses an
' existing ID from the project database or creates one, and writes it back onto the row. For a new
' ID it also stores the original text under the original language and can pull in matching global
' texts.
Imports MultiLangBase
Imports System.Threading

Imports Microsoft
Imports EnvDTE
Imports EnvDTE80
Imports System.Web
Imports System.Collections.Immutable
Imports System.Windows.Forms
Imports System.Resources
Imports MultiLangOnline.OnlineApi
Imports MultiLangDteUtil
Imports MultiLangProject
Imports PlatformUI = Microsoft.VisualStudio.PlatformUI
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports MultiLangCommon
Imports MultiLangUI
Imports MultiLangDteUtil.MultiLang
Imports MultiLangProjectDatabase
Imports Microsoft.VisualStudio.Shell
Imports System.Data.SQLite
Imports MultiLangUtil
Imports System.Web.UI.WebControls
Imports MultiLangServices
Imports MetaDataUtilCLR
Imports System.ComponentModel.DataAnnotations
Imports MultiLang.KeyboardHookClass
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Net.Mail
Imports Microsoft.VisualStudio.Threading
Imports MultiLangDteUtil.Utils
Imports WizardBase

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Sub TranslationMemorySettingsChangedAsync()
        Dim exUnhandled As Exception = Nothing
        Try
            ' Switches to the main thread first, so that opening the global connection and
            ' reinitializing both run on the UI thread.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Await modGlobalDbUtil.OpenGlobalDatabaseConnectionAsync()

            Await InitAccordingToSetupOptionsAsync()
        Catch ex As Exception
            ' The exception is only stored here because VB does not allow Await inside a Catch
            ' block; it is reported after End Try.
            exUnhandled = ex
        End Try

        If exUnhandled IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exUnhandled, "Unhandled error", True)
        End If
    End Sub

    Private Async Sub SettingsChanged()
        Dim exUnhandled As Exception = Nothing
        Try
            Await InitAccordingToSetupOptionsAsync()
        Catch ex As Exception
            exUnhandled = ex
        End Try

        If exUnhandled IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exUnhandled, "Unhandled error", True)
        End If
    End Sub

    Private Async Function FindOrCreateStringIDAsync(ByVal Node As clsLanguageGridRow) As Tasks.Task(Of Boolean)
        ' Returns True with no lookup when IsTranslatableDisabled returns False for the row's node
        ' type, and leaves StringId unchanged.
        If Not IsTranslatableDisabled(Node.NodeType) Then Return True

        ' try to find text in database
        Dim MLProject = Node.MLProject
        Dim OriginalText As String = Node.OriginalText
        Node.StringId = modDbUtil.GetExistingStringIdForText(MLProject, OriginalText)
        ' A value of -1 from the lookup means no existing StringID was found for this text.
        If Node.StringId = -1 Then
            If MLProject.TranslationStore.IsReadOnly Then
                Await MultiLangServices.ErrorMessageService.ShowMessageAsync(
                    MLString.ml_string(272, "Project database is Read-Only.") & vbCrLf &
                    MLString.ml_string(273, "A new StringID cannot be created"),
                    MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1 _
                )
                ' False tells the caller that no ID was resolved, and StringId stays -1.
                Return False
            Else
                Node.StringId = Await MLProject.GetNewStringIDValueExAsync(Node.OriginalText, Nothing)
            End If

            ' If no original language is defined, the new ID gets no stored text here.
            If MLProject.OriginalLanguageDefined() Then
                Dim OrigLang = Await MLProject.OriginalLanguageAsync()
                Await MLProject.StoreTextAsync(Node.StringId, OrigLang, OriginalText, ITranslation.enumTranslationStatus.tsOriginalText)

                ' The global scan runs only after the original text has been stored under the new
                ' ID.
                If AddInSettings.GlobalDBAlwaysScan Then
                    Await FindGlobalTextsNewStringIDAsync(Node) ' Load global texts that belong to the new StringID
                End If
            End If
        End If

        Return True
    End Function

End Class
