Imports System.IO
Imports System.Resources
Imports Microsoft.VisualStudio
Imports System.ComponentModel
Imports Microsoft.VisualStudio.CommandBars
Imports VSLangProj
Imports EnvDTE
Imports EnvDTE80
Imports MultiLangServices.ErrorMessageService
Imports MultiLangProjectDatabase
Imports MultiLangBase.ExtensionMethodsBase
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject.ProjectInfoExtensions
Imports Microsoft.VisualStudio.Shell


''' <summary>
''' Works for one project: writes .resx files for forms, shared strings and web pages, adds them
''' to the project and sets or clears the code generator for each file.
''' </summary>
Public Class clsResXUtil
	Private mMLProject As ProjectInfoEx
	Sub New(MLProject As ProjectInfoEx)
		mMLProject = MLProject
	End Sub

#Region "ResX Custom Tool Settings"
	''' <summary>
	''' Generator settings are only changed for MultiLang.resx and the named-resource file, with
	''' names compared case-insensitively. Any other file keeps its current settings but is
	''' still regenerated. Web sites keep their settings as well.
	''' </summary>
	Sub SetAndRunCustomTool(Pit As EnvDTE.ProjectItem, IsLocalResourceFile As Boolean)
		' Language specific custom tool handling in VS projects, but not in web projects.
		If Not mMLProject.WebSite Then
			If String.Compare(Pit.Name, "MultiLang.resx", True) = 0 Then
				Pit.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
				Pit.Properties.Item("CustomToolNamespace").Value = ml_resources_namespace()
			ElseIf String.Compare(Pit.Name, mMLProject.FileForNamedResources, True) = 0 Then
				' Windows Store apps get no generated class for the named-resource file.
				If mMLProject.WindowsStoreApp Then
					Pit.Properties.Item("CustomTool").Value = ""
					Pit.Properties.Item("CustomToolNamespace").Value = ""
				ElseIf mMLProject.SilverlightProject Then
					If IsLocalResourceFile Then
						Pit.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
						Pit.Properties.Item("CustomToolNamespace").Value = ml_resources_namespace()
					Else
						Pit.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
						Pit.Properties.Item("CustomToolNamespace").Value = "" 'empty namespace gives root namespace in PublicResXFileCodeGenerator
					End If

				ElseIf mMLProject.WPFProject Then ' the multilang designer class uses the namespace of the resx file. Windows Forms i18n uses strongly typed resource classes.
					If IsLocalResourceFile Then
						Pit.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
						Pit.Properties.Item("CustomToolNamespace").Value = ml_resources_namespace()
					Else
						Select Case mMLProject.ProgrammingLanguage
							Case enumProgrammingLanguage.clVisualBasic
								Pit.Properties.Item("CustomTool").Value = "PublicVbMyResourcesResXFileCodeGenerator"
								Pit.Properties.Item("CustomToolNamespace").Value = "My.Resources"
							Case enumProgrammingLanguage.clCSharp
								Pit.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
								Pit.Properties.Item("CustomToolNamespace").Value = ""
						End Select
					End If
				ElseIf mMLProject.WebProject Then
					Select Case mMLProject.ProgrammingLanguage
						Case enumProgrammingLanguage.clVisualBasic
							Pit.Properties.Item("CustomTool").Value = "PublicVbMyResourcesResXFileCodeGenerator"
							Pit.Properties.Item("CustomToolNamespace").Value = "My.Resources"
						Case enumProgrammingLanguage.clCSharp
							Pit.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
							Pit.Properties.Item("CustomToolNamespace").Value = ""
					End Select
				Else
					Select Case mMLProject.ProgrammingLanguage
						Case enumProgrammingLanguage.clVisualBasic
							Pit.Properties.Item("CustomTool").Value = "VbMyResourcesResXFileCodeGenerator"
						Case enumProgrammingLanguage.clCSharp
							Pit.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
					End Select
					Select Case mMLProject.ProgrammingLanguage
						Case enumProgrammingLanguage.clVisualBasic
							Pit.Properties.Item("CustomToolNamespace").Value = "My.Resources"
						Case enumProgrammingLanguage.clCSharp
							Pit.Properties.Item("CustomToolNamespace").Value = ""
					End Select
				End If
			End If
		End If

		Try
			modGlobal.CloseCustomToolGeneratedFile(Pit.Name)
			' Shared projects have no custom tool run. Only C# gets code generated directly,
			' and VB shared projects get nothing.
			If mMLProject.SharedProject Then
				'Shared projects, projects that contain source code files only use a single language.
				If mMLProject.ProgrammingLanguage = enumProgrammingLanguage.clCSharp Then
					Dim CodeGen As New MultiLangCS.ResxCodeGeneratorCS
					CodeGen.GenerateCodeCS(Pit.FileNames(0), mMLProject.RootNamespace, mMLProject.TypeResolver)
					mMLProject.AddLogicalName(Path.GetFileName(Pit.FileNames(0)))
				End If

			Else

				Dim VSItem As VSLangProj.VSProjectItem
				VSItem = TryCast(Pit.Object, VSLangProj.VSProjectItem)
				If VSItem IsNot Nothing Then
					VSItem.RunCustomTool()
				End If
			End If

			' The Silverlight designer file is patched after generation, because a later run
			' of the tool would undo the change.
			If mMLProject.SilverlightProject Then
				PatchPublicConstructor(Pit.FileNames(0))
			End If

		Catch ex As Exception
			' Errors are shown to the user and not rethrown, so the export continues with the
			' next file.
			ShowErrorDialog(ex, "Error running custom tool")
		End Try
	End Sub
	''' <summary>
	''' VB declares namespaces relative to the project's root namespace, so the plain name is
	''' enough. For C# with root namespace "MyApp" the result is "MyApp.ml_resources". With no
	''' root namespace it is "ml_resources".
	''' </summary>
	Private Function ml_resources_namespace() As String
		Dim strNamespace As String

		strNamespace = String.Empty
		If mMLProject.ProgrammingLanguage = enumProgrammingLanguage.clVisualBasic Then
			strNamespace = "ml_resources"
		Else
			Dim RootNamespace As String
			RootNamespace = mMLProject.RootNamespace
			If String.IsNullOrEmpty(RootNamespace) Then
				strNamespace = "ml_resources"
			Else
				strNamespace = $"{RootNamespace}.ml_resources"
			End If
		End If

		Return (strNamespace)
	End Function

	Private Sub PatchPublicConstructor(FullPathResx As String)
		Dim strFileText As String = Nothing
		Dim strFileTextNew As String = Nothing
		Dim strResxFile As String
		Dim strDesignerFile As String
		Dim strClass As String

		strResxFile = Path.GetDirectoryName(FullPathResx)
		strClass = Path.GetFileNameWithoutExtension(FullPathResx)
		' Example: "C:\p\Strings.resx" gives "C:\p\Strings.designer.vb" or
		' "C:\p\Strings.designer.cs". Other languages return before the file is read.
		strDesignerFile = Path.Combine(strResxFile, strClass)
		Select Case mMLProject.ProgrammingLanguage
			Case enumProgrammingLanguage.clVisualBasic
				strDesignerFile &= ".designer.vb"
			Case enumProgrammingLanguage.clCSharp
				strDesignerFile &= ".designer.cs"
			Case Else
				Return

		End Select

		Using SR As StreamReader = GetStreamReader(strDesignerFile)
			strFileText = SR.ReadToEnd
		End Using
		Select Case mMLProject.ProgrammingLanguage
			Case enumProgrammingLanguage.clVisualBasic
				' Replaces every "Friend Sub New" in the generated file.
				strFileTextNew = strFileText.Replace("Friend Sub New", "Public Sub New")
			Case enumProgrammingLanguage.clCSharp
				' This matches the constructor declaration "internal Strings(" but not
				' "internal class Strings". Only the constructor becomes public.
				strFileTextNew = strFileText.Replace("internal " & strClass, "public " & strClass)
		End Select
		' An empty designer file is not written back. The rewrite overwrites the file as
		' UTF-8.
		If strFileTextNew.HasContent Then
			Using writer As New StreamWriter(strDesignerFile, False, System.Text.Encoding.UTF8)
				writer.Write(strFileTextNew)
			End Using
		End If
	End Sub
#End Region
	Public Function AddResxFileToProject(ParentProjectItems As EnvDTE.ProjectItems, ResXFileName As String) As EnvDTE.ProjectItem
		Dim BaseDirectory As String

		BaseDirectory = mMLProject.BaseDirectory
		Log("Adding resource file {0} to project.", ResXFileName)
		Dim NewItem As EnvDTE.ProjectItem
		NewItem = ParentProjectItems.AddFromFile(ResXFileName)
		' VC and web projects keep the build action they were given when added.
		If Not mMLProject.ProgrammingLanguage = enumProgrammingLanguage.clCpp AndAlso Not mMLProject.WebProject Then
			' Normal app projects get a BuildAction property.
			' VC projects don't have a BuildAction property.
			' Web projects get a built-in action when adding the ASPX file (BuildAction = 0 which is None)
			NewItem.Properties.Item("BuildAction").Value = VSLangProj.prjBuildAction.prjBuildActionEmbeddedResource
		End If
		Return (NewItem)
	End Function


	Public Sub AddResxToProjectLocalOrGlobal(ResxPitArray As clsProjectItemArray, ParentProjectItem As EnvDTE.ProjectItem,
									ResXFileName As String, IsWpf As Boolean, IsNeutral As Boolean, IsLocalResourceFile As Boolean)
		Dim ParentItems As EnvDTE.ProjectItems
		' Web projects always add at project level. Otherwise the file is nested under its
		' parent item.
		If ParentProjectItem Is Nothing Then
			ParentItems = mMLProject.Project.ProjectItems
		ElseIf mMLProject.WebProject Then
			ParentItems = mMLProject.Project.ProjectItems
		Else
			ParentItems = ParentProjectItem.ProjectItems
		End If
		mMLProject.ResXUtil.AddResxToProjectItems(ResxPitArray, ParentItems, ResXFileName, IsWpf, IsNeutral, IsLocalResourceFile)
	End Sub

	Public Sub AddResxToProjectItems(ResxPitArray As clsProjectItemArray, ParentProjectItems As EnvDTE.ProjectItems,
									 ResXFileName As String, IsWpf As Boolean, IsNeutral As Boolean, IsLocalResourceFile As Boolean)
		Dim resx As EnvDTE.ProjectItem
		' A file already in the project or in the array is not added again. Its generator
		' settings are still applied each time.
		resx = ResxPitArray.FindByFullPath(ResXFileName)
		If resx Is Nothing Then
			resx = AddResxFileToProject(ParentProjectItems, ResXFileName)
			ResxPitArray.Add(resx)
		End If
		SetCustomToolEx(resx, IsWpf, IsNeutral, IsLocalResourceFile)
	End Sub

	Private Sub SetCustomToolEx(Pit As EnvDTE.ProjectItem, IsWpf As Boolean, IsNeutral As Boolean, IsLocalResourceFile As Boolean)
		' Only VB.NET and C#. ResX custom tools only run in these environments for now.
		If mMLProject.CppCli Then
			Exit Sub
		End If
		' C++ projects just have ResX resource files without custom tools.
		If mMLProject.ProgrammingLanguage = enumProgrammingLanguage.clCpp Then
			Exit Sub
		End If
		' Site.Master.resx files don't need a custom tool.
		If mMLProject.WebSite Then
			Exit Sub
		End If

		' Windows Forms designer works differently than WPF in using the default XAML namespace for the resource class.
		If IsNeutral Then
			If IsWpf Then
				SetAndRunCustomTool(Pit, IsLocalResourceFile)
				Exit Sub
			End If
		End If

		' non WPF needs special handling for local resource files.
		If IsLocalResourceFile Then
			Pit.Properties.Item("CustomTool").Value = ""
			Pit.Properties.Item("CustomToolNamespace").Value = ""
		ElseIf IsNeutral AndAlso mMLProject.SourceCodeSupport = enumSourceCodeSupport.NamedResources Then
			SetAndRunCustomTool(Pit, IsLocalResourceFile)
		Else
			Pit.Properties.Item("CustomTool").Value = ""
			Pit.Properties.Item("CustomToolNamespace").Value = ""
		End If
	End Sub

	Public Function QuickIsLocalizable(foc As clsFormOrControl) As Boolean
		''; cs_quick_is_localizable
		Dim strDirectory As String
		Dim strFullPath, strResx As String
		Dim MetaDataEnumOk As Boolean
		Dim blnResult As Boolean

		strDirectory = Path.GetDirectoryName(foc.MainFile.FullPath)
		' Example: the internal name "Form1.vb" gives "Form1.resx" in the main file's folder.
		' If the file is missing, the result is False.
		strResx = Path.GetFileNameWithoutExtension(foc.InternalName) & ".resx"
		strFullPath = strDirectory & "\" & strResx
		blnResult = False
		If File.Exists(strFullPath) Then
			MetaDataEnumOk = False
			' Try with the project's type resolver.
			Using ResXReader As ResXResourceReader = New ResXResourceReader(strFullPath, mMLProject.TypeResolver)
				blnResult = QuickIsLocalizableCore(ResXReader, strFullPath, MetaDataEnumOk)
			End Using
			' The first attempt failed to produce a metadata enumerator, so the file is read
			' again without the project's type resolver. If this also fails, the result stays
			' False.
			If Not MetaDataEnumOk Then
				' Read without a type resolver.
				Using ResXReader As ResXResourceReader = New ResXResourceReader(strFullPath)
					blnResult = QuickIsLocalizableCore(ResXReader, strFullPath, MetaDataEnumOk)
				End Using
			End If
		End If
		Return (blnResult)
	End Function


	Private Function QuickIsLocalizableCore(ResXReader As ResXResourceReader, ResXFileName As String, ByRef MetaDataEnumOk As Boolean) As Boolean
		Dim MetaDataEnumer As IDictionaryEnumerator

		Dim blnResult As Boolean = False
		Dim ResourceReader As IResourceReader = ResXReader
		If ResourceReader Is Nothing Then
			Exit Function
		End If
		ResXReader.BasePath = Path.GetDirectoryName(ResXFileName)
		' For the Windows Forms designer, the metadata enumerator will only work if it has no references to types in the project.
		MetaDataEnumer = Nothing
		Try
			MetaDataEnumer = ResXReader.GetMetadataEnumerator
			MetaDataEnumOk = True
		Catch ex As Exception
			MetaDataEnumer = Nothing
		End Try
		' If no metadata enumerator could be created, the resources are not searched either,
		' and the result is False.
		If MetaDataEnumOk Then
			' Metadata enumerator should return localizable = true if it is there.
			Dim StoredValue As Boolean = False
			While MetaDataEnumer.MoveNext
				Try
					If String.Compare(MetaDataEnumer.Key.ToString, "$this.Localizable", True) = 0 Then
						' Only a Boolean True counts. The first "$this.Localizable" entry
						' found ends the search, whatever its value.
						If TypeOf MetaDataEnumer.Value Is Boolean AndAlso CBool(MetaDataEnumer.Value) Then
							blnResult = True
						End If
						StoredValue = True
						Exit While
					End If
				Catch ex As Exception
					AddError("Error enumerating metadata in " & ResXFileName)
				End Try
			End While
			' If not stored in the metadata, enumerate resources.
			If Not StoredValue Then
				Dim resEnum As IDictionaryEnumerator
				resEnum = ResourceReader.GetEnumerator
				While resEnum.MoveNext
					Dim de As System.Collections.DictionaryEntry = resEnum.Current
					If de.Key.ToString.EqualsNoCase("$this.Localizable") Then
						If TypeOf de.Value Is Boolean AndAlso CBool(de.Value) Then
							blnResult = True
						End If
						StoredValue = True
						Exit While
					End If
				End While
			End If
		End If
		Return (blnResult)
	End Function

	Public Function SetLocalizableFoc(foc As clsFormOrControl, NewState As Boolean) As Boolean
		''; cs_set_localizable
		Dim pit As ProjectItem
		Dim DesignerWindow As clsDesignerWindowInfo
		Dim comp As Object
		Dim pdLocalizable As PropertyDescriptor
		Dim blnResult As Boolean

		blnResult = False
		' A form already in the requested state counts as success without opening the
		' designer.
		If QuickIsLocalizable(foc) = NewState Then
			blnResult = True
		ElseIf NewState AndAlso foc.MLProject.ProjectInfo.IsIgnoredModule(foc.InternalName) Then
			blnResult = False
		Else
			Try
				' The most likely reason for failure is that the designer is open in a maximized (tabbed) window.
				' Check the localizable property of the root object of the form
				' by force loading the designer.
				pit = foc.MainPit
				If pit IsNot Nothing Then
					Log("Setting Localizable={0} for {1}", NewState, foc.InternalName)
					CheckOutAllProjectItemFiles(pit)
					DesignerWindow = GetDesignerWindowInfo(pit, True)
					Using DesignerWindow
						If DesignerWindow.HasDesigner Then
							If RootIsFormControlWebPage(DesignerWindow.IDH) Then
								comp = DesignerWindow.IDH.RootComponent
								pdLocalizable = TypeDescriptor.GetProperties(comp)("Localizable")
								' The form is only changed and saved when its current value
								' differs. A missing Localizable property throws and yields
								' False.
								If CBool(pdLocalizable.GetValue(comp)) <> NewState Then
									DesignerWindow.Wnd.Activate()
									pdLocalizable.SetValue(comp, NewState)
									DesignerWindow.Doc.Save("")
								End If
								blnResult = True
							End If
						End If
					End Using
				End If
			Catch ex As Exception
				blnResult = False
			End Try
		End If
		Return (blnResult)
	End Function

#Region "Export functions"

	Friend Async Function ExportToResx_AllStr_AllLangAsync(ResxPitArray As clsProjectItemArray, WithProgress As enumProgress) As Task
		Await Me.ExportToResx_AllStr_SelLangAsync(ResxPitArray, mMLProject.Languages, WithProgress)
	End Function

	Friend Async Function ExportToResx_AllStr_SelLangAsync(ResxPitArray As clsProjectItemArray, SelectedLanguages As MyCultureInfoCollection, WithProgress As enumProgress) As Task
		Try

			Await ExportToResx_AllStr_NeutralAsync(ResxPitArray)

			If WithProgress = enumProgress.WithProgress Then
				IncrementProgressBar()
			End If

			' The neutral file is written first. Progress advances once for it and once per
			' exported language.
			For Each mci As MyCultureInfo In SelectedLanguages
				If Not mMLProject.ResxForOriginalLang Then
					If mMLProject.IsOriginalLanguage(mci) Then
						Continue For
					End If
				End If
				Await Me.ExportToResx_AllStr_SingleLangAsync(ResxPitArray, mci)
				If WithProgress = enumProgress.WithProgress Then
					IncrementProgressBar()
				End If
			Next

		Catch ex As Exception
			ShowErrorDialog(ex, "Unhandled error")
		End Try

	End Function

	Friend Async Function ExportAdditionalGlobalResourcesAsync(ResxPitArray As clsProjectItemArray, SelectedLanguages As MyCultureInfoCollection, WithProgress As enumProgress) As Task
		Try

			Dim MainPit As EnvDTE.ProjectItem
			Dim ParentDir As String
			Dim ResxBaseName As String
			For Each foc As clsFormOrControl In mMLProject.FormsAndControls.GlobalResources

				MainPit = foc.MainPit
				ParentDir = Path.GetDirectoryName(MainPit.FileNames(0))
				ResxBaseName = Path.GetFileNameWithoutExtension(foc.InternalName)
				Dim ResxPath As String
				Dim ResxFileName As String
				Dim blnIsWpf As Boolean = IsWPF(foc.UiType)
				For Each mci As MyCultureInfo In SelectedLanguages
					If mci.IetfTag = mMLProject.OriginalIetfTag Then
						' Closing the designer with save puts its pending changes on disk
						' before the neutral file is rewritten.
						If MainPit.IsOpen(EnvDTE.Constants.vsViewKindDesigner) Then
							MainPit.Open(EnvDTE.Constants.vsViewKindDesigner).Close(EnvDTE.vsSaveChanges.vsSaveChangesYes)
						End If

						ResxFileName = ResxBaseName & ".resx"
						ResxPath = ParentDir & "\" & ResxFileName
						Log("Exporting to " & ResxPath)
						If Await mMLProject.ResXUtil.ExportToResxSingleCultureAsync(ResxPath, foc.InternalName, "", False, foc.DeletedResources) Then
							SetAndRunCustomTool(MainPit, False)
						End If
					End If

					' Export to the resx file using the name ResxBaseName.<culture iso name>.resx
					ResxFileName = ResxBaseName & "." & mci.IetfTag & ".resx"
					ResxPath = ParentDir & "\" & ResxFileName
					Log("Exporting to " & ResxPath)
					If Await ExportToResxSingleCultureAsync(ResxPath, foc.InternalName, mci.IetfTag, False) Then
						AddResxToProjectLocalOrGlobal(ResxPitArray, MainPit, ResxPath, blnIsWpf, False, False)
					End If

					' Now that the form has been exported for this language, there is no reason
					' to treat it as dirty. This works like a save operation.
					foc.ClearDirtyLanguage(mci.IetfTag)
				Next
			Next

		Catch ex As Exception
			ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Function


	Friend Async Function ExportToResx_AllStr_NeutralAsync(ResxPitArray As clsProjectItemArray) As Task
		Try


			Dim ResxDirectoryAbs As String
			Dim resWriter As ResXResourceWriter
			Dim ResXFileNameAbs As String

			If Not mMLProject.GenerateMultilangResx Then
				Exit Function
			End If
			ResxDirectoryAbs = mMLProject.MultiLangResxDirectory
			Dim ResxFileNameRel As String = "MultiLang.resx"
			ResXFileNameAbs = ResxDirectoryAbs & "\" & ResxFileNameRel
			Log("Exporting to " & ResXFileNameAbs)
			If Await CheckOutAndCheckReadOnlyAsync(ResXFileNameAbs) Then
				Exit Function
			End If
			Dim TranslationOriginal As ICollection(Of ITranslation)
			TranslationOriginal = mMLProject.TranslationStore.TranslationsForLang(mMLProject.OriginalIetfTag, ITranslationStore.SortTranslations.stNone)
			Directory.CreateDirectory(ResxDirectoryAbs)
			Log("Creating Resource Writer object")
			resWriter = New ResXResourceWriter(ResXFileNameAbs)
			If resWriter IsNot Nothing Then
				Log("Resource Writer object created.")
			End If
			Dim ResxName As String
			Dim StringID As Integer
			Dim Translation As String
			For Each tranEng As ITranslation In TranslationOriginal
				' With the .Net resx format, resource names are case sensitive, so we need to rename them.
				StringID = tranEng.ID
				Translation = tranEng.Text
				' Example: ID 42 becomes "_42".
				ResxName = "_" & Convert.ToString(StringID)
				' Missing or empty text is written as a single space, so every ID gets a
				' value.
				If String.IsNullOrEmpty(Translation) Then
					Translation = " "
				End If
				Dim ResxNode As ResXDataNode

				ResxNode = New ResXDataNode(ResxName, Translation)
				' Add the string's comment to help external localizers.
				Dim sid As IStringID = mMLProject.TranslationStore.GetStringID(StringID)
				If sid IsNot Nothing Then
					ResxNode.Comment = sid.Comment
				End If
				resWriter.AddResource(ResxNode)
			Next

			Log("About to call ResourceWriter.Generate.")
			If TranslationOriginal.Count = 0 Then
				WriteEmptyResx(ResXFileNameAbs)
			Else
				resWriter.Generate()
				resWriter.Close()
			End If

			' The file counts as WPF if the project has at least one WPF form or control.
			Dim IsWpf As Boolean = mMLProject.FormsAndControls.WpfCount > 0

			Await AddGlobalResxToProjectAsync(ResxPitArray, IsWpf, ResXFileNameAbs, True)

		Catch ex As Exception
			ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Function

	''' <summary>
	''' Writes a resx file with its headers and no resources. Generate on a writer without resources
	''' fails under Mono, which writes the headers only with the first resource, so one is written into
	''' memory and taken out again.
	''' </summary>
	Friend Shared Sub WriteEmptyResx(FileName As String)
		Dim Text As New StringWriter
		Using Writer As New ResXResourceWriter(Text)
			Writer.AddResource("Empty", "")
		End Using
		Dim Doc As XDocument = XDocument.Parse(Text.ToString())
		Doc.Root.Elements("data").Remove()
		Doc.Declaration = Nothing
		Doc.Save(FileName)
	End Sub

	Friend Async Function CreateNamedResourceFile() As Task(Of clsFormOrControl)
		Await Task.CompletedTask
		Dim foc As clsFormOrControl = Nothing

		Dim ProjectFile As clsFile = Nothing
		Dim ResXFileNameAbs As String = Nothing

		Try

			If mMLProject.WindowsStoreApp Then

				Dim NamedResxDirectoryIW As String
				' Windows Store files go into a subfolder named after the original language
				' tag, have build action None and get no generator.
				NamedResxDirectoryIW = mMLProject.NamedResxDirectoryAbs & "\" & mMLProject.OriginalIetfTag
				Dim ResxFileNameRel As String
				ResxFileNameRel = mMLProject.FileForNamedResources
				ResXFileNameAbs = NamedResxDirectoryIW & "\" & ResxFileNameRel
				Log("Creating " & ResXFileNameAbs)
				Directory.CreateDirectory(NamedResxDirectoryIW)
				' An existing file of this name is overwritten with an empty one.
				WriteEmptyResx(ResXFileNameAbs)
				Log("Adding resource file {0} to project.", ResXFileNameAbs)
				Dim PitNamedResourceIW As ProjectItem = mMLProject.Project.ProjectItems.AddFromFile(ResXFileNameAbs)
				With PitNamedResourceIW
					.Properties.Item("BuildAction").Value = VSLangProj.prjBuildAction.prjBuildActionNone
					.Properties.Item("CustomTool").Value = ""
					.Properties.Item("CustomToolNamespace").Value = ""
				End With
				' Add the named resource file to the project's forms and controls.
				ProjectFile = mMLProject.FormsAndControls.Files.AddProjectItem(mMLProject, PitNamedResourceIW)
				foc = New clsFormOrControl(ProjectFile, ProjectFile, enumFormOrControl.GlobalResourceFile, mMLProject, False, False, "")
				mMLProject.FormsAndControls.Add(foc)
			Else

				Dim NamedResxDirectoryAbs As String
				NamedResxDirectoryAbs = mMLProject.NamedResxDirectoryAbs
				Dim ResxFileNameRel As String
				ResxFileNameRel = mMLProject.FileForNamedResources
				ResXFileNameAbs = NamedResxDirectoryAbs & "\" & ResxFileNameRel
				Log("Creating " & ResXFileNameAbs)
				Directory.CreateDirectory(NamedResxDirectoryAbs)
				WriteEmptyResx(ResXFileNameAbs)
				Log("Adding resource file {0} to project.", ResXFileNameAbs)
				Dim NewItem As EnvDTE.ProjectItem
				NewItem = AddResxFileToProject(mMLProject.Project.ProjectItems, ResXFileNameAbs)

				If Not mMLProject.WebSite Then
					If mMLProject.SilverlightProject Then
						NewItem.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
						NewItem.Properties.Item("CustomToolNamespace").Value = ""

					Else
						If mMLProject.WebProject Then
							Select Case mMLProject.ProgrammingLanguage
								Case enumProgrammingLanguage.clVisualBasic
									NewItem.Properties.Item("CustomTool").Value = "PublicVbMyResourcesResXFileCodeGenerator"
									NewItem.Properties.Item("CustomToolNamespace").Value = "My.Resources"
								Case enumProgrammingLanguage.clCSharp
									NewItem.Properties.Item("CustomTool").Value = "PublicResXFileCodeGenerator"
									NewItem.Properties.Item("CustomToolNamespace").Value = ""
							End Select
						Else
							Select Case mMLProject.ProgrammingLanguage
								Case enumProgrammingLanguage.clVisualBasic
									NewItem.Properties.Item("CustomTool").Value = "VbMyResourcesResXFileCodeGenerator"
									NewItem.Properties.Item("CustomToolNamespace").Value = "My.Resources"
								Case enumProgrammingLanguage.clCSharp
									' Plain desktop C# projects use ResXFileCodeGenerator
									' here. SetAndRunCustomTool uses
									' PublicResXFileCodeGenerator for the same file.
									NewItem.Properties.Item("CustomTool").Value = "ResXFileCodeGenerator"
									NewItem.Properties.Item("CustomToolNamespace").Value = ""
							End Select
						End If
					End If
				End If
				' Add the named resource file to the project's forms and controls.
				ProjectFile = mMLProject.FormsAndControls.Files.AddProjectItem(mMLProject, NewItem)
				foc = New clsFormOrControl(ProjectFile, ProjectFile, enumFormOrControl.GlobalResourceFile, mMLProject, False, False, "")
				mMLProject.FormsAndControls.Add(foc)
			End If
		Catch ex As Exception
			ShowErrorDialog(ex, "Unhandled error")
		End Try

		' On error the form or control may be Nothing, or may be returned without the setup
		' finished.
		Return (foc)
	End Function

	Friend Async Function ExportToResx_AllStr_SingleLangAsync(ResxPitArray As clsProjectItemArray, mci As MyCultureInfo) As Task
		Try
			Dim Translation As String
			Dim StringID As Integer

			Dim ResXFileNameAbs As String
			Dim LanguageName As String

			If Not mMLProject.GenerateMultilangResx Then
				Exit Function
			End If

			LanguageName = mci.IetfTag
			Dim ResxDirectoryAbs As String
			Dim ResxFileNameRel As String

			ResxDirectoryAbs = mMLProject.MultiLangResxDirectory
			ResxFileNameRel = "MultiLang." & LanguageName & ".resx"
			ResXFileNameAbs = ResxDirectoryAbs & "\" & ResxFileNameRel
			Log("Exporting to " & ResXFileNameAbs)
			Log("Creating Resource Writer object")
			' The file may be checked in, in an error condition. Force a checkout if the file ends up ReadOnly.
			If Await CheckOutAndCheckReadOnlyAsync(ResXFileNameAbs) Then
				Exit Function
			End If

			Dim resWriter As New ResXResourceWriter(ResXFileNameAbs)

			Dim TranstionsForCurrentLanguage As ICollection(Of ITranslation)
			Dim ResxName As String
			Dim ResxNode As ResXDataNode

			TranstionsForCurrentLanguage = mMLProject.TranslationStore.TranslationsForLang(mci.IetfTag, ITranslationStore.SortTranslations.stNone)
			' A language without translations still gets a file on disk, but it is not
			' added to the project.
			If TranstionsForCurrentLanguage.Count > 0 Then
				For Each tEng As ITranslation In TranstionsForCurrentLanguage
					' With the .Net resx format, resource names are case sensitive, so we need to rename them.
					StringID = tEng.ID
					Translation = tEng.Text
					ResxName = "_" & Convert.ToString(StringID)
					If String.IsNullOrEmpty(Translation) Then
						Translation = " "
					End If
					ResxNode = New ResXDataNode(ResxName, Translation)
					' The comment holds the translation status as a number.
					ResxNode.Comment = CInt(tEng.Status).ToString
					resWriter.AddResource(ResxNode)
				Next
				'; After adding all resources to the resx file, add it to the project.
				Await AddGlobalResxToProjectAsync(ResxPitArray, False, ResXFileNameAbs, False)
			End If

			Log("About to call ResourceWriter.Generate.")
			If TranstionsForCurrentLanguage.Count = 0 Then
				WriteEmptyResx(ResXFileNameAbs)
			Else
				resWriter.Generate()
				resWriter.Close()
			End If

			' Dirty is cleared only if the file was written. A skipped checkout or an error
			' leaves it set.
			mci.Dirty = False
		Catch ex As Exception
			ShowErrorDialog(ex, "Unhandled error")
		End Try
	End Function

	Friend Async Function ExportLocalResxForWebProjectsAsync(ResxPitArray As clsProjectItemArray) As Task
		Dim ResXFileNameAbs As String
		Dim ResxDirectoryAbs As String
		Dim ResxBaseName As String
		Dim foc As clsFormOrControl
		Dim ResxFileName As String

		' For web projects with embedded designers, since the internal name also equals the ResXFileName,
		' there is no need to create hard links.
		For Each foc In mMLProject.FormsAndControls.WithDesigner
			' Global resource files belong to no page.
			If foc.UiType = enumFormOrControl.GlobalResourceFile Then Continue For

			ResxDirectoryAbs = Path.GetDirectoryName(foc.MainPit.FileNames(0)) & "\App_LocalResources"

			' Export to the resx file using the name ResxBaseName.resx

			ResxBaseName = System.IO.Path.GetFileName(foc.InternalName)
			ResxFileName = ResxBaseName & ".resx"
			ResXFileNameAbs = ResxDirectoryAbs & "\" & ResxFileName
			Log("Exporting to " & ResXFileNameAbs)
			Directory.CreateDirectory(ResxDirectoryAbs)
			If Await ExportToResxSingleCultureAsync(ResXFileNameAbs, foc.InternalName, "", False) Then
				' Progress advances once per file, whether or not anything was exported.
				IncrementProgressBar()
				AddResxToProjectItems(ResxPitArray, mMLProject.Project.ProjectItems, ResXFileNameAbs, False, True, False)
			Else
				IncrementProgressBar()
			End If

			For Each mci As MyCultureInfo In mMLProject.Languages
				' Skip the original language unless it gets its own resx file.
				If mMLProject.ResxForOriginalLang = False Then
					If mMLProject.IsOriginalLanguage(mci) Then
						Continue For
					End If
				End If

				' Export to the resx file using the name ResxBaseName.<culture iso name>.resx

				ResxFileName = ResxBaseName & "." & mci.CultureInfo.Name & ".resx"
				ResXFileNameAbs = ResxDirectoryAbs & "\" & ResxFileName
				Log("Exporting to " & ResXFileNameAbs)
				If Await ExportToResxSingleCultureAsync(ResXFileNameAbs, foc.InternalName, mci.IetfTag, False) Then
					IncrementProgressBar()
					AddResxToProjectItems(ResxPitArray, mMLProject.Project.ProjectItems, ResXFileNameAbs, False, False, False)
				Else
					IncrementProgressBar()
				End If
			Next
		Next
	End Function

	Friend Async Function ExportLocalResxForWindowsFormsAsync(ResxPitArray As clsProjectItemArray, SelectedLanguages As MyCultureInfoCollection, CleanUpResourceStrings As Boolean) As Task

		Dim ResxBaseNameIW As String
		Dim focIW As clsFormOrControl
		Dim ParentDirIW As String
		Dim ResxPathIW As String
		Dim ResxFileNameIW As String
		Dim IsWpfIW As Boolean

		modGlobal.CloseNonVisibleWindows()

		For Each focIW In mMLProject.FormsAndControls.WithDesignerSelected
			Dim ModuleName As String
			IsWpfIW = IsWPF(focIW.UiType)
			ParentDirIW = Path.GetDirectoryName(focIW.MainPit.FileNames(0))
			ModuleName = Path.GetFileNameWithoutExtension(focIW.InternalName)
			ResxBaseNameIW = ModuleName

			ResxFileNameIW = ResxBaseNameIW & ".resx"
			ResxPathIW = ParentDirIW & "\" & ResxFileNameIW
			Log("Exporting to " & ResxPathIW)
			Directory.CreateDirectory(ParentDirIW)

			' Only culture files are written here, and the original language is included.
			For Each mciIW As MyCultureInfo In SelectedLanguages
				' Export to the resx file using the name ResxBaseName.<culture iso name>.resx
				ResxFileNameIW = ResxBaseNameIW & "." & mciIW.CultureInfo.Name & ".resx"
				ResxPathIW = ParentDirIW & "\" & ResxFileNameIW
				Log("Exporting to " & ResxPathIW)
				If Await ExportToResxSingleCultureAsync(ResxPathIW, focIW.InternalName, mciIW.IetfTag, CleanUpResourceStrings) Then
					' Files are nested under the form and treated as local, so their generator
					' is cleared.
					AddResxToProjectItems(ResxPitArray, focIW.MainPit.ProjectItems, ResxPathIW, IsWpfIW, False, True)
				End If
				' Dirty state and progress advance even when nothing was exported.
				focIW.ClearDirtyLanguage(mciIW.IetfTag)
				IncrementProgressBar()
			Next

		Next


	End Function


	Friend Async Function StoreDirtyAspCoreResourcesAsync(ResxPitArray As clsProjectItemArray) As Task
		Dim ResxID As String
		Dim ResxFileNameNoExt As String
		Dim ResxDirectoryAbs As String
		Dim ResxFileNameNeutralAbs As String
		Dim ResXFileNameAbs As String
		Dim DeletedResources As ICollection(Of String)

		Dim NamespacePrefix As String
		Dim OriginalLanguage As String

		' * Package.Culture.resx or
		' * Package.resx
		' relative to the ASP.NET Core resource directory
		ResxDirectoryAbs = IO.Path.Combine(mMLProject.BaseDirectory, mMLProject.AspNetCoreResourceDirectory)
		NamespacePrefix = RootNamespace(mMLProject) & "."
		OriginalLanguage = mMLProject.OriginalIetfTag

		For Each ResxID In mMLProject.DirtyAspCoreLanguages.Keys
			DeletedResources = Nothing
			' Deleted names must be removed from every culture file, so every language is
			' marked dirty for this ID.
			If mMLProject.DeletedAspCoreResources.ContainsKey(ResxID) Then
				DeletedResources = mMLProject.DeletedAspCoreResources(ResxID)

				' Changes to deleted resources may not generate language changes.
				For Each ml As MyCultureInfo In mMLProject.Languages
					mMLProject.DirtyAspCoreLanguages.Add(ResxID, ml.IetfTag)
				Next
			End If
			ResxFileNameNoExt = ResxID
			' Example: with root namespace "MyApp", the ID "MyApp.Controllers.HomeController"
			' becomes "Controllers.HomeController". The prefix check ignores case.
			If ResxFileNameNoExt.StartsWith(NamespacePrefix, True, System.Globalization.CultureInfo.InvariantCulture) Then
				ResxFileNameNoExt = ResxFileNameNoExt.Substring(NamespacePrefix.Length)
			End If
			Dim ResxFileNameNoCulture1 As String
			Dim ResxFileNameNoCulture2 As String
			ResxFileNameNoCulture1 = IO.Path.Combine(ResxDirectoryAbs, ResxFileNameNoExt) & ".resx"
			' This gives two candidate names: "Resources\Controllers.HomeController.resx" (dot
			' style) and "Resources\Controllers\HomeController.resx" (folder style). The
			' dot-style file is used only if it already exists.
			ResxFileNameNeutralAbs = IO.Path.Combine(ResxDirectoryAbs, ResxFileNameNoExt.Replace("."c, "\"c)) & ".resx"

			' Default Package.resx to ResxFileNameNeutralAbs.  Then verify the existence of Package.resx and override with ResxFileNameNoCulture1 if it exists.
			ResxFileNameNoCulture2 = ResxFileNameNeutralAbs
			If File.Exists(ResxFileNameNoCulture1) Then
				ResxFileNameNoCulture2 = ResxFileNameNoCulture1
			End If
			Dim ResxPath As String
			ResxPath = Path.GetDirectoryName(ResxFileNameNoCulture2)
			Directory.CreateDirectory(ResxPath)
			' Culture files follow the chosen neutral file's folder and base name. For
			' example, "Controllers.HomeController" with "de" gives
			' "Controllers.HomeController.de.resx".
			ResxFileNameNoExt = Path.GetFileNameWithoutExtension(ResxFileNameNoCulture2)

			' If the original language is dirty, export to the neutral resx file.
			If mMLProject.DirtyAspCoreLanguages.Contains(ResxID, OriginalLanguage) Then
				If Await mMLProject.ResXUtil.ExportToResxSingleCultureAsync(ResxFileNameNoCulture2, ResxID, "", True, DeletedResources) Then
					AddResxToProjectItems(ResxPitArray, mMLProject.Project.ProjectItems, ResxFileNameNoCulture2, False, True, True)
				End If
			End If

			' With a single language only the neutral file is written.
			If mMLProject.Languages.Count <= 1 Then
				Continue For
			End If
			For Each lang As String In mMLProject.DirtyAspCoreLanguages(ResxID)
				If Not mMLProject.ResxForOriginalLang Then
					If lang = OriginalLanguage Then
						Continue For
					End If
				End If

				' Never use the slice function since the name may have dots.
				ResXFileNameAbs = ResxPath & "\" & ResxFileNameNoExt & "." & lang & ".resx"
				Log("Exporting to " & ResXFileNameAbs)
				If Await mMLProject.ResXUtil.ExportToResxSingleCultureAsync(ResXFileNameAbs, ResxID, lang, True, DeletedResources) Then
					mMLProject.ResXUtil.AddResxToProjectItems(ResxPitArray, mMLProject.Project.ProjectItems, ResXFileNameAbs, False, False, True)
				End If
			Next
		Next
		' These are cleared only after every ID has been processed. An exception thrown
		' earlier leaves both sets for the next run.
		mMLProject.DirtyAspCoreLanguages.Clear()
		mMLProject.DeletedAspCoreResources.Clear()
	End Function

	Friend Async Function StoreAspCoreResourcesAsync(ResxPitArray As clsProjectItemArray) As Task
		Dim ComponentsWithResources As List(Of String) = Await GetAllClassesInProject2(Me.mMLProject)

		' Only export resources for components that exist in the current project.
		Dim Components As ICollection(Of String)
		Components = mMLProject.ProjectInfo.Components
		For Each CompName As String In ComponentsWithResources
			' Marks every language dirty for each class that has resources in this project.
			' The dirty-export path then writes all of them.
			If Components.Contains(CompName) Then
				For Each MyCultureInfo As MyCultureInfo In mMLProject.Languages
					mMLProject.DirtyAspCoreLanguages.Add(CompName, MyCultureInfo.IetfTag)
				Next
			End If
		Next

		Await Me.StoreDirtyAspCoreResourcesAsync(ResxPitArray)

	End Function

#End Region

#Region "Core resx functions"

	''' <summary>
	''' Returns True if the file existed or had something to write. The caller then adds the
	''' file to the project. DeletedResources lists string names to remove from the old content.
	''' </summary>
	Public Async Function ExportToResxSingleCultureAsync(ResXFileName As String, CompName As String, IetfTag As String, CleanUpResourceStrings As Boolean,
											Optional DeletedResources As ICollection(Of String) = Nothing, Optional ExportNumberedResources As Boolean = False) As Task(Of Boolean)
		Dim ResourceStringsExist As Boolean
		Dim ResourceReader As IResourceReader

		Dim resWriter As ResXResourceWriter
		Dim TranslationNode As ResXDataNode
		' The PropertiesForComponent table determines if the resource file contains translated resources.
		Dim Properties As ICollection(Of IControlProperty)
		ResourceStringsExist = False
		Properties = Nothing
		Properties = mMLProject.ProjectInfo.PropertiesForComponent(CompName)
		' Without properties and without deleted names there is nothing to write or remove.
		' The function returns False and no file is touched.
		If Properties.Count <= 0 AndAlso (DeletedResources Is Nothing OrElse DeletedResources.Count <= 0) Then
			Return (ResourceStringsExist)
		End If
		Dim LanguageLookup As String

		' An empty tag means the neutral file, whose texts come from the original language.
		If IetfTag.IsNullOrEmpty Then
			LanguageLookup = mMLProject.OriginalIetfTag
		Else
			LanguageLookup = IetfTag
		End If
		' An existing file is always rewritten. A new file is only created if at least one
		' selected property has a translation in the lookup language.
		If File.Exists(ResXFileName) Then
			ResourceStringsExist = True
		Else
			For Each Prop As IControlProperty In Properties
				If Prop.Selected Then
					If mMLProject.TranslationStore.TranslationForIDAndLang(Prop.StringID, LanguageLookup) IsNot Nothing Then
						ResourceStringsExist = True
						Exit For
					End If
				End If
			Next
		End If

		' return the exist status now if no file exists.
		If Not ResourceStringsExist Then
			Return (ResourceStringsExist)
		End If
		' A True result means the file is not written at all. The function still returns
		' ResourceStringsExist.
		If Not Await CheckOutAndCheckReadOnlyAsync(ResXFileName) Then
			Dim ResXFileNameBak As String
			Dim IsRenamed As Boolean

			' Make a backup of any pre-existing ResX file.
			Dim ReturnTuple As (IsRenamed As Boolean, ResXFileNameBak As String) = Await RenameFileToBackupAsync(ResXFileName)
			ResXFileNameBak = ReturnTuple.ResXFileNameBak
			IsRenamed = ReturnTuple.IsRenamed
			' If the rename fails, nothing is written, yet True can still be returned.
			If IsRenamed Then
				resWriter = Nothing
				Try
					resWriter = New ResXResourceWriter(ResXFileName)
					Dim EntryCount As Integer = 0
					Dim UntranslatedTextInCode As HashSet(Of String) = New HashSet(Of String)(StringComparer.InvariantCultureIgnoreCase)

					Dim ExportedControlResources As HashSet(Of String) = New HashSet(Of String)(StringComparer.InvariantCultureIgnoreCase)
					For Each Prop As IControlProperty In Properties
						' The comparer ignores case, so "Label1.Text" and "label1.text" count
						' as one name. The first selected property wins, and later ones are
						' only logged.
						If ExportedControlResources.Contains(Prop.ResourceName) Then
							Log("Duplicate resource name {0} detected for resource file {1}", Prop.ResourceName, ResXFileName)
						ElseIf Prop.Selected Then

							TranslationNode = Nothing
							Dim Translated As String = Nothing
							Dim StringTranslation As ITranslation

							StringTranslation = mMLProject.TranslationStore.TranslationForIDAndLang(Prop.StringID, LanguageLookup)

							' Empty strings are not exported to the neutral resx file.
							If StringTranslation Is Nothing OrElse Not String.IsNullOrEmpty(IetfTag) OrElse StringTranslation.Status <> ITranslation.enumTranslationStatus.tsUnknown Then
								If StringTranslation IsNot Nothing Then
									Translated = StringTranslation.Text
								End If
								Dim sid As IStringID = Nothing
								If Translated IsNot Nothing Then
									Try
										TranslationNode = New ResXDataNode(Prop.ResourceName, Translated)
										sid = mMLProject.TranslationStore.GetStringID(StringTranslation.ID)

										TranslationNode.Comment = sid.Comment

										resWriter.AddResource(TranslationNode)
										EntryCount += 1
									Catch ex As Exception
										AddError(String.Format(MLString.ml_string(510, "Error exporting resource string. Name={0}. Text={1}"), Prop.ResourceName, Translated))
									End Try
								End If

								' The name is marked even when no node was written (no
								' translation, or AddResource failed). This keeps the backup's
								' old value for it out of the new file.
								UntranslatedTextInCode.Add(Prop.ResourceName)
								ExportedControlResources.Add(Prop.ResourceName)
							End If
						ElseIf IetfTag.Length <> 0 Then
							' Unselected resources are not copied into language specific files.
							UntranslatedTextInCode.Add(Prop.ResourceName)
						End If

					Next

					' Now, output any non-translated resources from the target ResX file.
					' Prevent duplicate resource names from getting in the resx file.
					' Copy settings and other non-translated resource values into the new resx file from the old resx file.
					If File.Exists(ResXFileNameBak) Then
						Using bakReader As ResXResourceReader = New ResXResourceReader(ResXFileNameBak, mMLProject.TypeResolver)
							' We need the resource reader as well as the metadata reader for
							' objects with .Net framework types as values.
							ResourceReader = bakReader
							If ResourceReader IsNot Nothing Then
								' Copy the original metadata over to the new file.
								bakReader.BasePath = Path.GetDirectoryName(ResXFileNameBak)
								Dim MetaDataEnumerator As IDictionaryEnumerator
								MetaDataEnumerator = bakReader.GetMetadataEnumerator
								While MetaDataEnumerator.MoveNext
									Try
										Dim ResourceName As String
										ResourceName = MetaDataEnumerator.Key.ToString
										If MetaDataEnumerator.Value Is Nothing = True Then
											AddError(String.Format(MLString.ml_string(511, "Value of existing resource {0} is NULL/Nothing!"), MetaDataEnumerator.Key))
										ElseIf TypeOf MetaDataEnumerator.Value Is String Then
											Dim StrValue As String
											StrValue = MetaDataEnumerator.Value
											resWriter.AddMetadata(ResourceName, StrValue)
											EntryCount += 1
										ElseIf TypeOf MetaDataEnumerator.Value Is Byte() Then
											' This can happen if an image is stored in the resx file and deleted inside of design mode.
											Dim ByteValue As Byte()
											ByteValue = MetaDataEnumerator.Value
											resWriter.AddMetadata(ResourceName, ByteValue)
											EntryCount += 1
										Else
											resWriter.AddMetadata(ResourceName, MetaDataEnumerator.Value)
											EntryCount += 1
										End If
										UntranslatedTextInCode.Add(ResourceName)
									Catch ex As Exception
										AddError(String.Format(MLString.ml_string(512, "Error reexporting existing resource. Name={0}"), MetaDataEnumerator.Key))
									End Try
								End While
							End If
							ResourceReader.Close()
						End Using

						' Reexport any non-translatable resource values, especially object resources.
						Using UntranslatableResReader As ResXResourceReader = New ResXResourceReader(ResXFileNameBak, mMLProject.TypeResolver)
							Dim resEnum As IDictionaryEnumerator
							Dim BasePath As String
							ResourceReader = UntranslatableResReader
							If ResourceReader IsNot Nothing Then
								BasePath = Path.GetDirectoryName(ResXFileNameBak)
								UntranslatableResReader.BasePath = BasePath
								' We want to get objects from design-time system data here.
								UntranslatableResReader.UseResXDataNodes = True
								' Loop through the existing resources and copy untranslated items to the new file.
								resEnum = ResourceReader.GetEnumerator
								While resEnum.MoveNext
									Dim de As System.Collections.DictionaryEntry = resEnum.Current
									' Skip translated resources since these are controlled
									' by the Forms and Controls Tree. When a form or control
									' is unchecked, resources are not exported.
									If UntranslatedTextInCode.Contains(de.Key.ToString) = True Then
										Continue While
									End If
									Dim DataNode As ResXDataNode
									DataNode = CType(de.Value, ResXDataNode)
									' String resources are dropped when cleaning up or when they were deleted.
									Dim DropResource As Boolean = False
									' Only string values can be dropped, and only if the name
									' does not start with ">>". Images and other objects are
									' always carried over.
									If TypeOf DataNode.GetValue(mMLProject.TypeResolver) Is String AndAlso Not DataNode.Name.StartsWith(">>") Then
										If CleanUpResourceStrings Then
											DropResource = True
										ElseIf DeletedResources IsNot Nothing AndAlso DeletedResources.Contains(DataNode.Name) Then
											DropResource = True
										End If
									End If

									If Not DropResource Then
										If DataNode.FileRef IsNot Nothing AndAlso DataNode.FileRef.FileName.StartsWith(BasePath) Then
											' Make it like it is when exported by the designer, just the location-independent file name here.
											Dim FileNameOnly As String
											' This rewrites the path relative to the backup's
											' folder. For example, BasePath "C:\p\Forms" and
											' file "C:\p\Forms\img\a.png" give "img\a.png". The
											' +1 skips the separator. StartsWith is
											' case-sensitive here, so a path that differs only
											' in case keeps its full form.
											FileNameOnly = DataNode.FileRef.FileName.Substring(BasePath.Length + 1)
											DataNode = New ResXDataNode(DataNode.Name, New ResXFileRef(FileNameOnly, DataNode.FileRef.TypeName))
										End If
										resWriter.AddResource(DataNode)
										EntryCount += 1
									End If
								End While
							End If
							ResourceReader.Close()
						End Using
					End If
					If EntryCount = 0 Then
						WriteEmptyResx(ResXFileName)
					Else
						resWriter.Generate()
						resWriter.Close()
					End If
					resWriter = Nothing
				Catch ex As Exception
					ShowErrorDialog(ex, "Error exporting to ResX file")
					' Closing the writer releases the target file before it is deleted and
					' replaced by the backup.
					If resWriter IsNot Nothing Then
						resWriter.Close()
						resWriter = Nothing
					End If
					Try
						' Restore orig file if an error occurs.
						If File.Exists(ResXFileNameBak) Then
							Log("Restore old resx file after exception")
							File.Delete(ResXFileName)
							File.Move(ResXFileNameBak, ResXFileName)
						End If
					Catch ex2 As Exception
						Log(ex2.GetType.ToString & " restoring resx file after exception")
					End Try
				End Try
				' After a successful restore the backup has been moved and no longer exists.
				' In every other case it is deleted here.
				If File.Exists(ResXFileNameBak) Then
					Try
						Log("After export: Deleting " & ResXFileNameBak)
						File.Delete(ResXFileNameBak)
					Catch ex As Exception
						Log(ex.GetType.ToString & " deleting " & ResXFileNameBak)
					End Try
				End If
			End If
		End If

		Return (ResourceStringsExist)
	End Function

	Public Async Function ExportSpecificNodesToOriginalResxAsync(ResXFileName As String, CompName As String, Nodes As List(Of clsLanguageGridRow)) As Task
		' Called for additional resources. Nodes are generated directly from the collection of additional resources in the project.
		If Not Await CheckOutAndCheckReadOnlyAsync(ResXFileName) Then
			Dim ResXFileNameBak As String
			Dim IsRenamed As Boolean

			' Make a backup of any pre-existing ResX file.
			Dim ReturnTuple As (IsRenamed As Boolean, ResXFileNameBak As String) = Await RenameFileToBackupAsync(ResXFileName)
			ResXFileNameBak = ReturnTuple.ResXFileNameBak
			IsRenamed = ReturnTuple.IsRenamed
			If IsRenamed Then
				Dim resWriter As ResXResourceWriter = Nothing
				Try
					resWriter = New ResXResourceWriter(ResXFileName)
					Dim UntranslatedTextInCode As HashSet(Of String) = New HashSet(Of String)(StringComparer.InvariantCultureIgnoreCase)

					For Each Node As clsLanguageGridRow In Nodes
						' Only nodes of this component are written. Any other kind of node, or
						' one without a resource name, is skipped.
						If Node.ComponentName = CompName Then
							Dim ResourceName As String = Nothing
							If IsControls(Node.NodeType) Then
								Dim ControlsNode As clsControlsNodeBase
								ControlsNode = TryCast(Node, clsControlsNodeBase)
								If ControlsNode IsNot Nothing Then
									ResourceName = ControlsNode.ResourceName
								End If
							ElseIf IsAsp(Node.NodeType) Then
								Dim StrInfo As HtmlStringInfo
								StrInfo = TryCast(Node.AssociatedObject, HtmlStringInfo)
								If StrInfo IsNot Nothing Then
									ResourceName = StrInfo.ResourceName
								End If
							ElseIf IsAdditionalResources(Node.NodeType) Then
								ResourceName = Node.Name
							End If
							If ResourceName IsNot Nothing Then
								' The first node with a name wins, compared without regard to
								' case. Metadata from the backup later adds its names to the
								' same set, so a resource already written is not overwritten
								' by the backup.
								If UntranslatedTextInCode.Contains(ResourceName) Then
									Log("Duplicate resource name {0} detected for resource file {1}", ResourceName, ResXFileName)
									Continue For

								Else
									Try


										Dim TranslationNode As ResXDataNode
										TranslationNode = New ResXDataNode(ResourceName, Node.TextForUpdate)
										TranslationNode.Comment = Node.Comment
										resWriter.AddResource(TranslationNode)
									Catch ex As Exception
										AddError(String.Format(MLString.ml_string(510, "Error exporting resource string. Name={0}. Text={1}"), ResourceName, Node.OriginalText))
									End Try
								End If
								UntranslatedTextInCode.Add(ResourceName)
							End If
						End If
					Next

					' Now, output any non-translated resources from the target ResX file.
					' Prevent duplicate resource names from getting in the resx file.
					' Copy settings and other non-translated resource values into the new resx file from the old resx file.
					If File.Exists(ResXFileNameBak) Then
						Dim ResourceReader As IResourceReader
						Using bakReader As ResXResourceReader = New ResXResourceReader(ResXFileNameBak, mMLProject.TypeResolver)
							' We need the resource reader as well as the metadata reader for
							' objects with .Net framework types as values.
							ResourceReader = bakReader
							If ResourceReader IsNot Nothing Then
								' Copy the original metadata over to the new file.
								bakReader.BasePath = Path.GetDirectoryName(ResXFileNameBak)
								Dim MetadataEnumerator As IDictionaryEnumerator
								MetadataEnumerator = bakReader.GetMetadataEnumerator
								While MetadataEnumerator.MoveNext
									Try
										Dim ResourceName As String
										ResourceName = MetadataEnumerator.Key.ToString
										If MetadataEnumerator.Value Is Nothing = True Then
											AddError(String.Format(MLString.ml_string(511, "Value of existing resource {0} is NULL/Nothing!"), MetadataEnumerator.Key))
										ElseIf TypeOf MetadataEnumerator.Value Is String Then
											Dim StrValue As String
											StrValue = MetadataEnumerator.Value
											resWriter.AddMetadata(ResourceName, StrValue)
										ElseIf TypeOf MetadataEnumerator.Value Is Byte() Then
											' This can happen if an image is stored in the resx file and deleted inside of design mode.
											Dim ByteValue As Byte()
											ByteValue = MetadataEnumerator.Value
											resWriter.AddMetadata(ResourceName, ByteValue)
										Else
											resWriter.AddMetadata(ResourceName, MetadataEnumerator.Value)
										End If
										UntranslatedTextInCode.Add(ResourceName)
									Catch ex As Exception
										AddError(String.Format(MLString.ml_string(512, "Error reexporting existing resource. Name={0}"), MetadataEnumerator.Key))
									End Try
								End While
							End If
							ResourceReader.Close()
						End Using

						' Reexport any non-translatable resource values, especially object resources.
						Using UntranslatableResReader As ResXResourceReader = New ResXResourceReader(ResXFileNameBak, mMLProject.TypeResolver)
							Dim resEnum As IDictionaryEnumerator
							Dim BasePath As String

							ResourceReader = UntranslatableResReader
							If ResourceReader IsNot Nothing Then
								BasePath = Path.GetDirectoryName(ResXFileNameBak)
								UntranslatableResReader.BasePath = BasePath
								' We want to get objects from design-time system data here.
								UntranslatableResReader.UseResXDataNodes = True
								' Loop through the existing resources and copy untranslated items to the new file.
								resEnum = ResourceReader.GetEnumerator
								While resEnum.MoveNext
									Dim de As System.Collections.DictionaryEntry = resEnum.Current
									' Skip resources that have already been written.
									If UntranslatedTextInCode.Contains(CStr(de.Key)) = True Then
										Continue While
									End If
									Dim DataNode As ResXDataNode
									DataNode = CType(de.Value, ResXDataNode)
									' Unlike the single-culture export, no string resources
									' are dropped. Everything not written above is copied from
									' the backup.
									If DataNode.FileRef IsNot Nothing Then
										' Make it like it is when exported by the designer, just the location-independent file name here.
										If DataNode.FileRef.FileName.StartsWith(BasePath) Then
											Dim FileNameOnly As String
											FileNameOnly = DataNode.FileRef.FileName.Substring(BasePath.Length + 1)
											DataNode = New ResXDataNode(DataNode.Name, New ResXFileRef(FileNameOnly, DataNode.FileRef.TypeName))
										End If
									End If
									resWriter.AddResource(DataNode)
								End While
							End If
							ResourceReader.Close()
						End Using
					End If
					resWriter.Generate()
					resWriter.Close()
					resWriter = Nothing
				Catch ex As Exception
					ShowErrorDialog(ex, "Error exporting to ResX file")
					If resWriter IsNot Nothing Then
						resWriter.Close()
						resWriter = Nothing
					End If
					Try
						' Restore orig file if an error occurs.
						If File.Exists(ResXFileNameBak) Then
							Log("Restore old resx file after exception")
							File.Delete(ResXFileName)
							File.Move(ResXFileNameBak, ResXFileName)
						End If
					Catch ex2 As Exception
						Log(ex2.GetType.ToString & " restoring resx file after exception")
					End Try
				End Try
				If File.Exists(ResXFileNameBak) Then
					Try
						Log("After export: Deleting " & ResXFileNameBak)
						File.Delete(ResXFileNameBak)
					Catch ex As Exception
						Log(ex.GetType.ToString & " deleting " & ResXFileNameBak)
					End Try
				End If
			End If
		End If

	End Function

	Public Async Function AddGlobalResxToProjectAsync(ResxPitArray As clsProjectItemArray, IsWpf As Boolean, ResXFileName As String, IsNeutral As Boolean) As Task
		If mMLProject.ProgrammingLanguage = enumProgrammingLanguage.clCpp Then
			' In VC projects the file is nested under the MlString.h item.
			Dim mlStringPit As EnvDTE.ProjectItem = Await mMLProject.GetPitAsync("MlString.h")
			Dim C_Items = mlStringPit.ProjectItems

			AddResxToProjectItems(ResxPitArray, C_Items, ResXFileName, IsWpf, IsNeutral, False)
		Else
			AddResxToProjectItems(ResxPitArray, mMLProject.Project.ProjectItems, ResXFileName, IsWpf, IsNeutral, False)
		End If
	End Function

#End Region
End Class
