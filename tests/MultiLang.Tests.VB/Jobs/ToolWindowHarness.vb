Imports System.IO
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports CommunityToolkit.Mvvm.Input
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.StandIn
Imports MultiLang
Imports TreeGridViewVirtual
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangServices

''' <summary>
''' Runs a tool-window job as Visual Studio would: a copy of tests/data/Sample opened in the stand-in DTE, the
''' package's services started as MultiLanguagePackage.InitializeAsync does, ctlToolWindow with its three grids
''' as MultiLanguageViewControl makes it. Dialogs are answered by form type; any other dialog is cancelled and listed.
''' Use: ToolWindowHarness.Run(Sub(h) ... h.Execute(h.Window.Command_select_project_scan, h.Project("VbWinApp")) ...)
''' </summary>
Public NotInheritable Class ToolWindowHarness
    Implements IDisposable

    Public ReadOnly Property Folder As String
    Public ReadOnly Property Host As VisualStudioHost
    Public ReadOnly Property Window As ctlToolWindow
    Public ReadOnly Property Controls As TreeGridView = MakeGrid()
    Public ReadOnly Property Source As TreeGridView = MakeGrid()
    Public ReadOnly Property Resources As TreeGridView = MakeGrid()
    ''' <summary>Dialogs no answer was given for (type and caption); they were cancelled.</summary>
    Public ReadOnly Property UnexpectedDialogs As New List(Of String)
    ''' <summary>The dialogs of the start (cancelled), kept apart from the job's.</summary>
    Public ReadOnly Property StartDialogs As New List(Of String)

    Private ReadOnly _answers As New List(Of KeyValuePair(Of Type, Action(Of Form)))
    Private ReadOnly _seen As New HashSet(Of Form)
    ' Ticks in every message loop, the modal ones of dialogs and message boxes included.
    Private ReadOnly _timer As New System.Windows.Forms.Timer With {.Interval = 50}

    ''' <summary>Runs body on a new STA (UI) thread with a fresh harness on the sample's solution, and rethrows what it throws.</summary>
    Public Shared Sub Run(body As Action(Of ToolWindowHarness), Optional solution As String = "Sample.sln")
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    Using h As New ToolWindowHarness(solution)
                                        body(h)
                                    End Using
                                Catch ex As Exception
                                    err = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    Private Sub New(solution As String)
        Folder = Path.Combine(Path.GetTempPath(), "mlj" & Guid.NewGuid().ToString("N").Substring(0, 8))
        CopyFolder(FindSample(), Folder)
        ' Option pages and logs go below a fresh configuration folder.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Folder, ".config"))
        ' So does the user's copy of the global database.
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(Folder, ".local"))
        AddHandler Application.Idle, AddressOf AnswerDialogs
        AddHandler _timer.Tick, AddressOf AnswerDialogs
        _timer.Start()

        ' Each run plays a fresh Visual Studio process: the project service keeps one cache per process.
        GetType(ProjectService).GetField("_projects", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).SetValue(Nothing, Nothing)
        ProjectInfoEx.SolutionLevelTS = Nothing ' and one solution-level translation store
        ' ... and one open global database, which this run's settings point at anew.
        Dim gdbField = GetType(ctlToolWindow).Assembly.GetType("MultiLang.modGlobal").GetField("gdb", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
        CType(gdbField.GetValue(Nothing), IGlobalDatabase)?.Close()
        gdbField.SetValue(Nothing, Nothing)
        GlobalService.oDte = Nothing ' the package takes the DTE only when it has none yet
        Host = VisualStudioHost.Open(Path.Combine(Folder, solution))
        ThreadHelper.JoinableTaskFactory.Run(Function() Host.LoadPackageAsync(New HarnessPackage()))

        ' As MultiLanguageViewModel's constructor and MultiLanguageViewControl's do.
        RegistrySettings.InitService()
        LicenseService.InitService(RegistrySettings.LicenseOwner, RegistrySettings.LicenseKey)
        LoggingService.InitService()
        PopupService.InitService()
        Window = New ctlToolWindow()
        Window.InitFromWpfVersion_Sync(Nothing, Controls, Source, Resources)
        Pump(Window.InitFromWpfVersion_Async())
        ' E.g. the message that the global database file is missing: the user closed it.
        StartDialogs.AddRange(UnexpectedDialogs)
        UnexpectedDialogs.Clear()
    End Sub

    ''' <summary>The package's start (MultiLanguagePackage.InitializeAsync) without its menu commands.</summary>
    Private NotInheritable Class HarnessPackage
        Inherits AsyncPackage
        Implements IShowOptionPage
        Protected Overrides Async Function InitializeAsync(cancellationToken As CancellationToken, progress As IProgress(Of ServiceProgressData)) As Task
            Await JoinableTaskFactory.SwitchToMainThreadAsync(cancellationToken)
            Await GlobalService.InitializeServiceAsync(Me)
            If GlobalService.oDte Is Nothing Then GlobalService.oDte = TryCast(Await GetServiceAsync(GetType(EnvDTE.DTE)), EnvDTE.DTE)
            GlobalService.MultiLangRoot = Path.GetDirectoryName(GetType(ctlToolWindow).Assembly.Location)
            GlobalService.OptionPage = Me
            SettingsService.InitOptionsPages(Me)
            LoggingService.InitService().Log("harness package initialised")
            GlobalService.CAEvents = New CodeAnalyzerEvents()
            OnlineService.InitializeService()
        End Function

        Private Sub ShowOptionPageOf(optionsPageType As Type) Implements IShowOptionPage.ShowOptionPage
            ShowOptionPage(optionsPageType)
        End Sub
    End Class

    ''' <summary>A grid as MultiLanguageViewControl.xaml makes it: the fixed columns 0-4.</summary>
    Private Shared Function MakeGrid() As TreeGridView
        Dim g As New TreeGridView
        g.Columns.AddRange(New clsDgvSunMoonStarsColumn With {.Width = 24}, New TreeGridColumn With {.HeaderText = "Name", .Width = 250},
                           New DataGridViewTextBoxColumn With {.HeaderText = "ID", .Width = 50, .ReadOnly = True},
                           New DataGridViewTextBoxColumn With {.HeaderText = "Resource name", .Width = 150}, New clsDvgFlagIconsColumn With {.Width = 24})
        Return g
    End Function

    ''' <summary>Answers every dialog of type T (or derived) with the given action, e.g. pressing a button.</summary>
    Public Sub Answer(Of T As Form)(action As Action(Of T))
        _answers.Add(New KeyValuePair(Of Type, Action(Of Form))(GetType(T), Sub(f) action(CType(f, T))))
    End Sub

    ''' <summary>The project of the tool window's project list with that name.</summary>
    Public Function Project(name As String) As ProjectInfoEx
        Return Window.ProjectList.OfType(Of ProjectInfoEx)().Single(Function(p) p.ProjectName = name)
    End Function

    ''' <summary>Executes a Command_* object as the WPF menu would and pumps messages until it has run.</summary>
    Public Sub Execute(command As System.Windows.Input.ICommand, Optional parameter As Object = Nothing)
        Dim ac = TryCast(command, IAsyncRelayCommand)
        If ac IsNot Nothing Then
            Pump(ac.ExecuteAsync(parameter))
        Else
            command.Execute(parameter)
            Pump(Task.Delay(200))
        End If
    End Sub

    ''' <summary>Runs the WinForms message loop (and answers dialogs) until the task ends; rethrows its fault.</summary>
    Public Sub Pump(t As Task, Optional timeoutSeconds As Integer = 180)
        Dim limit = DateTime.Now.AddSeconds(timeoutSeconds)
        Do Until t.IsCompleted
            If DateTime.Now > limit Then Throw New TimeoutException("The job did not end in time.")
            Application.DoEvents()
            AnswerDialogs(Nothing, EventArgs.Empty)
            Thread.Sleep(5)
        Loop
        t.GetAwaiter().GetResult()
    End Sub

    ''' <summary>The file's text, path relative to the sample copy.</summary>
    Public Function ReadFile(relativePath As String) As String
        Return File.ReadAllText(Path.Combine(Folder, relativePath))
    End Function

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Visible OrElse Not _seen.Add(f) Then Continue For
            Dim a = _answers.FirstOrDefault(Function(x) x.Key.IsInstanceOfType(f))
            If a.Value IsNot Nothing Then
                a.Value.Invoke(f)
            Else
                UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text & " " & String.Join(" | ", AllTexts(f)))
                f.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function AllTexts(c As Control) As IEnumerable(Of String)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x.Text}.Concat(AllTexts(x))).Where(Function(s) s <> "")
    End Function

    Private Shared Function FindSample() As String
        Dim d = New DirectoryInfo(Path.GetDirectoryName(GetType(ToolWindowHarness).Assembly.Location))
        Do Until Directory.Exists(Path.Combine(d.FullName, "tests", "data", "Sample"))
            d = d.Parent
        Loop
        Return Path.Combine(d.FullName, "tests", "data", "Sample")
    End Function

    ''' <summary>Pumps until the condition holds (grid and menu handlers are Async Subs) or a dialog went unanswered.</summary>
    Public Shared Sub PumpUntil(h As ToolWindowHarness, condition As Func(Of Boolean))
        Dim limit = DateTime.Now.AddSeconds(60)
        Do Until condition() OrElse h.UnexpectedDialogs.Count > 0 OrElse DateTime.Now > limit
            h.Pump(Task.Delay(100))
        Loop
        Assert.Empty(h.UnexpectedDialogs)
        Assert.True(condition())
    End Sub

    ''' <summary>Calls a non-public instance method of o (a handler of the tool window or a dialog).</summary>
    Public Shared Function Invoke(o As Object, name As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(o, args)
    End Function

    Public Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>h.Answer for a dialog class the test can't name (Friend).</summary>
    Public Shared Sub Answer(h As ToolWindowHarness, formClass As String, action As Action(Of Form))
        Dim t = GetType(ctlToolWindow).Assembly.GetType("MultiLang." & formClass)
        GetType(ToolWindowHarness).GetMethods().Single(Function(m) m.Name = "Answer" AndAlso m.IsGenericMethodDefinition).MakeGenericMethod(t).Invoke(h, New Object() {action})
    End Sub

    ''' <summary>Brings the dialog up, presses its button once ready holds, as a user would, and closes it once done holds.</summary>
    Public Shared Sub Press(f As Form, button As String, ready As Func(Of Boolean), done As Func(Of Boolean))
        Activate(f)
        Dim clicked = False, ticks = 0
        Dim t As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               ticks += 1
                               If Not clicked AndAlso ready() Then
                                   clicked = True
                                   Click(f, button)
                               ElseIf clicked AndAlso (done() OrElse ticks > 300) Then ' gives up after 30 s
                                   t.Dispose()
                                   If f.Visible Then f.Close()
                               End If
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Raises Activated, as the window manager does when the dialog comes up (Xvfb has none).</summary>
    Public Shared Sub Activate(f As Form)
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, New Object() {EventArgs.Empty})
    End Sub

    Public Shared Function Field(o As Object, name As String) As Object
        Return o.GetType().GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(o)
    End Function

    Public Shared Sub Click(f As Form, button As String)
        CType(f.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    Public Shared Function GridTexts(g As TreeGridView) As List(Of String)
        g.ExpandAll()
        Return g.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).ToList()
    End Function

    Private Shared Sub CopyFolder(from As String, [to] As String)
        Directory.CreateDirectory([to])
        For Each f In Directory.GetFiles(from)
            File.Copy(f, Path.Combine([to], Path.GetFileName(f)))
        Next
        For Each d In Directory.GetDirectories(from)
            If Path.GetFileName(d) <> "bin" AndAlso Path.GetFileName(d) <> "obj" Then CopyFolder(d, Path.Combine([to], Path.GetFileName(d)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf AnswerDialogs
        _timer.Dispose()
        Window?.Dispose()
        Controls.Dispose()
        Source.Dispose()
        Resources.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub

End Class
