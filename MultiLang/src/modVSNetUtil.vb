Imports MultiLangUtil
Imports System.Runtime.InteropServices

Module modVSNetUtil
    'Gets the textwindow of a projectitem, opens it, if needed
    Friend Sub GetTextWindow(ByVal Pit As EnvDTE.ProjectItem, ByRef TW As EnvDTE.TextWindow, ByRef Doc As EnvDTE.Document, ByRef Wnd As EnvDTE.Window, ByRef HasText As Boolean, ByRef WasOpen As Boolean)
        Dim FName As String
        'Handles flags:
        HasText = False
        WasOpen = False
        TW = Nothing
        Doc = Nothing
        If SupportsFileCodeModel(Pit) Then
            Dim εWin As EnvDTE.Window
            HasText = True
            'Step 1:
            'Determine if the document is already open (this step takes lots of time)
            FName = Pit.FileNames(0)
            Doc = Pit.Document
            If Doc Is Nothing Then
                Try
                    ' Documents.Item throws for files that are not open, and the catch turns that
                    ' into Nothing.
                    Doc = oDte.Documents.Item(FName)
                    'See if the file is open already
                Catch
                    Doc = Nothing
                End Try
            End If
            If Doc IsNot Nothing Then
                For Each εWin In Doc.Windows
                    If TypeOf εWin.Object Is EnvDTE.TextWindow Then
                        WasOpen = True
                        Wnd = εWin
                        TW = Wnd.Object
                        Exit For
                    End If
                Next
            End If
            ' WasOpen stays False here, so the caller can tell this routine opened the window.
            If WasOpen = False Then
                'Step 2;
                'Open the document
                oDte.ExecuteCommand("File.OpenFile """ & FName & """", "")
                Doc = oDte.Documents.Item(FName)
                For Each εWin In Doc.Windows
                    If TypeOf εWin.Object Is EnvDTE.TextWindow Then
                        Wnd = εWin
                        TW = Wnd.Object
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
End Module
