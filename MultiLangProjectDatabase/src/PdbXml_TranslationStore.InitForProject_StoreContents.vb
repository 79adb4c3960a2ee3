Option Strict Off


Imports System.ComponentModel

Imports System.Xml.Serialization
Imports MultiLangCommon
Imports MultiLangBase

Partial Public Class PdbXml_TranslationStore
    Inherits DataSet
    Implements ITranslationStore

	''' <summary>
	''' This is the event data for a Languages row change: the row and the action applied to it.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
	Public Class LanguagesRowChangeEvent
		Inherits EventArgs
		
		Private eventRow As LanguagesRow
		
		Private eventAction As DataRowAction
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public Sub New(ByVal row As LanguagesRow, ByVal action As DataRowAction)
			MyBase.New
			Me.eventRow = row
			Me.eventAction = action
		End Sub
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public ReadOnly Property Row As LanguagesRow
			Get
				Return Me.eventRow
			End Get
		End Property
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public ReadOnly Property Action As DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class
	
	''' <summary>
	''' This is the event data for a GeneralTexts row change: the row and the action applied to it.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
	Public Class GeneralTextsRowChangeEvent
		Inherits EventArgs
		
		Private eventRow As GeneralTextsRow
		
		Private eventAction As DataRowAction
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public Sub New(ByVal row As GeneralTextsRow, ByVal action As DataRowAction)
			MyBase.New
			Me.eventRow = row
			Me.eventAction = action
		End Sub
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public ReadOnly Property Row As GeneralTextsRow
			Get
				Return Me.eventRow
			End Get
		End Property
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public ReadOnly Property Action As DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class
	
	''' <summary>
	''' This is the event data for a GeneralAttributes row change: the row and the action applied to
	''' it.
	''' </summary>
	<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
	Public Class GeneralAttributesRowChangeEvent
		Inherits EventArgs
		
		Private eventRow As GeneralAttributesRow
		
		Private eventAction As DataRowAction
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public Sub New(ByVal row As GeneralAttributesRow, ByVal action As DataRowAction)
			MyBase.New
			Me.eventRow = row
			Me.eventAction = action
		End Sub
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public ReadOnly Property Row As GeneralAttributesRow
			Get
				Return Me.eventRow
			End Get
		End Property
		
		<System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
		Public ReadOnly Property Action As DataRowAction
			Get
				Return Me.eventAction
			End Get
		End Property
	End Class


    ''' <summary>
    ''' [API] Initialises the current Translation Store. At this stage, access to the store is guaranteed single-threaded.
    ''' </summary>
    Private Async Function InitForProjectAsync(Project As EnvDTE.Project,
                                    CreateNewStore As Boolean,
                                    AdditionalInfo As String) As Task(Of Boolean) Implements ITranslationStore.InitForProjectAsync
        Dim tResult As Boolean = False
        Dim tException As Exception = Nothing

        Try
            Dim tDte As EnvDTE.DTE
            Dim tFolder As EnvDTE.Project
            Dim tProject As EnvDTE.Project

            Me.mBulkUpdateTS_Counter = 1

            'Set file name and store
            Me.mXmlFileName = AdditionalInfo

            ' A missing file turns an open request into a create request, so opening a project
            ' without a store file never fails at this point.
            If Not CreateNewStore AndAlso Not IO.File.Exists(Me.mXmlFileName) Then CreateNewStore = True

            If IO.File.Exists(Me.mXmlFileName) Then
                ' Only an existing file can be read-only; a newly created store keeps the default
                ' read-only flag.
                Me.mPdbReadOnly = CBool(IO.File.GetAttributes(Me.mXmlFileName) And IO.FileAttributes.ReadOnly)
            End If

            'Read XML File
            Dim tRepairedConstraint As Boolean = False
            ' A ConstraintException does not abort initialisation. The flag is set and the
            ' constraint repair runs after the read.
            Try
                If CreateNewStore Then
                    'Read existing XML file
                    IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Me.mXmlFileName))
                    If IO.File.Exists(Me.mXmlFileName) Then
                        ' Create mode still reads a file that is already present instead of
                        ' overwriting it, then adds it to the solution items like a new file.
                        Try
                            ReadXml(Me.mXmlFileName)
                        Catch ex As ConstraintException
                            tRepairedConstraint = True
                        End Try
                    Else
                        ' The empty store is written first so that AddFromFile below has a file on
                        ' disk to reference.
                        Await Me.InternalWriteXmlAsync()
                    End If

                    'Get Solution Items folder
                    tDte = Project.DTE
                    If tDte IsNot Nothing Then
                        tFolder = Nothing
                        For Each tProject In tDte.Solution.Projects
                            ' The kind GUID is upper-cased before comparing with the SDK constant,
                            ' and the folder must also have a "Solution Items" prefix on its
                            ' unique name.
                            If tProject.Kind.ToUpper = EnvDTE.Constants.vsProjectKindSolutionItems AndAlso
                                    tProject.UniqueName.StartsWith("Solution Items", StringComparison.InvariantCultureIgnoreCase) Then
                                'Found it
                                tFolder = tProject
                                ' Only the first matching folder is used.
                                Exit For
                            End If
                        Next

                        'Create solution items folder if it doesn't already exist
                        If tFolder Is Nothing Then
                            ' This runs only when no matching folder was found, so the file is
                            ' never added to a second, new folder.
                            tFolder = CType(tDte.Solution, EnvDTE80.Solution2).AddSolutionFolder("Solution Items")
                        End If
                        Me._log.Log("Adding file to solution items: " & Me.mXmlFileName)
                        tFolder.ProjectItems.AddFromFile(Me.mXmlFileName)
                    End If
                Else
                    ReadXml(Me.mXmlFileName)
                End If
            Catch ex As ConstraintException
                tRepairedConstraint = True
            End Try

            If tRepairedConstraint Then
                'Recover from failed constraints
                Await Me.FixConstraintsAsync()
            End If


            ' if our data source is XML we need to set the StringID used for Inserted Records
            ' to the Max existing value +1. We do this because if we set it to zero we could
            ' get duplicate key values when the XML file is plugged back into the database.

            GeneralIds.StringIDColumn.AutoIncrementStep = 1
            If GeneralIds.Rows.Count = 0 Then
                GeneralIds.StringIDColumn.AutoIncrementSeed = 1
            Else
                ' Compute returns an Object, and the + 1 relies on Option Strict Off. For example,
                ' a largest StringID of 41 gives a seed of 42.
                GeneralIds.StringIDColumn.AutoIncrementSeed = GeneralIds.Compute("Max(StringID)", String.Empty) + 1
            End If

            tResult = True

            'Save hash value on load, save on close if it has changed
            If CreateNewStore Then
                ' The hash is saved only for a new store, so an existing file keeps the hash it
                ' was saved with.
                Await Me.SaveHashAttributeAsync()
            End If

            ' The cached table references are taken only after loading and constraint repair have
            ' finished.
            Me.mGeneralIdsTable = Me.GeneralIds
            Me.mGeneralTextsTable = Me.GeneralTexts
            Me.mLanguagesTable = Me.Languages

            If CreateNewStore Then
                ' A new store is stamped as version 1, while an existing file has its version
                ' checked instead.
                Await SetIntegerAttributeAsync("XmlDatabaseVersion", 1)
            Else
                Await CheckXmlDatabaseVersionAsync()
            End If
        Catch ex As Exception
            tException = ex
        End Try

        ' Any failure shows an error dialog and returns False rather than propagating, including
        ' failures while adding the file to the solution.
        If tException IsNot Nothing Then
            Await MultiLangServices.ErrorMessageService.ShowErrorDialogAsync(tException, "Error initialising translation store")
            tResult = False
        End If

        Return tResult

    End Function

    ''' <summary>
    ''' [API] Create a copy of the current translation store to the given translation store.
    ''' </summary>
    Private Async Function StoreContentsAsync(DestinationStore As ITranslationStore) As Task Implements ITranslationStore.StoreContentsAsync
        ' The increment and the decrement wrap every add, so the destination sees a single bulk
        ' update.
        DestinationStore.IncrementBulkUpdate()

        'Add languages
        For Each Lang As ILanguage In Me.ProjectLanguages
            'Note: The XML database reader creates languages with the last parameters specifying the ID and text column
            'while other readers do not, which means that the language-to-column mappings created by the XML database
            'can be directly copied across. In general the ColumnNumber attribute will need to be used for this.

            Await DestinationStore.AddLanguageAsync(Lang.IetfTag, Lang.LCID, Lang.Name, Lang.ColumnNumber)
        Next

        'Add StringIDs
        For Each tStringID As IStringID In Me.ProjectStringIDs
            ' Languages and StringIDs are copied before translations, so each translation's ID and
            ' language already exist in the destination when it is added.
            Await DestinationStore.NewStringIDAsync(tStringID.ID, tStringID.Comment, tStringID.ResourceName)
        Next

        'Add Translations
        For Each Trans As ITranslation In Me.ProjectTranslations
            'Status variables to add translations, we don't care about outcome here.
            Dim tText As New Ref(Of String)(Nothing)
            Dim tStatus As New Ref(Of ITranslationStore.AddTranslationStatus)
            Dim tTranslationStatus As New Ref(Of ITranslation.enumTranslationStatus)

            Await DestinationStore.AddTranslationAsync(
                            Trans.ID,
                            Trans.IetfTag,
                            Trans.Text,
                            Trans.Status,
                            tText,
                            tStatus,
                            tTranslationStatus)
        Next

        Await DestinationStore.DecrementBulkUpdateAsync()

    End Function

    Private Async Function SetTranslationStatusAsync(Translation As ITranslation, Status As ITranslation.enumTranslationStatus) As Task Implements ITranslationStore.SetTranslationStatusAsync

        'Set new status
        Dim gtr As GeneralTextsRow
        ' Only rows of this store are updated. Any other ITranslation implementation is ignored,
        ' and the hash is left unchanged.
        gtr = TryCast(Translation, GeneralTextsRow)
        If gtr IsNot Nothing Then
            ' The status is narrowed to Byte, and an enum value above 255 would throw an
            ' OverflowException.
            gtr.Status = CType(Status, Byte)
            'Set database as dirty.
            Await Me.SaveHashAttributeAsync()
        End If

    End Function
End Class
