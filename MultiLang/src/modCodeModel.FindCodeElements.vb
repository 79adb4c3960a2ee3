Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.VCCodeModel
Imports MultiLangBase
Imports MultiLangCommon

Partial Module modCodeModel
#Region "Retrieval of code elements and their parts"

#Region "Searching through code elements"
	''' <summary>
	''' Recursively searches for a code element with specified name, if not found in
	''' the current level of nesting. Recursion depth limit prevents runaway recursion.
	''' </summary>
	''' <param name="ElementName">The name to be searched for</param>
	''' <param name="ElementKind">The type of CodeElement to find</param>
	''' <param name="Elements">Code elements to be searched</param>
	''' <param name="SharedOption">Specification of whether to find shared or non-shared functions and variables</param>
	''' <param name="ScanClasses">Classes should be scanned for nested elements</param>
	''' <param name="MatchFullName">FullName should be matched instead of just Name</param>
	''' <param name="Depth">Current depth of recursion</param>
	''' <returns>The code element if found, null object if not</returns>
	''' <remarks>If the code element is a class, it needs to be scanned for its children too.</remarks>
	Friend Function RecursiveFindCodeElement(ByVal ElementName As String, ByVal ElementKind As vsCMElement, ByVal Elements As CodeElements, Optional ByVal SharedOption As enumShared = enumShared.IsNotShared, Optional ByVal ScanClasses As enumScanClasses = enumScanClasses.Yes, Optional ByVal MatchFullName As Boolean = False, Optional ByVal Depth As Integer = 0) As CodeElement
		Dim CodeElement As CodeElement
		Dim ReturnValue As CodeElement = Nothing

		' A Nothing or unreadable collection gives a count of zero, and the search returns
		' Nothing.
		If CodeElementsCount(Elements) > 0 Then
			Dim CanContainCodeElements As Boolean = False
			Try
				'Hardly ever is there an exception here. This is better than "Elements Is Nothing"
				Dim En = Elements.GetEnumerator()
				CanContainCodeElements = True
			Catch
			End Try
			If CanContainCodeElements Then
				'Let's see if what we're seeking is in this level of the chain
				For Each CodeElement In Elements
					If CodeElement.Kind = ElementKind Then
						' With MatchFullName, ElementName must be fully qualified, for example
						' "N.C.M".
						Dim ElName As String = If(MatchFullName, CodeElement.FullName, CodeElement.Name)

						'The seems to be a bug in Visual Studio, in which the Name of an Enum and
						'property named Global in namespace Global, is returned with the Global. prefix.
						'Handling this so way we don't have to care.
						If ElName.StartsWith("Global.", StringComparison.InvariantCultureIgnoreCase) Then
							' "Global." is 7 characters, so "Global.Foo" becomes "Foo".
							ElName = ElName.Substring(7)
						End If

						' The comparison ignores case, so "foo" matches "Foo".
						If String.Compare(ElName, ElementName, True) = 0 Then
							'ElementName can include an optional specification of Shared, which may be
							'necessary to differentiate between a shared variable and a non-shared one.
							If ElementKind = vsCMElement.vsCMElementFunction Then
								'We must do processing on what is otherwise a match for properties, if the
								'element happens to be a function. Do we require the shared option and have it?
								Dim Func = CType(CodeElement, CodeFunction)
								' SharedOption is applied only when seeking functions. Every other
								' kind matches on name alone.
								Select Case SharedOption
									Case enumShared.DontCare
										'No requirement
										ReturnValue = CodeElement
									Case enumShared.IsNotShared
										If Not Func.IsShared Then ReturnValue = CodeElement
									Case enumShared.IsShared
										If Func.IsShared Then ReturnValue = CodeElement
								End Select
							Else
								'No processing required
								ReturnValue = CodeElement
							End If
							' A name match that fails the shared test leaves ReturnValue Nothing.
							' The loop then goes on to a later element of the same name, for
							' example the shared or non-shared overload.
							If ReturnValue IsNot Nothing Then Exit For
						End If
					End If
				Next
				'If we couldn't find it in this level, search one level more in.
				If ReturnValue Is Nothing AndAlso Depth < 20 Then
					For Each CodeElement In Elements
						Select Case CodeElement.Kind
							' Kinds listed here are skipped outright. The second group falls out
							' of the Select and is searched like any other element.
							Case vsCMElement.vsCMElementVariable,
							  vsCMElement.vsCMElementParameter,
							  vsCMElement.vsCMElementAttribute,
							  vsCMElement.vsCMElementInheritsStmt,
							  vsCMElement.vsCMElementIncludeStmt,
							  vsCMElement.vsCMElementMacro,
							  vsCMElement.vsCMElementMap,
							  vsCMElement.vsCMElementImportStmt,
							  vsCMElement.vsCMElementMapEntry,
							  vsCMElement.vsCMElementVCBase
								'These obviously don't have any included code elements
								Continue For
							Case vsCMElement.vsCMElementUsingStmt,
							  vsCMElement.vsCMElementIDLImport,
							  vsCMElement.vsCMElementIDLImportLib,
							  vsCMElement.vsCMElementIDLCoClass,
							  vsCMElement.vsCMElementIDLLibrary
								'May have included elements
						End Select

						' When matching on Name alone, every child element is searched. There is
						' no full name to prune by.
						Dim DoSearchThisElement As Boolean = Not MatchFullName
						Dim ElFullName As String = Nothing
						If Not DoSearchThisElement Then
							Try
								ElFullName = CodeElement.FullName
							Catch ex As Exception
								Log("Exception occurred on CodeElement.FullName: {0}", ex.GetType.ToString)
								Log("Description: {0}", ex.Message)
								Log("Stack trace:")
								Log(ex.StackTrace)
							End Try
							' When FullName cannot be read, DoSearchThisElement stays False and
							' the element is skipped. Otherwise it is a prefix test: seeking
							' "A.B.C" searches inside "A.B" but skips "A.X".
							If ElFullName.HasContent Then
								'If we already know the fully qualified name of the CodeElement, we
								'don't even have to dig in there to search. We know we won't find
								'what we're looking for.
								DoSearchThisElement = ElementName.StartsWith(ElFullName, StringComparison.InvariantCultureIgnoreCase)
							End If
						End If
						If DoSearchThisElement Then
							' Depth is passed unchanged here. The child search adds one before
							' recursing back, so each nesting level costs exactly one unit of the
							' 20 limit.
							ReturnValue = RecursiveFindCodeElementInChildren(ElementName, ElementKind, CodeElement, SharedOption, ScanClasses, MatchFullName, Depth)
							If ReturnValue IsNot Nothing Then Exit For
						End If
					Next
				End If
			End If
		End If
		Return ReturnValue
	End Function

	''' <summary>
	''' Recursively searches for a code element with specified name inside of the parent code element.
	''' </summary>
	''' <param name="ElementName">The name to be searched for</param>
	''' <param name="ElementKind">The type of CodeElement to find</param>
	''' <param name="CodeEl">The parent CodeElement to be searched</param>
	''' <param name="SharedOption">Specification of whether to find shared or non-shared functions and variables</param>
	''' <param name="ScanClasses">Classes should be scanned for nested elements</param>
	''' <param name="MatchFullName">FullName should be matched instead of just Name</param>
	''' <param name="Depth">Current depth of recursion</param>
	''' <returns>The code element if found, null object if not</returns>
	''' <remarks>If the code element is a class, it needs to be scanned for its children too.</remarks>
	Friend Function RecursiveFindCodeElementInChildren(ByVal ElementName As String, ByVal ElementKind As vsCMElement, ByVal CodeEl As CodeElement, Optional ByVal SharedOption As enumShared = enumShared.IsNotShared, Optional ByVal ScanClasses As enumScanClasses = enumScanClasses.Yes, Optional ByVal MatchFullName As Boolean = False, Optional ByVal Depth As Integer = 0) As CodeElement

		Dim ReturnValue As CodeElement = Nothing
		' Only namespaces and elements located in the project itself are entered. Elements from
		' referenced assemblies are never walked.
		If CodeEl.Kind = vsCMElement.vsCMElementNamespace OrElse
			CodeEl.InfoLocation = vsCMInfoLocation.vsCMInfoLocationProject Then
			Dim CodeElements As CodeElements = Nothing
			Select Case CodeEl.Kind
				Case vsCMElement.vsCMElementClass
					' A zero ScanClasses value stops descent into classes. Matches already made at
					' the current level are unaffected.
					If ScanClasses <> 0 Then
						If Not MatchFullName OrElse ElementName.StartsWith(CodeEl.FullName) Then
							If TypeOf CodeEl Is CodeClass Then
								CodeElements = DirectCast(CodeEl, CodeClass).Members
							ElseIf TypeOf CodeEl Is VCCodeClass Then
								CodeElements = DirectCast(CodeEl, VCCodeClass).Members
							End If
							' After the first class is entered, the rest of this branch sees No.
							' Members of classes nested inside it are therefore not scanned.
							If ScanClasses = enumScanClasses.OneLevelOnly Then ScanClasses = enumScanClasses.No 'Only go one level inside classes
						End If
					End If
				Case vsCMElement.vsCMElementUsingStmt
					If TypeOf CodeEl Is CodeClass Then
						CodeElements = DirectCast(CodeEl, CodeClass).Members
					End If
				Case vsCMElement.vsCMElementNamespace
					If Not MatchFullName OrElse ElementName.StartsWith(CodeEl.FullName) Then
						If TypeOf CodeEl Is CodeNamespace Then
							CodeElements = DirectCast(CodeEl, CodeNamespace).Members
						ElseIf TypeOf CodeEl Is VCCodeNamespace Then
							CodeElements = DirectCast(CodeEl, VCCodeNamespace).Members
						End If
					End If
				Case vsCMElement.vsCMElementVariable,
				  vsCMElement.vsCMElementParameter,
				  vsCMElement.vsCMElementAttribute,
				  vsCMElement.vsCMElementInheritsStmt,
				  vsCMElement.vsCMElementIncludeStmt,
				  vsCMElement.vsCMElementMacro,
				  vsCMElement.vsCMElementMap,
				  vsCMElement.vsCMElementImportStmt,
				  vsCMElement.vsCMElementMapEntry,
				  vsCMElement.vsCMElementVCBase
					'These have no children
				Case Else
					'Unfortunately, with C++, in Visual Studio 16.2.5, when a normal
					'function contains a local function (allowed in GNU C++), the Children
					'property throws a catastrophic exception for the normal function,
					'so we avoid trying to get children. With 16.2.6, the exception is more
					'normally And reasonably a regular exception, a complete surprise.
					'Unclear if fixed.
					If (ElementKind <> vsCMElement.vsCMElementFunction OrElse
						CodeEl.Kind <> vsCMElement.vsCMElementFunction) Then
						' A failing Children call is treated as an element with no children, so
						' the search goes on with its siblings.
						Try
							CodeElements = CodeEl.Children
						Catch ex As Exception
							'The exception is typically that there are no children.
							CodeElements = Nothing
						End Try
					End If
			End Select
			If CodeElementsCount(CodeElements) > 0 Then
				' An empty or unreadable child collection ends the recursion on this branch.
				ReturnValue = RecursiveFindCodeElement(ElementName, ElementKind, CodeElements, SharedOption, ScanClasses, MatchFullName, Depth + 1)
			End If
		End If
		Return ReturnValue
	End Function
#End Region

	''' <summary>
	''' Tests whether code parsing is supported for this file
	''' </summary>
	''' <param name="Pit">ProjectItem to be tested</param>
	''' <returns>True if code parsing is supported</returns>
	''' <remarks>Code parsing support requires the presence of
	''' ProjectItem.FileCodeModel and a code element with a location in CodeElements.</remarks>
	Friend Function ContainsCodeElements(ByVal Pit As ProjectItem) As Boolean
		Dim CodeElement As CodeElement
		Dim ReturnValue As Boolean = False
		If Pit.FileCodeModel IsNot Nothing Then
			Dim Elements As CodeElements = Nothing
			Try
				Elements = Pit.FileCodeModel.CodeElements
			Catch Ex As Exception
				Elements = Nothing
				Log("Exception fetching CodeElements from {0}", Pit.Name)
				Log(Ex.GetType.ToString)
				Log(Ex.Message)
				Log(Ex.StackTrace)
			End Try
			If CodeElementsCount(Elements) > 0 Then
				'Determine if at least one code element has a location defined.
				Dim CanContainCodeElements As Boolean = False
				Try
					'Hardly ever is there an exception here. This is better than "Elements Is Nothing"
					Dim CodeEl = Elements.GetEnumerator()
					CanContainCodeElements = True
				Catch
				End Try
				If CanContainCodeElements Then
					For Each CodeElement In Elements
						Try
							'Define narrowly here to defend against exceptions
							Dim CEStartPoint As TextPoint = CodeElement.GetStartPoint(vsCMPart.vsCMPartWholeWithAttributes)
							If CEStartPoint IsNot Nothing Then
								ReturnValue = True
								Exit For
							End If
							Dim StartPoint As TextPoint = CodeElement.StartPoint
							If StartPoint IsNot Nothing Then
								ReturnValue = True
								Exit For
							End If
						Catch
						End Try
					Next
				End If
			End If
		End If
		' False when the file has no code model, no elements, or no element with a start point.
		Return ReturnValue
	End Function

	''' <summary>
	''' Get the count in a safe way.
	''' </summary>
	''' <param name="CodeEls"></param>
	''' <returns>The count of code elements.</returns>
	Friend Function CodeElementsCount(ByVal CodeEls As CodeElements) As Integer
		' Nothing, or a collection whose Count throws, counts as zero. Callers rely on this to
		' treat both like an empty collection.
		CodeElementsCount = 0
		If CodeEls IsNot Nothing Then
			Try
				Return CodeEls.Count
			Catch ex As Exception
				Log("Error reading Count property in modCodeModel.RecursiveFindCodeElementInChildren()")
				Return 0
			End Try
		End If
	End Function

	''' <summary>
	''' Compares CodeAttribute objects.
	''' </summary>
	Private Function CompareCodeAttributes(ByVal lhs As CodeAttribute, ByVal rhs As CodeAttribute) As Integer
		' Attributes are ordered by position in the file. Both start points come from the same
		' file, so the offsets are comparable.
		Return lhs.StartPoint.AbsoluteCharOffset - rhs.StartPoint.AbsoluteCharOffset
	End Function

	''' <summary>
	''' Compares integer objects.
	''' </summary>
	Private Function CompareIntegers(ByVal lhs As Integer, ByVal rhs As Integer) As Integer
		' Only line numbers are compared, and they are positive, so the subtraction cannot
		' overflow.
		Return lhs - rhs
	End Function

	''' <summary>
	'''	Gets a map of all attributes indexed (once) by the line number of their associated
	'''	code element, and repeated (possibly) for attributes that are all associated with
	'''	a single code element.
	''' </summary>
	''' <remarks>
	'''	The key is line number where the attributes are defined, the value is a CodeAttribute
	'''	object. If the method returns no attributes, the returned collection will be empty but
	''' defined.
	''' </remarks>
	Friend Function GetAttributesMap(ByVal Pit As ProjectItem) As Wintellect.PowerCollections.OrderedMultiDictionary(Of Integer, CodeAttribute)
		' True allows duplicate values per key. Keys are kept sorted by line, and values under one
		' key are sorted by character offset.
		Dim ReturnValue = New Wintellect.PowerCollections.OrderedMultiDictionary(Of Integer, CodeAttribute)(True, AddressOf CompareIntegers, AddressOf CompareCodeAttributes)
		'If the file is always not open and visible, FileCodeModel may be on but CodeElements may always fail. So testing FileCodeModel is not enough.
		If SupportsFileCodeModel(Pit) Then
			Dim FileCodeModel As FileCodeModel = Nothing
			Try
				FileCodeModel = Pit.FileCodeModel
			Catch Ex As Exception
				FileCodeModel = Nothing
			End Try
			If FileCodeModel IsNot Nothing Then
				Dim Elements As CodeElements = Nothing
				Try
					Elements = FileCodeModel.CodeElements
				Catch Ex As Exception
					Elements = Nothing
					Log("Exception fetching CodeElements from {0}", Pit.Name)
					Log(Ex.GetType.ToString)
					Log(Ex.Message)
					Log(Ex.StackTrace)
				End Try
				If CodeElementsCount(Elements) > 0 Then
					GetAttributesMapRecursive(Elements, ReturnValue)
				End If
			End If
		End If
		Return ReturnValue
	End Function

	''' <summary>
	''' Recursive traversal of all code elements in order to find attributes and map them.
	''' </summary>
	Private Sub GetAttributesMapRecursive(ByVal CodeEls As CodeElements, ByVal AttributeMap As Wintellect.PowerCollections.OrderedMultiDictionary(Of Integer, CodeAttribute))
		' An exception here abandons the remaining elements at this level. Entries already added
		' to the map stay.
		Try
			For Each CodeEl As CodeElement In CodeEls
				Select Case CodeEl.Kind
					Case vsCMElement.vsCMElementAttribute
						Dim CodeAttribute As CodeAttribute = CType(CodeEl, CodeAttribute)
						Dim StartPoint As TextPoint = Nothing
						Try
							StartPoint = CodeEl.StartPoint
						Catch Ex As Exception
							StartPoint = Nothing
						End Try
						If StartPoint IsNot Nothing Then
							AttributeMap.Add(StartPoint.Line, CodeAttribute)
						End If
					' Variables are not in this list, so they fall through to Case Else and are
					' descended into. That lets attributes on fields reach the map.
					Case vsCMElement.vsCMElementParameter,
					  vsCMElement.vsCMElementInheritsStmt,
					  vsCMElement.vsCMElementIncludeStmt,
					  vsCMElement.vsCMElementMacro,
					  vsCMElement.vsCMElementMap,
					  vsCMElement.vsCMElementImportStmt,
					  vsCMElement.vsCMElementMapEntry,
					  vsCMElement.vsCMElementVCBase
						'These have no children
					Case Else
						Dim CodeElements As CodeElements = Nothing
						Try
							CodeElements = CodeEl.Children
						Catch Ex As Exception
							CodeElements = Nothing
							Log("Exception fetching CodeElements from {0}", CodeEl.Name)
							Log(Ex.GetType.ToString)
							Log(Ex.Message)
							Log(Ex.StackTrace)
						End Try
						If CodeElementsCount(CodeElements) > 0 Then
							GetAttributesMapRecursive(CodeElements, AttributeMap)
						End If
				End Select
			Next
		Catch Ex As Exception
			'Highly unlikely, especially in this context. But in Visual Studio 2015, sometimes I have seen
			'wonky code model things that cause havoc when we use the code model.
			Log("Error in GetAttributesMapRecursive() - Problem in Visual Studio 2015?")
		End Try
	End Sub

	''' <summary>
	''' Find Class with specified name.
	''' </summary>
	''' <param name="Elements">The elements to be searched.</param>
	''' <param name="ClassName">The name of the class to be sought.</param>
	''' <param name="Depth">Search depth.</param>
	''' <returns>
	''' The class if found.
	''' </returns>
	''' <remarks>
	''' The generic part of the class's full name is ignored in the comparison.
	''' </remarks>
	Friend Function FindSpecificClass(ByVal Elements As CodeElements, ByVal ClassName As String, Optional ByVal Depth As Integer = 0) As CodeClass
		Dim CodeElement As CodeElement
		Dim ReturnValue As CodeClass = Nothing
		If CodeElementsCount(Elements) > 0 Then
			Dim CanContainCodeElements As Boolean = False
			Try
				'Hardly ever is there an exception here. This is better than "Elements Is Nothing"
				Dim CodeEl = Elements.GetEnumerator()
				CanContainCodeElements = True
			Catch
			End Try
			If CanContainCodeElements Then
				'Let's see if what we're seeking is in this level of the chain
				For Each CodeElement In Elements
					' Only namespaces and elements located in the project are checked or entered.
					If CodeElement.Kind = vsCMElement.vsCMElementNamespace OrElse
						CodeElement.InfoLocation = vsCMInfoLocation.vsCMInfoLocationProject Then
						If CodeElement.Kind = vsCMElement.vsCMElementClass Then
							Dim ClassFullName As String = CodeElement.FullName
							' Everything from the first character in CharactersInGenericClassName
							' onward is cut off. A class name carrying type parameters then
							' compares equal to its bare name.
							Dim GenericIndex As Integer = ClassFullName.IndexOfAny(CharactersInGenericClassName)
							If GenericIndex >= 0 Then ClassFullName = ClassFullName.Substring(0, GenericIndex)
							' The comparison here is exact and case-sensitive, unlike
							' RecursiveFindCodeElement.
							If ClassFullName = ClassName Then
								ReturnValue = TryCast(CodeElement, CodeClass)
								Exit For
							End If
						End If
						'If we couldn't find it in this level, search one level more in.
						If Depth < 20 Then
							Dim Members As CodeElements = Nothing
							Select Case CodeElement.Kind
								Case vsCMElement.vsCMElementClass
									If TypeOf CodeElement Is CodeClass Then
										Members = DirectCast(CodeElement, CodeClass).Members
									ElseIf TypeOf CodeElement Is VCCodeClass Then
										Members = DirectCast(CodeElement, VCCodeClass).Members
									End If
								Case vsCMElement.vsCMElementUsingStmt
									If TypeOf CodeElement Is CodeClass Then
										Members = DirectCast(CodeElement, CodeClass).Members
									End If
								Case vsCMElement.vsCMElementNamespace
									If TypeOf CodeElement Is CodeNamespace Then
										Members = DirectCast(CodeElement, CodeNamespace).Members
									ElseIf TypeOf CodeElement Is VCCodeNamespace Then
										Members = DirectCast(CodeElement, VCCodeNamespace).Members
									End If
							End Select
							If CodeElementsCount(Members) > 0 Then
								ReturnValue = FindSpecificClass(Members, ClassName, Depth + 1)
								If ReturnValue IsNot Nothing Then Exit For
							End If
						End If
					End If
				Next
			End If
		End If
		Return ReturnValue
	End Function

	''' <summary>
	''' Recursively collects the full names of all classes into the class list.
	''' </summary>
	Private Sub ResucrsiveGetAllClasses(ByVal CodeEls As CodeElements, ByVal ClassList As Generic.List(Of String), Optional ByVal Depth As Integer = 0)
		If CodeElementsCount(CodeEls) > 0 Then
			'Determine if at least one code element has a location defined.
			Dim CanContainCodeElements As Boolean = False
			Try
				'Hardly ever is there an exception here. This is better than "Elements Is Nothing"
				Dim CodeEl = CodeEls.GetEnumerator()
				CanContainCodeElements = True
			Catch ex As Exception
				'This can happen if one of the VC++ projects is open in the Solution Explorer but has an error or is unloaded.
			End Try
			If CanContainCodeElements Then
				For Each CodeElement As CodeElement In CodeEls
					' Only namespaces and elements located in the project are collected or
					' entered.
					If CodeElement.Kind = vsCMElement.vsCMElementNamespace OrElse
						CodeElement.InfoLocation = vsCMInfoLocation.vsCMInfoLocationProject Then
						If CodeElement.Kind = vsCMElement.vsCMElementClass Then
							Dim ClassFullName As String = CodeElement.FullName
							Dim GenericIndex As Integer = ClassFullName.IndexOfAny(CharactersInGenericClassName)
							If GenericIndex >= 0 Then ClassFullName = ClassFullName.Substring(0, GenericIndex)
							' The list is not de-duplicated. Generic classes of the same name
							' yield the same entry more than once.
							ClassList.Add(ClassFullName)
						End If
						'If we couldn't find it in this level, search one level more in.
						If Depth < 20 Then
							Dim Members As CodeElements = Nothing
							Select Case CodeElement.Kind
								Case vsCMElement.vsCMElementClass
									If TypeOf CodeElement Is CodeClass Then
										Members = DirectCast(CodeElement, CodeClass).Members
									ElseIf TypeOf CodeElement Is VCCodeClass Then
										Members = DirectCast(CodeElement, VCCodeClass).Members
									End If
								Case vsCMElement.vsCMElementUsingStmt
									If TypeOf CodeElement Is CodeClass Then
										Members = DirectCast(CodeElement, CodeClass).Members
									End If
								Case vsCMElement.vsCMElementNamespace
									If TypeOf CodeElement Is CodeNamespace Then
										Members = DirectCast(CodeElement, CodeNamespace).Members
									ElseIf TypeOf CodeElement Is VCCodeNamespace Then
										Members = DirectCast(CodeElement, VCCodeNamespace).Members
									End If
							End Select
							If CodeElementsCount(Members) > 0 Then
								ResucrsiveGetAllClasses(Members, ClassList, Depth + 1)
							End If
						End If
					End If
				Next
			End If
		End If
	End Sub

	''' <summary>
	''' Get the code element at the cursor.
	''' </summary>
	''' <param name="selPoint">The editing point at which the element sought is located.</param>
	''' <param name="Pit">Necessary to get the code parsing interface.</param>
	''' <returns>The code element or null() if none at that edit point.</returns>
	Friend Function GetCodeElement(ByVal selPoint As EditPoint, ByVal Pit As ProjectItem) As CodeElement
		Dim SelText As String = selPoint.GetText(selPoint.LineLength).Trim()
		Dim CodeEl As CodeElement = Nothing
		' When the code model is not a FileCodeModel2, every lookup below throws and is swallowed,
		' so Nothing is returned.
		Dim FileCodeModel2 As FileCodeModel2 = TryCast(Pit.FileCodeModel, FileCodeModel2)
		' Kinds are tried in this order. At a point inside a method, the function is returned, not
		' its enclosing class.
		For Each FunctionType As vsCMElement In New vsCMElement() {vsCMElement.vsCMElementFunction,
			vsCMElement.vsCMElementProperty,
			vsCMElement.vsCMElementVariable,
			vsCMElement.vsCMElementEvent,
			vsCMElement.vsCMElementClass,
			vsCMElement.vsCMElementInterface,
			vsCMElement.vsCMElementStruct,
			vsCMElement.vsCMElementEnum}
			' An exception is treated as no element of this kind at the point, and the next kind
			' is tried.
			Try
				CodeEl = FileCodeModel2.CodeElementFromPoint(selPoint, FunctionType)
				If CodeEl IsNot Nothing Then Exit For
			Catch
			End Try
		Next FunctionType
		Return CodeEl
	End Function

	''' <summary>
	''' Checks whether the file imports the specified namespace, and adds the import
	''' statement at the start of the file if it does not.
	''' </summary>
	''' <param name="ViewWrapper">The wrapper object for the text buffer</param>
	''' <param name="NamespaceName">The name for which to check.</param>
	''' <param name="MLProject"></param>
	''' <param name="ProgrammingLanguage">Specifies the programming language; the code to be examined is assumed to contain text in that language.</param>
	''' <returns>The number of lines added. (0 or 1)</returns>
	Friend Async Function CheckForUsingNamespaceAsync(ByVal ViewWrapper As TextViewWrapper, ByVal NamespaceName As String, ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal ProgrammingLanguage As enumProgrammingLanguage) As Threading.Tasks.Task(Of Integer)
		Dim LinesAdded As Integer = 0
		' Insertion happens at the start edit point, so a missing import is added at the top of
		' the file.
		Dim Ep As EditPoint = ViewWrapper.StartEditPoint
		Dim Pattern As String
		Dim NewLineTextWithLineDirective As String
		' For any other language nothing is inserted and 0 is returned.
		Select Case ProgrammingLanguage
			Case enumProgrammingLanguage.clCSharp
				' Escaping keeps the dots in the namespace literal. The trailing semicolon means
				' "using System.Linq;" matches, but "using System.Linq.Expressions;" does not.
				Pattern = String.Format("^[ \t]*using[ \t]+{0}[ \t]*;", System.Text.RegularExpressions.Regex.Escape(NamespaceName))
				If Not Ep.FindPattern(Pattern, vsFindOptions.vsFindOptionsRegularExpression) Then
					NewLineTextWithLineDirective = String.Format("using {0};", NamespaceName)
					Await ViewWrapper.InsertLineAsync(Ep, NewLineTextWithLineDirective)
					LinesAdded += 1
				End If
			Case enumProgrammingLanguage.clVisualBasic
				Pattern = String.Format("^[ \t]*Imports[ \t]+{0}(?![\w.])", System.Text.RegularExpressions.Regex.Escape(NamespaceName))
				If Not Ep.FindPattern(Pattern, vsFindOptions.vsFindOptionsRegularExpression) Then
					NewLineTextWithLineDirective = String.Format("Imports {0}", NamespaceName)
					Await ViewWrapper.InsertLineAsync(Ep, NewLineTextWithLineDirective)
					LinesAdded += 1
				End If
			Case enumProgrammingLanguage.clCsHtml
				' This is a plain-text search, not a regex, and it also looks in hidden text. Any
				' occurrence of the words anywhere in the file counts as present.
				Pattern = String.Format("using {0}", NamespaceName)
				If Not Ep.FindPattern(Pattern, vsFindOptions.vsFindOptionsMatchInHiddenText) Then
					' An "@page" directive has to stay on the first line, so the new line goes
					' below it.
					If Ep.GetLines(1, 2).Trim() = "@page" Then Ep.LineDown(1)
					NewLineTextWithLineDirective = String.Format("@using {0};", NamespaceName)
					Await ViewWrapper.InsertLineAsync(Ep, NewLineTextWithLineDirective)
					LinesAdded += 1
				End If
			Case enumProgrammingLanguage.clVbHtml
				Pattern = String.Format("Imports {0}", NamespaceName)
				If Not Ep.FindPattern(Pattern, vsFindOptions.vsFindOptionsMatchInHiddenText) Then
					' An "@page" directive has to stay on the first line, so the new line goes
					' below it.
					If Ep.GetLines(1, 2).Trim() = "@page" Then Ep.LineDown(1)
					NewLineTextWithLineDirective = String.Format("@Imports {0}", NamespaceName)
					Await ViewWrapper.InsertLineAsync(Ep, NewLineTextWithLineDirective)
					LinesAdded += 1
				End If
		End Select
		Return LinesAdded
	End Function

#End Region

End Module
