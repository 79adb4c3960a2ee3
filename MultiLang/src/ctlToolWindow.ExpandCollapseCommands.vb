' Runs the tool window's expand, collapse, go-to-line and hidden-mode commands. The tree commands
' read the current tab index and act on one of three tree grids: source, resources or controls. A
' tab that matches none of these does nothing. Each command stores any exception and reports it
' after the Try block through ShowErrorAndCleanUpAsync, because Visual Basic does not allow Await
' inside a Catch block.
Option Strict On

Imports System.ComponentModel
Imports MultiLangCommon
Imports MultiLangUI
Imports MultiLangDteUtil

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region "Command Execution Methods"

    ''' <summary>
    ''' Expands every node in the grid of the active tab. Unlike the collapse and one-level
    ''' commands, it does not wait first.
    ''' </summary>
    Private Async Function Execute_Command_expand_all_items() As Task
        Dim caughtEx As Exception = Nothing
        Try
            Select Case CType(Me.UITabIndex, enumTabNumbers)
                Case enumTabNumbers.tnSource
                    Await tgvSourceGlobal.ExpandAllOnMainThreadAsync()
                Case enumTabNumbers.tnResources
                    Await tgvResourcesGlobal.ExpandAllOnMainThreadAsync()
                Case enumTabNumbers.tnControls
                    Await tgvControlsGlobal.ExpandAllOnMainThreadAsync()
            End Select
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If

    End Function

    ''' <summary>
    ''' Collapses every node in the grid of the active tab, after the same short wait the one-level
    ''' command uses.
    ''' </summary>
    Private Async Function Execute_Command_collapse_all_items() As Task
        Dim caughtEx As Exception = Nothing
        Try
            Await WaitABit() 'scroll to selected on node select
            Dim tab = CType(Me.UITabIndex, enumTabNumbers)
            Select Case tab
                Case enumTabNumbers.tnControls
                    Await tgvControlsGlobal.CollapseAllOnMainThreadAsync()
                Case enumTabNumbers.tnSource
                    Await tgvSourceGlobal.CollapseAllOnMainThreadAsync()
                Case enumTabNumbers.tnResources
                    Await tgvResourcesGlobal.CollapseAllOnMainThreadAsync()
            End Select
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

    ''' <summary>
    ''' Calls ExpandLevels(1) synchronously on the grid of the active tab. Errors are reported the
    ''' same way as in the other commands.
    ''' </summary>
    Private Async Function Execute_Command_expand_one_level() As Task
        Dim caughtEx As Exception = Nothing
        Try
            Await WaitABit() 'scroll to selected on node select
            Dim tab = CType(Me.UITabIndex, enumTabNumbers)
            Select Case tab
                Case enumTabNumbers.tnControls
                    tgvControlsGlobal.ExpandLevels(1)
                Case enumTabNumbers.tnSource
                    tgvSourceGlobal.ExpandLevels(1)
                Case enumTabNumbers.tnResources
                    tgvResourcesGlobal.ExpandLevels(1)
            End Select
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

    ''' <summary>
    ''' Passes the work to GotoLineAsync and adds only the shared error reporting.
    ''' </summary>
    Private Async Function Execute_Command_goto_line() As Task
        Dim caughtEx As Exception = Nothing
        Try
            Await GotoLineAsync()
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

    'command links
    Private Async Function Execute_Command_toggle_hidden_mode() As Task
        ' PartiallyHidden and Visible both switch to Hidden, and Hidden switches to Visible. So
        ' this command never sets PartiallyHidden.
        Dim caughtEx As Exception = Nothing
        Try
            Await WaitABit() 'the user might suddenly press something when he sees a tooltip
            Select Case HiddenModeForUI
                Case HiddenModeUI.PartiallyHidden
                    'go to hidden mode
                    Me.HiddenModeForUI = HiddenModeUI.Hidden
                Case HiddenModeUI.Hidden
                    'disable hidden mode
                    Me.HiddenModeForUI = HiddenModeUI.Visible
                Case HiddenModeUI.Visible
                    'enable hidden mode
                    Me.HiddenModeForUI = HiddenModeUI.Hidden
            End Select
            ' Raised by hand after the switch, so listeners get the new mode before the setting
            ' and the nodes are updated.
            Me.OnPropertyChanged("HiddenModeForUI")
            ' The stored flag is True only for Visible. For example, Hidden to Visible saves True,
            ' and Visible to Hidden saves False.
            AddInSettings.ShowHiddenProperties = Me.HiddenModeForUI = HiddenModeUI.Visible
            ' Applies the new mode to the tree nodes last, after the setting has been stored.
            Me.SetHiddenStateOfNodes()
        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

#End Region

End Class
