// Stand-in for Visual Studio: the DTE's Events. Each event object is raised where the stand-in does the matching
// action: projects added to or removed from the solution, items added to or removed from a project, a document
// window activated or closed, a command run by ExecuteCommand. It never builds or debugs and has no command bars
// to click, so those objects can be subscribed but never fire.
using System;
using System.Collections.Generic;
using EnvDTE;
using EnvDTE80;

namespace Microsoft.VisualStudio.StandIn
{
    public sealed partial class Dte
    {
        private readonly EventsImpl _events = new EventsImpl();
        public Events Events => _events;
        internal EventsImpl EventsImpl => _events;
        internal SolutionEventsImpl SolutionEvents => _events.Solution;

        /// <summary>The commands ExecuteCommand runs that have a place (Guid, ID) in the standard command set.</summary>
        private static readonly Guid StandardCommandSet97 = new Guid("5EFC7975-14BC-11CF-9B2B-00AA00573819");
        /// <summary>
        /// Only commands listed here raise CommandEvents in this stub, so View.ViewMarkup, which
        /// ExecuteCommand also runs, raises none. Visual Studio raises BeforeExecute and
        /// AfterExecute for every command it runs.
        /// </summary>
        private static readonly Dictionary<string, int> CommandIds = new Dictionary<string, int>
        {
            ["File.OpenFile"] = 0x105, ["File.SaveAll"] = 0xE0, ["View.ViewDesigner"] = 0x14C, ["View.ViewCode"] = 0x14D,
        };
    }

    internal sealed partial class EventsImpl : Events2
    {
        private readonly List<WindowEventsImpl> _windowEvents = new List<WindowEventsImpl>();
        private readonly List<CommandEventsImpl> _commandEvents = new List<CommandEventsImpl>();

        internal SolutionEventsImpl Solution { get; } = new SolutionEventsImpl();
        internal ProjectItemsEventsImpl ProjectItems { get; } = new ProjectItemsEventsImpl();

        public SolutionEvents SolutionEvents => Solution;
        public ProjectItemsEvents ProjectItemsEvents => ProjectItems;
        public BuildEvents BuildEvents { get; } = new BuildEventsImpl();
        public DebuggerEvents DebuggerEvents { get; } = new DebuggerEventsImpl();

        /// <summary>Reports on the one window given, or on all windows.</summary>
        public WindowEvents get_WindowEvents(Window WindowFilter = null)
        {
            var events = new WindowEventsImpl(WindowFilter);
            _windowEvents.Add(events);
            return events;
        }

        /// <summary>Reports on the one command (Guid, ID), on all commands of a Guid (ID 0), or on all (empty Guid).</summary>
        public CommandEvents get_CommandEvents(string Guid = "{00000000-0000-0000-0000-000000000000}", int ID = 0)
        {
            var events = new CommandEventsImpl(new Guid(Guid), ID);
            _commandEvents.Add(events);
            return events;
        }

        public CommandBarEvents get_CommandBarEvents(object CommandBarControl) => new CommandBarEventsImpl();
        /// <summary>
        /// CodeElementFilter is ignored, and the events of the returned object are never raised.
        /// Visual Studio raises ElementAdded, ElementChanged and ElementDeleted when the code model
        /// of a file changes.
        /// </summary>
        public CodeModelEvents get_CodeModelEvents(CodeElement CodeElementFilter = null) => new CodeModelEventsImpl();

        internal void OnWindowActivated(Window gotFocus, Window lostFocus)
        {
            foreach (var e in _windowEvents.ToArray())
                if (e.Filter == null || e.Filter == gotFocus || e.Filter == lostFocus)
                    e.OnActivated(gotFocus, lostFocus);
        }

        internal void OnWindowClosing(Window window)
        {
            foreach (var e in _windowEvents.ToArray())
                if (e.Filter == null || e.Filter == window)
                    e.OnClosing(window);
        }

        /// <summary>Runs a command between its BeforeExecute (which can cancel it) and its AfterExecute.</summary>
        internal void RunCommand(Guid guid, int id, Action run)
        {
            var listeners = _commandEvents.FindAll(e => e.Hears(guid, id));
            var cancel = false;
            foreach (var e in listeners)
                e.OnBefore(guid.ToString("B").ToUpperInvariant(), id, ref cancel);
            if (!cancel)
                run();
            foreach (var e in listeners)
                e.OnAfter(guid.ToString("B").ToUpperInvariant(), id);
        }
    }

    internal sealed class SolutionEventsImpl : SolutionEvents
    {
        /// <summary>
        /// Only ProjectAdded and ProjectRemoved are raised in this stub. Visual Studio also raises
        /// Opened, the closing events, QueryCloseSolution, Renamed and ProjectRenamed when the
        /// solution opens, closes or is renamed, or when a project is renamed.
        /// </summary>
        public event _dispSolutionEvents_OpenedEventHandler Opened;
        public event _dispSolutionEvents_BeforeClosingEventHandler BeforeClosing;
        public event _dispSolutionEvents_AfterClosingEventHandler AfterClosing;
        public event _dispSolutionEvents_QueryCloseSolutionEventHandler QueryCloseSolution;
        public event _dispSolutionEvents_RenamedEventHandler Renamed;
        public event _dispSolutionEvents_ProjectAddedEventHandler ProjectAdded;
        public event _dispSolutionEvents_ProjectRemovedEventHandler ProjectRemoved;
        public event _dispSolutionEvents_ProjectRenamedEventHandler ProjectRenamed;

        internal void OnProjectAdded(Project project) => ProjectAdded?.Invoke(project);
        internal void OnProjectRemoved(Project project) => ProjectRemoved?.Invoke(project);
    }

    internal sealed class ProjectItemsEventsImpl : ProjectItemsEvents
    {
        public event _dispProjectItemsEvents_ItemAddedEventHandler ItemAdded;
        public event _dispProjectItemsEvents_ItemRemovedEventHandler ItemRemoved;
        /// <summary>
        /// Never raised in this stub, while Visual Studio raises it when a project item is renamed.
        /// </summary>
        public event _dispProjectItemsEvents_ItemRenamedEventHandler ItemRenamed;

        internal void OnItemAdded(ProjectItem item) => ItemAdded?.Invoke(item);
        internal void OnItemRemoved(ProjectItem item) => ItemRemoved?.Invoke(item);
    }

    internal sealed class WindowEventsImpl : WindowEvents
    {
        public WindowEventsImpl(Window filter) => Filter = filter;

        internal Window Filter { get; }

        public event _dispWindowEvents_WindowClosingEventHandler WindowClosing;
        /// <summary>
        /// WindowMoved and WindowCreated are never raised in this stub, while Visual Studio raises
        /// them when a window is moved, resized or created.
        /// </summary>
        public event _dispWindowEvents_WindowMovedEventHandler WindowMoved;
        public event _dispWindowEvents_WindowActivatedEventHandler WindowActivated;
        public event _dispWindowEvents_WindowCreatedEventHandler WindowCreated;

        internal void OnActivated(Window gotFocus, Window lostFocus) => WindowActivated?.Invoke(gotFocus, lostFocus);
        internal void OnClosing(Window window) => WindowClosing?.Invoke(window);
    }

    internal sealed class CommandEventsImpl : CommandEvents
    {
        private readonly Guid _guid;
        private readonly int _id;

        public CommandEventsImpl(Guid guid, int id)
        {
            _guid = guid;
            _id = id;
        }

        public event _dispCommandEvents_BeforeExecuteEventHandler BeforeExecute;
        public event _dispCommandEvents_AfterExecuteEventHandler AfterExecute;

        internal bool Hears(Guid guid, int id) => _guid == Guid.Empty || (_guid == guid && (_id == 0 || _id == id));
        internal void OnBefore(string guid, int id, ref bool cancel) => BeforeExecute?.Invoke(guid, id, null, null, ref cancel);
        internal void OnAfter(string guid, int id) => AfterExecute?.Invoke(guid, id, null, null);
    }

    internal sealed class BuildEventsImpl : BuildEvents
    {
        public event _dispBuildEvents_OnBuildBeginEventHandler OnBuildBegin;
        public event _dispBuildEvents_OnBuildDoneEventHandler OnBuildDone;
        public event _dispBuildEvents_OnBuildProjConfigBeginEventHandler OnBuildProjConfigBegin;
        public event _dispBuildEvents_OnBuildProjConfigDoneEventHandler OnBuildProjConfigDone;
    }

    internal sealed class DebuggerEventsImpl : DebuggerEvents
    {
        public event _dispDebuggerEvents_OnEnterRunModeEventHandler OnEnterRunMode;
        public event _dispDebuggerEvents_OnEnterDesignModeEventHandler OnEnterDesignMode;
        public event _dispDebuggerEvents_OnEnterBreakModeEventHandler OnEnterBreakMode;
        public event _dispDebuggerEvents_OnExceptionThrownEventHandler OnExceptionThrown;
        public event _dispDebuggerEvents_OnExceptionNotHandledEventHandler OnExceptionNotHandled;
        public event _dispDebuggerEvents_OnContextChangedEventHandler OnContextChanged;
    }

    internal sealed class CommandBarEventsImpl : CommandBarEvents
    {
        public event _dispCommandBarControlEvents_ClickEventHandler Click;
    }

    internal sealed class CodeModelEventsImpl : CodeModelEvents
    {
        public event _dispCodeModelEvents_ElementAddedEventHandler ElementAdded;
        public event _dispCodeModelEvents_ElementChangedEventHandler ElementChanged;
        public event _dispCodeModelEvents_ElementDeletedEventHandler ElementDeleted;
    }
}
