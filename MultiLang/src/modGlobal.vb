Imports System.ComponentModel
Imports System.Security.Permissions
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Threading
Imports MultiLangBase
Imports MultiLangCodeParser.Html
Imports MultiLangCodeParser.Xaml
Imports MultiLangCommon
Imports MultiLangDteUtil.ExtensionMethodsDTE
Imports MultiLangProject
Imports MultiLangProject.ProjectInfoExtensions
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangOnline
Imports System.Globalization
Imports System.Resources
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports MultiLangDteUtil
Imports EnvDTE, EnvDTE80
Imports TreeGridViewVirtual
Imports System.Threading
Imports MultiLangUtil

Module modGlobal
    Friend Const UnlicensedGlobalDatabaseLimit As Integer = 50
    Friend Const UnlicensedTotalTranslationLimit As Integer = 100

    Friend Const MicrosoftTranslatorAppID As String = "YOUR_MICROSOFT_TRANSLATOR_APP_ID"
    Friend Const MicrosoftTranslatorClientID As String = "YOUR_MICROSOFT_TRANSLATOR_CLIENT_ID"
    Friend Const MicrosoftTranslatorClientSecret As String = "YOUR_MICROSOFT_TRANSLATOR_CLIENT_SECRET"

    Friend HtmlParser As New clsHtmlParser
    Friend XamlParser As New clsXamlParser
    Friend controlToolWindow As ctlToolWindow
    Friend LogService As LoggingService
    Friend oDte As DTE
    Friend oDte2 As DTE2

    Friend SolutionLevelTS As ITranslationStore

    Friend AddInSettings As clsAddInSettings
    Friend GeneralSettings As GeneralOptions
    Friend TranslationMemorySettings As TranslationMemoryOptions
    Friend WindowsFormsSettings As WindowsFormsOptions
    Friend WebProjectSettings As WebProjectOptions
    Friend WPFProjectSettings As WPFProjectOptions
    Friend CppMfcSettings As CppMfcOptions
    Friend ActiveProjects As List(Of ProjectInfoEx)
    Friend ActiveLanguages As MyCultureInfoCollection
    Friend SearchInfo As clsSearchInfo
    Friend CopyInfo As typeCopyInfo
    Friend MultiUseInfo As typeMultipleUsageInfo

    ''' <summary>
    ''' The defaults match the ccDefault case of GetTextEditorColours, which replaces them
    ''' according to AddInSettings.ColourConfig.
    ''' </summary>
    Friend PlainTextForeground As Color = SystemColors.WindowText
    Friend PlainTextBackground As Color = SystemColors.Window
    Friend SelectedTextForeground As Color = SystemColors.HighlightText
    Friend SelectedTextBackground As Color = SystemColors.Highlight
    Friend FallbackForeground As Color = Color.DarkGray
    Friend FallbackBackground As Color = SystemColors.Window
    Friend NotSelectedForeground As Color = Color.DimGray
    Friend NotSelectedBackground As Color = Color.Gainsboro

    Friend LocalizableAttributeType As Type = GetType(LocalizableAttribute)

    Friend gdb As IGlobalDatabase
    Friend spProgressGlobal As SmoothProgress
    Friend tgvControlsGlobal As TreeGridView
    Friend tgvSourceGlobal As TreeGridView
    Friend tgvResourcesGlobal As TreeGridView
    Friend gCommentCol As Integer
    Friend MTWrapper As ITranslatorService
    Friend GTWrapper As ITranslatorService
    Friend DLWrapper As ITranslatorService

    Friend GoogleInformationShown As Boolean = False
    Friend MLHideInformationShown As Boolean = False

    ''' <summary>
    ''' Shared by every caller of WaitABit; it stays Nothing until the first call.
    ''' </summary>
    Private TimeSlice As Stopwatch = Nothing

    Friend CharactersInGenericClassName() As Char = {"<"c, "("c}

    Friend Function IsEnabled(NodeType As enumNodeType) As Boolean
        ' The enabled bit alone is not enough; the node must also be translatable.
        Return (NodeType And enumNodeType.ntMaskEnabled) <> 0 AndAlso (NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0
    End Function

    Friend Function IsNotEnabled(NodeType As enumNodeType) As Boolean
        ' Tests only the enabled bit, so this is not the negation of IsEnabled. A node that is
        ' enabled but not translatable is false for both.
        Return Not ((NodeType And enumNodeType.ntMaskEnabled) <> 0)
    End Function

    ''' <summary>
    ''' Returns a copy with the bit set and leaves the argument unchanged, unlike SetEnabled.
    ''' </summary>
    Friend Function Enabled(NodeType As enumNodeType) As enumNodeType
        Return NodeType Or enumNodeType.ntMaskEnabled
    End Function

    Friend Sub SetEnabled(ByRef NodeType As enumNodeType)
        NodeType = NodeType Or enumNodeType.ntMaskEnabled
    End Sub

    Friend Sub ClearEnabled(ByRef NodeType As enumNodeType)
        NodeType = NodeType And Not enumNodeType.ntMaskEnabled
    End Sub

    Friend Sub ModifyEnabled(ByRef NodeType As enumNodeType, NewValue As Boolean)
        If NewValue Then
            SetEnabled(NodeType)
        Else
            ClearEnabled(NodeType)
        End If
    End Sub

    Friend Function IsRequired(NodeType As enumNodeType) As Boolean
        ' All three bits are needed: enabled, translatable and required.
        Return (NodeType And enumNodeType.ntMaskEnabled) <> 0 _
            AndAlso (NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0 _
            AndAlso (NodeType And enumNodeType.ntMaskRequired) <> 0
    End Function

    Friend Function IsOptionalTranslation(NodeType As enumNodeType) As Boolean
        ' The enabled bit is not examined; IsOptionalEnabledTranslation adds that test.
        Return (NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0 AndAlso (NodeType And enumNodeType.ntMaskRequired) = 0
    End Function

    Friend Function IsOptionalEnabledTranslation(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskEnabled) <> 0 _
            AndAlso (NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0 _
            AndAlso (NodeType And enumNodeType.ntMaskRequired) = 0
    End Function

    Friend Function IsTranslatable(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0
    End Function

    Friend Function IsNotTranslatable(NodeType As enumNodeType) As Boolean
        Return Not ((NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0)
    End Function

    Friend Function IsTranslatableDisabled(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0 AndAlso (NodeType And enumNodeType.ntMaskEnabled) = 0
    End Function

    Friend Function IsSourceCode(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskSource) <> 0
    End Function

    Friend Function IsSourceCodeInclRazor(NodeType As enumNodeType) As Boolean
        ' Razor code strings count as source code even without the source bit, enabled or not,
        ' because only the basic type is compared.
        Return (NodeType And enumNodeType.ntMaskSource) <> 0 OrElse IsSameBasicType(NodeType, enumNodeType.ntRazorCodeStringEnabled)
    End Function

    Friend Function IsControls(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskControls) <> 0
    End Function

    Friend Function IsAsp(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskAsp) <> 0
    End Function

    Friend Function IsRazor(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskRazor) <> 0
    End Function

    Friend Function IsRazorHtml(NodeType As enumNodeType) As Boolean
        ' Only the basic type is compared, so enabled and disabled Razor HTML strings both
        ' match.
        Return IsSameBasicType(NodeType, enumNodeType.ntRazorHtmlStringDisabled)
    End Function

    Friend Function IsRazorSourceCode(NodeType As enumNodeType) As Boolean
        ' Only the basic type is compared, so enabled and disabled Razor code strings both
        ' match.
        Return IsSameBasicType(NodeType, enumNodeType.ntRazorCodeStringDisabled)
    End Function

    Friend Function IsAdditionalResources(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskAdditionalResources) <> 0
    End Function

    Friend Function IsAttribute(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskAttribute) <> 0
    End Function

    Friend Function IsDisplayAttribute(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskDisplayAttribute) <> 0
    End Function

    Friend Sub SetDisplayAttribute(ByRef NodeType As enumNodeType)
        NodeType = NodeType Or enumNodeType.ntMaskDisplayAttribute
    End Sub

    Friend Function IsValidationAttribute(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskValidationAttribute) <> 0
    End Function

    Friend Sub SetValidationAttribute(ByRef NodeType As enumNodeType)
        NodeType = NodeType Or enumNodeType.ntMaskValidationAttribute
    End Sub

    Friend Function IsAspScript(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskAspScript) <> 0
    End Function

    Friend Function IsControlsTab(NodeType As enumNodeType) As Boolean
        ' Any bit shared with the literal mask counts as a match.
        Return (NodeType And CType(155648, enumNodeType)) <> 0
    End Function

    Friend Function IsSourceTab(NodeType As enumNodeType) As Boolean
        ' Any bit shared with the literal mask counts as a match.
        Return (NodeType And CType(528384, enumNodeType)) <> 0
    End Function

    Friend Function IsNamedResource(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskNamedResource) <> 0
    End Function

    Friend Sub SetNamedResource(ByRef NodeType As enumNodeType)
        NodeType = NodeType Or enumNodeType.ntMaskNamedResource
    End Sub

    Friend Sub ClearNamedResource(ByRef NodeType As enumNodeType)
        NodeType = NodeType And Not enumNodeType.ntMaskNamedResource
    End Sub

    Friend Function IsCppDefine(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskCppDefine) <> 0
    End Function

    Friend Sub SetCppDefine(ByRef NodeType As enumNodeType)
        NodeType = NodeType Or enumNodeType.ntMaskCppDefine
    End Sub

    Friend Sub ClearCppDefine(ByRef NodeType As enumNodeType)
        NodeType = NodeType And Not enumNodeType.ntMaskCppDefine
    End Sub

    Friend Function CanBeRenamed(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskCanBeRenamed) <> 0
    End Function

    Friend Function CannotBeRenamed(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskCanBeRenamed) = 0
    End Function

    Friend Function IsLocalizer(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskLocalizer) <> 0
    End Function

    Friend Sub SetLocalizer(ByRef NodeType As enumNodeType)
        NodeType = NodeType Or enumNodeType.ntMaskLocalizer
    End Sub

    Friend Sub ClearLocalizer(ByRef NodeType As enumNodeType)
        NodeType = NodeType And Not enumNodeType.ntMaskLocalizer
    End Sub

    Friend Function IsLocalizerEnabled(NodeType As enumNodeType) As Boolean
        Return (NodeType And enumNodeType.ntMaskLocalizer) <> 0 AndAlso (NodeType And enumNodeType.ntMaskEnabled) <> 0
    End Function

    Friend Function IsNamedResourceEnabled(NodeType As enumNodeType) As Boolean
        ' The named-resource, enabled and translatable bits must all be set.
        Return (NodeType And enumNodeType.ntMaskNamedResource) <> 0 _
        AndAlso (NodeType And enumNodeType.ntMaskEnabled) <> 0 _
        AndAlso (NodeType And enumNodeType.ntMaskCanBeTranslated) <> 0
    End Function

    Friend Function IsNotNamedResource_IsEnabled(NodeType As enumNodeType) As Boolean
        ' The translatable bit is not examined here.
        Return (NodeType And enumNodeType.ntMaskEnabled) <> 0 AndAlso
            (NodeType And enumNodeType.ntMaskNamedResource) = 0
    End Function

    ''' <summary>
    ''' Return true if NodeType is the same basic type as CompareType.
    ''' </summary>
    Friend Function IsSameBasicType(NodeType As enumNodeType, CompareType As enumNodeType) As Boolean
        ' Only the low 8 bits identify the basic type, and the higher bits are ignored. For
        ' example, 0x0302 and 0x0102 are the same basic type, 2.
        Return ((CInt(NodeType) And 255) =
            (CInt(CompareType) And 255))
    End Function

    ''' <summary>
    ''' Find the virtual node with a particular index.
    ''' </summary>
    ''' <param name="dgv">The virtual data grid view being examined.</param>
    ''' <param name="RowIndex">The index of the row being examined.</param>
    ''' <returns>The virtual node with that index, or Nothing if dgv is not a tree grid view.</returns>
    <System.Runtime.CompilerServices.Extension>
    Friend Function GetVirtualNode(dgv As DataGridView, RowIndex As Integer) As TreeGridNode
        Dim tgv As TreeGridView = TryCast(dgv, TreeGridView)
        Dim tgn As TreeGridNode = Nothing
        If tgv IsNot Nothing Then
            tgn = tgv.GetNodeForVirtualIndex(RowIndex)
        End If
        Return tgn
    End Function

    ''' <summary>
    ''' Return the project containing Pit, returning Nothing on error.
    ''' </summary>
    Friend Function ContainingProjectOrNothing(pit As EnvDTE.ProjectItem) As EnvDTE.Project
        Try
            ' Any exception from the DTE property gives Nothing instead of propagating.
            Return pit.ContainingProject
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Return True if Pit is located in a web project. Note that
    ''' the routines PitLanguageGridPrefix and FilePitLanguageGridPrefix
    ''' peform a similar function but they are supposed to be called only
    ''' with C++/MFC projects whereas InWebProject may be called with
    ''' a project item from any project type that in principle supports
    ''' MultiLanguage.
    ''' </summary>
    ''' <param name="Pit">The project item.</param>
    ''' <returns>True if it is in a web project.</returns>
    Friend Function InWebProject(Pit As EnvDTE.ProjectItem) As Boolean
        Dim Prj As EnvDTE.Project = ContainingProjectOrNothing(Pit)
        If Prj Is Nothing Then
            Return False
        End If
        Dim ProjectTypeGuids As String = GetProjectTypeGuids(Prj)
        ' Contains is ordinal and case-sensitive, so these GUIDs must appear in the type-GUID
        ' string in this upper-case form. An item whose containing project cannot be read
        ' counts as not web.
        If ProjectTypeGuids.Contains("{E24C65DC-7377-472B-9ABA-BC803B73C61A}") OrElse ProjectTypeGuids.Contains("{349C5851-65DF-11DA-9384-00065B846F21}") Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Return the Kind of Pit, in upper case.
    ''' </summary>
    Friend Function ProjectKind(Pit As EnvDTE.ProjectItem) As String
        Dim Prj As EnvDTE.Project = ContainingProjectOrNothing(Pit)
        If Prj Is Nothing Then
            Return String.Empty
        Else
            ' The kind is upper-cased so callers need not ignore case; an unreadable project
            ' gives the empty string.
            Return Prj.Kind.ToUpper
        End If
    End Function

    ''' <summary>
    ''' Replace oldValue in originalString by newValue using the comparison method comparisonType.
    ''' Similar to String.Replace, but allowing the comparison type to be specified.
    ''' </summary>
    ''' <param name="originalString">The string to examine.</param>
    ''' <param name="oldValue">The value to be replaced.</param>
    ''' <param name="newValue">The new value to be inserted.</param>
    ''' <param name="comparisonType">The method to compare the old value with the old string.</param>
    ''' <returns>A string with the necessary replacements.</returns>
    Friend Function ReplaceNoCase(originalString As String, oldValue As String, newValue As String,
        comparisonType As StringComparison) As String
        Dim LastPos As Integer = 0

        While True
            ' The comparison type passed in decides case handling; both path-macro helpers
            ' pass an ignore-case comparison, so "%multilangroot%" is expanded too.
            LastPos = originalString.IndexOf(oldValue, LastPos, comparisonType)
            If LastPos = -1 Then
                Exit While
            End If
            originalString = originalString.Substring(0, LastPos) & newValue & originalString.Substring(LastPos + oldValue.Length)
            ' Searching resumes after the inserted text, so a replacement that itself contains
            ' the old value is not matched again. Replacing "a" by "aa" in "ab" yields "aab"
            ' and stops.
            LastPos += newValue.Length
        End While
        Return originalString
    End Function

    ''' <summary>
    ''' Replace the macro "%MultiLangRoot%" in originalString by the current value of
    ''' MultiLangRoot.
    ''' </summary>
    ''' <param name="originalString">String to modify.</param>
    ''' <returns>Modified string.</returns>
    Friend Function ExpandPathMacros(originalString As String) As String
        Return ReplaceNoCase(originalString, "%MultiLangRoot%", GlobalService.MultiLangRoot, StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Substitute, where possible, the macro %MultiLangRoot% for the value of
    ''' MultiLangRoot from originalString.
    ''' </summary>
    ''' <param name="originalString">The string to be examined.</param>
    ''' <returns>The string with substitutions where possible.</returns>
    Friend Function InsertPathMacros(originalString As String) As String
        ' Inverse of ExpandPathMacros: any occurrence of the root path, in any letter case,
        ' becomes the macro, so a path expanded by ExpandPathMacros turns back into the macro
        ' form.
        Return ReplaceNoCase(originalString, GlobalService.MultiLangRoot, "%MultiLangRoot%", StringComparison.InvariantCultureIgnoreCase)
    End Function

    ''' <summary>
    ''' Return ToAppend if Base is the empty string and Base + newline +
    ''' ToAppend if it is not the empty string.
    ''' </summary>
    ''' <param name="Base">String to be preserved if not empty.</param>
    ''' <param name="ToAppend">String to be attached.</param>
    ''' <returns>Appended string.</returns>
    ''' <remarks>If Base and ToAppend are the empty strings, then the function
    ''' returns the empty string.</remarks>
    Friend Function AppendOnNewLine(Base As String, ToAppend As String) As String
        ' A Nothing Base is treated as empty, so ToAppend is returned unchanged.
        If Base.IsNullOrEmpty Then
            Return ToAppend
        Else
            Return Base & Environment.NewLine & ToAppend
        End If
    End Function

    ''' <summary>
    ''' Return the string Base with the Suffix added to it, but
    ''' with a "." in between if both parts are non-empty. Otherwise,
    ''' return the one strings that is in not empty or empty if
    ''' both are empty.
    ''' </summary>
    ''' <param name="Base">The base name.</param>
    ''' <param name="Suffix">The part to append.</param>
    ''' <returns>A string that may be empty.</returns>
    Friend Function WithDotSuffix(Base As String, Suffix As String) As String
        ' For example, ("Form1", "Text") gives "Form1.Text", ("", "Text") gives "Text", and
        ' ("Form1", Nothing) gives "Form1".
        If Suffix.IsNullOrEmpty Then
            Return Base
        ElseIf Base.IsNullOrEmpty Then
            Return Suffix
        Else
            Return Base & "." & Suffix
        End If
    End Function

    ''' <summary>
    ''' Return true if the string can be parsed as a number.
    ''' </summary>
    ''' <param name="s">The string to inspect.</param>
    ''' <returns>True if the string can be parsed as a number.</returns>
    Friend Function IsNumeric(s As String) As Boolean
        ' NumberStyles.Any with the invariant culture accepts signs, exponents, thousands
        ' separators and parentheses, so "1,000.5", "-2e3" and "(5)" all count as numbers. The
        ' decimal separator is always ".".
        Return Double.TryParse(s, NumberStyles.Any, CultureInfo.InvariantCulture, Nothing)
    End Function

    ''' <summary>
    ''' Return true if the string should be parsed as a Boolean value.
    ''' </summary>
    Friend Function IsBoolean(s As String) As Boolean
        Dim B As Boolean
        ' Only "True" and "False", in any letter case and with surrounding whitespace, are
        ' accepted; "1" and "yes" are not.
        Return System.Boolean.TryParse(s, B)
    End Function

    ''' <summary>
    ''' Return true if the string can be converted to a color.
    ''' </summary>
    ''' <param name="s">The string to convert.</param>
    ''' <returns>True if and only if the string can be converted to a color.</returns>
    ''' <remarks>First test IsBoolean because for a Boolean 'True', ColorConverter.ConvertFromString("True")
    ''' returns "DarkGray".</remarks>
    Friend Function IsColor(s As String) As Boolean
        Try
            ' Any exception from the converter counts as not a colour.
            Dim V = ConvertColor(s)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' Apart, so that where WPF cannot load (Mono) IsColor catches it as "not a colour".
    Private Function ConvertColor(s As String) As Object
        Return System.Windows.Media.ColorConverter.ConvertFromString(s)
    End Function

    Friend Function IsLetterOrDigitOrUnderscore(c As Char) As Boolean
        Return c = "_"c OrElse Char.IsLetterOrDigit(c)
    End Function

    Friend Function IsLetterOrDigit(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c)
    End Function

    Friend Function IsWhiteSpace(c As Char) As Boolean
        Return Char.IsWhiteSpace(c)
    End Function

    Friend Function ToUpper(c As Char) As Char
        Return Char.ToUpper(c)
    End Function

    Friend Function ToLower(c As Char) As Char
        Return Char.ToLower(c)
    End Function

    Friend Function ToDrawingColor(MediaColor As System.Windows.Media.Color) As Color
        ' Alpha is copied along with RGB, so transparency survives the conversion in both
        ' directions.
        Return Color.FromArgb(MediaColor.A, MediaColor.R, MediaColor.G, MediaColor.B)
    End Function

    Friend Function ToMediaColor(DrawingColor As Color) As System.Windows.Media.Color
        Return System.Windows.Media.Color.FromArgb(DrawingColor.A, DrawingColor.R, DrawingColor.G, DrawingColor.B)
    End Function

    ''' <summary>
    ''' Load and return a Type object. This function is required when the type is private within an
    ''' assembly that is not referenced normally.
    ''' </summary>
    ''' <param name="ClassName">The full class name of the class to be loaded.</param>
    ''' <returns>The loaded type.</returns>
    Friend Function LoadPrivateType(ClassName As String) As Type
        ' ClassName has the form "Namespace.Type,Assembly". Only the first two comma-separated
        ' parts are used, so trailing version or culture parts are ignored. The assembly part
        ' is compared exactly, so "Ns.Type, Asm" with a space fails.
        Dim Parts() As String = ClassName.Split(","c)
        If Parts.Length < 2 Then
            Throw New ReflectionTypeLoadException(Nothing, Nothing, "Invalid class name: " & ClassName)
        End If

        ' Pick up assemblies from here by name
        Dim RefAssNames() As AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetReferencedAssemblies

        ' Find the assembly
        Dim relass As System.Reflection.Assembly = Nothing

        ' Only assemblies referenced by this assembly are searched, matched by simple name
        ' with an ordinal comparison.
        For Each AssName As AssemblyName In RefAssNames
            If String.CompareOrdinal(AssName.Name, Parts(1)) = 0 Then
                relass = System.Reflection.Assembly.Load(AssName)
                Exit For
            End If
        Next

        If relass Is Nothing Then
            Throw New ReflectionTypeLoadException(Nothing, Nothing, Parts(1) & " assembly couldn't be loaded.")
        End If

        ' Find the type that's causing problems in that assembly
        Dim locType As Type = Nothing

        ' GetTypes includes non-public types. The full name is compared ordinally, so nested
        ' types must be written with "+".
        For Each testtype As Type In relass.GetTypes()
            If String.CompareOrdinal(testtype.FullName, Parts(0)) = 0 Then
                locType = testtype
                Exit For
            End If
        Next

        If locType Is Nothing Then
            Throw New ReflectionTypeLoadException(Nothing, Nothing, ClassName & " wasn't found.")
        End If

        Return locType
    End Function

    ''' <summary>
    ''' Write a string to the log file created for this session (if logging is turned on).
    ''' </summary>
    ''' <param name="Format">The format of the log string.</param>
    ''' <param name="Arg">A variable number of arguments to be inserted in the log string.</param>
    Friend Sub Log(Format As String, ParamArray Arg() As Object)
        ' String.Format throws FormatException if the braces in Format do not match Arg. A
        ' call with a single string binds to the other overload, so braces there are logged
        ' literally.
        Log(String.Format(Format, Arg))
    End Sub

    ''' <summary>
    ''' Write a string in the log file created for this session (if logging is turned on).
    ''' </summary>
    ''' <param name="LogText">The text to be added.</param>
    Friend Sub Log(LogText As String)
        LoggingService.GetService().Log(LogText)
    End Sub

    ''' <summary>
    ''' Log a horizontal line.
    ''' </summary>
    Friend Sub LogHorizontalLine()
        ' Built once per session: a line of 100 dashes, the value of
        ' UnlicensedTotalTranslationLimit.
        Static S As String = New String("-"c, UnlicensedTotalTranslationLimit)

        Log(S)
    End Sub

    ''' <summary>
    ''' Write a string to the error file created for this session (if logging is turned on).
    ''' </summary>
    ''' <param name="Format">The format of the log string.</param>
    ''' <param name="Arg">A variable number of arguments to be inserted in the log string.</param>
    Friend Sub AddError(Format As String, ParamArray Arg() As Object)
        AddError(String.Format(Format, Arg))
    End Sub

    ''' <summary>
    ''' Write an error message in the log file without a timestamp.
    ''' </summary>
    ''' <param name="LogText">The text to be added.</param>
    Friend Sub AddError(LogText As String)
        ' Unlike Log, this writes no timestamp.
        Call LoggingService.GetService().LogWithoutTimestamp(LogText)
    End Sub

    ''' <summary>
    ''' If file is under source control, attempt to check it out.
    ''' </summary>
    ''' <param name="Filename">The file to check.</param>
    Friend Sub CheckOutFile(Filename As String)
        Try
            ' Any failure is logged and swallowed, so the file may stay checked in.
            ' CheckOutAndCheckReadOnlyAsync relies on the read-only test that follows.
            Dim Source As SourceControl = oDte.DTE.SourceControl

            If Source.IsItemUnderSCC(Filename) Then
                ' Items already checked out are not checked out again.
                If Not Source.IsItemCheckedOut(Filename) Then
                    Log("Checking out file: " & Filename)
                    Source.CheckOutItem(Filename)
                End If
            End If
            Source = Nothing
        Catch ex As Exception
            Log("Exception checking out file {0}", Filename)
        End Try
    End Sub

    Friend Sub CheckOutProjectItem(Pit As ProjectItem)
        ' Only the item's first file is checked out; CheckOutAllProjectItemFiles covers every
        ' file and all child items.
        CheckOutFile(Pit.FileNames(0))
    End Sub

    Friend Sub CheckOutAllProjectItemFiles(Pit As ProjectItem)
        For I As Integer = 0 To Pit.FileCount - 1
            CheckOutFile(Pit.FileNames(I))
        Next

        ' Recursion reaches items nested under this one, so their files are checked out too.
        If Pit.ProjectItems IsNot Nothing Then
            For Each ChildPit As ProjectItem In Pit.ProjectItems
                CheckOutAllProjectItemFiles(ChildPit)
            Next
        End If
    End Sub

    Friend Sub CloseNonVisibleWindows()

    End Sub


    Friend Sub CloseCustomToolGeneratedFile(FileName As String)
        Dim loDoc As EnvDTE.Document = Nothing
        Dim loWindow As EnvDTE.Window = Nothing
        ' For example, "Resources.resx" gives "Resources.designer". That matches any open
        ' document whose name contains it, ignoring case, such as "Resources.Designer.vb".
        Dim DesignerName As String = IO.Path.GetFileNameWithoutExtension(FileName) & ".designer"

        Try
            'Close the designer file if open
            If oDte.Documents IsNot Nothing Then
                For Each loDoc In oDte.Documents
                    If (loDoc.Name IsNot Nothing AndAlso loDoc.Name.IndexOf(DesignerName, StringComparison.OrdinalIgnoreCase) >= 0) AndAlso
                        loDoc.Windows IsNot Nothing Then
                        For Each loWindow In loDoc.Windows
                            ' Each window is closed in its own Try so one failure does not
                            ' stop the rest. The user is prompted about unsaved changes.
                            Try
                                Log("Closing editor window " & loWindow.Caption)
                                loWindow.Close(vsSaveChanges.vsSaveChangesPrompt)
                            Catch ex As Exception
                                Log("Exception {0} closing window {1}", ex.Message, loWindow.Caption)
                            End Try
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            Log(String.Format("Exception {0}, ({1}) in CloseCustomToolGeneratedFile", ex.GetType.ToString(), ex.Message))
        End Try
    End Sub

    Friend Sub SaveFileIfOpen(Name As String)
        Dim loDoc As EnvDTE.Document = Nothing

        Try
            For Each loDoc In oDte.Documents
                ' Full names are compared ignoring case. Only the first match is handled, and
                ' it is saved only if it has unsaved changes.
                If String.Compare(loDoc.FullName, Name, True) = 0 Then
                    If loDoc.Saved Then
                        Exit For
                    Else
                        loDoc.Save("")
                        Exit For
                    End If
                End If
            Next
        Catch ex As Exception
            Log("Exception {0} in SaveFileIfOpen", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Return the extension of the project item.
    ''' </summary>
    ''' <param name="Pit">The project item</param>
    ''' <returns>The lower-case extension with dot.</returns>
    Friend Function DotExtension(Pit As ProjectItem) As String
        If Pit Is Nothing Then
            Return String.Empty
        End If
        ' For example, "Form1.Designer.VB" gives ".vb"; Nothing gives the empty string.
        Return Path.GetExtension(Pit.Name).ToLower
    End Function

    ''' <summary>
    ''' Return true if the file name of Pit contains the given pattern. Same as
    ''' Pit.Name.ToLower.Contains(Pattern), except that it allows Pit to be nothing,
    ''' in which case the value of the function is false.
    ''' </summary>
    ''' <param name="Pit">The project item to examine.</param>
    ''' <param name="Pattern">The pattern to search for.</param>
    ''' <returns>True if Pit is not nothing and the pattern is contained in the file name.</returns>
    Friend Function ProjectItemNameContains(Pit As ProjectItem, Pattern As String) As Boolean
        If Pit Is Nothing Then
            Return False
        End If
        ' Only the name is lower-cased, so Pattern must be lower case to match.
        Return Pit.Name.ToLower.Contains(Pattern)
    End Function

    ''' <summary>
    ''' Copy the directory recursively, doing a merge that preserves any files already
    ''' present in the target. The target must exist. The target files must not be
    ''' readonly for this to work, otherwise a Denied exception is thrown.
    ''' </summary>
    ''' <param name="DestDir">The target directory.</param>
    ''' <param name="SourceDir">The source directory.</param>
    Friend Sub CopyFilesRecursive(DestDir As DirectoryInfo, SourceDir As DirectoryInfo)
        For Each FileItem As FileInfo In SourceDir.GetFiles
            Dim DestFileName As String = Path.Combine(DestDir.FullName, FileItem.Name)
            ' Existing target files are never overwritten, so the merge keeps what is already
            ' there.
            If Not File.Exists(DestFileName) Then
                FileItem.CopyTo(DestFileName)
            End If
        Next

        For Each DirItem As DirectoryInfo In SourceDir.GetDirectories
            ' CreateSubdirectory returns the existing folder when it is already present, so
            ' merging into an existing tree works.
            CopyFilesRecursive(DestDir.CreateSubdirectory(DirItem.Name), DirItem)
        Next
    End Sub

    ''' <summary>
    ''' Attempt to remove the read only attribute from the file, throwing an exception
    ''' if unsuccessful.
    ''' </summary>
    ''' <param name="FileName">The file to be modified.</param>
    Friend Sub RemoveReadOnly(FileName As String)
        Dim FA As FileAttribute

        ' GetAttributes throws for a missing file. Only the read-only bit is cleared; the
        ' other attributes are kept.
        FA = File.GetAttributes(FileName)
        If (FA And FileAttribute.ReadOnly) Then
            File.SetAttributes(FileName, FA And Not FileAttribute.ReadOnly)
        End If
    End Sub

    ''' <summary>
    ''' Attempt to remove the read only attribute from the file if it exists.
    ''' </summary>
    ''' <param name="FileName">The file to be modified.</param>
    Friend Sub RemoveReadOnlyIfFileExists(FileName As String)
        If File.Exists(FileName) Then
            RemoveReadOnly(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Return the contents of PIT as a string with embedded CRLF characters as necessary.
    ''' If there is a window open, we normally use that window. Otherwise, we read through
    ''' the file.
    ''' </summary>
    Friend Function GetFullText(Pit As EnvDTE.ProjectItem) As String
        ' An open text view is read in preference to the file, so unsaved editor changes are
        ' included.
        If Pit.IsOpen(EnvDTE.Constants.vsViewKindTextView) Then
            Dim td As TextDocument = CType(Pit.Document.Object(String.Empty), TextDocument)

            ' Find all text in the document.
            Return td.StartPoint.CreateEditPoint().GetText(td.EndPoint)
        Else
            Return GetFullText(Pit.FileNames(0))
        End If
    End Function

    Friend Function GetFullText(cf As clsFile) As String
        Dim TempText As String = ""

        If cf.Pit.IsOpen(EnvDTE.Constants.vsViewKindTextView) Then
            Dim Succeeded As Boolean = False

            ' Experience suggest that there can be errors here that may be due to some internal race condition
            ' in VS. If so, we just read the file ourselves.
            Try
                Dim td As TextDocument = CType(cf.Pit.Document.Object(String.Empty), TextDocument)

                ' Find all text in the document.
                TempText = td.StartPoint.CreateEditPoint().GetText(td.EndPoint)
                Succeeded = True
            Catch ex As Exception
                LoggingService.GetService.LogException(ex, "GetFullText")
            End Try

            ' The file on disk is read when the editor text could not be taken; it may lack
            ' unsaved changes.
            If Not Succeeded Then
                TempText = GetFullText(cf.FullPath)
            End If
        Else
            TempText = GetFullText(cf.FullPath)
        End If
        Return TempText
    End Function

    Friend Function GetStreamReader(FileName As String) As StreamReader
        ' Byte-order-mark detection is on, so a mark in the file overrides the encoding passed
        ' here. Encoding.Default is the system ANSI code page.
        If CheckUtf8Encoding(FileName) Then
            Return New StreamReader(FileName, Encoding.UTF8, True)
        Else
            Return New StreamReader(FileName, Encoding.Default, True)
        End If
    End Function

    Friend Function GetFullText(FileName As String) As String
        Using Reader As StreamReader = GetStreamReader(FileName)
            Return Reader.ReadToEnd()
        End Using
    End Function

    ''' <summary>
    ''' Return a list of UsedIds (each in UsedIds) for which no translation is
    ''' defined in TS in any of the SelectedIetfTags.
    ''' </summary>
    ''' <param name="ts">The translation store.</param>
    ''' <param name="UsedIds">The set of used IDs.</param>
    ''' <param name="SelectedIetfTags">The set of languages to be investigated.</param>
    ''' <returns>The set (list) of untranslated IDs.</returns>
    Friend Function ListOfUntranslatedIds(ts As ITranslationStore, UsedIds As List(Of Integer),
        SelectedIetfTags As List(Of String)) As List(Of Integer)
        ' An ID is listed once, as soon as one selected language qualifies. Whether a status
        ' qualifies comes from the ExcelExport settings: a missing translation follows
        ' ExcelExportStatusMissing, a fuzzy match follows the same setting as an original, and
        ' tnUnknown follows ExcelExportStatusEdited. With an empty SelectedIetfTags nothing is
        ' listed, and the output keeps the order of UsedIds.
        Dim UntranslatedIds As New List(Of Integer)

        With ts
            ' Treat all IDs appearing in the UsedIDs
            For Each ID As Integer In UsedIds
                ' Treat the possible languages in the selected set of languages
                For Each Language As String In SelectedIetfTags

                    ' Test whether this translation exists
                    Dim tn = .TranslationForIDAndLang(ID, Language)

                    ' A status not handled below leaves this True, so such an ID is exported.
                    Dim IsUntranslated As Boolean = True
                    If tn Is Nothing Then
                        ' No translation exists
                        IsUntranslated = AddInSettings.ExcelExportStatusMissing
                    Else
                        Select Case tn.Status
                            Case ITranslation.enumTranslationStatus.tsOriginalText
                                ' Original language
                                IsUntranslated = AddInSettings.ExcelExportStatusOriginal
                            Case ITranslation.enumTranslationStatus.tsEdited
                                ' Translation was edited by hand
                                IsUntranslated = AddInSettings.ExcelExportStatusEdited
                            Case ITranslation.enumTranslationStatus.tsGlobalDatabase
                                ' Translation was taken from global dictionary
                                IsUntranslated = AddInSettings.ExcelExportStatusGlobalDB
                            Case ITranslation.enumTranslationStatus.tsExcelImport
                                ' Translation was imported from Excel
                                IsUntranslated = AddInSettings.ExcelExportStatusExcelImp
                            Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                                ' Translation was done online
                                IsUntranslated = AddInSettings.ExcelExportStatusOnline
                            Case ITranslation.enumTranslationStatus.tsImportedLocalization
                                ' Cross-project copy
                                IsUntranslated = AddInSettings.ExcelExportStatusImported
                            Case ITranslation.enumTranslationStatus.tsOutOfDate
                                ' Translation is marked as out of date.
                                IsUntranslated = AddInSettings.ExcelExportStatusOutOfDate
                            Case ITranslation.enumTranslationStatus.tsConflicted
                                ' Translation was done through fuzzy match.
                                IsUntranslated = AddInSettings.ExcelExportStatusOriginal
                            Case ITranslation.enumTranslationStatus.tsUnknown
                                ' For backward compatibility with the original Multi-Language
                                IsUntranslated = AddInSettings.ExcelExportStatusEdited
                        End Select
                    End If

                    ' If no tranlation was found or if one was found but we export anyway, add this ID to
                    ' the list of untranslated IDs
                    If IsUntranslated Then
                        UntranslatedIds.Add(ID)

                        ' Don't need to check other languages
                        Exit For
                    End If
                Next
            Next
        End With

        Return UntranslatedIds
    End Function

    ''' <summary>
    ''' Return a (sorted) list of existing IDs in TS for which no translation is
    ''' defined in the store TS in any of the SelectedIetfTags.
    ''' </summary>
    ''' <param name="ts">The translation store.</param>
    ''' <param name="SelectedIetfTags">The set of languages to be investigated.</param>
    ''' <returns>The set (list) of untranslated IDs.</returns>
    Friend Function ListOfUntranslatedIds(ts As ITranslationStore,
         SelectedIetfTags As List(Of String)) As List(Of Integer)
        ' Every string ID in the store is examined, whether used or not, and the result is
        ' sorted ascending.
        Dim UntranslatedIds As New List(Of Integer)

        With ts
            For Each sid As IStringID In .ProjectStringIDs
                Dim ID As Integer = sid.ID
                ' Treat the possible languages in the selected set of languages
                For Each Language As String In SelectedIetfTags

                    ' Test whether this translation exists
                    Dim tn = .TranslationForIDAndLang(ID, Language)

                    Dim IsUntranslated As Boolean = True
                    If tn Is Nothing Then
                        ' No translation exists
                        IsUntranslated = AddInSettings.ExcelExportStatusMissing
                    Else
                        Select Case tn.Status
                            Case ITranslation.enumTranslationStatus.tsOriginalText
                                ' Original language
                                IsUntranslated = AddInSettings.ExcelExportStatusOriginal
                            Case ITranslation.enumTranslationStatus.tsEdited
                                ' Translation was edited by hand
                                IsUntranslated = AddInSettings.ExcelExportStatusEdited
                            Case ITranslation.enumTranslationStatus.tsGlobalDatabase
                                ' Translation was taken from global dictionary
                                IsUntranslated = AddInSettings.ExcelExportStatusGlobalDB
                            Case ITranslation.enumTranslationStatus.tsExcelImport
                                ' Translation was imported from Excel
                                IsUntranslated = AddInSettings.ExcelExportStatusExcelImp
                            Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                                ' Translation was done online
                                IsUntranslated = AddInSettings.ExcelExportStatusOnline
                            Case ITranslation.enumTranslationStatus.tsImportedLocalization
                                ' Cross-project copy
                                IsUntranslated = AddInSettings.ExcelExportStatusImported
                            Case ITranslation.enumTranslationStatus.tsOutOfDate
                                ' Translation is marked as out of date.
                                IsUntranslated = AddInSettings.ExcelExportStatusOutOfDate
                            Case ITranslation.enumTranslationStatus.tsConflicted
                                ' Translation was done through fuzzy match.
                                IsUntranslated = AddInSettings.ExcelExportStatusOriginal
                            Case ITranslation.enumTranslationStatus.tsUnknown
                                ' Unlike the overload taking UsedIds, tnUnknown is always
                                ' exported here rather than following ExcelExportStatusEdited.
                                IsUntranslated = True
                        End Select
                    End If

                    ' If no tranlation was found or if one was found but we export anyway, add this ID to
                    ' the list of untranslated IDs
                    If IsUntranslated Then
                        UntranslatedIds.Add(ID)

                        ' Don't need to check other languages
                        Exit For
                    End If
                Next
            Next
        End With

        UntranslatedIds.Sort()
        Return UntranslatedIds
    End Function

    ''' <summary>
    ''' Return the Background and Foreground colors for a particular status.
    ''' </summary>
    ''' <param name="Status">The status being examined.</param>
    ''' <param name="Background">The Background color returned.</param>
    ''' <param name="Foreground">The Foreground color returned.</param>
    Friend Sub GetStatusColoursGrid(Status As ITranslation.enumTranslationStatus,
       ByRef Background As System.Drawing.Color,
       ByRef Foreground As System.Drawing.Color)

        ' Statuses using the plain-text pair take the current editor colours, so call this
        ' after GetTextEditorColours for them to match. The other statuses use fixed
        ' backgrounds with black text.
        Select Case Status
            Case ITranslation.enumTranslationStatus.tsUnknown
                Background = PlainTextBackground
                Foreground = PlainTextForeground
            Case ITranslation.enumTranslationStatus.tsOriginalText
                Background = Color.LightBlue
                Foreground = Color.Black
            Case ITranslation.enumTranslationStatus.tsEdited
                Background = PlainTextBackground
                Foreground = PlainTextForeground
            Case ITranslation.enumTranslationStatus.tsGlobalDatabase
                Background = Color.Khaki
                Foreground = Color.Black
            Case ITranslation.enumTranslationStatus.tsExcelImport
                Background = Color.PaleGreen
                Foreground = Color.Black
            Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                Background = Color.LightCoral
                Foreground = Color.Black
            Case ITranslation.enumTranslationStatus.tsImportedLocalization
                Background = Color.LightCyan
                Foreground = Color.Black
            Case ITranslation.enumTranslationStatus.tsOutOfDate
                Background = PlainTextBackground
                Foreground = PlainTextForeground
            Case ITranslation.enumTranslationStatus.tsConflicted
                Background = Color.LightBlue
                Foreground = Color.Black
            Case Else
                Background = PlainTextBackground
                Foreground = PlainTextForeground
        End Select
    End Sub

    Friend Function GetStatusColourExcel(Status As ITranslation.enumTranslationStatus) As Color
        ' Statuses not listed stay white.
        Dim Color As Color = Color.White

        Select Case Status
            Case ITranslation.enumTranslationStatus.tsUnknown
                Color = Color.White
            Case ITranslation.enumTranslationStatus.tsOriginalText
                Color = Color.FromArgb(255, 204, 255, 255)
            Case ITranslation.enumTranslationStatus.tsEdited
                Color = Color.White
            Case ITranslation.enumTranslationStatus.tsGlobalDatabase
                Color = Color.FromArgb(255, 255, 204, 153)
            Case ITranslation.enumTranslationStatus.tsExcelImport
                Color = Color.FromArgb(255, 204, 255, 204)
            Case ITranslation.enumTranslationStatus.tsOnlineTranslation
                Color = Color.FromArgb(255, 255, 153, 204)
            Case ITranslation.enumTranslationStatus.tsImportedLocalization
                Color = Color.White
            Case ITranslation.enumTranslationStatus.tsOutOfDate
                Color = Color.White
            Case ITranslation.enumTranslationStatus.tsConflicted
                Color = Color.FromArgb(255, 204, 255, 255)
        End Select

        Return Color
    End Function

    Friend Function OnlineTranslationStatusText(TranslatorStatus As enumTranslatorStatus) As String
        Select Case TranslatorStatus
            Case enumTranslatorStatus.tsStatusCheckPending
                Return MLString.ml_string(3695, "Online check pending")
            Case enumTranslatorStatus.tsStatusCheckInProgress
                Return MLString.ml_string(3696, "Online check in progress")
            Case enumTranslatorStatus.tsServiceNotAvailable
                Return MLString.ml_string(3697, "Service not available")
            Case enumTranslatorStatus.tsServiceAvailable
                Return MLString.ml_string(3698, "Service available")
            Case enumTranslatorStatus.tsOptionNotSelected
                Return MLString.ml_string(3699, "Option not selected")
            Case Else
                Return MLString.ml_string(3700, "Unknown status")
        End Select
    End Function

    ''' <summary>
    ''' This function determines whether a file is UTF-8 encoded or not.
    ''' </summary>
    ''' <param name="FileName">The file to be examined.</param>
    ''' <returns>True if the file is UTF-8 encoded.</returns>
    ''' <remarks> The function can return [in rare circumstances] a true value when the
    ''' file is not UTF8 encoded. When using, say, ISO8859-1, the only UTF8 features
    ''' that are checked are when a character is present outside the ASCII area
    ''' and the next character should be 1xxxxxxx.</remarks>
    Private Function CheckUtf8Encoding(FileName As String) As Boolean
        Dim oBStream As New FileInfo(FileName)
        Dim lnSize As Long = oBStream.Length

        ' read raw content
        Dim loFile As New FileStream(FileName, FileMode.Open, FileAccess.Read)
        Dim loBinaryReader As New BinaryReader(loFile)
        ' The whole file is read into memory at once; CInt throws OverflowException for a file
        ' of 2 GB or more.
        Dim lcByteContents() As Byte = loBinaryReader.ReadBytes(CInt(lnSize))
        loBinaryReader.Close()
        loFile.Close()

        Dim llRetVal As Boolean = True
        Dim llUtf8 As Boolean = False

        Dim I As Integer = 0
        Dim byteCount As Integer = 1

        ' Files shorter than 3 bytes are never treated as UTF-8, even if they hold a two-byte
        ' sequence. Any of the three byte-order marks returns True without scanning, including
        ' the two UTF-16 marks; the reader built in GetStreamReader then takes the actual
        ' encoding from the mark.
        If lnSize < 3 Then
            Return False
        ElseIf lcByteContents(0) = &HEF AndAlso
                lcByteContents(1) = &HBB AndAlso
                lcByteContents(2) = &HBF Then
            Return True
        ElseIf lcByteContents(0) = &HFE AndAlso lcByteContents(1) = &HFF Then
            Return True
        ElseIf lcByteContents(0) = &HFF AndAlso lcByteContents(1) = &HFE Then
            Return True
        End If


        While I < lnSize

            Dim b As Byte = lcByteContents(I)

            If (b And &H80) = 0 Then
                ' 1-7 bits = 1 byte UTF8 char
                byteCount = 1

            ElseIf (b And &HE0) = &HC0 Then
                '   110xxxxx = 2 bytes +
                byteCount = 2
                llUtf8 = True

            ElseIf (b And &HF0) = &HE0 Then
                '   1110xxxx = 3 bytes +
                byteCount = 3
                llUtf8 = True

            ElseIf (b And &HF8) = &HF0 Then
                '   11110xxx = 4 bytes +
                byteCount = 4
                llUtf8 = True
            Else
                llRetVal = False
                Exit While
            End If

            Dim I2 As Integer
            ' For a lead byte of 110xxxxx, 1110xxxx or 11110xxx, each of the next one, two or
            ' three bytes must match 10xxxxxx. A sequence cut off by the end of the file, or
            ' broken by any other byte, stops the scan and makes the result False. For
            ' example, bytes C3 A9 pass, while E9 41 fail because 41 is not a continuation
            ' byte.
            For I2 = I + 1 To (I + byteCount - 1)
                If I2 >= lnSize Then
                    llRetVal = False
                    Exit While
                End If

                If (lcByteContents(I2) And &HC0) <> &H80 Then
                    llRetVal = False
                    Exit While
                End If
            Next

            I += byteCount

        End While

        ' The file counts as UTF-8 only when every multi-byte sequence was well formed and at
        ' least one was found. A file of pure 7-bit bytes returns False, so GetStreamReader
        ' then reads it with Encoding.Default.
        Return If(llRetVal, llUtf8, False)
    End Function

    ''' <summary>
    ''' Get the text encoding of a file. It could be Unicode, UTF8 signatures,
    ''' or UTF8 without signature. The latter is complicated.
    ''' </summary>
    ''' <param name="FileName">File being examined.</param>
    ''' <returns>The encoding to be used.</returns>
    Friend Function GetEncoding(FileName As String) As System.Text.Encoding
        Dim oBStream As New FileInfo(FileName)
        Dim lnSize As Long = oBStream.Length

        ' read raw content
        Dim loFile As New FileStream(FileName, FileMode.Open, FileAccess.Read)
        Dim loBinaryReader As New BinaryReader(loFile)
        Dim lcByteContents() As Byte = loBinaryReader.ReadBytes(CInt(lnSize))
        loBinaryReader.Close()
        loFile.Close()

        ' Files shorter than 3 bytes are reported as ASCII without looking at their content.
        If lnSize < 3 Then
            Return System.Text.Encoding.ASCII
        ElseIf lcByteContents(0) = &HEF AndAlso
                lcByteContents(1) = &HBB AndAlso
                lcByteContents(2) = &HBF Then
            Return System.Text.Encoding.UTF8
        ElseIf lcByteContents(0) = &HFE AndAlso lcByteContents(1) = &HFF Then
            Return System.Text.Encoding.BigEndianUnicode
            ' 254 255
        ElseIf lcByteContents(0) = &HFF AndAlso lcByteContents(1) = &HFE Then
            Return System.Text.Encoding.Unicode
            ' 255 254
        End If

        Dim llRetVal As Boolean = True
        Dim llUtf8 As Boolean = False ' whether we found > 127

        Dim I As Integer = 0
        Dim byteCount As Integer = 1

        While I < lnSize

            Dim b As Byte = lcByteContents(I)

            If (b And &H80) = 0 Then
                ' 1-7 bits = 1 byte UTF8 char
                byteCount = 1

            ElseIf (b And &HE0) = &HC0 Then
                '   110xxxxx = 2 bytes +
                byteCount = 2
                llUtf8 = True

            ElseIf (b And &HF0) = &HE0 Then
                '   1110xxxx = 3 bytes +
                byteCount = 3
                llUtf8 = True

            ElseIf (b And &HF8) = &HF0 Then
                '   11110xxx = 4 bytes +
                byteCount = 4
                llUtf8 = True
            Else
                llRetVal = False
                Exit While
            End If

            Dim I2 As Integer
            For I2 = I + 1 To (I + byteCount - 1)
                If I2 >= lnSize Then
                    llRetVal = False
                    Exit While
                End If

                If (lcByteContents(I2) And &HC0) <> &H80 Then
                    llRetVal = False
                    Exit While
                End If
            Next

            I += byteCount

        End While


        ' Same rule as CheckUtf8Encoding: well-formed text with at least one multi-byte
        ' sequence gives UTF8, and anything else after the byte-order-mark tests gives ASCII,
        ' including files whose bytes above 127 are not valid UTF-8. For example, bytes 41 C3
        ' A9 give UTF8, and bytes 41 E9 41 give ASCII.
        Return If(llRetVal AndAlso llUtf8 <> False, System.Text.Encoding.UTF8, System.Text.Encoding.ASCII)
    End Function

    Friend Function ListOfUsedIDs(MLProject As ProjectInfoEx) As List(Of Integer)
        Dim UsedIdList As New List(Of Integer)

        For Each node As clsLanguageGridRow In GetEnabledNodesForProjectAllGrids(MLProject, False)
            Dim ID As Integer = node.StringId
            ' -1 marks a row without a string. Every other ID is listed once, and the result
            ' is sorted ascending.
            If ID <> -1 AndAlso Not UsedIdList.Contains(ID) Then
                UsedIdList.Add(ID)
            End If
        Next

        UsedIdList.Sort()
        Return UsedIdList
    End Function

    Private Function NewUsedIDsInStore(MLProject As ProjectInfoEx) As UsedIDsInStore
        Dim TransStore As ITranslationStore = MLProject.TranslationStore

        Dim IDsForStore As New UsedIDsInStore
        With IDsForStore
            .TransStore = TransStore
            .ProjectList = New List(Of ProjectInfoEx)
            .ProjectList.Add(MLProject)
            ' VB array bounds are inclusive, so New Boolean(MaxStringID) gives indices 0 to
            ' MaxStringID. For example, MaxStringID 10 gives 11 flags.
            .UsedIDs = New Boolean(TransStore.MaxStringID) {}
            For I As Integer = LBound(.UsedIDs) To UBound(.UsedIDs)
                .UsedIDs(I) = False
            Next
        End With

        Return IDsForStore
    End Function

    ''' <summary>
    ''' For each ID in each of the projects or, more precisely, in the translation store of
    ''' MLProject, whether it is used or not. If MlProject is Nothing it is taken to be
    ''' for all projects. The key in MapOfUsedIDs used to store the DB is the translation store.
    ''' For a single project, each translation store can be used only once, but this
    ''' is not the case for MLProject being nothing that is the selection scope.  Then the dictionary
    ''' of UsedIDsForStore may already contain a reference and we must add to this reference
    ''' rather than overwriting it.
    ''' </summary>
    ''' <param name="MLProject">If Nothing, applies to all projects.</param>
    ''' <param name="MapOfUsedIDs">Maps each translation store into the list of project
    ''' referencing it, and the corresponding array of Boolean values indicating whether
    ''' an given ID is in use.</param>
    Friend Sub ArrayOfUsedStringIDs(MLProject As ProjectInfoEx, MapOfUsedIDs As Dictionary(Of ITranslationStore, UsedIDsInStore))
        ' With no project, every active project is grouped under its translation store, so
        ' projects sharing a store share one UsedIDs array instead of overwriting each other.
        If MLProject Is Nothing Then
            For Each P As ProjectInfoEx In ActiveProjects
                Dim TransStore As ITranslationStore = P.TranslationStore
                If MapOfUsedIDs.ContainsKey(TransStore) Then
                    MapOfUsedIDs(TransStore).ProjectList.Add(P)
                Else
                    MapOfUsedIDs.Add(TransStore, NewUsedIDsInStore(P))
                End If
            Next
        Else
            Dim TransStore As ITranslationStore = MLProject.TranslationStore
            Dim IDsForStore = NewUsedIDsInStore(MLProject)
            ' Dictionary.Add throws if the map already holds this store, so the caller must
            ' pass a map without it. Other active projects using the same store are then added
            ' to its project list.
            MapOfUsedIDs.Add(TransStore, IDsForStore)

            For Each P As ProjectInfoEx In ActiveProjects
                If (P IsNot MLProject) AndAlso (TransStore Is P.TranslationStore) Then
                    IDsForStore.ProjectList.Add(P)
                End If
            Next
        End If

        Dim ListOfNodes As New List(Of clsLanguageGridRow)
        ' Rows are gathered from all three grids, so a string used on only one tab still
        ' counts as used.
        MultiLang.modNewGridsUtil.GetEnabledNodes(tgvControlsGlobal.Nodes, ListOfNodes, False)
        MultiLang.modNewGridsUtil.GetEnabledNodes(tgvSourceGlobal.Nodes, ListOfNodes, False)
        MultiLang.modNewGridsUtil.GetEnabledNodes(tgvResourcesGlobal.Nodes, ListOfNodes, False)

        For Each node As clsLanguageGridRow In ListOfNodes
            Dim ID As Integer = node.StringId
            ' StringId -1 marks a row with no string, and such rows are skipped.
            If ID <> -1 Then
                Dim WhichDB As ITranslationStore = node.MLProject.TranslationStore
                ' Rows whose project uses a store that is not in the map are ignored, so only
                ' the stores chosen above are marked.
                If MapOfUsedIDs.ContainsKey(WhichDB) Then
                    Dim IDsForStore As UsedIDsInStore = MapOfUsedIDs(WhichDB)
                    ' UsedIDs has MaxStringID + 1 entries, so valid IDs run from 0 to
                    ' MaxStringID. An ID outside that range is only logged, not marked.
                    If ID < LBound(IDsForStore.UsedIDs) OrElse ID > UBound(IDsForStore.UsedIDs) Then
                        Log("StringID {0} out of range at node {1}", ID, node.Name)
                    Else
                        IDsForStore.UsedIDs(ID) = True
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Return as ResourcePath and BaseName the directory and .resx file root name
    ''' for a project item.
    ''' </summary>
    ''' <param name="Pit">The project item</param>
    ''' <param name="IsWebPrj">Whether the project is a web site.</param>
    ''' <param name="ResourcePath">The output directory.</param>
    ''' <param name="BaseName">The base name for the resource file(s).</param>
    Friend Sub FullPathOfResXFileForProjectItemCore(Pit As EnvDTE.ProjectItem, IsWebPrj As Boolean,
       ByRef ResourcePath As String, ByRef BaseName As String)

        ' Get root name of resx file
        ResourcePath = IO.Path.GetDirectoryName(Pit.FileNames(0))
        ' For a web project, Default.aspx in C:\Site gives ResourcePath
        ' C:\Site\App_LocalResources and BaseName "Default.aspx". Otherwise, Form1.vb in
        ' C:\App gives C:\App and "Form1".
        If IsWebPrj Then
            ' Append App_LocalResources directory for web site
            ResourcePath &= "\App_LocalResources"

            ' Extract the file name from the project item and use that as the base name
            BaseName = IO.Path.GetFileName(Pit.Name)
        Else
            ' Extract the file name from the project item and use that as the base name
            BaseName = IO.Path.GetFileNameWithoutExtension(Pit.Name)
        End If
    End Sub

    ''' <summary>
    ''' Given a Project item return the path of the RESX file with the
    ''' most generic name.
    ''' </summary>
    ''' <param name="Pit">The project item.</param>
    ''' <param name="IsWebPrj">Whether the project is a web site.</param>
    ''' <returns>The full path of the .resx file with an empty culture identifier.</returns>
    Friend Function FullPathOfResXFileForProjectItem(Pit As EnvDTE.ProjectItem,
        IsWebPrj As Boolean) As String
        ' Get root name of resx file
        Dim ResourcePath As String = Nothing
        Dim BaseName As String = Nothing
        FullPathOfResXFileForProjectItemCore(Pit, IsWebPrj, ResourcePath, BaseName)

        ' For example, Default.aspx.resx under App_LocalResources, or Form1.resx beside
        ' Form1.vb.
        Return ResourcePath & "\" & BaseName & ".resx"
    End Function

    ''' <summary>
    ''' Return the string for the requested resource name in the resource set ResSet
    ''' if such a string exists. Otherwise, return Nothing.
    ''' </summary>
    ''' <param name="ResSet">The resource set.</param>
    ''' <param name="ResourceName">The resource name.</param>
    ''' <returns>The string or Nothing</returns>
    Friend Function GetStringFromResourceSet(ResSet As ResourceSet, ResourceName As String) As String
        Try
            ' ResourceSet.GetString returns Nothing for a missing name and throws
            ' InvalidOperationException when the resource is not a string, so both cases end
            ' as Nothing.
            Return ResSet.GetString(ResourceName)
        Catch ex As InvalidOperationException
            Log("Resource {0} is not a string", ResourceName)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Acquire the colours to be used for the text editor views.
    ''' </summary>
    Friend Sub GetTextEditorColours()
        ' A ColourConfig value outside these three cases leaves the current colours unchanged.
        Select Case AddInSettings.ColourConfig
            Case enumColourConfig.UseDefaults
                PlainTextForeground = SystemColors.WindowText
                PlainTextBackground = SystemColors.Window
                SelectedTextForeground = SystemColors.HighlightText
                SelectedTextBackground = SystemColors.Highlight
                FallbackForeground = Color.DarkGray
                FallbackBackground = SystemColors.Window
                NotSelectedForeground = Color.DimGray
                NotSelectedBackground = Color.Gainsboro
            Case enumColourConfig.UseCustomColours
                PlainTextForeground = AddInSettings.PlainTextForeground
                PlainTextBackground = AddInSettings.PlainTextBackground
                SelectedTextForeground = AddInSettings.SelectedTextForeground
                SelectedTextBackground = AddInSettings.SelectedTextBackground
                FallbackForeground = AddInSettings.FallbackForeground
                FallbackBackground = AddInSettings.FallbackBackground
                NotSelectedForeground = AddInSettings.NotSelectedForeground
                NotSelectedBackground = AddInSettings.NotSelectedBackground
            Case enumColourConfig.UseTextEditorColours
                Try
                    Dim FoCItems As FontsAndColorsItems
                    ' Colours come from the text editor's Fonts and Colors settings. Any
                    ' failure resets all eight colours to the ccDefault values.
                    Dim TextEditorItems As EnvDTE.Properties = oDte.Properties("FontsAndColors", "TextEditor")
                    FoCItems = CType(TextEditorItems.Item("FontsAndColorsItems").Object, FontsAndColorsItems)

                    Dim CItem As ColorableItems
                    CItem = FoCItems.Item("Plain Text")
                    If CItem Is Nothing Then
                        PlainTextForeground = SystemColors.WindowText
                        PlainTextBackground = SystemColors.Window
                    Else
                        ' Fonts and Colors reports OLE colour values, hence
                        ' ColorTranslator.FromOle.
                        PlainTextBackground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Background))
                        PlainTextForeground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Foreground))
                    End If

                    CItem = FoCItems.Item("Selected Text")
                    If CItem Is Nothing Then
                        SelectedTextForeground = SystemColors.HighlightText
                        SelectedTextBackground = SystemColors.Highlight
                    Else
                        SelectedTextBackground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Background))
                        SelectedTextForeground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Foreground))
                    End If

                    CItem = FoCItems.Item("Excluded Code")
                    If CItem Is Nothing Then
                        FallbackForeground = Color.DarkGray
                        FallbackBackground = SystemColors.Window
                    Else
                        FallbackForeground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Foreground))
                        FallbackBackground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Background))
                    End If

                    CItem = FoCItems.Item("Knockout Region")
                    If CItem Is Nothing Then
                        NotSelectedForeground = Color.DimGray
                        NotSelectedBackground = Color.Gainsboro
                    Else
                        NotSelectedForeground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Foreground))
                        NotSelectedBackground = ColorTranslator.FromOle(Convert.ToInt32(CItem.Background))
                    End If
                Catch ex As Exception
                    PlainTextForeground = SystemColors.WindowText
                    PlainTextBackground = SystemColors.Window
                    SelectedTextForeground = SystemColors.HighlightText
                    SelectedTextBackground = SystemColors.Highlight
                    FallbackForeground = Color.DarkGray
                    FallbackBackground = SystemColors.Window
                    NotSelectedForeground = Color.DimGray
                    NotSelectedBackground = Color.Gainsboro
                End Try
        End Select

        ' Applied in its own Try, so a grid that has not been created yet does not undo the
        ' colours read above; failures here are ignored.
        Try
            tgvControlsGlobal.BackgroundColor = PlainTextBackground
            tgvSourceGlobal.BackgroundColor = PlainTextBackground
            tgvResourcesGlobal.BackgroundColor = PlainTextBackground

            Dim CS1 As DataGridViewCellStyle
            CS1 = tgvControlsGlobal.DefaultCellStyle
            CS1.ForeColor = PlainTextForeground
            CS1.BackColor = PlainTextBackground
            CS1.SelectionForeColor = SelectedTextForeground
            CS1.SelectionBackColor = SelectedTextBackground

            Dim CS2 As DataGridViewCellStyle
            CS2 = tgvSourceGlobal.DefaultCellStyle
            CS2.ForeColor = PlainTextForeground
            CS2.BackColor = PlainTextBackground
            CS2.SelectionForeColor = SelectedTextForeground
            CS2.SelectionBackColor = SelectedTextBackground

            Dim CS3 As DataGridViewCellStyle
            CS3 = tgvResourcesGlobal.DefaultCellStyle
            CS3.ForeColor = PlainTextForeground
            CS3.BackColor = PlainTextBackground
            CS3.SelectionForeColor = SelectedTextForeground
            CS3.SelectionBackColor = SelectedTextBackground
        Catch ex As Exception
        End Try
    End Sub

    Friend Sub ShowProjectItemTypes(Pits As EnvDTE.ProjectItems)
        For Each Pit As EnvDTE.ProjectItem In Pits
            ShowProjectItemType(Pit)
        Next

        ' All items of one level are visited before any of their children.
        For Each Pit As EnvDTE.ProjectItem In Pits
            ShowProjectItemTypes(Pit.ProjectItems)
        Next
    End Sub

    Friend Sub ShowProjectItemType(Pit As EnvDTE.ProjectItem)
        For Each Prop As EnvDTE.Property In Pit.Properties
            If Prop.Name.EqualsNoCase("ItemType") Then
            ElseIf Prop.Name.EqualsNoCase("BuildAction") Then
            End If
        Next
    End Sub

    Friend Function NormalizeCRLF(TempText As String) As String
        ' The order matters: CRLF is collapsed to LF first so the CR of each pair is not
        ' turned into a second LF. For "a\r\nb\rc\n" the steps give "a\nb\rc\n", then
        ' "a\nb\nc\n", then "a\r\nb\r\nc\r\n". Replacing lone CR first would turn every "\r\n"
        ' into two line breaks.
        TempText = TempText.Replace(vbCrLf, vbLf)
        TempText = TempText.Replace(ControlChars.Cr, ControlChars.Lf)
        TempText = TempText.Replace(vbLf, vbCrLf)
        Return TempText
    End Function

    Friend Function EqualsWithNormalizedCRLF(t1 As String, t2 As String) As Boolean
        ' Texts that differ only in CR, LF or CRLF line endings compare equal; any other
        ' difference still counts. Neither argument may be Nothing, since Replace is called on
        ' it.
        Return NormalizeCRLF(t1) = NormalizeCRLF(t2)
    End Function

    ''' <summary>
    ''' AxHost exposes its picture, font and colour conversions only to derived classes, so
    ''' inheriting it makes them callable here. The constructor passes the class identifier that
    ''' AxHost requires.
    ''' </summary>
    <PermissionSet(SecurityAction.Demand, Name:="FullTrust")>
    Friend Class OLECvt
        Inherits AxHost
        Public Sub New()
            MyBase.New("59EE46BA-677D-4d20-BF10-8D8067CB8B32")
        End Sub 'New

        Public Shared Function ToOLEPic(i As Image) As stdole.StdPicture
            Return CType(GetIPictureDispFromPicture(i), stdole.StdPicture)
        End Function

        Public Shared Shadows Function Convert(Image As Image) As stdole.IPictureDisp
            Dim pictDisp As stdole.IPictureDisp = CType(GetIPictureFromPicture(Image), stdole.IPictureDisp)

            Return pictDisp
        End Function

        Public Shared Function ToOLEFont(f As Font) As stdole.StdFont
            Return CType(GetIFontFromFont(f), stdole.StdFont)
        End Function 'ToOLEFont

        Public Shared Function ToOleColor(c As Color) As UInteger
            Return GetOleColorFromColor(c)
        End Function 'ToOleColor
    End Class

    Friend Async Function ResumeRenumberingOnMainThreadAsync(tgv As TreeGridView) As Task
        ' Task.Run first leaves the caller's context, then the lambda switches to the main
        ' thread. The grid call therefore always runs on the UI thread, whichever thread
        ' awaits this.
        Await Task.Run(Async Function()
                           Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                           tgv.ResumeRenumbering()
                       End Function)
    End Function

    ''' <summary>
    ''' Expand the root nodes of a tree grid view regardless of the thread from which
    ''' this is called so that the task is done on the UI thread.
    ''' </summary>
    ''' <param name="tgv">The tree grid view.</param>
    ''' <returns>The task to be waited upon.</returns>
    ''' <remarks>The routine tgv.ExpandAll must be
    ''' called on the UI thread. This abstracts that requirement.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Friend Async Function ExpandAllOnMainThreadAsync(tgv As TreeGridView) As Task
        ' Same pattern as ResumeRenumberingOnMainThreadAsync: ExpandAll runs on the UI thread.
        Await Task.Run(Async Function()
                           Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                           tgv.ExpandAll()
                       End Function)
    End Function

    ''' <summary>
    ''' Expand the indicated nodes regardless of the thread on which this is called.
    ''' </summary>
    ''' <param name="tgv">The tree grid view.</param>
    ''' <param name="Node">The node to expand.</param>
    ''' <returns>The task to be waited upon.</returns>
    ''' <remarks>The routine tgv.ExpandAll must be
    ''' called on the UI thread. This abstracts that requirement.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Friend Async Function ExpandAllOnMainThreadAsync(tgv As TreeGridView, Node As TreeGridNode) As Task
        Await Task.Run(Async Function()
                           Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                           tgv.ExpandAll(Node)
                       End Function)
    End Function

    ''' <summary>
    ''' Collapse all the root nodes regardless of the thread from which this is called.
    ''' </summary>
    ''' <param name="tgv">The tree grid view.</param>
    ''' <returns>The task to be waited upon.</returns>
    ''' <remarks>The routine tgv.CollapseAll must be
    ''' called on the UI thread. This abstracts that requirement.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Friend Async Function CollapseAllOnMainThreadAsync(tgv As TreeGridView) As Task
        ' Same pattern as ResumeRenumberingOnMainThreadAsync: CollapseAll runs on the UI
        ' thread.
        Await Task.Run(Async Function()
                           Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                           tgv.CollapseAll()

                       End Function)
    End Function

    ''' <summary>
    ''' Collapse the indicated nodes and any children they may have regardless of
    ''' the calling thread.
    ''' </summary>
    ''' <param name="tgn">The tree grid node.</param>
    ''' <returns>The task to be waited upon which returns the retun value of
    ''' Collapse.</returns>
    ''' <remarks>The routine tgn.Collapse must be
    ''' called on the UI thread when the node is sited. This abstracts that requirement.</remarks>
    Friend Async Function CollapseOnMainThreadAsync(tgn As TreeGridNode) As Task(Of Boolean)
        Return Await Task.Run(Of Boolean)(Async Function()
                                              ' An unsited node is collapsed on the thread-pool
                                              ' thread without switching; only a sited node needs
                                              ' the UI thread.
                                              If tgn.IsSited Then
                                                  Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                                              End If
                                              Return tgn.Collapse
                                          End Function)
    End Function

    ''' <summary>
    ''' Expand the indicated nodes and any children they may have.
    ''' </summary>
    ''' <param name="tgn">The tree grid node.</param>
    ''' <returns>The task to be waited upon which returns the retun value of
    ''' Expand.</returns>
    ''' <remarks>The routine tgn.Expand must be
    ''' called on the UI thread when the node is sited. This abstracts that requirement.</remarks>
    <System.Runtime.CompilerServices.Extension>
    Friend Async Function ExpandOnMainThreadAsync(tgn As TreeGridNode) As Task(Of Boolean)
        Return Await Task.Run(Of Boolean)(Async Function()
                                              ' An unsited node is expanded on the thread-pool
                                              ' thread without switching; only a sited node needs
                                              ' the UI thread.
                                              If tgn.IsSited Then
                                                  Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
                                              End If
                                              Return tgn.Expand
                                          End Function)
    End Function

    Friend Async Function CloseResourceEditorWindows() As Task
        ' DTE documents must be used on the main thread, so the switch comes first.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync
        Dim doc As EnvDTE.Document = Nothing
        Dim win As EnvDTE.Window = Nothing
        Try
            For Each doc In oDte.Documents
                ' The suffix test ignores case. Each window's document is saved before
                ' closing, and the prompt covers anything left unsaved. An exception ends the
                ' whole loop and logs the window last reached.
                If doc.Name.EndsWith("resx", True, Nothing) Then
                    For Each win In doc.Windows
                        Log("Closing resource editor window " & win.Caption)
                        If win.Document IsNot Nothing Then
                            win.Document.Save("")
                        End If
                        win.Close(vsSaveChanges.vsSaveChangesPrompt)
                    Next
                End If
            Next
        Catch ex As Exception
            If win Is Nothing Then
                Log("Exception {0} in CloseResourceEditorWindows", ex.Message)
            Else
                Log("Exception {0} closing window {1}", ex.Message, win.Caption)
            End If
            Log("On UI Thread = {0}", ThreadHelper.CheckAccess)
        End Try
    End Function

    ''' <summary>
    ''' Determine whether a file is read only.
    ''' </summary>
    ''' <param name="Filename">The name of the file</param>
    ''' <returns>True if the file remains read-only. False if it is not read only or
    ''' the user has decided to make it read/write.</returns>
    ''' <remarks>It returns False also if the file doesn't exist.</remarks>
    Friend Async Function CheckReadOnlyAsync(Filename As String) As Task(Of Boolean)
        ' Returns False when the file is missing, is writable, or the user agrees to clear the
        ' flag. Returns True only when the user declines.
        Dim [ReadOnly] As Boolean = False

        If File.Exists(Filename) Then
            Dim FA As FileAttribute = CType(IO.File.GetAttributes(Filename), FileAttribute)
            If (FA And FileAttribute.ReadOnly) <> 0 Then
                Dim Result As DialogResult = Await ErrorMessageService.ShowMessageAsync(
                    String.Format(MLString.ml_string(1402, "The file {0} is readonly."), Filename) & vbCrLf & vbCrLf &
                    MLString.ml_string(1403, "Should the Multi-Language remove the protection, so that it can modify the file?"),
                    MessageBoxButtons.YesNo,
                    MessageBoxIcon.Question,
                    MessageBoxDefaultButton.Button1)

                If Result = DialogResult.Yes Then
                    File.SetAttributes(Filename, CType(FA And Not FileAttribute.ReadOnly, FileAttributes))
                Else
                    [ReadOnly] = True
                End If
            End If
        End If

        Return [ReadOnly]
    End Function

    Friend Async Function CheckOutAndCheckReadOnlyAsync(FileName As String) As Task(Of Boolean)
        ' Checkout comes first, so the read-only test and the prompt see the file's state
        ' after any checkout.
        CheckOutFile(FileName)
        Return Await CheckReadOnlyAsync(FileName)
    End Function

    Friend Async Function MicrosoftTranslatorReallyAvailableAsync(MLProject As ProjectInfoEx) As Task(Of Boolean)
        ' Microsoft Translator also needs the service status to be available. The checks
        ' short-circuit, so OriginalLanguageAsync is awaited only when a project with an
        ' original language is given.
        Dim ReallyAvailable As Boolean = (
                (MTWrapper.Status = enumTranslatorStatus.tsServiceAvailable) AndAlso
                (GeneralSettings.UseMicrosoftTranslator) AndAlso
                (MLProject IsNot Nothing) AndAlso
                (MLProject.OriginalLanguageDefined))
        If ReallyAvailable Then
            Return (Await MLProject.OriginalLanguageAsync).MicrosoftTranslatorSupport
        Else
            Return False
        End If
    End Function

    Friend Async Function GoogleTranslatorReallyAvailableAsync(MLProject As ProjectInfoEx) As Task(Of Boolean)
        ' Unlike the Microsoft check, no service status is tested; only the setting and the
        ' original language's support count.
        Dim ReallyAvailable As Boolean = (
                (GeneralSettings.UseGoogleTranslator) AndAlso
                (MLProject IsNot Nothing) AndAlso
                (MLProject.OriginalLanguageDefined))
        If ReallyAvailable Then
            Return (Await MLProject.OriginalLanguageAsync).GoogleTranslatorSupport
        Else
            Return False
        End If
    End Function

    Friend Async Function DeepLTranslatorReallyAvailableAsync(MLProject As ProjectInfoEx) As Task(Of Boolean)
        ' No service status is tested; only the setting and the original language's
        ' DeepLSourceSupport count.
        Dim ReallyAvailable As Boolean = (
                (GeneralSettings.UseDeepLTranslator) AndAlso
                (MLProject IsNot Nothing) AndAlso
                (MLProject.OriginalLanguageDefined))
        If ReallyAvailable Then
            Return (Await MLProject.OriginalLanguageAsync).DeepLSourceSupport
        Else
            Return False
        End If
    End Function

    Friend Async Function RenameFileToBackupAsync(RcFileName As String) As Task(Of (Boolean, String))
        Dim success As Boolean = True
        Dim index As Integer = 0
        Dim ExcelProjectFileNameBackup As Boolean = False

        Dim FileName As String = RcFileName & ".backup"

        Do
            ' Here success means the candidate name is still occupied. It is set True when a
            ' file of that name exists and reset to False once that file is deleted, so the
            ' loop stops at the first name that is free or could be freed.
            success = File.Exists(FileName)
            If success Then
                Try
                    Log("Before export: Deleting " & FileName)
                    File.Delete(FileName)
                    success = False
                Catch ex As Exception
                    Log(ex.GetType.ToString)
                End Try
            End If

            ' Names are tried in the order RcFileName.backup, .bk1, .bk2 and so on. The loop
            ' gives up when index reaches UnlicensedTotalTranslationLimit, 100, so at most
            ' .backup and .bk1 to .bk99 are tried.
            If success Then
                index += 1
                FileName = RcFileName & ".bk" & index
            End If
        Loop While success AndAlso index < UnlicensedTotalTranslationLimit

        ' Every candidate stayed occupied: the user is told, the returned flag is False, and
        ' FileName holds the last name formed.
        If success Then
            Await ErrorMessageService.ShowMessageAsync(String.Format(MLString.ml_string(1409, "Failed to delete backup file for {0}"), RcFileName),
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation,
                MessageBoxDefaultButton.Button1)
        Else
            If File.Exists(RcFileName) Then
                Try
                    Log("Renaming {0} to {1}", RcFileName, FileName)
                    File.Move(RcFileName, FileName)
                    ExcelProjectFileNameBackup = True
                Catch ex As Exception
                    ' The backup file serves no purpose here so there's no need to return an error
                    ' message to the user. He was already issued warning.
                    Log(ex.GetType.ToString)
                End Try
            Else
                ' A missing RcFileName counts as a successful backup, so callers can go on to
                ' write the file.
                ExcelProjectFileNameBackup = True
            End If
        End If

        ' Returns whether the original file is out of the way, and the backup name that was
        ' used.
        Return (ExcelProjectFileNameBackup, FileName)
    End Function

    Friend Async Function WaitABit() As Task
        ' The first call only starts the stopwatch. Later calls pause for 5 ms once more than
        ' 50 ms have passed since the last pause, so a long loop calling this yields about
        ' every 50 ms. The stopwatch is module-wide, so all callers share one time slice.
        If TimeSlice Is Nothing Then
            TimeSlice = Stopwatch.StartNew
        Else
            If TimeSlice.ElapsedMilliseconds > 50 Then
                Await Task.Delay(5)
                TimeSlice.Restart()
            End If
        End If
    End Function
    ''' <summary>
    ''' Shows Message, with its parameters filled in, in a message box with the buttons of
    ''' MessageType.
    ''' </summary>
    Friend Function ShowUserMsgAsync(MessageType As enumMessageType, Message As SystemString) As Task(Of DialogResult)
        Return ErrorMessageService.ShowMessageAsync(Message.ToString(), CType(MessageType, MessageBoxButtons))
    End Function
End Module
