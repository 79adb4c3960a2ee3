' Deletes resource files from a Visual Studio project and changes the display font used for one
' language's text in the tool window's grids. The two deletion methods build a case-insensitive
' regex and hand it with the project's item collection to DeleteMatchRecursive. Windows Store
' projects are routed to DeleteResW instead. Any exception is captured in the Catch block and only
' awaited into an error dialog after the Try ends, because Visual Basic does not allow Await
' inside a Catch block. The font change is started from the grid context menu and reads the cell
' and language recorded from the last mouse click.
#Region "Imports directives"
Imports EnvDTE
Imports EnvDTE80
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports Microsoft.VisualStudio.OLE.Interop
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio
Imports System.Text.RegularExpressions
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.Threading
Imports System.Web
Imports System.ComponentModel.Design
Imports MultiLangProject

#End Region

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

#Region " Variables and enumerations"

#End Region


#Region "Shared procedures called in ctlToolWindow thread"

#Region "Starting and stopping processes"

    ''' <summary>
    ''' Removes every resource file in the project tree whose name fits the MultiLang naming
    ''' pattern.
    ''' </summary>
    Private Async Function DeleteMultiLangeResXAsync(MLProject As ProjectInfoEx) As Task
        Dim exError As Exception = Nothing
        Try
            ' Matches both the neutral file and culture-specific ones, for example
            ' "MultiLang.resx" and "MultiLang.fr-FR.resx". The pattern is not anchored, so it can
            ' also match inside a longer name.
            Dim Pattern As String = "MultiLang(\.[^\.]+)?\.resx"
            Dim rgxPattern As New Regex(Pattern, RegexOptions.IgnoreCase)
            DeleteMatchRecursive(rgxPattern, MLProject.Project.ProjectItems)
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await MultiLangServices.ErrorMessageService.ShowErrorDialogAsync(exError, "Unexpected error deleting ResX files.")
        End If
    End Function

    ''' <summary>
    ''' Removes the resource files for one language, identified by its IETF tag.
    ''' </summary>
    Private Async Function DeleteResXAsync(MLProject As ProjectInfoEx, IetfTag As String) As Task
        Dim exError As Exception = Nothing
        Try
            If MLProject.WindowsStoreApp Then
                DeleteResW(MLProject, IetfTag)
            Else
                ' The tag is inserted into the pattern as is. With IetfTag "de", a name such as
                ' "Form1.de.resx" matches, but "Form1.de-CH.resx" does not.
                Dim rgxPattern As New Regex(".*\." & IetfTag & "\.resx", RegexOptions.IgnoreCase)
                DeleteMatchRecursive(rgxPattern, MLProject.Project.ProjectItems)
            End If
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await MultiLangServices.ErrorMessageService.ShowErrorDialogAsync(exError, "Unexpected error deleting ResX files.")
        End If
    End Function

    ''' <summary>
    ''' Lets the user pick a new font for a language, then applies it to that language's columns in
    ''' the three grids.
    ''' </summary>
    Private Async Function ChangeFontAsync(mci As MyCultureInfo, SampleString As String) As Task
        Dim FontName As String = mci.Font.Name
        ' CInt rounds a fractional size to the nearest whole number using banker's rounding, so
        ' 10.5 becomes 10 and 11.5 becomes 12.
        Dim FontSize As Integer = CInt(mci.Font.Size)
        ' The dialog and the grid columns are WinForms UI objects, so the rest of the method must
        ' run on the main thread.
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

        Using FontForm As New frmSelectFont
            If FontForm.SelectFont(mci.CultureInfo.DisplayName, FontName, FontSize, SampleString, MLString.ml_string(293, "For use in Multi-Language for Visual Studio's grid")) = System.Windows.Forms.DialogResult.OK Then
                ' mci.Font is rebuilt from the two local variables after the dialog returns OK, so
                ' the chosen values must reach FontName and FontSize.
                mci.Font = New System.Drawing.Font(FontName, FontSize)
                ' The same font object is assigned to each matching column. Only language text
                ' columns whose tag equals this language's tag are changed.
                For Each col As DataGridViewColumn In tgvControlsGlobal.Columns
                    If TypeOf (col) Is clsDgvLanguageTextColumn Then
                        Dim dgvLanguageTextColumn As clsDgvLanguageTextColumn = CType(col, clsDgvLanguageTextColumn)
                        If dgvLanguageTextColumn.LanguageIetfTag = mci.IetfTag Then
                            dgvLanguageTextColumn.Font = mci.Font
                        End If
                    End If
                Next
                ' This repeats the column update for the source grid.
                For Each col As DataGridViewColumn In tgvSourceGlobal.Columns
                    If TypeOf (col) Is clsDgvLanguageTextColumn Then
                        Dim dgvLanguageTextColumn As clsDgvLanguageTextColumn = CType(col, clsDgvLanguageTextColumn)
                        If dgvLanguageTextColumn.LanguageIetfTag = mci.IetfTag Then
                            dgvLanguageTextColumn.Font = mci.Font
                        End If
                    End If
                Next
                ' This repeats the column update for the resources grid.
                For Each col As DataGridViewColumn In tgvResourcesGlobal.Columns
                    If TypeOf (col) Is clsDgvLanguageTextColumn Then
                        Dim dgvLanguageTextColumn As clsDgvLanguageTextColumn = CType(col, clsDgvLanguageTextColumn)
                        If dgvLanguageTextColumn.LanguageIetfTag = mci.IetfTag Then
                            dgvLanguageTextColumn.Font = mci.Font
                        End If
                    End If
                Next
            End If
        End Using
    End Function

#End Region

#End Region

#Region "Arbre de navigation ctlToolWindow"

#Region "DTE Event procedure"

#End Region


#Region "Menu commands"
    Private Async Sub cmiSetFontForLanguage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmiSetFontForLanguage.Click
        Try
            Dim CellText As String = String.Empty
            ' With no clicked cell, the font dialog gets an empty sample string.
            If Me.MouseClickCell IsNot Nothing Then
                CellText = CStr(Me.MouseClickCell.Value)
            End If
            Await ChangeFontAsync(Me.MouseClickLang, CellText)

        Catch ex As Exception
            ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
        End Try
    End Sub

#End Region

#End Region

#Region "Shared procedures"

#Region "Grid view"

#End Region

#End Region
End Class
