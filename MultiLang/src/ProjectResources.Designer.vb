Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class ProjectResources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MultiLang.ProjectResources", GetType(ProjectResources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set(ByVal value As Global.System.Globalization.CultureInfo)
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property AddCombo() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("AddCombo", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property AddDialog() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("AddDialog", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property AddLanguage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("AddLanguage", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property AddSwitch() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("AddSwitch", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Alternative() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Alternative", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property AlternativeIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("AlternativeIcon", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property arrow_down() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrow_down", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property arrow_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrow_left", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property arrow_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrow_right", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property arrow_up() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrow_up", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Attrib() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Attrib", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property Attribute() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Attribute", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Attribute_image() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Attribute_image", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property BackToNeutral() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("BackToNeutral", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property BingTranslator() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("BingTranslator", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to Can&apos;t create &apos;{0}&apos;. Please check if your file is not corrupted or open in another application.
    '''</summary>
    Friend Shared ReadOnly Property CanNotCreateWindow() As String
        Get
            Return ResourceManager.GetString("CanNotCreateWindow", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Case2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Case2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property CaseInsensi() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CaseInsensi", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property CaseSensi() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CaseSensi", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ChangeLanguage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ChangeLanguage", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property Checked() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Checked", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Checked_16_16_Grey() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Checked_16_16_Grey", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property CheckedLeftArrow() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("CheckedLeftArrow", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property CheckMarkSmall() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CheckMarkSmall", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property CheckMarkSmallIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("CheckMarkSmallIcon", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property cleanup() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("cleanup", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property CollapseAll() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CollapseAll", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ColumnSizeMode() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ColumnSizeMode", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property conflict_here() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("conflict_here", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property conflict_not_here() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("conflict_not_here", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Control() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Control", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Control_2005() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Control_2005", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property COPY() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("COPY", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property CopyFromCurrent() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CopyFromCurrent", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property CopyToCurrent() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CopyToCurrent", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property Crossed() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Crossed", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Database() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Database", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property DeepL_16_16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("DeepL_16_16", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property DeleteString() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("DeleteString", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Down_16_16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Down_16_16", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property duplicate() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("duplicate", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property duplicate2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("duplicate2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property duplicate3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("duplicate3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property duplicate4() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("duplicate4", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property email_attachment() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("email_attachment", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property envelope() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("envelope", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property Escape() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Escape", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Escape_image() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Escape_image", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property excel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("excel", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ExcelExport() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ExcelExport", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ExcelImport() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ExcelImport", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ExpandAll() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ExpandAll", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property filter() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("filter", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property filter_red_cross() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("filter_red_cross", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property FilterIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("FilterIcon", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property fishing() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("fishing", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property fishing1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("fishing1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property FlatTree() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("FlatTree", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Font() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Font", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Form_2005() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Form_2005", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Four() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Four", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property google() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("google", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property GotoLine() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GotoLine", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property GotoLineIcon() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("GotoLineIcon", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property GreyPlus() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("GreyPlus", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property HELP() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("HELP", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property home() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("home", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property HtmlPage_2005() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("HtmlPage_2005", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property info() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("info", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property InsertString() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("InsertString", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Interpolated_image() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Interpolated_image", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property LanguageColumns3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("LanguageColumns3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property LanguageColumns5() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("LanguageColumns5", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Mask() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Mask", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Merge() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Merge", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property MergeArrow() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MergeArrow", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property MergeTarget() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MergeTarget", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Minus() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Minus", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property moon_16_16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("moon_16_16", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property moon_16_16_unchecked() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("moon_16_16_unchecked", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property MoonSmall() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("MoonSmall", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Multilang() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Multilang", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property MultiLang1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("MultiLang1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property NoEntry_16_16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NoEntry_16_16", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property One() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("One", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property OpenLogDirectory() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("OpenLogDirectory", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property OpenLogFile() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("OpenLogFile", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property OpenOfficeCalc() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("OpenOfficeCalc", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Plus() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Plus", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property PlusMinus() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("PlusMinus", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property PlusMinus2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("PlusMinus2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Project() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Project", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ProjectDirectory() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ProjectDirectory", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ProjectProperties() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ProjectProperties", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Properties() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Properties", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property RadioButtonChecked() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("RadioButtonChecked", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property RadioButtonUnchecked() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("RadioButtonUnchecked", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property RcFileExport() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RcFileExport", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property RcFileImport() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RcFileImport", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property redcross() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("redcross", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property RedCrossSmall() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("RedCrossSmall", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Refresh() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Refresh", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property RefreshCurrent() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RefreshCurrent", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property RefreshSelected() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RefreshSelected", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property RemoveLanguage() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RemoveLanguage", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property RemoveTrans() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RemoveTrans", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Resource() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Resource", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ResourceResx() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ResourceResx", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property RuntimeSupport() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RuntimeSupport", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Search() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Search", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SearchNext() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SearchNext", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SearchPrev() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SearchPrev", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property selectall() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("selectall", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property SelectNone() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SelectNone", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property solar_eclipse_1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("solar_eclipse_1", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property solar_eclipse_2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("solar_eclipse_2", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property solar_eclipse_3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("solar_eclipse_3", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property solar_eclipse_4() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("solar_eclipse_4", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property solar_eclipse_5() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("solar_eclipse_5", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property solar_eclipse_6() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("solar_eclipse_6", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Solution() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Solution", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Source() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Source", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property speech_bubble_text() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("speech_bubble_text", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property squirrel() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("squirrel", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property stars_16_16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("stars_16_16", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property StarsSmall() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("StarsSmall", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property StraightOn() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("StraightOn", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property StringId() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("StringId", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property sun_16_16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("sun_16_16", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property sun_checked() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("sun_checked", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property sunset() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("sunset", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property SunSmall() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("SunSmall", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property switch() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("switch", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Sync_New() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Sync_New", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property test() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("test", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Three() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Three", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ToggleSelection() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ToggleSelection", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Tools() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Tools", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized string similar to MultiLang Translation Tool.
    '''</summary>
    Friend Shared ReadOnly Property ToolWindowTitle() As String
        Get
            Return ResourceManager.GetString("ToolWindowTitle", resourceCulture)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property traffic_light() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("traffic_light", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property trash() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("trash", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Tree() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Tree", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Two() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Two", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property UnChecked() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("UnChecked", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property UnChecked_16_16_Grey() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("UnChecked_16_16_Grey", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property UncheckedDisabled() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("UncheckedDisabled", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property university() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("university", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property Verbatim() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("Verbatim", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Verbatim_image() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Verbatim_image", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property Warning() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Warning", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property webconfig() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("webconfig", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property wizard() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("wizard", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property world() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("world", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property World_Grey() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("World_Grey", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Icon similar to (Icon).
    '''</summary>
    Friend Shared ReadOnly Property WrapText() As System.Drawing.Icon
        Get
            Dim obj As Object = ResourceManager.GetObject("WrapText", resourceCulture)
            Return CType(obj, System.Drawing.Icon)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property WrapText_Conflict() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("WrapText_Conflict", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property WrapText_Grey() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("WrapText_Grey", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property
End Class
