' Lets the user enter a regular expression, choose an action (hide, show, select or deselect) and
' what to compare against, then hands these back through the ByRef arguments of ShowFilterDialog.
' The previous choices are read from a registry key under the current user and written back after
' OK. Up to 50 recent expressions are kept in a subkey as values RegEx000 onward, newest first.
' The "full string only" box is applied by wrapping the expression in ^ and $ on output, and by
' stripping those anchors when a stored entry is recalled. Captions are refreshed at construction
' and on every language change until the form is disposed.
Option Strict Off
Option Explicit On
Imports MultiLangProject.Filter
Imports System.Text.RegularExpressions
Imports MultiLangCodeParser
Imports MultiLangBase
Imports MultiLangServices

Partial Friend Class frmHideByRegEx

    ''' <summary>
    ''' Set while SetRegExString changes the combo text, so that cboRegEx_SelectedIndexChanged
    ''' ignores changes made by code rather than by the user.
    ''' </summary>
    Private bInternalUpdate As Boolean = False

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Captions are set once here; the LanguageChanged subscription below keeps them current
        ' afterwards.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The Disposed handler removes this subscription, so the event stops calling into a closed
        ' form.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
	End Sub

    ''' <summary>
    ''' Action and ComparedToWhat are overwritten with the stored settings even when the dialog is
    ''' cancelled. RegExString, CaseSensitive and Prompted are assigned only on OK.
    ''' </summary>
    Public Function ShowFilterDialog (ByRef RegExString As String,  ByRef Action As enumFilterAction, ByRef CaseSensitive As Boolean, ByRef Prompted As Boolean, ByRef ComparedToWhat As enumSearchOption) As System.Windows.Forms.DialogResult
        Dim Res As System.Windows.Forms.DialogResult
        ' CreateSubKey opens the key or creates it, so the first run works and each GetValue below
        ' falls back to its default.
        Dim rkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AddInSettings.RegKeySettings)

        'Set currently used settings
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        ' Option Strict Off lets the stored number convert to the enum here. A value outside the
        ' four cases leaves no action button checked.
        Action = rkey.GetValue("FilterAction",enumFilterAction.faHide)
        Select Case Action
            Case enumFilterAction.faHide
                optHide.Checked = True
            Case enumFilterAction.faShow
                optShow.Checked = True
            Case enumFilterAction.faSelect
                optSelect.Checked = True
            Case enumFilterAction.faDeselect
                optUnselect.Checked = True
        End Select
        chkCaseSensitive.Checked = rkey.GetValue("FilterCaseSensitive",False) 
        chkPrompted.Checked = rkey.GetValue("FilterPrompted",True)
        ComparedToWhat = rkey.GetValue("FilterCompareTo",enumSearchOption.soStringOnly)
        Select Case ComparedToWhat
            Case enumSearchOption.soStringOnly
                optString.Checked = True
            Case enumSearchOption.soFullCodeLine
                optCodeLine.Checked = True
        End Select
        ' Fills the combo with the recent list and shows the newest entry, setting chkFullString
        ' from its anchors.
        LoadStrings() 'Load recently updated strings from the registry

        Res = ShowDialog(controlToolWindow)
        If Res = System.Windows.Forms.DialogResult.OK Then
            'Get new settings
            If chkFullString.Checked Then
                ' With "full string only" checked, the text is returned anchored, for example abc
                ' becomes ^abc$.
                RegExstring = FullStringRegEx(cboRegEx.Text)
            Else
                RegExstring = cboRegEx.Text
            End If
            If optHide.Checked Then
                Action = enumFilterAction.faHide
            ElseIf optShow.Checked Then
                Action = enumFilterAction.faShow
            ElseIf optSelect.Checked Then
                Action = enumFilterAction.faSelect
            ElseIf optUnselect.Checked Then
                Action = enumFilterAction.faDeselect
            End If
            CaseSensitive = chkCaseSensitive.Checked
            Prompted = chkPrompted.Checked
            If optString.Checked Then
                ComparedToWhat = enumSearchOption.soStringOnly
            Else
                ComparedToWhat = enumSearchOption.soFullCodeLine
            End If
            ' The returned string, anchors included, becomes the newest recent entry.
            StoreStrings (RegExstring) 'Store recently updated strings in the registry
            'Save used settings
            rkey.SetValue("FilterAction", CLng(Action)) 
            rkey.SetValue("FilterCaseSensitive", CLng(CaseSensitive)) 
            rkey.SetValue("FilterPrompted", CLng(Prompted)) 
            rkey.SetValue("FilterCompareTo", CLng(ComparedToWhat))
        End If
        rkey.Close()
        return Res
	End Function

    Private ReadOnly Property RegExRegKey As String
        Get
            Return AddInSettings.RegKeySettings & "\RecentRegEx"
        End Get
    End Property

    Private Sub cboRegEx_Click(sender As Object, e As EventArgs) Handles cboRegEx.Click
    End Sub

    ''' <summary>
    ''' Reads RegEx000 to RegEx049 in order and stops at the first missing value, so a gap hides
    ''' every later entry.
    ''' </summary>
    Private Sub LoadStrings()
        Dim subkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegExRegKey)
        Dim Index As Integer
        Dim Value As String

        For Index = 0 To 49
            Value = subkey.GetValue(KeyString(Index))
            If Value Is Nothing Then
                Exit For
            Else
                cboRegEx.Items.Add(Value)
            End If
        Next
        If cboRegEx.Items.Count > 0 Then
            ' Item 0 is the newest expression, saved first by StoreStrings.
            SetRegExString(cboRegEx.Items(0))
        End If
        subkey.Close()
    End Sub

    ''' <summary>
    ''' Rewrites the whole recent list: the new string goes first, then the combo items in their
    ''' current order, skipping empty items and exact copies of the new string, up to 50. For
    ''' example, items a, b, c with new string b give RegEx000=b, RegEx001=a, RegEx002=c.
    ''' </summary>
    Private Sub StoreStrings(NewString As String)
        Dim Subkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegExRegKey)
        Dim Index As Integer
        Dim TestIndex As Integer
        Dim Value As String
        Dim OldKey As String

        ' Clearing every value first keeps no stale higher-numbered entry when the list gets
        ' shorter.
        For Each OldKey In Subkey.GetValueNames()
            Subkey.DeleteValue(OldKey)
        Next

        'Remember the new string
        Index = 0
        Subkey.SetValue(KeyString(Index),NewString)
        Index = Index + 1

        For TestIndex = 0 To cboRegEx.Items.Count - 1
            Value = cboRegEx.Items(TestIndex)
            If Not String.IsNullOrEmpty(Value) Then
                If Value <> NewString Then
                    Subkey.SetValue (KeyString(Index), Value)
                    Index = Index + 1
                    ' Caps the list at RegEx049, the same limit LoadStrings reads.
                    If Index >= 50 Then Exit For
                End If
            End If
        Next
        Subkey.Close()
    End Sub

    Private Function KeyString (Index As Integer) As String
        Dim Key As String

        ' Zero-pads to three digits, so 7 gives RegEx007.
        Key = "RegEx" & Format(Index,"000")
        Return Key
    End Function

    ''' <summary>
    ''' Adds ^ and $ only where missing. Empty input gives ^$, matching only an empty string. For
    ''' abc, i starts at 2; prepending gives ^abc and i becomes 3, which still points at the last
    ''' character, c, so $ is appended.
    ''' </summary>
    Private Function FullStringRegEx(RegExString As String) As String
        Dim Res As String
        Dim i As Integer

        If String.IsNullOrEmpty(RegExString) Then
            Return "^$"
        Else
            Res = RegExString
            i = Res.Length - 1
            If Res.Chars(0) <> "^"c Then
                Res = "^" & Res
                i = i + 1
            End If
            If Res.Chars(i) <> "$"c Then
                Res = Res & "$"
            End If
            Return Res
        End If
    End Function

    Private Function CheckFullString(ByRef RegExString As String) As Boolean
        ' Requires at least two characters, so a lone ^ or $ is not treated as anchored. For
        ' example, ^abc$ becomes abc and ^$ becomes an empty string; both return True.
        If RegExString.Length >= 2 AndAlso RegExString.Chars(0) = "^"c AndAlso RegExString.Chars(RegExString.Length - 1) = "$"c Then
            RegExString = RegExString.Substring(1,RegExString.Length - 2)
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub cboRegEx_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboRegEx.SelectedIndexChanged
        Dim Index As Integer

        If bInternalUpdate Then Exit Sub

        Index = cboRegEx.SelectedIndex
        If Index <> -1 Then
            SetRegExString(cboRegEx.Items(Index))
        End If
    End Sub

    ''' <summary>
    ''' Shows the expression without its anchors and records them in the checkbox, so OK re-adds
    ''' them through FullStringRegEx.
    ''' </summary>
    Private Sub SetRegExString(RegExString As String)
        bInternalUpdate = True
        chkFullString.Checked = CheckFullString(RegExstring)
        cboRegEx.Text = RegExString
        bInternalUpdate = False
    End Sub


    Private Sub cmdHelp_Click(sender As Object, e As EventArgs) Handles cmdHelp.Click
        Try
            ' A failure to open help is shown in an error dialog instead of escaping the click
            ' handler.
            Help.ShowHelp(Me, AddInSettings.HelpFileName,HelpProvider1.GetHelpKeyword(Me))
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    ''' <summary>
    ''' Runs at construction and on each LanguageChanged event, so a caption must be set here to
    ''' follow a language switch on an open form.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text=ml_string(767, "Filter using regular expressions")
        chkCaseSensitive.Text=ml_string(183, "Case Sensitive")
        chkFullString.Text=ml_string(186, "Full string only")
        chkPrompted.Text=ml_string(765, "Prompted")
        cmdCancel.Text=ml_string(43, "Cancel")
        cmdHelp.Text=ml_string(44, "Help")
        cmdOK.Text=ml_string(169, "Search")
        frameAction.Text=ml_string(1237, "Action")
        frameSearch.Text=ml_string(762, "Compare to")
        lblRegExCaption.Text=ml_string(756, "Search string using regular expressions")
        optCodeLine.Text=ml_string(764, "Source code line")
        optHide.Text=ml_string(761, "HIDE the source code string ")
        optSelect.Text=ml_string(759, "SELECT string for translation")
        optShow.Text=ml_string(760, "SHOW the source code string")
        optString.Text=ml_string(763, "String only")
        optUnselect.Text=ml_string(758, "DESELECT string for translaton")
    End Sub

    Private Sub frmHideByRegEx_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
