''' <summary>
''' Control for editing the properties of a project.
''' </summary>
Friend Class ctlProjectProperties

    Private mMLProject As clsProject = Nothing

#Region "C'tor"
    ''' <summary>
    ''' Sets the texts once so the control opens in the current language, then follows later
    ''' language changes; the Disposed handler removes the same handler again.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ml_UpdateControls()

        ' From now on, whenever the language changes update the controls.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
#End Region


    ''' <summary>
    ''' Needs a project whose Project object is set, because Kind is read without a check. It stores
    ''' and binds the project, chooses the comment prefix from the project kind, and picks the tab
    ''' to show first.
    ''' </summary>
    Public Sub Init(ByVal MLProject As clsProject)

        ' Stored before the binding source gets its data source. If binding changes the
        ' satellite-DLL checkbox, its CheckedChanged handler can then already see the project and
        ' update the dependent checkbox.
        mMLProject = MLProject

        ' Data binding keeps the controls and the project properties in sync:
        ClsProjectBindingSource.DataSource = MLProject

        ' Upper-casing makes the match ignore case: a Kind written in lower case still matches the
        ' upper-case strings below.
        Select Case mMLProject.Project.Kind.ToUpper
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}" _
            , "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"

                ' Comment prefix for VB.NET
                tbCommentPrefix.Text = "'"
            Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}" _
            , "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" _
            , "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"

                ' Comment prefix for C# and C++
                tbCommentPrefix.Text = "//"
            ' Any kind not listed above ends up here.
            Case Else

                ' Debug.Fail only acts in debug builds. Release builds go straight on to the "//"
                ' default.
                Debug.Fail("This should not happen")

                ' Set default comment prefix
                tbCommentPrefix.Text = "//"

        End Select

        ' Make it consistent with other text-edit fields ..
        tbCommentPrefix.BackColor = System.Drawing.SystemColors.Window

        ' Select a useful tab.
        If Not mMLProject.ManagedCode OrElse mMLProject.CppCli Then

            ' VC++ project, MFC of Win32
            tcProjectTypes.SelectedTab = tpMFC
        Else
            ' Web is tested before WPF, so a managed project flagged as both shows the ASP tab.
            If mMLProject.WebProject Then
                tcProjectTypes.SelectedTab = tpASP

            ElseIf mMLProject.WPFProject Then
                tcProjectTypes.SelectedTab = tpWPF

            Else
                ' Assume a win-forms project:
                tcProjectTypes.SelectedTab = tpWindowsForms

            End If

        End If

    End Sub


    ''' <summary>
    ''' Update the texts of the controls to the current language.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()

        ' Each ml_string call pairs a numeric id with the text used as its default. An id can be
        ' reused for the same text, as 3899 and 3900 are for two tooltips each.
        cbCheckNamedResources.Text = ml_string(3842, "Check current usage in the project")
        cbGenerateMultiLangResx.Text = ml_string(1871, "Generate MultiLang.resx")
        Me.ToolTip1.SetToolTip(cbGenerateMultiLangResx, ml_string(3899, "Generate language specific .resx files for the original language. "))
        cbMfcPerLanguageRcFile.Text = ml_string(1655, "Use separate .rc file for each language")
        cbMfcSatelliteDlls.Text = ml_string(1481, "Use Satellite Dlls")
        cbMfcSatForOriginalLanguage.Text = ml_string(1872, "Generate satellite Dll for original language")
        chkAlwaysScanControls.Text = ml_string(397, "Always rescan UI")
        chkAlwaysScanSourceCode.Text = ml_string(388, "Always rescan source code")
        chkResxOriginalLang.Text = ml_string(1643, "Generate .resx files for original language")
        ToolTip1.SetToolTip(Me.chkResxOriginalLang, ml_string(3899, "Generate language specific .resx files for the original language. "))
        chkScanInitComp.Text = ml_string(465, "Scan controls by scanning InitializeComponent()")
        chkSupportControls.Text = ml_string(3873, "Support UI")
        Me.ToolTip1.SetToolTip(chkSupportControls, ml_string(3900, "UI and Source Code support is core functionality of Multi-Language."))
        chkSupportSourceCode.Text = ml_string(3884, "Support source code")
        Me.ToolTip1.SetToolTip(chkSupportSourceCode, ml_string(3900, "UI and Source Code support is core functionality of Multi-Language."))
        gbHtmlTextSupport.Text = ml_string(1880, "Method of translating HTML strings")
        gbRuntimeSupport.Text = ml_string(462, "Method of Runtime Support")
        gbSourceCodeOptions.Text = ml_string(1731, "Source code options")
        gbWpfSupportMode.Text = ml_string(3839, "XAML support mode")
        lblCommentTitle.Text = ml_string(444, "Comment for hidden lines")
        optUseLocalizer.Text = ml_string(3865, "Use IStringLocalizer BETA VERSION")
        optUseMlString.Text = ml_string(1733, "Use ml_string()")
        optUseNamedResources.Text = ml_string(1732, "Use named resources")
        rbAlternative.Text = ml_string(463, "Alternative Support ( via ml_UpdateControls() )")
        rbAsManaged.Text = ml_string(1568, "Handle as managed (.NET) code")
        rbAsUnmanaged.Text = ml_string(1569, "Handle as unmanaged (native) code")
        rbHtmlTextUseAspLiteral.Text = ml_string(1882, "Use ASP Literal control with local resource string")
        rbHtmlTextUseGlobalResources.Text = ml_string(1881, "Use <%= %> with global resource string")
        rbNative.Text = ml_string(464, "Visual Studio Native Support ( via InitializeComponent() )")

    End Sub

    ''' <summary>
    ''' Removing the language handler here is the counterpart of the AddHandler in the constructor.
    ''' It stops language changes from reaching a disposed control.
    ''' </summary>
    Private Sub ctlProjectProperties_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub cbMfcSatelliteDlls_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles cbMfcSatelliteDlls.CheckedChanged
        ' Before Init there is no project, so checkbox changes, for example during
        ' InitializeComponent, are ignored.
        If Me.mMLProject IsNot Nothing Then
            ' The per-language .rc option is enabled only for unmanaged code with satellite DLLs
            ' checked. For a managed project it stays disabled whatever the checkbox says. This
            ' runs only when the checkbox changes, not when Init is called.
            Me.cbMfcPerLanguageRcFile.Enabled = Not mMLProject.ManagedCode AndAlso Me.cbMfcSatelliteDlls.Checked
        End If

    End Sub 'cbMfcSatelliteDlls_CheckedChanged

End Class
