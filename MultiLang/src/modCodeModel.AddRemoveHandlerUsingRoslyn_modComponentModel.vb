' Makes sure a designed class detaches ml_UpdateControls from MLRuntime.LanguageChanged when it
' closes, unloads or is disposed, and opens a project item's designer to reach its IDesignerHost.
' AddRemoveHandlerStatementUsingRoslyn picks the event from the project and component kind and
' leaves the class alone if the RemoveHandler is already present. Otherwise it records Roslyn
' edits on the passed DocumentEditor: it appends the statement to an existing handler, or adds or
' replaces the handler method, and for C# also wires the event in a constructor.
' GetDesignerWindowInfo packs the ByRef outputs of GetDesignerWindow into one object.
' GetDesignerWindow handles web pages, one GUID-identified project kind and other items by
' SubType, then drops any designer whose root fails RootIsFormControlWebPage.
' IsDesignerOpenInLanguage reads the Language property of an already open designer's root
' component.
#Region "Imports statements"

Imports System
Imports System.IO
Imports System.Collections.ObjectModel
Imports EnvDTE
Imports EnvDTE80

Imports VSLangProj
Imports VSLangProj80
Imports Microsoft.VisualStudio.Shell.Interop

Imports MultiLangDteUtil

Imports System.Web.UI
Imports System.ComponentModel.Design

Imports MetaDataUtilCLR

Imports System.Text

Imports MultiLangCommon

Imports MultiLangCodeParser

Imports MultiLangProject

Imports Microsoft.CodeAnalysis.Editing

#End Region

Partial Module modCodeModel
    ''' <summary>
    ''' Reports through DocModified whether the class gets edited (False only when the RemoveHandler
    ''' is already present) and writes the outcome to ListItem's RemoveHandlerText and
    ''' RemoveHandlerStatus. The edits are only recorded on RoslynDocEditor and take effect when the
    ''' changed document is produced from it. RoslynClass must be a node of that editor's document,
    ''' because AddMember and ReplaceNode locate nodes in its tree.
    ''' </summary>
    Friend Async Function AddRemoveHandlerStatementUsingRoslyn ( _
            ByVal RoslynDocEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor , _
            ByVal RoslynClass As Microsoft.CodeAnalysis.SyntaxNode , _
            ByVal ClassName As String , _
            ByVal cf As clsFile , _
            ByVal ListItem As clsLanguageSwitchingCompListItem , _
            ByVal CompType As enumFormOrControl , _
            ByVal DocModified As Ref ( Of Boolean ) ) _
            As Threading.Tasks.Task
        Dim pi As ProjectInfoEx = cf.MLProject

        ' A single RoslynUtil serves every lookup, parse and insertion below; each call is passed
        ' cf.RoslynLanguageName so VB and C# trees are handled alike.
        Dim RoslynUtil As RoslynUtil = New RoslynUtil ( )

        ' These three values drive everything generated below. For example, a non-store project
        ' with ClassName "Form1" and CompType Window gives "Form1_Closed", "Closed" and
        ' "System.EventHandler".
        Dim EventName As String
        Dim HandlerName As String
        Dim HandlerType As String

        ' Windows Store apps always use the Unloaded routed event, whatever CompType says.
        If pi.WindowsStoreApp Then
            HandlerName = ClassName & "_Unloaded"
            EventName = "Unloaded"
            HandlerType = "RoutedEventHandler"
        Else
            Select Case CompType
                Case enumFormOrControl.Window
                    HandlerName = ClassName & "_Closed"
                    EventName = "Closed"
                    HandlerType = "System.EventHandler"
                Case enumFormOrControl.Control
                    HandlerName = ClassName & "_Unloaded"
                    EventName = "Unloaded"
                    HandlerType = "RoutedEventHandler"
                ' Any kind other than Window or Control, such as a form or component, is hooked to
                ' Disposed.
                Case Else
                    HandlerName = ClassName & "_Disposed"
                    EventName = "Disposed"
                    HandlerType = "System.EventHandler"
            End Select
        End If

        '--------------------------------------------------------------------------------
        '   Check if the class already includes the RemoveHandler. 
        '   If it includes the RemoveHandler statement, don't generate it again.
        '--------------------------------------------------------------------------------
        If RoslynUtil.CheckForRemoveHandlerLanguageChanged ( cf.RoslynLanguageName , _
                                                             RoslynClass ) = True Then
            ' Nothing is generated in this case, so the caller is told the document is unchanged
            ' while the list item still reports success.
            DocModified.Value = False
            With ListItem
                .RemoveHandlerStatus = enumTristate.IsTrue
                .RemoveHandlerText = ml_string ( 845 , "Already present" )
            End With
            GoTo DoneWithRemoveHandler
        End If

        ' Set before any edit is recorded, so every path past this point, including the
        ' existing-method path, reports a modified document.
        DocModified.Value = True

        ' Starts as True; a found method is only trusted when the lookup leaves it False, as
        ' tested below.
        Dim ErrorInMethod As New MultiLangCommon.Ref ( Of Boolean ) ( True )
        Dim RoslynFunction As Microsoft.CodeAnalysis.SyntaxNode = _
            RoslynUtil.FindFunctionInSyntaxNode ( cf.RoslynLanguageName , _
                                                  RoslynClass , _
                                                  HandlerName , _
                                                  ErrorInMethod )

        ' Only a method found with no reported error takes the short path that appends one
        ' statement to its body. A method found while an error is reported is later replaced
        ' wholesale by the generated one.
        If ( RoslynFunction IsNot Nothing ) AndAlso Not ( ErrorInMethod.Value ) Then
            '--------------------------------------------------------------------------------
            '   The event handler method already exists.
            '--------------------------------------------------------------------------------
            GoTo AddRemoveHandlerStatementExistingMethodUsingRoslyn
        End If
        '--------------------------------------------------------------------------------
        '   Generate the event handler method that removes the 
        '   LanguageChanged handler.
        '--------------------------------------------------------------------------------
        Dim BlockBuilder As StringBuilder = Nothing

        ' VB relies on a Handles clause to wire the event, so no constructor change is needed. C#
        ' has no such clause, and the event is wired in a constructor further down.
        If cf.RoslynLanguageName = "Visual Basic" Then
            '--------------------------------------------------------------------------------
            '   Generate the remove handler code for VB.
            '--------------------------------------------------------------------------------
            If pi.WindowsStoreApp Then
                ' The leading blank line separates the new method from the previous member once it
                ' is inserted.
                BlockBuilder = New StringBuilder
                BlockBuilder.AppendLine ( )
                BlockBuilder.AppendLine ( _
                    String.Format ( "Private Sub {0}(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.{1}" , _
                                    HandlerName , _
                                    EventName ) )
                BlockBuilder.AppendLine ( "  RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls" )
                BlockBuilder.AppendLine ( "End Sub" )
            Else
                BlockBuilder = New StringBuilder
                BlockBuilder.AppendLine ( )
                BlockBuilder.AppendLine ( _
                    String.Format ( "Private Sub {0}(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.{1}" , _
                                    HandlerName , _
                                    EventName ) )
                BlockBuilder.AppendLine ( "  RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls" )
                BlockBuilder.AppendLine ( "End Sub" )
            End If
        Else
            '--------------------------------------------------------------------------------
            '   Generate the remove handler code for C#.
            '--------------------------------------------------------------------------------
            If pi.WindowsStoreApp Then
                BlockBuilder = New StringBuilder
                BlockBuilder.AppendLine ( )
                ' In C#, Windows Store handlers are generated private and all others public.
                BlockBuilder.AppendLine ( _
                    String.Format ( "private void {0} ( object sender, RoutedEventArgs e )" , _
                                    HandlerName ) )
                BlockBuilder.AppendLine ( "{" )
                BlockBuilder.AppendLine ( "  MLRuntime.MLRuntime.LanguageChanged -= new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;" )
                BlockBuilder.AppendLine ( "}" )
            Else
                BlockBuilder = New StringBuilder
                BlockBuilder.AppendLine ( )
                BlockBuilder.AppendLine ( _
                    String.Format ( "public void {0} ( object sender, System.EventArgs e )" , _
                                    HandlerName ) )
                BlockBuilder.AppendLine ( "{" )
                BlockBuilder.AppendLine ( "  MLRuntime.MLRuntime.LanguageChanged -= new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;" )
                BlockBuilder.AppendLine ( "}" )
            End If
        End If

        '--------------------------------------------------------------------------------
        '   Parse the method code,and it will generate the syntax node 
        '   that includes the statement syntax node.
        '--------------------------------------------------------------------------------
        Dim RoslynNewNode As Microsoft.CodeAnalysis.SyntaxNode = _
            Await RoslynUtil.ParseAndGetRootAsync ( cf.RoslynLanguageName , _
                                                    BlockBuilder.ToString )
        '--------------------------------------------------------------------------------
        '   Insert the newnode to the class.
        '--------------------------------------------------------------------------------
        If RoslynFunction Is Nothing Then
            ' No method of that name exists, so the generated method is appended as a new member
            ' of the class.
            RoslynDocEditor.AddMember ( RoslynClass , _
                                        RoslynNewNode )

        Else

            '--------------------------------------------------------------------------------
            '   Replace the existing function node.
            '--------------------------------------------------------------------------------
            RoslynDocEditor.ReplaceNode ( RoslynFunction , _
                                          RoslynNewNode )
        End If

        '--------------------------------------------------------------------------------
        '   If the file's code is C# and the handler method was newly added,
        '   add the handler statement to the class's constructor.
        '--------------------------------------------------------------------------------
        If ( cf.RoslynLanguageName = "C#" ) AndAlso
           ( RoslynFunction Is Nothing ) Then
            ' ErrorInMethod is passed again, so the test below reads what FindConstructor leaves
            ' in it, not the earlier lookup's result. This block runs only for a newly added C#
            ' handler; a replaced method keeps whatever wiring it already had.
            Dim RoslynConstructor As Microsoft.CodeAnalysis.SyntaxNode = RoslynUtil.FindConstructor ( cf.RoslynLanguageName , _
                                                                                                      RoslynClass , _
                                                                                                      ErrorInMethod )

            ' With a usable constructor, only the subscription is appended. For "Form1" as a
            ' Window this is "this.Closed += new System.EventHandler ( this.Form1_Closed ) ;".
            If ( RoslynConstructor IsNot Nothing ) AndAlso
               Not ( ErrorInMethod.Value ) Then
                '--------------------------------------------------------------------------------
                '   Add the handler statement to the end of the existing constructor.
                '--------------------------------------------------------------------------------
                Dim ConstructorHandlerSentence As String = String.Format ( "this.{0} += new {1} ( this.{2} ) ;" , _
                                                                           EventName , _
                                                                           HandlerType , _
                                                                           HandlerName )
                ' ParseStatement yields a single statement node, which AddToEndOfMethod places at
                ' the end of the constructor body.
                Dim SyntaxNodeHandler As Microsoft.CodeAnalysis.SyntaxNode = RoslynUtil.ParseStatement ( cf.RoslynLanguageName , _
                                                                                                         ConstructorHandlerSentence )
                RoslynUtil.AddToEndOfMethod ( cf.RoslynLanguageName , _
                                              RoslynDocEditor , _
                                              RoslynConstructor , _
                                              SyntaxNodeHandler )

            Else
                '--------------------------------------------------------------------------------
                '   Generate a constructor that calls InitializeComponent 
                '   and adds the handler.
                '--------------------------------------------------------------------------------
                BlockBuilder = New StringBuilder
                BlockBuilder.AppendLine ( )

                ' The generated constructor has no parameters and calls InitializeComponent before
                ' subscribing, so the subscription comes after the component setup.
                BlockBuilder.AppendLine ( _
                    String.Format ( "public {0}()" , _
                                    ClassName ) )
                BlockBuilder.AppendLine ( "{" )
                BlockBuilder.AppendLine ( "  InitializeComponent() ;" )
                BlockBuilder.AppendLine ( _
                    String.Format ( "  this.{0} += new {1} ( this.{2} ) ;" , _
                                    EventName , _
                                    HandlerType , _
                                    HandlerName ) )

                BlockBuilder.AppendLine ( "}" )

                Dim NewNode As Microsoft.CodeAnalysis.SyntaxNode = _
                    Await RoslynUtil.ParseAndGetRootAsync ( cf.RoslynLanguageName , _
                                                            BlockBuilder.ToString )
                ' A constructor that was found but reported an error is replaced by this generated
                ' one. With no constructor at all, the new one is added as a member.
                If ( RoslynConstructor Is Nothing ) Then
                    '--------------------------------------------------------------------------------
                    '   Add newNode to the class.
                    '--------------------------------------------------------------------------------
                    RoslynDocEditor.AddMember ( RoslynClass , _
                                                NewNode )

                Else
                    '--------------------------------------------------------------------------------
                    '   Replace the existing constructor node.
                    '--------------------------------------------------------------------------------
                    RoslynDocEditor.ReplaceNode ( RoslynConstructor , _
                                                  NewNode )
                End If
            End If
        End If

        ' Formats HandlerName into the {0} slot of the text ml_string returns for entry 1116.
        ListItem.RemoveHandlerText = String.Format ( ml_string ( 1116 , _
                                                                 "{0}() Added" ) , _
                                                     HandlerName )
        ListItem.RemoveHandlerStatus = enumTristate.IsTrue

        ' Skips the existing-method block so its statement is not added a second time.
        GoTo DoneWithRemoveHandler

' Reached only from the jump above, when a method with HandlerName exists and its lookup reported
' no error. The event wiring is left as it is, and only the detach statement is appended.
AddRemoveHandlerStatementExistingMethodUsingRoslyn:
        '--------------------------------------------------------------------------------
        '   The handler method already exists: add the RemoveHandler statement
        '   to its end.
        '--------------------------------------------------------------------------------
        Dim AddHandlerSentence As String

        '--------------------------------------------------------------------------------
        '   Generate the remove handler statement for the target method.
        '--------------------------------------------------------------------------------
        If cf.RoslynLanguageName = "Visual Basic" Then
            '--------------------------------------------------------------------------------
            '   Generate the remove handler sentence for VB.
            '--------------------------------------------------------------------------------
            AddHandlerSentence = "RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls"
        Else
            '--------------------------------------------------------------------------------
            '   Generate the remove handler sentence for C#.
            '--------------------------------------------------------------------------------
            AddHandlerSentence = "MLRuntime.MLRuntime.LanguageChanged -= new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;"
        End If
        ' The statement is parsed alone, so the C# text must keep its trailing semicolon to form a
        ' complete statement.
        Dim RoslynRemoveHandlerStatement As Microsoft.CodeAnalysis.SyntaxNode = _
            RoslynUtil.ParseStatement ( cf.RoslynLanguageName , _
                                        AddHandlerSentence )

        '--------------------------------------------------------------------------------
        '   Add the RemoveHandler statement to the end of the existing handler method.
        '--------------------------------------------------------------------------------
        RoslynUtil.AddToEndOfMethod ( cf.RoslynLanguageName , _
                                      RoslynDocEditor , _
                                      RoslynFunction , _
                                      RoslynRemoveHandlerStatement )

        ' This reports "Added" rather than the "{0}() Added" text, which distinguishes an appended
        ' statement from a generated method.
        With ListItem
            .RemoveHandlerText = ml_string ( 846 , _
                                             "Added" )
            .RemoveHandlerStatus = enumTristate.IsTrue
        End With

DoneWithRemoveHandler:

    End Function
End Module

''' <summary>
''' Holds designer-window helpers that work on EnvDTE project items and the component-model designer
''' host.
''' </summary>
Module modComponentModel

    ''' <summary>
    ''' .Pit keeps the item passed in, even when GetDesignerWindow switches to a dependent file's
    ''' parent, because that reassignment only touches its ByVal copy.
    ''' </summary>
    Friend Function GetDesignerWindowInfo ( ByVal Pit As ProjectItem , _
                                            ByVal CloseAndReopen As Boolean ) As clsDesignerWindowInfo
        GetDesignerWindowInfo = New clsDesignerWindowInfo
        With GetDesignerWindowInfo
            .Pit = Pit
            Call GetDesignerWindow ( Pit , _
                                     CloseAndReopen , _
                                     .IDH , _
                                     .Doc , _
                                     .Wnd , _
                                     .HasDesigner , _
                                     .WasOpen , _
                                     .ResxWasOpen )
        End With
    End Function


    ''' <summary>
    ''' Opens the designer view of Pit where one applies and returns its IDesignerHost, Document and
    ''' Window. WasOpen and ResxWasOpen record prior state so callers can tell which windows they
    ''' opened themselves. HasDesigner is True only when a host was obtained and its root passes
    ''' RootIsFormControlWebPage.
    ''' </summary>
    Friend Sub GetDesignerWindow ( ByVal Pit As ProjectItem , _
                                   ByVal CloseAndReopen As Boolean , _
                                   ByRef IDH As IDesignerHost , _
                                   ByRef Doc As Document , _
                                   ByRef Wnd As Window , _
                                   ByRef HasDesigner As Boolean , _
                                   ByRef WasOpen As Boolean , _
                                   ByRef ResxWasOpen As Boolean )
        ' All outputs are cleared first, so every early exit and unmatched branch returns "no
        ' designer" rather than stale values.
        HasDesigner = False
        WasOpen = False
        ResxWasOpen = False
        IDH = Nothing
        Wnd = Nothing
        Doc = Nothing
        ' Resource files themselves never get a designer here; the match on ".resx" ignores case.
        If Pit.Name.EndsWith ( ".resx" , True , Nothing ) Then
            Return
        End If

        If InWebProject ( Pit ) Then
            ' Only .aspx, .ascx and .master items in a web project are opened. Any other extension
            ' falls through with all outputs cleared.
            Select Case DotExtension ( Pit )
                Case ".aspx" , ".ascx" , ".master"
                    Dim ResxFileName As String = FullPathOfResXFileForProjectItem ( Pit , _
                                                                                    True )
                    ' Checked before anything is opened, so it reflects the state before this
                    ' call.
                    ResxWasOpen = IsRunningDocument ( ResxFileName )
                    Log ( "Open designer in web project for {0}" , _
                          Pit.Name )
                    ' Read before Pit.Open, which would otherwise always make the view look open.
                    WasOpen = Pit.IsOpen ( EnvDTE.Constants.vsViewKindDesigner )
                    Wnd = Pit.Open ( EnvDTE.Constants.vsViewKindDesigner )
                    If TypeOf Wnd.Object Is EnvDTE.HTMLWindow Then
                        ' The same GUID is used as both the service id and the interface id in the
                        ' QueryService call below.
                        Dim ServiceGUID As System.Guid = New System.Guid ( "7494682a-37a0-11d2-a273-00c04f8ef4ff" )
                        Dim RIID As System.Guid = ServiceGUID
                        Dim IU As System.IntPtr
                        Doc = Wnd.Document
                        Dim HW As EnvDTE.HTMLWindow = CType ( Wnd.Object , EnvDTE.HTMLWindow )
                        ' The design tab is selected first so that CurrentTabObject is the design
                        ' surface queried below.
                        HW.CurrentTab = EnvDTE.vsHTMLTabs.vsHTMLTabsDesign
                        '--------------------------------------------------------------------------------
                        '   This IServiceProvider will be COM casted from the 
                        '   EnvDTE.HTMLWindow.CurrentTabObject property.
                        '   QueryService() from it is VERY likely to fail with non-zero HR of
                        '   undetermined nature, if called too soon after the window is newly opened.
                        '--------------------------------------------------------------------------------
                        If DirectCast ( HW.CurrentTabObject , _
                                        Microsoft.VisualStudio.OLE.Interop.IServiceProvider ).QueryService ( ServiceGUID , _
                                                                                                            RIID , _
                                                                                                            IU ) = 0 Then
                            ' A zero HRESULT alone is not relied on; a null interface pointer is
                            ' skipped as well.
                            If False = IU.Equals ( System.IntPtr.Zero ) Then
                                Try
                                    ' If the returned object is not itself an IDesignerHost, its
                                    ' public instance property "ComponentContainer" is read by
                                    ' reflection, and the result is used if it implements
                                    ' IDesignerHost.
                                    Dim o As Object = System.Runtime.InteropServices.Marshal.GetObjectForIUnknown ( IU )
                                    If TypeOf o Is IDesignerHost Then
                                        IDH = CType ( o ,
                                                      IDesignerHost )
                                    Else
                                        Dim CompContainer As Object = o.GetType().InvokeMember ( "ComponentContainer" ,
                                                                                                 ( System.Reflection.BindingFlags.GetProperty Or
                                                                                                   System.Reflection.BindingFlags.Public Or
                                                                                                   Reflection.BindingFlags.Instance ) ,
                                                                                                 Nothing ,
                                                                                                 o ,
                                                                                                 Nothing )
                                        If TypeOf CompContainer Is IDesignerHost Then
                                            IDH = CType ( CompContainer , IDesignerHost )
                                        End If
                                    End If
                                Finally
                                    ' Release in Finally balances the reference handed out by
                                    ' QueryService, even when the reflection call throws. The
                                    ' managed wrapper from GetObjectForIUnknown keeps its own
                                    ' reference.
                                    System.Runtime.InteropServices.Marshal.Release ( IU )
                                End Try
                                If IDH IsNot Nothing Then
                                    HasDesigner = True
                                End If
                            End If
                        End If
                    End If
            End Select

        ElseIf ProjectKind ( Pit ) = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" Then
            ' Items without a file code model are skipped, leaving all outputs cleared.
            If SupportsFileCodeModel ( Pit ) Then
                WasOpen = Pit.IsOpen ( EnvDTE.Constants.vsViewKindDesigner )
                Log ( "Open designer in C++ project for {0}" , _
                      Pit.Name )
                Wnd = Nothing
                Try
                    Wnd = Pit.Open ( EnvDTE.Constants.vsViewKindDesigner )
                Catch
                    '--------------------------------------------------------------------------------
                    '   If the designer view cant be opened for Pit ,
                    '   which is possible if Pit is a non-designed class file,
                    '   Pit.Open() throws an Exception. 
                    '   Just continue w/o doing anything in that case.
                    '--------------------------------------------------------------------------------
                    Wnd = Nothing
                End Try
                If Wnd IsNot Nothing Then
                    Log ( "Designer window opened" )
                    Doc = Wnd.Document
                    IDH = TryCast ( Wnd.Object , _
                                    ComponentModel.Design.IDesignerHost )
                    If IDH IsNot Nothing Then
                        Log ( "IDesignerHost interface OK" )
                        HasDesigner = True
                    Else
                        Log ( "Failed to get IDesignerHost interface" )
                    End If
                Else
                    Log ( "Failed to open designer window" )
                End If
            End If
        Else
            Dim PIProperties As EnvDTE.Properties
            ' Reading Properties can throw for some items; the exception is logged and the item is
            ' treated as having no designer.
            Try
                PIProperties = Pit.Properties
            Catch ex As Exception
                PIProperties = Nothing
                Log ( "Exception {0} fetching properties collection for ProjectItem {1}" , _
                      ex.GetType ( ).ToString , _
                      Pit.Name )
            End Try

            If PIProperties IsNot Nothing Then
                ' A dependent file is redirected to its parent item, so the .resx lookup, the open
                ' checks and the designer window all use the parent.
                If CBool ( PIProperties.Item ( "IsDependentFile" ).Value ) Then
                    Pit = ParentOfProjectItem ( Pit )
                End If

                Dim ResxFileName As String = FullPathOfResXFileForProjectItem ( Pit , _
                                                                                False )
                ResxWasOpen = IsRunningDocument ( ResxFileName )

                WasOpen = Pit.IsOpen ( EnvDTE.Constants.vsViewKindDesigner )

                Dim ppiSubType As String
                ' SubType comes from PIProperties, which was fetched before Pit may have been
                ' replaced by its parent.
                ppiSubType = CStr ( PIProperties.Item ( "SubType" ).Value )
                ' An open code view also counts as open, so a designer opened over an open code
                ' file is not closed again at the end.
                WasOpen = WasOpen OrElse Pit.IsOpen ( EnvDTE.Constants.vsViewKindCode )

                ' Only these SubType values are opened in the designer; any other value returns
                ' with no designer.
                Select Case ppiSubType
                    Case "Form" , _
                         "Component" , _
                         "UserControl" , _
                         "Designer"

                        ' When the item was open and a reopen is requested, its designer is opened
                        ' and closed with changes saved, so the Open below starts a new designer
                        ' instance.
                        If WasOpen And CloseAndReopen Then
                            Wnd = Pit.Open ( EnvDTE.Constants.vsViewKindDesigner )
                            Wnd.Close ( EnvDTE.vsSaveChanges.vsSaveChangesYes )
                        End If

                        Log ( "Open designer for {0}" , _
                              Pit.Name )
                        Wnd = Nothing
                        Try
                            Wnd = Pit.Open ( EnvDTE.Constants.vsViewKindDesigner )
                        Catch
                            '--------------------------------------------------------------------------------
                            '   If the designer view cant be opened for Pit ,
                            '   which is possible if Pit is a non-designed class file,
                            '   Pit.Open() throws an Exception. 
                            '   Just continue w/o doing anything in that case.
                            '--------------------------------------------------------------------------------
                            Wnd = Nothing
                        End Try
                        If Wnd IsNot Nothing Then
                            Log ( "Designer window opened" )
                            Doc = Wnd.Document
                            IDH = TryCast ( Wnd.Object , _
                                            ComponentModel.Design.IDesignerHost )
                            If IDH IsNot Nothing Then
                                Log ( "IDesignerHost interface OK" )
                                HasDesigner = True
                            Else
                                Log ( "Failed to get IDesignerHost interface" )
                            End If
                        Else
                            Log ( "Failed to open designer window" )
                        End If
                End Select
            End If
        End If
        ' Final filter for all branches: a host whose root fails RootIsFormControlWebPage is
        ' dropped. Its document and window are closed without saving only if this call opened
        ' them, and every output is cleared again.
        If HasDesigner Then
            If Not RootIsFormControlWebPage ( IDH ) Then
                If Not WasOpen Then
                    Doc.Close ( EnvDTE.vsSaveChanges.vsSaveChangesNo )
                    Wnd.Close ( EnvDTE.vsSaveChanges.vsSaveChangesNo )
                End If
                IDH = Nothing
                Doc = Nothing
                Wnd = Nothing
                HasDesigner = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when Pit's designer is already open and its root component's Language
    ''' matches IetfTag. An empty or null tag matches a null or invariant culture. For example, a
    ''' root whose Language is de-DE matches the tag "de-DE" but not an empty tag.
    ''' </summary>
    Friend Function IsDesignerOpenInLanguage ( ByVal Pit As ProjectItem , _
                                               ByVal IetfTag As String ) As Boolean
        IsDesignerOpenInLanguage = False
        Try
            If Pit.IsOpen ( EnvDTE.Constants.vsViewKindDesigner ) Then
                Dim Wnd As Window
                ' Open is only called after IsOpen has reported a designer view for this item.
                Wnd = Pit.Open ( EnvDTE.Constants.vsViewKindDesigner )
                Dim IDH As IDesignerHost
                IDH = TryCast ( Wnd.Object , _
                                ComponentModel.Design.IDesignerHost )
                If IDH IsNot Nothing Then
                    Dim RootC As Object
                    RootC = IDH.RootComponent
                    Dim CI As Globalization.CultureInfo
                    ' If the root has no "Language" property, Item returns Nothing and GetValue
                    ' throws; the Catch below then leaves the result False.
                    CI = CType ( ComponentModel.TypeDescriptor.GetProperties ( RootC ).Item ( "Language" ).GetValue ( RootC ) ,
                                 Globalization.CultureInfo )
                    If String.IsNullOrEmpty ( IetfTag ) Then
                        If CI Is Nothing OrElse
                           CI.Equals ( Globalization.CultureInfo.InvariantCulture ) Then
                            IsDesignerOpenInLanguage = True
                        End If
                    ElseIf CI.Name = IetfTag Then
                        IsDesignerOpenInLanguage = True
                    End If
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

End Module
