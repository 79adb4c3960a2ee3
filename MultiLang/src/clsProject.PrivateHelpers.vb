' Gathers private helpers that the project object uses to set up and maintain its localization
' state. Setup first settles the original language, taking it from stored project info, then a
' Windows store app's DefaultLanguage, then add-in defaults or a wizard. The resulting IETF tag is
' stored in mOriginalIetfTag, which the resx import later uses as the language for
' original-language texts. Other helpers remove duplicate rows from the scan-result caches, build
' resource names and class prefixes, and write edited settings into mProjectInfo. The rest add the
' MlString module from a template and find project items, shared-project references and language
' folders.
Option Strict On
Option Explicit On
Option Compare Binary
Option Infer Off
Imports System.IO
Imports System.Collections.Generic
Imports System.Xml
Imports MultiLangCommon
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.CodeDom.Compiler
Imports System.Reflection
Imports System.Resources
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Friend Class clsProject
  Implements IEditableObject, INotifyPropertyChanged, IDisposable



  'String die bestimmt, daß diese Zeile im Programm nicht mehr uebersetzt werden soll.

  Private Function GetOriginalLanguage(MultipleProjectDialogShown As Boolean, WizardWasShown As Ref(Of Boolean)) As DialogResult

    ' Stays OK unless the wizard runs, in which case the wizard's dialog result is returned as is.
    Dim RetVal As DialogResult = DialogResult.OK

    ' The later sources below are tried only if this call leaves mOriginalCultureInfo as Nothing.
    GetOriginalLanguageFromProjectInfo()

    ' Try to detect the default language of a Windows store app
    If mOriginalCultureInfo Is Nothing AndAlso mWindowsStoreApp Then
      Try
        ' The project file is read as plain XML, independent of any DTE property for the default
        ' language.
        Dim doc As XDocument = XDocument.Load(mProj.FullName)
        Dim rdr As XmlReader = doc.CreateReader
        Dim root As XElement = doc.Root
        Dim ns As XNamespace = root.GetDefaultNamespace()
        ' Names are qualified with the root's default namespace; a bare "DefaultLanguage" would
        ' match nothing in a namespaced project file. Only the first match is used.
        Dim langs As IEnumerable(Of String) = From el In root.Descendants(ns + "DefaultLanguage") Select el.Value
        If langs.Count > 0 Then
          Dim s As String = langs(0)
          Try
            ' An invalid culture name is swallowed and leaves the culture as Nothing, so the
            ' settings or wizard branch below still runs.
            mOriginalCultureInfo = New System.Globalization.CultureInfo(s)
          Catch ex As Exception
            mOriginalCultureInfo = Nothing
          End Try
        End If
      Catch ex As Exception
        ' A load or parse failure is shown to the user but not rethrown, so the method continues
        ' with the fallbacks.
        Using dlg As New frmError
          dlg.ShowError(ex, "Error querying DefaultLanguage")
        End Using
      End Try
    End If

    If mOriginalCultureInfo Is Nothing Then
      ' When the caller has already shown the multiple-project dialog, the add-in defaults are
      ' applied silently instead of asking again for each project.
      If MultipleProjectDialogShown Then
        mOriginalCultureInfo = AddInSettings.DefaultOriginalLanguage
        Me.SupportSourceCode = AddInSettings.DefaultSupportSourceCode
        Me.SupportControls = AddInSettings.DefaultSupportControls
      Else
        ' Set before the dialog opens, so the caller learns the wizard ran even if the user
        ' cancels it.
        WizardWasShown.Value = True
        Using dlg As New frmNewProjectWizard
          ' The branch below decides by whether mOriginalCultureInfo is set after this dialog, not
          ' by its result.
          RetVal = dlg.ShowLangDialog(Me, mOriginalCultureInfo) 'let the user choose the original language:
        End Using
      End If
    End If
    If mOriginalCultureInfo IsNot Nothing Then
      mOriginalIetfTag = mOriginalCultureInfo.Name
      ' The language is registered in the list and the translation store first, so that the lookup
      ' on the next line finds it.
      If Not mLanguages.ExistsByIetfTag(mOriginalCultureInfo.Name) Then
        mLanguages.AddToPdb(New MyCultureInfo(mOriginalCultureInfo), mTranslationStore)
      End If
      mOriginalCulture = mLanguages.GetByIetfTag(mOriginalCultureInfo.Name)
      ' The tag is stored under "OriginalLanguageIetfTag", and the "OriginalLanguage" attribute is
      ' dropped so only one form remains in the project info.
      mProjectInfo.SetStringAttribute("OriginalLanguageIetfTag", mOriginalIetfTag)
      mProjectInfo.RemoveAttribute("OriginalLanguage")

    Else 'no original language given:
      ' Without an original language both fields are cleared, and the return value carries the
      ' wizard's result, such as Cancel.
      mOriginalCulture = Nothing
      mOriginalIetfTag = Nothing
    End If
    Return RetVal
  End Function

  ''' <summary>
  ''' Keeps the first row for each ControlsScanID and each Component and deletes later duplicates,
  ''' then re-enables constraints. Turning EnforceConstraints on while duplicates remain would raise
  ''' a ConstraintException. For example, IDs 5, 7, 5 in Select order lose the third row.
  ''' </summary>
  Private Sub FixConstraintsInControlsResults()
    Dim OldScanIDs As New Wintellect.PowerCollections.Set(Of Integer)
    Dim OldComponents As New Wintellect.PowerCollections.Set(Of String)

    ' Select() returns an array snapshot, so rows can be deleted inside the loop without
    ' disturbing iteration.
    Dim ControlsScanRowList() As ControlsScanResultsCache.ControlsScanResultsRow = CType(mControlsResultsSet.ControlsScanResults.Select(), ControlsScanResultsCache.ControlsScanResultsRow())
    For R As Integer = 0 To ControlsScanRowList.Length - 1
      Dim row As ControlsScanResultsCache.ControlsScanResultsRow = ControlsScanRowList(R)
      If OldScanIDs.Contains(row.ControlsScanID) Then
        row.Delete()
      Else
        OldScanIDs.Add(row.ControlsScanID)
      End If
    Next R
    Dim SelectedComponentsRowList() As ControlsScanResultsCache.SelectedComponentsRow = CType(mControlsResultsSet.SelectedComponents.Select(), ControlsScanResultsCache.SelectedComponentsRow())
    For R As Integer = 0 To SelectedComponentsRowList.Length - 1
      Dim row As ControlsScanResultsCache.SelectedComponentsRow = SelectedComponentsRowList(R)
      If OldComponents.Contains(row.Component) Then
        row.Delete()
      Else
        OldComponents.Add(row.Component)
      End If
    Next R
    mControlsResultsSet.EnforceConstraints = True
  End Sub

  ''' <summary>
  ''' Same duplicate removal for the source cache, keyed on SourceScanID, before constraints are
  ''' enforced again.
  ''' </summary>
  Private Sub FixConstraintsInSourceResults()
    Dim OldScanIDs As New Wintellect.PowerCollections.Set(Of Integer)

    Dim SourceScanRowList() As SourceScanResultsCache.SourceScanResultsRow = CType(mSourceResultsSet.SourceScanResults.Select(), SourceScanResultsCache.SourceScanResultsRow())
    For R As Integer = 0 To SourceScanRowList.Length - 1
      Dim row As SourceScanResultsCache.SourceScanResultsRow = SourceScanRowList(R)
      If OldScanIDs.Contains(row.SourceScanID) Then
        row.Delete()
      Else
        OldScanIDs.Add(row.SourceScanID)
      End If
    Next R
    mSourceResultsSet.EnforceConstraints = True

  End Sub

  ''' <summary>
  ''' Same duplicate removal for the HTML cache, keyed on NodeName; the first row in Select order
  ''' wins.
  ''' </summary>
  Private Sub FixConstraintsInHtmlResults()
    Dim OldNodeNames As New Wintellect.PowerCollections.Set(Of String)

    Dim HtmlScanRowList() As HtmlScanResultsCache.HtmlScanResultsRow = CType(mHtmlResultsSet.HtmlScanResults.Select(), HtmlScanResultsCache.HtmlScanResultsRow())
    For R As Integer = 0 To HtmlScanRowList.Length - 1
      Dim row As HtmlScanResultsCache.HtmlScanResultsRow = HtmlScanRowList(R)
      If OldNodeNames.Contains(row.NodeName) Then
        row.Delete()
      Else
        OldNodeNames.Add(row.NodeName)
      End If
    Next R
    mHtmlResultsSet.EnforceConstraints = True

  End Sub

  ''' <summary>
  ''' Turns arbitrary text into an identifier-like resource name that is not guaranteed to be
  ''' unique. The backward walk replaces a non-letter-or-digit character with "_" only when a letter
  ''' or digit follows it, and removes it otherwise. So "Hello, world!" becomes "Hello_world": the
  ''' "!" and "," are dropped and the space becomes "_".
  ''' </summary>
  Private Function FabricateNonUniqueResourceName(Text As String, ResourceClassName As String) As String
    Dim sb As New System.Text.StringBuilder(Text)
    Dim PrecLetterOrDigIsLetterOrDig As Boolean = False
    '  Windows-Namenskonventionen befolgen: komische Zeichen raus:
    For I As Integer = sb.Length - 1 To 0 Step -1
      If Char.IsLetterOrDigit(sb.Chars(I)) Then
        PrecLetterOrDigIsLetterOrDig = True
      Else
        If PrecLetterOrDigIsLetterOrDig Then
          sb(I) = "_"c
        Else
          sb.Remove(I, 1)
        End If
        PrecLetterOrDigIsLetterOrDig = False
      End If
    Next

    ' Only one fix-up applies. An empty result becomes "res". A leading digit gets a "_" prefix,
    ' so "3 items" becomes "_3_items". A keyword, or a name equal to the resource class name
    ' ignoring case, also gets "_".
    If sb.Length = 0 Then
      sb.Append("res")
    ElseIf Not Char.IsLetter(sb.Chars(0)) AndAlso sb.Chars(0) <> "_"c Then
      sb.Insert(0, "_"c)
    ElseIf clsKeywords.Contains(sb.ToString) Then
      sb.Insert(0, "_"c)
    ElseIf ResourceClassName.Equals(sb.ToString, StringComparison.InvariantCultureIgnoreCase) Then
      sb.Insert(0, "_"c)
    End If
    ' Truncation to 30 characters happens after prefixing, so long texts sharing their first 30
    ' characters produce the same name.
    If sb.Length > 30 Then sb.Length = 30
    Return sb.ToString()
  End Function

  ''' <summary>
  ''' Builds the fully qualified resource class name for a resx project item. Web sites use a fixed
  ''' pattern. Other projects derive the name from the item's CustomTool and CustomToolNamespace
  ''' properties and the project language.
  ''' </summary>
  Private Function GetResourcePrefix(Pit As EnvDTE.ProjectItem) As String
    Dim resourceClassName As String = Nothing
    Dim resxFileName As String = Pit.FileNames(0)
    Dim bareFnam As String = Path.GetFileNameWithoutExtension(resxFileName)

    If WebSite Then
      If mAspNetCore Then
        resourceClassName = String.Concat(RootNamespace, ".App_GlobalResources.", bareFnam)
      Else
        resourceClassName = String.Concat("Resources.", bareFnam)
      End If
    Else
      Dim customTool As String = Nothing

      ' Obtenemos la herramienta personalizada
      Try
        ' Items without a readable CustomTool property are treated like items with no tool set.
        customTool = DirectCast(Pit.Properties.Item("CustomTool").Value, String)
      Catch ex As Exception
        customTool = Nothing
      End Try


      If String.IsNullOrEmpty(customTool) Then
        ' For VB and C# items the matching generator is written back to the project item, which
        ' changes the project. Other languages leave the tool empty.
        Select Case mProgrammingLanguage
          Case enumProgrammingLanguage.vb
            customTool = "VbMyResourcesResXFileCodeGenerator"
            Pit.Properties.Item("CustomTool").Value = customTool
          Case enumProgrammingLanguage.cs
            customTool = "ResXFileCodeGenerator"
            Pit.Properties.Item("CustomTool").Value = customTool
        End Select
      End If

      Try
        ' The CustomToolNamespace lookup falls back to an empty string, so the string operations
        ' below never see Nothing.
        resourceClassName = DirectCast(Pit.Properties.Item("CustomToolNamespace").Value, String)
      Catch ex As Exception
        resourceClassName = ""
      End Try

      ' Añadimos la información obtenida en función de la herramienta personalizada
      Select Case mProgrammingLanguage 
        Case enumProgrammingLanguage.vb 
          If customTool = "VbMyResourcesResXFileCodeGenerator" Then
            ' The root namespace is prefixed unless already present, ignoring case. Root "App"
            ' with namespace "My.Resources" gives "App.My.Resources".
            If Not resourceClassName.StartsWith(RootNamespace, StringComparison.InvariantCultureIgnoreCase) Then
              resourceClassName =  String.Concat(RootNamespace, ".", resourceClassName)
            End If
          ElseIf customTool = "ResXFileCodeGenerator" OrElse _
              customTool = "PublicResXFileCodeGenerator" Then
            'in vb .NET, resource classes keep the same name and entries are held as a (Name,Text) pair
            If String.IsNullOrEmpty(resourceClassName) Then
              ' With no namespace the class is just the file name; "Strings.resx" gives "Strings".
              ' With a namespace it is namespace plus "." plus the file name.
              resourceClassName = bareFnam
            Else
              resourceClassName = String.Concat(resourceClassName, ".", bareFnam)
            End If
          End If

        Case enumProgrammingLanguage.cs

          'in C# resource classes keep the same name and entries are held as a (Name,Text) pair
          'resource-IDs will have to be unique between modules then
          If String.IsNullOrEmpty(resourceClassName) AndAlso resxFileName.StartsWith(mBaseDirectory, StringComparison.CurrentCultureIgnoreCase) Then
            ' This is the length of the folder part between the base directory and the file name;
            ' the 2 covers the backslash on each side of it. Base "C:\P", file
            ' "C:\P\Props\Res.resx" and item "Res.resx" give 19 - 4 - 8 - 2 = 5, so the class
            ' becomes RootNamespace.Props.Res. A file directly in the base directory gives -1 and
            ' uses RootNamespace alone. Nested folders "A\B" become A.B. The item name must equal
            ' the file name.
            Dim lfl As Integer = resxFileName.Length - mBaseDirectory.Length - Pit.Name.Length - 2
            If lfl > 0 Then
              resourceClassName = String.Concat(RootNamespace, ".", resxFileName.Substring(mBaseDirectory.Length + 1, lfl).Replace("\"c, "."c))
            Else
              resourceClassName = RootNamespace
            End If
          End If
          ' The file name is always appended in C#, whether the namespace came from
          ' CustomToolNamespace or from the folder path.
          resourceClassName = String.Concat(resourceClassName, ".", bareFnam)
         
      End Select
    End If

    Return resourceClassName
  End Function

  ''' <summary>
  ''' Raises PropertyChanged with the given name as the property name, for data-bound editors.
  ''' </summary>
  Private Sub NotifyPropertyChanged(info As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
  End Sub

  Public Sub BeginEdit() Implements IEditableObject.BeginEdit
    ' Only sets the flag; edits go straight into the fields and are persisted by EndEdit or
    ' discarded by CancelEdit.
    mEditMode = True
  End Sub

  Public Sub CancelEdit() Implements IEditableObject.CancelEdit
    ' Ignored outside edit mode. Otherwise the fields are reloaded from the stored attributes,
    ' dropping changes made since BeginEdit.
    If mEditMode Then
      mEditMode = False
      InitAttributesFromProjectInfo()
    End If
  End Sub

  Public Sub EndEdit() Implements IEditableObject.EndEdit
    ' Outside edit mode nothing is written. Without project info, edit mode still ends but the
    ' edited values are not saved.
    If mEditMode Then
      mEditMode = False
      If mProjectInfo IsNot Nothing Then
        ' The attribute writes are bracketed by BulkUpdate, which is set back to False after the
        ' last write.
        mProjectInfo.BulkUpdate = True
        mProjectInfo.SetBooleanAttribute("GenerateMultilangResx", mGenerateMultilangResx)
        mProjectInfo.SetIntegerAttribute("SourceCodeSupport", CInt(mSourceCodeSupport))

        mProjectInfo.SetBooleanAttribute("ResxForOriginalLang", mResxForOriginalLang)
        mProjectInfo.SetStringAttribute("MlHideCommentString", mMlHideString)
        mProjectInfo.SetBooleanAttribute("SupportSource", mSupportSourceCode)
        mProjectInfo.SetBooleanAttribute("SupportControls", mSupportControls)
        mProjectInfo.SetBooleanAttribute("AlwaysRescanSource", mAlwaysRescanSource)
        mProjectInfo.SetBooleanAttribute("AlwaysRescanControls", mAlwaysRescanControls)
        mProjectInfo.SetBooleanAttribute("ScanInitializeComponents", mScanInitComp)
        mProjectInfo.SetBooleanAttribute("HandleCppCliAsManaged", mManagedCode)
        mProjectInfo.SetBooleanAttribute("MfcSatelliteDlls", mMfcSatelliteDlls)
        mProjectInfo.SetBooleanAttribute("GenerateMfcSatelliteDlls", mGenerateMfcSatelliteDlls)
        mProjectInfo.SetBooleanAttribute("MfcPerLanguageRcFile", mMfcPerLanguageRcFile)
        mProjectInfo.SetBooleanAttribute("MfcSatForOriginalLang", mMfcSatForOriginalLang)
        mProjectInfo.SetBooleanAttribute("AlternativeSupport", mAlternativeSupport)
        mProjectInfo.SetIntegerAttribute("HtmlLocalization", CInt(mHtmlLocalization))
        If mCppCli Then
          mProjectInfo.SetBooleanAttribute("HandleCppCliAsManaged", mManagedCode)
        End If
        mProjectInfo.BulkUpdate = False
      End If
    End If
  End Sub

  ''' <summary>
  ''' Convenience overload for callers that do not need the created project item.
  ''' </summary>
  Private Function AddFileFromTemplate(MlName As String, MlTemplate As String, ByRef FileAdded As Boolean) As DialogResult
    Dim Pit As EnvDTE.ProjectItem = Nothing
    Return AddFileFromTemplateEx(MlName, MlTemplate, FileAdded, Pit)
  End Function

  ''' <summary>
  ''' Ensures the MlString module is part of the project. If GetPit finds the item, nothing changes
  ''' and OK is returned with FileAdded False; a lookup exception counts as not found.
  ''' </summary>
  Private Function AddFileFromTemplateEx(MlName As String, MlTemplate As String, ByRef FileAdded As Boolean, ByRef Pit As EnvDTE.ProjectItem) As DialogResult
    Dim Result As DialogResult = DialogResult.OK

    'Returns FileAdded=True if a file was actually added
    Dim MlFullName As String
    Dim DoCopy As Boolean = False
    Dim DoAdd As Boolean = False


    FileAdded = False
    Try
      Pit = GetPit(MlName)
    Catch
      Pit = Nothing
    End Try
    If Pit Is Nothing Then
      Dim CodeDir As String = mCodeDirectory
      ' The code directory is created if needed, so that the copy below has a target folder.
      Directory.CreateDirectory(CodeDir)
      MlFullName = CodeDir + "\" + MlName

      If File.Exists(MlFullName) Then
        ' Yes keeps the existing file and adds it, No overwrites it from the template and adds it.
        ' Cancel adds nothing and returns Cancel.
        Result = clsMessage.ShowMessage(MlName + MLString.ml_string(233, " already exists in your project directory.") + vbCrLf + _
                                        MLString.ml_string(234, "Do you want to use this file?"), _
                                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
        If Result = DialogResult.Yes Then
          DoCopy = False
          DoAdd = True
          Result = DialogResult.OK
        ElseIf Result = DialogResult.No Then
          DoCopy = True
          DoAdd = True
          Result = DialogResult.OK
        Else
          DoCopy = False
          DoAdd = False
        End If
      Else
        DoCopy = True
        DoAdd = True
      End If

      ' An empty or missing template path is reported and sets the result to Cancel; a file
      ' already in the folder is still added. The copy overwrites any existing file.
      If DoCopy Then
        If MlTemplate.Length = 0 Then
          clsMessage.ShowMessage(MLString.ml_string(235, "No template file is defined for the MlString module for this type of project.") + vbCrLf +
                                 MLString.ml_string(232, "The path to this file can be configured in the setup dialog."), _
                                 MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
          Result = DialogResult.Cancel
          DoAdd = File.Exists(MlFullName)
        ElseIf Not File.Exists(MlTemplate) Then
          clsMessage.ShowMessage(MLString.ml_string(236, "The template file for the MlString module") + vbCrLf + MlTemplate + vbCrLf +
                                 MLString.ml_string(231, "does not exist.") + vbCrLf +
                                 MLString.ml_string(232, "The path to this file can be configured in the setup dialog."), _
                                 MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
          Result = DialogResult.Cancel
          DoAdd = File.Exists(MlFullName)
        Else
          File.Copy(MlTemplate, MlFullName, True)
        End If
      End If
      If DoAdd Then
        ' Pit is ByRef, so the new item reaches callers of AddFileFromTemplateEx.
        Pit = mProj.ProjectItems.AddFromFile(MlFullName)
        'The C# project template apparently misses an entry in the project file to compile this source into the assembly,
        'therefore do it manually.
        Select Case mProj.Kind.ToUpper
          ' Project kinds in the first case are left as added; every other kind gets its
          ' BuildAction set to Compile.
          Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}", "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
          Case Else
            Pit.Properties.Item("BuildAction").Value = VSLangProj.prjBuildAction.prjBuildActionCompile
        End Select
        FileAdded = True
      End If
    End If
    Return Result
  End Function


  'Scan for missing resources created with a context menu command and
  'import them, so that they can be deleted with MultiLang
  Private Sub ImportMissingMultiLangResources()
    ' Imports entries from MultiLang.resx and its per-language variants in the global resx
    ' directory into the translation store. Only keys of the form "_" followed by an integer are
    ' taken; "_123" yields string ID 123.
    Dim resxName As String = "MultiLang.resx"
    Dim globalResx As String = Me.mGlobalResxDirectory + "\" + resxName
    Dim errMessage As String = Nothing
    Dim AddTranslationStatus As ITranslationStore.AddTranslationStatus = Nothing
    Dim status As ITranslation.enumTranslationStatus = Nothing

    If File.Exists(globalResx) Then
      'create resource-Manager for MultiLang.resx
      Using rex As New ResXResourceReader(globalResx, mTypeResolver)
        Dim reader As IResourceReader = rex
        If reader IsNot Nothing Then
          ' BasePath and UseResXDataNodes must be set before enumeration starts, because the
          ' reader rejects these changes once reading has begun. Data nodes expose the entry
          ' comment used as the string ID's comment.
          rex.BasePath = mGlobalResxDirectory
          rex.UseResXDataNodes = True
          Dim ResEnum As IDictionaryEnumerator = reader.GetEnumerator
          Do While ResEnum.MoveNext
            Dim Res As DictionaryEntry = CType(ResEnum.Current, DictionaryEntry)

            Dim StringID As Integer
            Dim txt As String = CStr(Res.Key)

            ' Something like _545335556
            If txt(0) = "_"c AndAlso
             Integer.TryParse(txt.Substring(1), StringID) Then

              'check whether we already have the string ID:
              Dim TextKey As String = mTranslationStore.GetStringID(StringID)
              ' The neutral file only adds IDs the store does not know. Its text becomes the
              ' original-language translation, using the tag set by GetOriginalLanguage.
              If TextKey Is Nothing Then 'we have no string-ID
                Dim ResNode As ResXDataNode = DirectCast(Res.Value, ResXDataNode)
                If ResNode IsNot Nothing Then
                  ' Non-string values give Nothing through TryCast and are skipped together with
                  ' empty strings.
                  Dim StringInCode As String = TryCast(ResNode.GetValue(mTypeResolver), String)
                  If Not String.IsNullOrEmpty(StringInCode) Then
                    Log("Importing StringID {0} to project database", StringID)
                    mTranslationStore.NewStringID(StringID, ResNode.Comment, txt)
                    mTranslationStore.AddTranslation(StringID, mOriginalIetfTag, StringInCode, ITranslation.enumTranslationStatus.tsImportedLocalization, errMessage, AddTranslationStatus, status)
                  End If
                End If
              End If
            End If
          Loop
        End If
        reader.Close()
      End Using

    End If

    'import translations in languages:

    For Each lang As ILanguage In mTranslationStore.AllLanguages
      ' Each known language is read from "MultiLang.<tag>.resx", for example
      ' "MultiLang.de-DE.resx" for the tag "de-DE".
      globalResx = String.Format("{0}\MultiLang.{1}.resx", mGlobalResxDirectory, lang.IetfTag)
      If File.Exists(globalResx) Then
        Using rex As New ResXResourceReader(globalResx, mTypeResolver)
          Dim reader As IResourceReader = rex
          If reader IsNot Nothing Then
            rex.BasePath = mGlobalResxDirectory
            rex.UseResXDataNodes = True
            Dim ResEnum As IDictionaryEnumerator = reader.GetEnumerator
            Do While ResEnum.MoveNext

              Dim Res As DictionaryEntry = CType(ResEnum.Current, DictionaryEntry)
              Dim StringID As Integer
              Dim txt As String = CStr(Res.Key)

              ' Something like _545335556
              If txt(0) = "_"c AndAlso _
               Integer.TryParse(txt.Substring(1), StringID) Then

                Dim ResNode As ResXDataNode = DirectCast(Res.Value, ResXDataNode)
                If ResNode IsNot Nothing Then

                  Dim StringInCode As String = TryCast(ResNode.GetValue(mTypeResolver), String)
                  If Not String.IsNullOrEmpty(StringInCode) Then
                    Dim tran As ITranslation = mTranslationStore.TranslationForIDAndLang(StringID, lang.IetfTag)
                    ' Existing translations are never overwritten; an entry is imported only when
                    ' the store has no translation for that ID and language.
                    If tran Is Nothing Then
                      'check whether we already have the string ID:
                      Dim StrID As String = mTranslationStore.GetStringID(StringID)
                      ' An ID that appears only in a language file is created here first, so the
                      ' translation that follows has a string ID to attach to.
                      If StrID Is Nothing Then

                        Log("Importing StringID {0} to project database", StringID)
                        mTranslationStore.NewStringID(StringID, ResNode.Comment, txt)
                      End If

                      Log("Import ID={0}, IetfTag={1}, Text = {2}", StringID, lang.IetfTag, StringInCode)
                      mTranslationStore.AddTranslation(StringID, lang.IetfTag, StringInCode, ITranslation.enumTranslationStatus.tsImportedLocalization, errMessage, AddTranslationStatus, status)

                    End If

                  End If
                End If
              End If
            Loop
          End If
          reader.Close()
        End Using
      End If
    Next
  End Sub

  ''' <summary>
  ''' Returns the file path of the first item whose name ends with either suffix, ignoring case, and
  ''' whose file exists on disk. Matches with missing files are logged and skipped, and Nothing
  ''' means no usable match.
  ''' </summary>
  Private Function FindProjectItemEndsWith(pits As clsProjectItemArray, EndsWith_1 As String, Optional EndsWith_2 As String = Nothing) As String
    Dim RetVal As String = Nothing
    For Each pit As EnvDTE.ProjectItem In pits
      If pit.Name.ToLower.EndsWith(EndsWith_1, StringComparison.InvariantCultureIgnoreCase) OrElse _
        (Not String.IsNullOrEmpty(EndsWith_2) AndAlso pit.Name.ToLower.EndsWith(EndsWith_2, StringComparison.InvariantCultureIgnoreCase)) Then
        RetVal = pit.FileNames(0)
        Log("File detected As ProjectItem: " & RetVal)
        If IO.File.Exists(RetVal) Then
          Log("File exists")
          Exit For
        Else
          Log("File missing")
          RetVal = Nothing
        End If
      End If
    Next
    Return RetVal
  End Function

  ''' <summary>
  ''' Searches solution folder projects of the listed kind whose UniqueName starts with "Solution
  ''' Items". The suffix is compared with the lowercased item name in a case-sensitive way, so
  ''' callers must pass it in lowercase.
  ''' </summary>
  Private Function FindSolutionItemEndsWith(EndsWith As String) As String
    Dim RetVal As String = Nothing

    For Each p As EnvDTE.Project In oDte.Solution.Projects
      If p.Kind.ToUpper = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" AndAlso
         p.UniqueName.StartsWith("Solution Items", StringComparison.InvariantCultureIgnoreCase) Then
        For Each pit As EnvDTE.ProjectItem In p.ProjectItems
          If pit.Name.ToLower.EndsWith(EndsWith) Then
            RetVal = pit.FileNames(1)
            Log("File detected As ProjectItem: " & RetVal)
            If IO.File.Exists(RetVal) Then
              Log("File exists")
              Exit For
            Else
              Log("File missing")
              RetVal = Nothing
            End If
          End If
        Next
        ' The inner Exit For only leaves the item loop, so this stops the project loop once a file
        ' has been found.
        If Not String.IsNullOrEmpty(RetVal) Then Exit For
      End If
    Next
    Return RetVal
  End Function

  ''' <summary>
  ''' Returns Proj, or the first nested project, that references TargetSharedProject by source
  ''' project or by name. A reference matched by MatchesNoCase against "Windows" also counts.
  ''' Project kinds not listed return Nothing.
  ''' </summary>
  Private Function CheckForReferenceToSharedProject(Proj As EnvDTE.Project, TargetSharedProject As EnvDTE.Project) As EnvDTE.Project
    Dim RetVal As EnvDTE.Project = Nothing

    Select Case Proj.Kind.ToUpper
      Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}", _
       "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}", _
       "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
        ' Projects whose Object is not a VSProject are skipped without error.
        Dim VSProj As VSLangProj.VSProject = TryCast(Proj.Object, VSLangProj.VSProject)
        If VSProj IsNot Nothing Then
        For Each ref As VSLangProj.Reference In VSProj.References
          If ref.SourceProject Is TargetSharedProject Then
            RetVal = Proj
            Exit For
          End If
          If ref.Name = TargetSharedProject.Name Then
            RetVal = Proj
            Exit For
          End If

          If MatchesNoCase(ref.Name, "Windows") Then
            RetVal = Proj
            Exit For
          End If
        Next
        End If
      Case "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}"
        ' Solution folders are searched recursively through their sub-projects, and the first hit
        ' ends the search.
        For Each pit As EnvDTE.ProjectItem In Proj.ProjectItems
          If Not pit.SubProject Is Nothing AndAlso TypeOf pit.SubProject Is EnvDTE.Project Then
            Dim SubProj As EnvDTE.Project = pit.SubProject
            RetVal = CheckForReferenceToSharedProject(SubProj, TargetSharedProject)
            If RetVal IsNot Nothing Then Exit For
          End If
        Next
    End Select

    Return RetVal

  End Function

  ''' <summary>
  ''' Registers a language for each subfolder of the first top-level "Strings" folder that is a
  ''' valid culture name and contains Resources.resw. For example, Strings\fr-FR\Resources.resw adds
  ''' fr-FR. LanguageAdded is set only when a new language is stored.
  ''' </summary>
  Private Sub GetLanguagesFromWindowsStoreApp(LanguageAdded As Ref(Of Boolean))
    For Each pit As EnvDTE.ProjectItem In mProj.ProjectItems
      If pit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder AndAlso MatchesNoCase(pit.Name, "Strings") Then
        For Each subpit As EnvDTE.ProjectItem In pit.ProjectItems
          If subpit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFolder Then
            Dim langDir As String = subpit.Name
            Dim ci As System.Globalization.CultureInfo = Nothing
            Try
              ' GetCultureInfo throws on names that are not cultures; such folders are ignored.
              ci = System.Globalization.CultureInfo.GetCultureInfo(langDir)
            Catch ex As Exception
              ci = Nothing
            End Try
            If ci IsNot Nothing Then
              For Each langPit As EnvDTE.ProjectItem In subpit.ProjectItems
                If langPit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile AndAlso _
                  String.Compare(langPit.Name, "Resources.resw", True) = 0 Then

                  ' Once a folder's Resources.resw is found, the file loop ends, whether or not
                  ' the language already existed.
                  If mLanguages.ExistsByIetfTag(langDir) Then
                    Exit For
                  Else
                    Dim mci As New MyCultureInfo(ci)
                    mLanguages.AddToPdb(mci, mTranslationStore)
                    LanguageAdded.Value = True
                    Exit For
                  End If
                End If
              Next
            End If
          End If
        Next
        ' Only the first "Strings" folder is examined.
        Exit For
      End If
    Next

  End Sub
End Class
