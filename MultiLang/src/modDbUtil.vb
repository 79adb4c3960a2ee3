' Builds database connection strings and links component properties to string IDs in the project's
' translation store, with -1 meaning "no string" throughout. Every property lookup goes through
' GetPropertyRowAsync. For .resx components it falls back to matching on resource name and renames
' the row it finds. Writers first look for an existing ID that holds the same original-language
' text, and only allocate a new ID and store the text with original-text status when none exists,
' so identical texts share one ID. Extra outputs travel in Ref(Of T) holders because Async
' functions cannot take ByRef parameters.
Imports MultiLangServices
Imports System.Runtime.CompilerServices
Imports MultiLangProjectDatabase
Imports MultiLangProject
Imports MultiLangBase
Imports EnvDTE
Imports MultiLangCommon
Imports System.Threading.Tasks

Module modDbUtil

    ''' <summary>
    ''' Jet 4.0 OLE DB string with the Admin user and an empty password. Share Deny None lets other
    ''' connections open the same file at the same time, and Locking Mode=1 selects row-level
    ''' locking.
    ''' </summary>
    Friend Function MakeAccessConnectionString(ByVal MdbFile As String) As String
        Dim ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Password=""""" &
                                     ";User ID=Admin" &
                                     ";Data Source=" & MdbFile & ";Jet OLEDB:Database Locking Mode=1" &
                ";Mode=Share Deny None"

        Return ConnectionString

    End Function

    ''' <summary>
    ''' Same Jet provider, but opened with Mode=Read and without the locking-mode setting, for
    ''' callers that only read the file.
    ''' </summary>
    Friend Function MakeReadOnlyAccessConnectionString(ByVal MdbFile As String) As String
        Dim ConnectionString As String = "Provider=Microsoft.Jet.OLEDB.4.0;Password=""""" &
                                         ";User ID=Admin" &
                                         ";Data Source=" & MdbFile &
                                          ";Mode=Read"

        Return ConnectionString

    End Function


    ''' <summary>
    ''' SQL Server Compact needs nothing beyond the file path as data source.
    ''' </summary>
    Friend Function MakeSQLCompactConnectionString(ByVal SqlCompactFile As String) As String
        Return "Data Source=" & SqlCompactFile
    End Function

    ''' <summary>
    ''' The parameter holds the SQLite file path; Version=3 selects the SQLite 3 file format.
    ''' </summary>
    Friend Function MakeSQLiteConnectionString(ByVal SqlCompactFile As String) As String
        Return "Data Source=" & SqlCompactFile & "; Version=3;"
    End Function

    ''' <summary>
    ''' Read-only counterpart of the SQL Compact string, adding Mode=Read to the data source.
    ''' </summary>
    Friend Function MakeReadOnlySQLCompactConnectionString(ByVal SqlCompactFile As String) As String
        Dim ConnectionString As String = String.Format("Data Source={0};Mode=Read", SqlCompactFile)

        Return ConnectionString
    End Function

    ''' <summary>
    ''' Returns "" both for the -1 sentinel and when no translation exists for that language, so
    ''' callers cannot tell a missing translation from an empty one.
    ''' </summary>
    Friend Function GetLangTextForCtrl(
                                    ByVal ts As MultiLangProjectDatabase.ITranslationStore,
                                    ByVal StringID As Integer,
                                    ByVal IetfTag As String) As String

        If StringID = -1 Then
            Return ""
        End If

        Dim Trans As ITranslation

        Trans = ts.TranslationForIDAndLang(StringID, IetfTag)

        If Trans Is Nothing Then
            Return ""
        End If

        Return Trans.Text

    End Function

    ''' <summary>
    ''' Flags on the form or control every language that has a translation for this string ID. Under
    ''' the web and core build symbols this always happens; otherwise only for web projects or
    ''' managed code with native support.
    ''' </summary>
    Friend Sub MarkDirtyLanguages(
                    ByVal MLProject As ProjectInfoEx,
                    ByVal foc As clsFormOrControl,
                    ByVal StringID As Integer)

#If MULTILANGWEB OrElse MULTILANG_REPOSTXLIFF_CORE Then
#Else
        ' When this condition is false nothing is marked, even if translations exist.
        If MLProject.WebProject OrElse (MLProject.ManagedCode AndAlso MLProject.NativeSupport) Then
#End If
            For Each Trans As MultiLangProjectDatabase.ITranslation In MLProject.TranslationStore.TranslationsForID(StringID)

                foc.SetDirtyLanguage(Trans.IetfTag)

            Next
#If MULTILANGWEB OrElse MULTILANG_REPOSTXLIFF_CORE Then
#Else
        End If
#End If

    End Sub


    ''' <summary>
    ''' Searches only texts in the project's original language. It returns -1 when the text has no
    ''' content or no stored text matches, and callers treat that -1 as "allocate a new ID".
    ''' </summary>
    Friend Function GetExistingStringIdForText(
                                        ByVal MLProject As ProjectInfoEx,
                                        ByVal Text As String) As Integer


        Dim ID As Integer = -1

        If Text.HasContent Then
            ID = MLProject.TranslationStore.FindExistingId(Text, MLProject.OriginalIetfTag)
        End If


        Return ID



    End Function

    ''' <summary>
    ''' Looks up the row by component and property name. When that fails for a .resx component, it
    ''' scans that component's rows for one whose resource name equals PropName.
    ''' </summary>
    Friend Async Function GetPropertyRowAsync(ByVal MLProject As ProjectInfoEx,
                                         ByVal CompName As String,
                                         ByVal PropName As String) As Task(Of IControlProperty)

        Dim PropertyRow As IControlProperty

        PropertyRow = MLProject.ProjectInfo.FindProperty(CompName, PropName)

        ' Example: CompName "Strings.resx", PropName "Greeting" has no row by that name, but a row
        ' with ResourceName "Greeting" exists. That row is returned and renamed to "Greeting", so
        ' the next direct FindProperty call finds it without scanning.
        If PropertyRow Is Nothing AndAlso (CompName.EndsWith(".resx", System.StringComparison.InvariantCultureIgnoreCase)) Then
            For Each Prop As IControlProperty In MLProject.ProjectInfo.PropertiesForComponent(CompName)
                If Prop.ResourceName = PropName Then
                    PropertyRow = Prop
                    Await MLProject.ProjectInfo.SetNameAsync(PropertyRow, PropName)
                    Exit For
                End If
            Next
        End If

        Return PropertyRow

    End Function

    ''' <summary>
    ''' Convenience overload that keeps only the string ID; it is -1 when no row exists or the row
    ''' itself holds -1.
    ''' </summary>
    Friend Async Function GetStringIDForPropertyAsync(ByVal MLProject As ProjectInfoEx,
                                         ByVal CompName As String,
                                         ByVal PropName As String,
                                         ByVal Selected As Ref(Of Boolean),
                                         ByVal Hidden As Ref(Of Boolean),
                                         ByVal InProjectDB As Ref(Of Boolean)) As Task(Of Integer)

        Dim StringID As New Ref(Of Integer)(-1)

        Await GetStringIDForPropertyAsync(MLProject, CompName, PropName, Selected, Hidden, InProjectDB, StringID)

        Return StringID.Value


    End Function

    ''' <summary>
    ''' Fills all four outputs on both paths. When no row is found they reset to not-in-database,
    ''' -1, unselected and not hidden, so stale values from the caller never leak through.
    ''' </summary>
    Friend Async Function GetStringIDForPropertyAsync(ByVal MLProject As ProjectInfoEx,
                                         ByVal CompName As String,
                                         ByVal PropName As String,
                                         ByVal Selected As Ref(Of Boolean),
                                         ByVal Hidden As Ref(Of Boolean),
                                         ByVal InProjectDB As Ref(Of Boolean),
                                         ByVal StringID As Ref(Of Integer)) As Task(Of IControlProperty)

        Dim PropertyRow As IControlProperty

        PropertyRow = Await GetPropertyRowAsync(MLProject, CompName, PropName)

        If PropertyRow Is Nothing Then
            InProjectDB.Value = False
            StringID.Value = -1
            Selected.Value = False
            Hidden.Value = False
        Else
            InProjectDB.Value = True
            StringID.Value = PropertyRow.StringID
            Selected.Value = PropertyRow.Selected
            Hidden.Value = PropertyRow.Hidden
        End If

        Return PropertyRow

    End Function

    ''' <summary>
    ''' Returns the row's ID when it already has one; otherwise it creates or updates the row. Any
    ''' exception is reported in a dialog and the current StringID is returned. That may be -1, or
    ''' an ID allocated before the failure.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Friend Async Function GetOrCreateStringIdForPropertyAsync(ByVal MLProject As ProjectInfoEx,
            ByVal CompName As String,
            ByVal PropName As String,
            ByVal ResourceName As String,
            ByVal OriginalText As String) As Task(Of Integer)

        Dim StringID As Integer = -1

        Dim PropertyRow As IControlProperty

        Try
            PropertyRow = Await GetPropertyRowAsync(MLProject, CompName, PropName)

            If PropertyRow IsNot Nothing AndAlso PropertyRow.StringID <> -1 Then

                StringID = PropertyRow.StringID

            Else

                ' A read-only store gets no new rows or texts, and the property reports -1.
                If MLProject.TranslationStore.IsReadOnly Then
                    Log("Not adding property to read only database")
                    Return -1
                End If

                ' With no original text, the property is still recorded but keeps ID -1. A new row
                ' is added with the fourth argument False, where the text branch passes True, and
                ' an existing row is reset to -1 and deselected.
                If OriginalText.IsNullOrEmpty Then
                    If PropertyRow Is Nothing Then
                        PropertyRow = Await MLProject.ProjectInfo.AddPropertyAsync(CompName, PropName, StringID, False, ResourceName, False)
                        Log("Storing: Component={0}, Property={1}, ResourceName={2}, StringID={3}",
                            CompName, PropName, ResourceName, StringID)
                    Else
                        Await MLProject.ProjectInfo.SetStringIDAsync(PropertyRow, StringID)
                        Await MLProject.ProjectInfo.SetSelectedAsync(PropertyRow, False)
                    End If
                Else


                    ' Reuses the ID of identical original text so one translation serves every
                    ' property that shows it.
                    StringID = GetExistingStringIdForText(MLProject, OriginalText)

                    If StringID = -1 Then
                        ' Must add the text
                        StringID = Await GetNewStringIDValueAsync(MLProject, Nothing)
                        ' New original texts are stored with the original-text status.
                        Await StoreTextAsync(MLProject,
                                                 StringID,
                                                 Await MLProject.OriginalLanguageAsync(),
                                                 OriginalText,
                                                 MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText)
                    End If


                    ' An existing row only gets its ID replaced here; unlike the empty-text
                    ' branch, its Selected flag is left as it was.
                    If PropertyRow Is Nothing Then
                        PropertyRow = Await MLProject.ProjectInfo.AddPropertyAsync(CompName, PropName, StringID, True, ResourceName, False)
                        Log("Storing: Component={0}, Property={1}, ResourceName={2}, StringID={3}",
                            CompName, PropName, ResourceName, StringID)
                    Else
                        Await MLProject.ProjectInfo.SetStringIDAsync(PropertyRow, StringID)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Error in GetOrCreateStringIdForProperty()")
        End Try

        Return StringID


    End Function


    ''' <summary>
    ''' Resolves or creates the ID for Text, then asks the project for a resource name for it. When
    ''' new text is stored, the named-resources file is flagged dirty in the original language.
    ''' Empty text that matches nothing leaves StringID at -1, and the resource name is still
    ''' requested for -1.
    ''' </summary>
    Friend Async Function NewNamedResourcePropertyWithString(ByVal MLProject As ProjectInfoEx,
                                                        ByVal CompName As String,
                                                        ByVal PropName As String,
                                                        ByVal Text As String,
                                                        ByVal ResourceName As Ref(Of String)) As Task(Of Integer)

        Dim StringID As Integer

        StringID = GetExistingStringIdForText(MLProject, Text)

        If StringID = -1 AndAlso Text.HasContent Then
            ' Must add the text
            StringID = Await GetNewStringIDValueAsync(MLProject, Nothing)
            Await StoreTextAsync(MLProject,
                             StringID,
                             Await MLProject.OriginalLanguageAsync(),
                             Text,
                             MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText)

            Dim fr As clsFormOrControl

            ' Dirty-marking happens only when new text was stored, not when an existing ID was
            ' reused.
            fr = MLProject.FormsAndControls.FindByInternalName(MLProject.FileForNamedResources)

            If fr IsNot Nothing Then
                fr.SetDirtyLanguage(MLProject.OriginalIetfTag)
            End If

        End If

        ' Written through the Ref holder because an Async function cannot return it by reference.
        ResourceName.Value = Await MLProject.GetOrFabricateResourceNameAsync(StringID, Text, Nothing)


        Return StringID

    End Function

    ''' <summary>
    ''' Same ID resolution as above, then attaches the ID to the component property, creating the
    ''' row if needed.
    ''' </summary>
    Friend Async Function NewPropertyWithStringAwait(ByVal MLProject As ProjectInfoEx,
                                                ByVal CompName As String,
                                                ByVal PropName As String,
                                                ByVal ResourceName As String,
                                                ByVal Text As String) As Task(Of Integer)


        Dim StringID As Integer

        StringID = GetExistingStringIdForText(MLProject, Text)

        ' And evaluates both operands, so Text.HasContent is called even when an ID was found; the
        ' result is the same as with AndAlso.
        If StringID = -1 And Text.HasContent Then
            ' Must add the text
            StringID = Await GetNewStringIDValueAsync(MLProject, Nothing)
            Await StoreTextAsync(MLProject,
                             StringID,
                             Await MLProject.OriginalLanguageAsync(),
                             Text,
                             MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText)
        End If

        ' Also sets the row selected, visible and given this resource name, whether it was found
        ' or newly added.
        Await AddPropertyWithExistingStringIdAsync(MLProject, CompName, PropName, ResourceName, StringID)

        Return StringID

    End Function

    ''' <summary>
    ''' Works on a row the caller already holds. It resolves or creates the ID for Text, then
    ''' overwrites the row's ID, Selected, Hidden and resource name.
    ''' </summary>
    Friend Async Function SetPropertyWithStringAsync(ByVal MLProject As ProjectInfoEx,
                                                ByVal PropertyRow As IControlProperty,
                                                ByVal ResourceName As String,
                                                ByVal Text As String) As Task(Of Integer)

        Dim StringID As Integer

        StringID = GetExistingStringIdForText(MLProject, Text)

        ' Empty text with no match leaves StringID at -1, and that -1 is still written to the row,
        ' which is still marked selected.
        If (StringID = -1) And Text.HasContent Then
            ' Must add the text
            StringID = Await GetNewStringIDValueAsync(MLProject, Nothing)
            Await StoreTextAsync(MLProject,
                             StringID,
                             Await MLProject.OriginalLanguageAsync(),
                             Text,
                             MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText)
        End If

        Await MLProject.ProjectInfo.SetStringIDAsync(PropertyRow, StringID)

        Await MLProject.ProjectInfo.SetSelectedAsync(PropertyRow, True)
        Await MLProject.ProjectInfo.SetHiddenAsync(PropertyRow, False)
        Await MLProject.ProjectInfo.SetResourceNameAsync(PropertyRow, ResourceName)

        Return StringID

    End Function

    ''' <summary>
    ''' Updates the row when GetPropertyRowAsync finds one, including the .resx resource-name
    ''' fallback; otherwise it adds and logs a new row. Either way the row ends up selected, not
    ''' hidden and carrying ResourceName.
    ''' </summary>
    Friend Async Function AddPropertyWithExistingStringIdAsync(ByVal MLProject As ProjectInfoEx,
                                                   ByVal CompName As String,
                                                   ByVal PropName As String,
                                                   ByVal ResourceName As String,
                                                   ByVal StringID As Integer) As Task


        Dim PropertyRow As IControlProperty

        PropertyRow = Await modDbUtil.GetPropertyRowAsync(MLProject, CompName, PropName)

        If PropertyRow IsNot Nothing Then
            ' A found row only has its ID replaced here; its other flags are set after the branch.
            Await MLProject.ProjectInfo.SetStringIDAsync(PropertyRow, StringID)
        Else
            PropertyRow = Await MLProject.ProjectInfo.AddPropertyAsync(CompName, PropName, StringID, True, ResourceName, False)
            Log("Storing: Component={0}, Property={1}, ResourceName={2}, StringID={3}",
                CompName, PropName, ResourceName, StringID)
        End If

        ' Runs even for a freshly added row, so these three settings apply whether or not
        ' AddPropertyAsync already stored them.
        Await MLProject.ProjectInfo.SetSelectedAsync(PropertyRow, True)
        Await MLProject.ProjectInfo.SetHiddenAsync(PropertyRow, False)
        Await MLProject.ProjectInfo.SetResourceNameAsync(PropertyRow, ResourceName)


    End Function

End Module
