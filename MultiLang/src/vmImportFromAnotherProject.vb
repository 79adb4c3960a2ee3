' Backs a dialog that loads strings and their translations from another source and imports a
' chosen subset into the current project; the source can be a .resx file with its culture
' siblings, another Multi-Language project file, a compiled .res file or an .rc script. Each
' reader refills ResourceItems, with one entry per resource holding a dictionary of translations
' keyed by IETF tag, and refills Cultures. It then calls CompareToProject to mark what already
' exists in the current project and raises RegenerateColumns. ApplyScope turns those match flags
' and the scope options into Selected flags, and runs again whenever a scope or translations
' option changes; changing the matching option reruns the whole comparison. Execute_ImportCommand
' writes the selected items through MLProject, saves the dialog options to Settings and closes the
' window.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports Path = System.IO.Path

''' <summary>
''' Source kinds a file can be read as; the values are stored as integers in Settings and cast back
''' in the constructor.
''' </summary>
Public Enum ImportFromAnotherProjectOption
    FromResx = 0
    FromProject = 10
    FromRes = 20
    FromRc = 30
End Enum

''' <summary>
''' Which translations of a resource found in the project ApplyScope preselects; also persisted as
''' an integer in Settings.
''' </summary>
Public Enum ImportFromAnotherProjectTranslations
    MissingTranslations = 0
    AllTranslations = 10
    AllTexts = 20
End Enum

''' <summary>
''' Key CompareToProject uses to find an imported resource in the current project; persisted as an
''' integer in Settings.
''' </summary>
Public Enum ImportFromAnotherProjectMatch
    ResourceName = 0
    OriginalText = 10
End Enum

''' <summary>
''' The WPF window is reached only through the late-bound win property. MLProject must be supplied
''' through the constructor that takes a project for comparison, scope and import to have any
''' effect.
''' </summary>
Public Class vmImportFromAnotherProject
    Inherits BindableBase


    ''' <summary>
    ''' Raised at the end of each successful read, after ResourceItems and Cultures have been
    ''' refilled and compared.
    ''' </summary>
    Public Event RegenerateColumns As RegenerateColumnsEventHandler
    Public Delegate Sub RegenerateColumnsEventHandler()

    ''' <summary>
    ''' These defaults apply only until the project constructor loads the saved settings.
    ''' </summary>
    Private _ResourceFile As String = Nothing
    Private _ImportOption As ImportFromAnotherProjectOption = ImportFromAnotherProjectOption.FromResx
    Private _TranslationsOption As ImportFromAnotherProjectTranslations = ImportFromAnotherProjectTranslations.AllTranslations
    Private _MatchingOption As ImportFromAnotherProjectMatch = ImportFromAnotherProjectMatch.ResourceName
    ''' <summary>
    ''' Scope flags read by ApplyScope: whether resources missing from the current project, and
    ''' resources already in it, start out selected.
    ''' </summary>
    Private _missingResources As Boolean = True
    Private _presentResources As Boolean = True


    Public Property win As Object ' the window (WPF); Object so that the view model loads where WPF does not


    ''' <summary>
    ''' When True, assigning ResourceFile reads the file at once; when False the ReadFile command
    ''' must be run.
    ''' </summary>
    Public Property AutomaticRefresh As Boolean = False


    ''' <summary>
    ''' The current MultiLangProject
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property MLProject As MultiLangProject.ProjectInfoEx

    ''' <summary>
    ''' the content of te MultiLangTranslationControl
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ResourceItems As New ObjectModel.ObservableCollection(Of clsImportFromResource)

    ''' <summary>
    ''' Cultures found in the last file read; each reader clears and refills it.
    ''' </summary>
    Public ReadOnly Property Cultures As New List(Of Globalization.CultureInfo)

    ''' <summary>
    ''' Command to browse to an existing resource or project file
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property BrowseResourceFile As ICommand = New RelayCommand(AddressOf Execute_BrowseResourceFile)


    ''' <summary>
    ''' Reads ResourceFile with the reader chosen by its extension; see Execute_ReadFile.
    ''' </summary>
    Public ReadOnly Property ReadFile As ICommand = New CommunityToolkit.Mvvm.Input.AsyncRelayCommand(AddressOf Execute_ReadFile)

    ''' <summary>
    ''' Command to add the selected resources from the resource file to the translation control
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ImportCommand As ICommand = New CommunityToolkit.Mvvm.Input.AsyncRelayCommand(AddressOf Execute_ImportCommand)

    ''' <summary>
    ''' Command to close the Dialog
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property CancelCommand As ICommand = New RelayCommand(AddressOf Execute_CancelCommand)

    ''' <summary>
    ''' Command to select all
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SelectAll As ICommand = New RelayCommand(AddressOf Execute_SelectAll)

    ''' <summary>
    ''' Command to select none
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SelectNone As ICommand = New RelayCommand(AddressOf Execute_SelectNone)

    ''' <summary>
    ''' Command to toggle the selaction state
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ToggleSelection As ICommand = New RelayCommand(AddressOf Execute_ToggleSelection)

    ''' <summary>
    ''' the chosen resource file
    ''' </summary>
    ''' <returns></returns>
    Public Property ResourceFile As String
        Get
            Return _ResourceFile
        End Get
        Set(value As String)
            ' The file type is derived again from the extension on every assignment, so setting
            ' ResourceFile replaces any option chosen before it.
            Me.SetProperty(_ResourceFile, value)
            ImportOption = FileTypeFromExtension(_ResourceFile)
            If (AutomaticRefresh) Then
                ' Dispatches to the reader for the derived option, which clears and refills
                ' ResourceItems.
                Select Case ImportOption
                    Case ImportFromAnotherProjectOption.FromResx
                        ReadResxFiles()
                    Case ImportFromAnotherProjectOption.FromProject
                        ReadProjectFile()
                    Case ImportFromAnotherProjectOption.FromRes
                        ReadResFile()
                    Case ImportFromAnotherProjectOption.FromRc
                        ReadRcFile()
                    Case Else

                End Select
            End If
        End Set
    End Property


    ''' <summary>
    ''' the chosen source
    ''' </summary>
    ''' <returns></returns>
    Public Property ImportOption As ImportFromAnotherProjectOption
        Get
            Return _ImportOption
        End Get
        Set(value As ImportFromAnotherProjectOption)
            ' Notifies the four boolean views so every bound option shows the new value.
            Me.SetProperty(_ImportOption, value)
            Me.OnPropertyChanged("ImportOptionResx")
            Me.OnPropertyChanged("ImportOptionProject")
            Me.OnPropertyChanged("ImportOptionRes")
            Me.OnPropertyChanged("ImportOptionRc")
        End Set
    End Property

    ''' <summary>
    ''' Boolean view of ImportOption; any assignment, even False, selects FromResx.
    ''' </summary>
    Public Property ImportOptionResx As Boolean
        Get
            Return ImportOption = ImportFromAnotherProjectOption.FromResx
        End Get
        Set(value As Boolean)
            ImportOption = ImportFromAnotherProjectOption.FromResx
        End Set
    End Property

    ''' <summary>
    ''' Read-only views; FromRes and FromRc are reached through the file extension or the saved
    ''' setting, not through these properties.
    ''' </summary>
    Public ReadOnly Property ImportOptionRes As Boolean
        Get
            Return ImportOption = ImportFromAnotherProjectOption.FromRes
        End Get
    End Property

    Public ReadOnly Property ImportOptionRc As Boolean
        Get
            Return ImportOption = ImportFromAnotherProjectOption.FromRc
        End Get
    End Property

    ''' <summary>
    ''' Any assignment, even False, selects FromProject.
    ''' </summary>
    Public Property ImportOptionProject As Boolean
        Get
            Return ImportOption = ImportFromAnotherProjectOption.FromProject
        End Get
        Set(value As Boolean)
            ImportOption = ImportFromAnotherProjectOption.FromProject
        End Set
    End Property
    ''' <summary>
    ''' what translations to import
    ''' </summary>
    ''' <returns></returns>
    Public Property TranslationsOption As ImportFromAnotherProjectTranslations
        Get
            Return _TranslationsOption
        End Get
        Set(value As ImportFromAnotherProjectTranslations)
            ' After the boolean views are notified, ApplyScope recomputes the selections for the
            ' new option; existing match results are kept.
            Me.SetProperty(_TranslationsOption, value)
            Me.OnPropertyChanged("TranslationsOptionMissing")
            Me.OnPropertyChanged("TranslationsOptionAllTranslations")
            Me.OnPropertyChanged("TranslationsOptionAllTexts")
            ApplyScope()
        End Set
    End Property


    ''' <summary>
    ''' Boolean views of TranslationsOption; any assignment, even False, selects the option the
    ''' property names.
    ''' </summary>
    Public Property TranslationsOptionMissing As Boolean
        Get
            Return TranslationsOption = ImportFromAnotherProjectTranslations.MissingTranslations
        End Get
        Set(value As Boolean)
            TranslationsOption = ImportFromAnotherProjectTranslations.MissingTranslations
        End Set
    End Property

    Public Property TranslationsOptionAllTranslations As Boolean
        Get
            Return TranslationsOption = ImportFromAnotherProjectTranslations.AllTranslations
        End Get
        Set(value As Boolean)
            TranslationsOption = ImportFromAnotherProjectTranslations.AllTranslations
        End Set
    End Property

    Public Property TranslationsOptionAllTexts As Boolean
        Get
            Return TranslationsOption = ImportFromAnotherProjectTranslations.AllTexts
        End Get
        Set(value As Boolean)
            TranslationsOption = ImportFromAnotherProjectTranslations.AllTexts
        End Set
    End Property

    ''' <summary>
    '''how to match resources in the current project
    ''' </summary>
    ''' <returns></returns>
    Public Property MatchingOption As ImportFromAnotherProjectMatch
        Get
            Return _MatchingOption
        End Get
        Set(value As ImportFromAnotherProjectMatch)
            ' A new matching rule invalidates InProject and StringID on every item, so the full
            ' comparison is rerun, and that comparison in turn reapplies the scope.
            Me.SetProperty(_MatchingOption, value)
            Me.OnPropertyChanged("MatchingOptionResourceName")
            Me.OnPropertyChanged("MatchingOptionOriginalText")
            CompareToProject()
        End Set
    End Property

    ''' <summary>
    ''' Boolean views of MatchingOption; any assignment, even False, selects the option the property
    ''' names.
    ''' </summary>
    Public Property MatchingOptionResourceName As Boolean
        Get
            Return MatchingOption = ImportFromAnotherProjectMatch.ResourceName
        End Get
        Set(value As Boolean)
            MatchingOption = ImportFromAnotherProjectMatch.ResourceName
        End Set
    End Property

    Public Property MatchingOptionOriginalText As Boolean
        Get
            Return MatchingOption = ImportFromAnotherProjectMatch.OriginalText
        End Get
        Set(value As Boolean)
            MatchingOption = ImportFromAnotherProjectMatch.OriginalText
        End Set
    End Property

    ''' <summary>
    ''' missing resources
    ''' </summary>
    ''' <returns></returns>
    Public Property MissingResources As Boolean
        Get
            Return _missingResources
        End Get
        Set(value As Boolean)
            ' Only Selected flags change; the match results from CompareToProject are reused.
            Me.SetProperty(_missingResources, value)
            ApplyScope()
        End Set
    End Property


    ''' <summary>
    ''' resources present in the projext 
    ''' </summary>
    ''' <returns></returns>
    Public Property PresentResources As Boolean
        Get
            Return _presentResources
        End Get
        Set(value As Boolean)
            Me.SetProperty(_presentResources, value)
            ApplyScope()
        End Set
    End Property

    ''' <summary>
    ''' Leaves MLProject unset, so CompareToProject and ApplyScope return without changing anything.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(prj As MultiLangProject.ProjectInfoEx)
        ' The project is stored first because the option setters below call CompareToProject and
        ' ApplyScope, which check MLProject. The item list is still empty at this point, so those
        ' calls change nothing.
        _MLProject = prj
        ' AutomaticRefresh is still False here, so this only derives ImportOption from the
        ' extension; the saved source option on the next line then replaces it.
        ResourceFile = Settings.Default.ImportFromResxFile
        ' Saved integers are cast back to the enums, so the enum values must stay stable for
        ' stored settings to keep their meaning.
        ImportOption = CType(Settings.Default.ImportFromSource, ImportFromAnotherProjectOption)
        TranslationsOption = CType(Settings.Default.ImportFromTranslations, ImportFromAnotherProjectTranslations)
        MatchingOption = CType(Settings.Default.ImportFromMatching, ImportFromAnotherProjectMatch)
        MissingResources = Settings.Default.ImportFromMissingResources
        PresentResources = Settings.Default.ImportFromPresentResources
        ' Read properies from settings

    End Sub

    ''' <summary>
    ''' Opens a file dialog at the current file. A picked file goes through the ResourceFile setter,
    ''' which derives the option again and may read the file. Any exception is reported through
    ''' ErrorMessageService.
    ''' </summary>
    Private Sub Execute_BrowseResourceFile()
        Try
            Dim dlg As Microsoft.Win32.OpenFileDialog
            dlg = New Microsoft.Win32.OpenFileDialog()
            dlg.FileName = ResourceFile
            ' GetDirectoryName throws for some malformed paths; the exception is swallowed and the
            ' dialog opens at its default folder.
            Try
                dlg.InitialDirectory = Path.GetDirectoryName(ResourceFile)
            Catch ex As Exception
            End Try

            ' The first filter entry combines all supported kinds. Project files are listed by
            ' their _ml.xml suffix, while FileTypeFromExtension looks only at the final .xml
            ' extension.
            dlg.Filter = "Resource and Multi-Language files " _
                 & "(*.resx;*_ml.xml;*.res;*.rc)|*.resx;*_ml.xml;*.res;*.rc|" _
                & "Resource files (*.resx)|*.resx|" _
                & "Multi-Language project files (*_ml.xml)|*_ml.xml|" _
                & ".res binary resource files (*.res)|*.res|" _
                & ".rc resource script files (*.rc)|*.rc|" _
                & "All files (*.*)|*.*"

            dlg.Multiselect = False
            dlg.Title = "Select a resource file"

            ' ShowDialog returns a nullable Boolean; a cancelled or closed dialog leaves
            ' ResourceFile unchanged.
            If (dlg.ShowDialog()) Then

                ResourceFile = dlg.FileName
            End If

        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Closes the dialog with DialogResult False, through late binding on win.
    ''' </summary>
    Private Sub Execute_CancelCommand()
        win.DialogResult = False
        If win IsNot Nothing Then win.Close()
    End Sub
    ''' <summary>
    ''' Reads a .resx base file and every file beside it named base.culture.resx. Base strings
    ''' become items with OriginalText, and each culture file adds translations keyed by the culture
    ''' part of its name. Keys the base file lacks become new items. Nothing happens when
    ''' ResourceFile does not exist; other failures are shown through ErrorMessageService.
    ''' </summary>
    Private Sub ReadResxFiles()
        Try
            If (System.IO.File.Exists(ResourceFile)) Then
                Dim folder As String
                Dim name As String
                Dim allparts As String()
                Dim filename As String
                Dim ext As String
                ' Previous results are discarded before anything new is read.
                ResourceItems.Clear()
                Cultures.Clear()
                folder = System.IO.Path.GetDirectoryName(ResourceFile)
                filename = System.IO.Path.GetFileName(ResourceFile)
                name = System.IO.Path.GetFileNameWithoutExtension(ResourceFile)
                ext = System.IO.Path.GetExtension(ResourceFile)
                ' allparts counts the dot-separated pieces: "Strings.resx" gives 2 and
                ' "Strings.de.resx" gives 3.
                allparts = filename.Split("."c)

                If ext.EqualsNoCase(".resx") Then

                    ' Three or more dot parts mean a culture file was picked when the shorter base
                    ' file exists. Stripping one more extension turns "Strings.de" into "Strings".
                    If (allparts.Count > 2 AndAlso IO.File.Exists(IO.Path.Combine(folder, String.Format("{0}.resx", System.IO.Path.GetFileNameWithoutExtension(name))))) Then
                        name = System.IO.Path.GetFileNameWithoutExtension(name)
                    End If

                    ' If a culture file was picked and no base file sits beside it, name still
                    ' includes the culture. basefile is then the picked file itself, and its
                    ' strings become the originals.
                    Dim basefile As String = IO.Path.Combine(folder, String.Format("{0}.resx", name))

                    ' Only entries that are not serialized objects and hold string content come
                    ' back; see ReadResxStrings.
                    Dim strings As Dictionary(Of String, String) = ReadResxStrings(basefile, folder, Nothing)
                    For Each currentString As KeyValuePair(Of String, String) In strings

                        Dim ri As clsImportFromResource
                        ri = New clsImportFromResource With {.ResourceName = currentString.Key, .OriginalText = currentString.Value}
                        ResourceItems.Add(ri)
                    Next
                    ' Only the top folder is searched; the pattern also matches multi-part
                    ' cultures such as "Strings.de-DE.resx".
                    Dim files As String() = IO.Directory.GetFiles(folder, String.Format("{0}.*.resx", name), IO.SearchOption.TopDirectoryOnly)

                    For Each aNeutralFile As String In files
                        ' The culture is the part between the base name and ".resx", for example
                        ' "de-DE" from "Strings.de-DE.resx". A part that CultureInfo rejects causes
                        ' the whole file to be skipped.
                        Dim neutralext As String = IO.Path.GetFileNameWithoutExtension(aNeutralFile).Substring(name.Length + 1)
                        ' Nothing marks a file whose culture part is not a culture name
                        ' CultureInfo accepts.
                        Dim neutralCulture As Globalization.CultureInfo = Nothing
                        Try
                            neutralCulture = New Globalization.CultureInfo(neutralext)
                        Catch ex As Exception
                            neutralCulture = Nothing
                        End Try
                        If neutralCulture IsNot Nothing Then
                            ' Each accepted culture is added in the order Directory.GetFiles
                            ' returns the files.
                            Cultures.Add(neutralCulture)
                            Dim localizedStrings As Dictionary(Of String, String) = ReadResxStrings(aNeutralFile, folder, Nothing)
                            For Each currentLocalizedString As KeyValuePair(Of String, String) In localizedStrings
                                ' Items are matched by exact, case-sensitive resource name, with a
                                ' linear search for each key.
                                Dim ri As clsImportFromResource = ResourceItems.FirstOrDefault(Function(x) x.ResourceName = currentLocalizedString.Key)
                                If ri IsNot Nothing Then
                                    ' The dictionary is keyed by the culture part exactly as
                                    ' written, so "de" and "de-DE" stay separate entries.
                                    If ri.Translations.ContainsKey(neutralext) Then
                                        ri.Translations(neutralext).ImportedTranslation = currentLocalizedString.Value
                                    Else
                                        Dim trans As clsImportFromTranslation = New clsImportFromTranslation() With
                                            {.IetfTag = neutralext, .ImportedTranslation = currentLocalizedString.Value}
                                        ri.Translations.Add(neutralext, trans)
                                    End If
                                Else
                                    ' A key found only in a culture file still becomes an item,
                                    ' with OriginalText Nothing.
                                    ri = New clsImportFromResource With {.ResourceName = currentLocalizedString.Key, .OriginalText = Nothing}
                                    ResourceItems.Add(ri)
                                    Dim trans As clsImportFromTranslation
                                    trans = New clsImportFromTranslation() With {.IetfTag = neutralext, .ImportedTranslation = currentLocalizedString.Value}
                                    ri.Translations.Add(neutralext, trans)
                                End If
                            Next
                        End If
                    Next
                End If
                ' Comparison and scope run only after every culture file is merged, so
                ' translations added by later files are also checked against the project.
                CompareToProject()
                RaiseEvent RegenerateColumns()
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns key-to-text pairs from one .resx file. Entries that hold serialized objects, fail to
    ''' convert or are not strings are left out, and so are values that fail HasRealContent. With
    ''' UseResXDataNodes each value is converted only when GetValue is called, so a failing entry is
    ''' caught and skipped on its own.
    ''' </summary>
    Private Function ReadResxStrings(filename As String, folder As String, TypeResolver As ComponentModel.Design.ITypeResolutionService) As Dictionary(Of String, String)
        Dim dict As New Dictionary(Of String, String)()
        Dim dictEntry As Collections.DictionaryEntry
        Dim key As String
        ' Serialized nodes are found from the raw XML before the reader runs, so GetValue is never
        ' called for them.
        Dim serializedNames As HashSet(Of String) = ResxSerializedNodeNames(filename)
        Using resXResourceReader As System.Resources.ResXResourceReader = New System.Resources.ResXResourceReader(filename, TypeResolver)
            If resXResourceReader IsNot Nothing Then

                ' Relative file references inside the .resx resolve against the file's own folder.
                resXResourceReader.BasePath = folder
                resXResourceReader.UseResXDataNodes = True
                Dim oEnum As IDictionaryEnumerator = resXResourceReader.GetEnumerator

                'looping through resources.
                While oEnum.MoveNext
                    dictEntry = oEnum.Current
                    key = dictEntry.Key
                    Dim res As System.Resources.ResXDataNode = CType(dictEntry.Value, System.Resources.ResXDataNode)
                    ' Skipped names are compared exactly as they appear in the name attribute.
                    If res IsNot Nothing AndAlso Not serializedNames.Contains(key) Then
                        Dim resvalue As Object = Nothing
                        Try
                            resvalue = res.GetValue(TypeResolver)
                        Catch ex As Exception
                            resvalue = Nothing
                        End Try
                        ' TryCast gives Nothing for values that are not strings, for example
                        ' images.
                        Dim strvalue As String = TryCast(resvalue, String)
                        If strvalue.HasRealContent Then
                            dict.Add(key, strvalue)
                        End If
                    End If
                End While
            End If
        End Using
        Return dict
    End Function

    ''' <summary>
    ''' names of the data nodes in a resx file that hold serialized objects (mimetype attribute)
    ''' </summary>
    Private Shared Function ResxSerializedNodeNames(filename As String) As HashSet(Of String)
        ' The scan uses a plain XmlReader with DTD processing ignored and no resolver, so no
        ' external content is fetched; a data element without a name attribute adds an empty
        ' string.
        Dim names As New HashSet(Of String)()
        Dim xmlSettings As New Xml.XmlReaderSettings With {.DtdProcessing = Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
        Using reader As Xml.XmlReader = Xml.XmlReader.Create(filename, xmlSettings)
            While reader.Read()
                If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.LocalName = "data" Then
                    If Not String.IsNullOrEmpty(reader.GetAttribute("mimetype")) Then
                        names.Add(If(reader.GetAttribute("name"), String.Empty))
                    End If
                End If
            End While
        End Using
        Return names
    End Function

    ''' <summary>
    ''' Reads a compiled .res file through ResFileUtil. Each string ID becomes one item, whose
    ''' OriginalText comes from the locale that maps to the project's original language. Every
    ''' locale's text for that ID becomes a translation keyed by the mapped IETF tag. Locale IDs
    ''' that CultureInfo rejects are ignored.
    ''' </summary>
    Private Sub ReadResFile()
        Try
            If (System.IO.File.Exists(ResourceFile)) Then
                Dim languages As New Dictionary(Of UInt32, String)()
                Dim resourcenames As New List(Of String)()
                Dim allCultures As New List(Of Globalization.CultureInfo)()
                ' Default locale for OriginalText; replaced below if a locale in the file maps to
                ' the project's original tag.
                Dim orgLCID As Integer = MLProject.OriginalCultureInfo.LCID
                ResourceItems.Clear()
                Cultures.Clear()
                Dim resfile As New ResFileUtil.ResFile()
                resfile.Filename = ResourceFile
                resfile.Import()
                ' First pass: collects every valid culture in the file so the second pass can
                ' count how many share a parent.
                For Each localeId As Integer In resfile.Locales
                    Dim culture As Globalization.CultureInfo = Nothing
                    Try
                        culture = New Globalization.CultureInfo(localeId)
                        allCultures.Add(culture)
                    Catch ex As Exception

                    End Try
                Next
                ' Second pass: maps each locale to the tag it will use. A specific culture the
                ' project lacks maps to its neutral parent when the project has the parent and
                ' only one culture in the file belongs to it. Example: with en-US and de-DE in the
                ' file and a project that has de but not de-DE, de-DE maps to de. With both de-DE
                ' and de-AT in the file the count is 2, so de-DE is kept.
                For Each localeId As UInt32 In resfile.Locales
                    Dim culture As Globalization.CultureInfo = Nothing
                    Try
                        culture = New Globalization.CultureInfo(CType(localeId, Integer))
                        Dim lang As MyCultureInfo = MLProject.Languages.GetByIetfTag(culture.IetfLanguageTag)
                        If lang Is Nothing AndAlso Not culture.IsNeutralCulture Then
                            lang = MLProject.Languages.GetByIetfTag(culture.Parent.IetfLanguageTag)
                            If (lang IsNot Nothing AndAlso allCultures.Where(Function(x) x.IetfLanguageTag = lang.IetfTag OrElse x.Parent.IetfLanguageTag = lang.IetfTag).Count = 1) Then
                                culture = culture.Parent
                            End If
                        End If
                        ' The locale whose mapped tag equals the original language supplies
                        ' OriginalText below.
                        If (culture.IetfLanguageTag = MLProject.OriginalIetfTag) Then
                            orgLCID = localeId
                        End If
                        Cultures.Add(culture)
                        ' Converts each string's locale ID to its tag in the loop below; a locale
                        ' that failed above has no entry, and its strings are ignored.
                        languages.Add(localeId, culture.IetfLanguageTag)
                    Catch ex As Exception

                    End Try
                Next

                ' One item per string ID listed by the string table.
                For Each resID As UInt32 In resfile.Strings.ResIds

                    Dim resstring As ResFileUtil.ResString
                    resstring = resfile.Strings.GetByLocaleAndResId(orgLCID, resID)

                    Dim resName As String
                    ' A name is fabricated from the original text when there is any; otherwise it
                    ' is built from the ID, so ID 101 with no original text gives "IDS_101". The
                    ' name is then passed through CheckUniqueResourceName with the names used so
                    ' far in this file, and the result is recorded.
                    If resstring IsNot Nothing AndAlso resstring.Text.HasRealContent Then
                        resName = ResourceNameUtil.FabricateNonUniqueResourceName(resstring.Text)
                    Else
                        resName = $"IDS_{resID}"
                    End If
                    resName = ResourceNameUtil.CheckUniqueResourceName(resName, resourcenames)
                    resourcenames.Add(resName)
                    Dim ri As New clsImportFromResource
                    ri.ResourceName = resName
                    ri.OriginalText = resstring?.Text
                    ResourceItems.Add(ri)
                    ' The original-language string is included too, so when its locale maps to the
                    ' original tag it appears as a translation; the AllTranslations scope leaves
                    ' that one unselected.
                    For Each translation As ResFileUtil.ResString In resfile.Strings.Where(Function(x) x.ResId = resID)
                        If (languages.ContainsKey(translation.LocaleId)) Then
                            Dim ietf As String
                            ietf = languages(translation.LocaleId)
                            ' Two locales mapped to the same tag share one entry, and the later
                            ' text overwrites the earlier.
                            If (ri.Translations.ContainsKey(ietf)) Then
                                ri.Translations(ietf).ImportedTranslation = translation.Text
                            Else
                                Dim clsTranslation As clsImportFromTranslation = New clsImportFromTranslation() With
                                    {.IetfTag = ietf, .ImportedTranslation = translation.Text}
                                ri.Translations.Add(ietf, clsTranslation)
                            End If
                        End If
                    Next
                Next

                CompareToProject()
                RaiseEvent RegenerateColumns()
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the string resources of an .rc script through clsSimpleRcFile. The result has the same
    ''' shape as ReadResFile, but language names are used instead of locale IDs, and each resource's
    ''' symbol is its name when it has one.
    ''' </summary>
    Private Sub ReadRcFile()
        Try
            If (System.IO.File.Exists(ResourceFile)) Then
                Dim languages As New Dictionary(Of String, String)()
                Dim resourcenames As New List(Of String)()
                Dim allCultures As New List(Of Globalization.CultureInfo)
                ' Default language key for OriginalText; replaced when a language in the file maps
                ' to the project's original tag.
                Dim orgLanguage As String = MLProject.OriginalIetfTag
                ResourceItems.Clear()
                Cultures.Clear()
                Dim rcfile As New SortedDictionary(Of String, Integer)
                Dim rcresources As New Dictionary(Of Integer, RcStringResource)()
                Dim rclocales As New HashSet(Of String)()
                ' Fills the collections passed in; rcresources and rclocales are used below.
                clsSimpleRcFile.ReadStringTable(ResourceFile, rcfile, rcresources, rclocales)

                For Each language As String In rclocales
                    Dim culture As Globalization.CultureInfo = Nothing
                    Try
                        culture = New Globalization.CultureInfo(language)
                        allCultures.Add(culture)
                    Catch ex As Exception

                    End Try
                Next
                ' Same parent rule as in ReadResFile: a specific language the project lacks maps
                ' to its neutral parent when the project has the parent and no other culture in
                ' the file shares it.
                For Each language As String In rclocales
                    Try

                        Dim cultureFound As Globalization.CultureInfo = New Globalization.CultureInfo(language)
                        Dim culture As Globalization.CultureInfo = cultureFound
                        Dim lang As MyCultureInfo = MLProject.Languages.GetByIetfTag(language)

                        If lang Is Nothing AndAlso Not cultureFound.IsNeutralCulture Then
                            lang = MLProject.Languages.GetByIetfTag(cultureFound.Parent.IetfLanguageTag)
                            If (lang IsNot Nothing AndAlso allCultures.Where(Function(x) x.IetfLanguageTag = lang.IetfTag OrElse x.Parent.IetfLanguageTag = lang.IetfTag).Count = 1) Then
                                culture = cultureFound.Parent
                            End If

                        End If
                        If (culture.IetfLanguageTag = MLProject.OriginalIetfTag) Then
                            orgLanguage = language
                        End If
                        Cultures.Add(culture)
                        languages.Add(language, culture.IetfLanguageTag)
                    Catch ex As Exception

                    End Try
                Next
                Dim resName As String
                ' Items are created in the order of rcresources.Values.
                For Each resource As MultiLangCommon.RcStringResource In rcresources.Values
                    resName = resource.ResourceSymbol
                    Dim originalText As String = Nothing
                    ' Resources with no text in the original language keep OriginalText Nothing.
                    If resource.Translations.ContainsKey(orgLanguage) Then

                        originalText = resource.Translations(orgLanguage)
                    End If
                    ' A symbol from the script is used as written; only resources without one get
                    ' a fabricated or IDS_ name, and every name is then made unique.
                    If resName.IsNullOrEmpty Then
                        If originalText.HasRealContent() Then
                            resName = ResourceNameUtil.FabricateNonUniqueResourceName(originalText)
                        Else
                            resName = $"IDS_{resource.ResourceID}"
                        End If

                    End If
                    resName = ResourceNameUtil.CheckUniqueResourceName(resName, resourcenames)
                    resourcenames.Add(resName)
                    Dim ri As New clsImportFromResource With {.ResourceName = resName, .OriginalText = originalText}
                    ResourceItems.Add(ri)
                    For Each translation As KeyValuePair(Of String, String) In resource.Translations
                        ' Languages that CultureInfo rejected have no mapping, so their texts are
                        ' skipped.
                        If Not languages.ContainsKey(translation.Key) Then Continue For
                        Dim ietf As String
                        ietf = languages(translation.Key)
                        If (ri.Translations.ContainsKey(ietf)) Then
                            ri.Translations(ietf).ImportedTranslation = translation.Value
                        Else
                            Dim clsTranslation As clsImportFromTranslation = New clsImportFromTranslation() With
                                {.IetfTag = ietf, .ImportedTranslation = translation.Value}
                            ri.Translations.Add(ietf, clsTranslation)
                        End If
                    Next

                Next

                CompareToProject()
                RaiseEvent RegenerateColumns()
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks each item InProject and sets its StringID, using -1 when the item is absent. The
    ''' lookup is either by resource name among the properties of the project's named-resource file,
    ''' or by the original text in the original language. For matched items, each translation gets
    ''' InProject and the project's current text for its tag; for unmatched items, every translation
    ''' is marked as not in the project. Ends with ApplyScope so the selections follow the new match
    ''' results.
    ''' </summary>
    Private Sub CompareToProject()
        ' Returns at once before a file has been read or without a project, so it has no effect
        ' during construction.
        If (Me.ResourceItems.Count > 0 AndAlso Me.MLProject IsNot Nothing) Then
            If Me.MatchingOption = ImportFromAnotherProjectMatch.ResourceName Then
                ' Fetched once, then searched linearly for each item by exact resource name.
                Dim props As Collections.Generic.ICollection(Of MultiLangProjectDatabase.IControlProperty) = MLProject.ProjectInfo.PropertiesForComponent(MLProject.FileForNamedResources)
                For Each ln In Me.ResourceItems
                    Dim prop As IControlProperty = props.FirstOrDefault(Function(x) x.ResourceName = ln.ResourceName)
                    ln.InProject = prop IsNot Nothing
                    ln.StringID = If(prop IsNot Nothing, prop.StringID, -1)
                Next
            Else
                'Match strings on originsal language
                For Each ln In Me.ResourceItems
                    Dim stringid As IStringID = MLProject.TranslationStore.FindExistingStringId(ln.OriginalText, MLProject.OriginalIetfTag)
                    ln.InProject = stringid IsNot Nothing
                    ln.StringID = If(stringid IsNot Nothing, stringid.ID, -1)
                Next
            End If
            'Loop the strings
            For Each ln In Me.ResourceItems
                If ln.InProject Then
                    'Compare the translations
                    For Each ltr In ln.Translations.Values
                        ' The lookup uses the matched StringID and the translation's mapped tag,
                        ' so a culture mapped to its parent is compared with the project's text
                        ' for that parent.
                        Dim tl As ITranslation = MLProject.TranslationStore.TranslationForIDAndLang(ln.StringID, ltr.IetfTag)
                        ltr.InProject = tl IsNot Nothing
                        ltr.CurrentTranslation = If(tl IsNot Nothing, tl.Text, Nothing)
                    Next
                Else
                    For Each ltr In ln.Translations.Values
                        ltr.InProject = False
                    Next
                End If
            Next
            ApplyScope()
        End If
    End Sub

    ''' <summary>
    ''' Derives Selected flags from the match results and the options. An item in the project
    ''' follows PresentResources; any other item follows MissingResources. For items in the project,
    ''' AllTexts selects every translation, AllTranslations every one except the original language,
    ''' and MissingTranslations only those the project lacks. Manual selection changes are
    ''' overwritten each time this runs.
    ''' </summary>
    Private Sub ApplyScope()
        If (Me.ResourceItems.Count > 0 AndAlso Me.MLProject IsNot Nothing) Then

            For Each ln In Me.ResourceItems
                ' Scope of original/resource
                If ln.InProject Then


                    ln.Selected = PresentResources
                Else
                    ln.Selected = MissingResources
                End If
                ' Translation flags are set independently of the item flag, but
                ' Execute_ImportCommand stores a translation only when its item is selected too.
                For Each ltr In ln.Translations.Values
                    If ln.InProject Then
                        Select Case Me.TranslationsOption
                            Case ImportFromAnotherProjectTranslations.AllTexts
                                ltr.Selected = True
                            Case ImportFromAnotherProjectTranslations.AllTranslations
                                ltr.Selected = ltr.IetfTag <> MLProject.OriginalIetfTag
                            Case ImportFromAnotherProjectTranslations.MissingTranslations
                                ltr.Selected = Not ltr.InProject
                            Case Else
                        End Select
                    Else
                        ltr.Selected = True
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Changes only item-level Selected; translation selections stay as ApplyScope left them.
    ''' </summary>
    Private Sub Execute_SelectAll()
        For Each ln In Me.ResourceItems

            ln.Selected = True

        Next
    End Sub


    Private Sub Execute_SelectNone()

        For Each ln In Me.ResourceItems

            ln.Selected = False

        Next
    End Sub

    ''' <summary>
    ''' Inverts each item's Selected flag; translations are untouched.
    ''' </summary>
    Private Sub Execute_ToggleSelection()

        For Each ln In Me.ResourceItems

            ln.Selected = Not ln.Selected

        Next
    End Sub

    ''' <summary>
    ''' Picks the reader from the upper-case extension without its dot, so any .xml file counts as a
    ''' project file. An unrecognized extension returns Nothing, which for this enum is 0, FromResx.
    ''' </summary>
    Private Function FileTypeFromExtension(filename As String) As ImportFromAnotherProjectOption
        Select Case filename.FileExtension_nodot_uc()
            Case "RESX"
                Return ImportFromAnotherProjectOption.FromResx
            Case "XML"
                Return ImportFromAnotherProjectOption.FromProject
            Case "RES"
                Return ImportFromAnotherProjectOption.FromRes
            Case "RC"
                Return ImportFromAnotherProjectOption.FromRc
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' For each selected item, an item not yet in the project first gets a new string ID from its
    ''' original text. Every selected translation whose tag is a project language is then stored
    ''' under that ID with imported-localization status, and the new item's resource name is
    ''' registered last. The ID must exist before StoreTextAsync is called with it. Afterwards the
    ''' options and the file path are saved to Settings, and the window closes with DialogResult
    ''' True.
    ''' </summary>
    Private Async Function Execute_ImportCommand() As Task


        For Each itm As clsImportFromResource In Me.ResourceItems
            If (itm.Selected) Then

                If Not itm.InProject Then
                    ' CompareToProject leaves StringID at -1 for these items, so a real ID is
                    ' obtained first.
                    itm.StringID = Await MLProject.GetNewStringIDValueExAsync(itm.OriginalText, Nothing)
                End If
                For Each translation As clsImportFromTranslation In itm.Translations.Values
                    If (translation.Selected) Then
                        ' Tags the project does not have, such as a specific culture that was kept
                        ' unmapped, are skipped without notice.
                        Dim culture As MyCultureInfo = MLProject.Languages.GetByIetfTag(translation.IetfTag)
                        If culture IsNot Nothing Then
                            Await MLProject.StoreTextAsync(itm.StringID, culture, translation.ImportedTranslation, ITranslation.enumTranslationStatus.tsImportedLocalization)
                        End If
                    End If
                Next
                If Not itm.InProject Then
                    Await MLProject.ImportResourceNameAsync(itm.StringID, itm.OriginalText, itm.ResourceName)
                End If

            End If
        Next
        ' Reached only after every selected item has been processed.
        Settings.Default.ImportFromSource = Me.ImportOption
        Settings.Default.ImportFromTranslations = Me.TranslationsOption
        Settings.Default.ImportFromMatching = Me.MatchingOption

        Settings.Default.ImportFromMissingResources = Me.MissingResources
        Settings.Default.ImportFromPresentResources = Me.PresentResources

        Settings.Default.ImportFromResxFile = Me.ResourceFile
        Settings.Default.Save()
        If win IsNot Nothing Then win.DialogResult = True
        If win IsNot Nothing Then win.Close()
    End Function

    ''' <summary>
    ''' Derives the option from the extension again, so a manually chosen option is replaced by the
    ''' file type before reading. Only the project reader is awaited; the other readers run
    ''' synchronously.
    ''' </summary>
    Private Async Function Execute_ReadFile() As Task
        Try
            ImportOption = FileTypeFromExtension(_ResourceFile)
            Select Case ImportOption
                Case ImportFromAnotherProjectOption.FromResx
                    ReadResxFiles()
                Case ImportFromAnotherProjectOption.FromProject
                    Await ReadProjectFile()
                Case ImportFromAnotherProjectOption.FromRes
                    ReadResFile()
                Case ImportFromAnotherProjectOption.FromRc
                    ReadRcFile()
            End Select
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Function

    ''' <summary>
    ''' Opens another Multi-Language project through MdbTranslationStore, used as both IProjectInfo
    ''' and ITranslationStore, and reads the named resources of its Resources.resx component.
    ''' OriginalText is that project's text in the current project's original language. Every text
    ''' it holds for the string, including that one, becomes a translation.
    ''' </summary>
    Private Async Function ReadProjectFile() As Task
        Try
            If (System.IO.File.Exists(ResourceFile)) Then

                ResourceItems.Clear()
                Cultures.Clear()
                Dim projectfile As IProjectInfo = New MultiLangProjectDatabase.MdbTranslationStore
                Dim rcDB As ITranslationStore = projectfile
                ' The same store object is initialized through each of its two interfaces before
                ' any query.
                Await projectfile.InitForProjectAsync(Nothing, False, ResourceFile)
                Await rcDB.InitForProjectAsync(Nothing, False, ResourceFile)
                Dim lang As ILanguage
                For Each lang In rcDB.ProjectLanguages

                    Dim culture As Globalization.CultureInfo = Nothing
                    Try
                        culture = New Globalization.CultureInfo(lang.IetfTag)
                        ' Cultures lists only the languages whose tags CultureInfo accepts, yet
                        ' translations are added below for every tag.
                        Cultures.Add(culture)
                    Catch ex As Exception
                    End Try
                Next

                Dim props As Collections.Generic.ICollection(Of MultiLangProjectDatabase.IControlProperty) = projectfile.PropertiesForComponent("Resources.resx")

                For Each prop As IControlProperty In props

                    ' Nothing when the other project has no text in the current original language;
                    ' the item then has OriginalText Nothing.
                    Dim translation As ITranslation = rcDB.TranslationForIDAndLang(prop.StringID, MLProject.OriginalIetfTag)
                    Dim translations As Collections.Generic.ICollection(Of ITranslation) = rcDB.TranslationsForID(prop.StringID)
                    Dim ri As clsImportFromResource
                    ri = New clsImportFromResource With {.ResourceName = prop.ResourceName, .OriginalText = If(translation IsNot Nothing, translation.Text, Nothing)}
                    ResourceItems.Add(ri)
                    For Each tran In translations
                        Dim ietf As String = tran.IetfTag
                        If (ri.Translations.ContainsKey(ietf)) Then
                            ri.Translations(ietf).ImportedTranslation = tran.Text
                        Else
                            Dim clsTranslation As clsImportFromTranslation = New clsImportFromTranslation() With
                                {.IetfTag = ietf, .ImportedTranslation = tran.Text}
                            ri.Translations.Add(ietf, clsTranslation)
                        End If
                    Next
                Next
                CompareToProject()
                RaiseEvent RegenerateColumns()
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex)
        End Try
    End Function
End Class
