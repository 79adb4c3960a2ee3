' Holds the state of one designer window opened for a project item, so that Dispose can close the
' window again, saving or discarding changes, when it was not open before.
Option Explicit On
Option Strict On

Imports System.ComponentModel.Design
Imports System.Diagnostics.CodeAnalysis
Imports EnvDTE


Friend Class clsDesignerWindowInfo : Implements IDisposable

    Public Pit As ProjectItem = Nothing
    Public IDH As IDesignerHost = Nothing
    Public Doc As Document = Nothing
    Public Wnd As EnvDTE.Window = Nothing
    Public HasDesigner As Boolean = False
    ''' <summary>
    ''' When WasOpen is True, Dispose and SaveConditional leave the window alone; SaveOnClose
    ''' decides whether Dispose saves or discards changes.
    ''' </summary>
    Public WasOpen As Boolean = False
    Public SaveOnClose As Boolean = True
    Public ResxWasOpen As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Errors while closing are ignored, the references are cleared in every case, and memory use
    ''' is logged in kilobytes; for example, a working set of 52,428,800 bytes logs as 51200K.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not WasOpen AndAlso Wnd IsNot Nothing Then
            Try
                Log("Closing designer window {0}", Doc.Name)
                If SaveOnClose Then
                    Wnd.Activate()
                    Doc.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
                    Wnd.Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
                Else
                    Doc.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                    Wnd.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                End If
            Catch ex As Exception
            End Try
        End If

        Pit = Nothing
        IDH = Nothing
        Doc = Nothing
        Wnd = Nothing

        Dim CurrentProcess As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Log("Mem Usage (Phys): {0}K, (Paged): {1}K, (GC): {2}K", Math.Round(CurrentProcess.WorkingSet64 / 1024), Math.Round(CurrentProcess.PagedMemorySize64 / 1024), Math.Round(GC.GetTotalMemory(False) / 1024))
    End Sub

    ''' <summary>
    ''' Saves the document without closing it, and only for a window that was not already open.
    ''' </summary>
    Public Sub SaveConditional()
        If Not WasOpen AndAlso Wnd IsNot Nothing Then
            Wnd.Activate()
            Doc.Save()
        End If
    End Sub

End Class
