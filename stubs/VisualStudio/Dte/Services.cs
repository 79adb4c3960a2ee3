// Stand-in for Visual Studio: the IVs* services over the stand-in DTE (solution, project hierarchies, running
// documents, the active text view and its editor adapter).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using Microsoft.VisualStudio.Editor;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.TextManager.Interop;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class VsSolutionImpl : IVsSolution, IVsSolution4
    {
        private readonly Dte _dte;
        private readonly Dictionary<ProjectImpl, HierarchyImpl> _hierarchies = new Dictionary<ProjectImpl, HierarchyImpl>();

        public VsSolutionImpl(Dte dte) => _dte = dte;

        internal HierarchyImpl HierarchyOf(ProjectImpl p)
        {
            if (!_hierarchies.TryGetValue(p, out var h))
                _hierarchies[p] = h = new HierarchyImpl(p);
            return h;
        }

        public int GetProjectOfUniqueName(string pszUniqueName, out IVsHierarchy ppHierarchy)
        {
            var p = _dte.SolutionImpl.AllProjects.FirstOrDefault(x => string.Equals(x.UniqueName, pszUniqueName, StringComparison.OrdinalIgnoreCase));
            ppHierarchy = p == null ? null : HierarchyOf(p);
            return p == null ? VSConstants.E_FAIL : VSConstants.S_OK;
        }

        public int GetGuidOfProject(IVsHierarchy pHierarchy, out Guid pguidProjectID)
        {
            pguidProjectID = pHierarchy is HierarchyImpl h ? new Guid(h.Project.Guid) : Guid.Empty;
            return pHierarchy is HierarchyImpl ? VSConstants.S_OK : VSConstants.E_FAIL;
        }

        /// <summary>Creates a solution folder (the only kind of project made here); gives its hierarchy.</summary>
        public int CreateProject(ref Guid rguidProjectType, string lpszMoniker, string lpszLocation, string lpszName, uint grfCreateFlags, ref Guid iidProject, out IntPtr ppProject)
        {
            ppProject = IntPtr.Zero;
            if (!string.Equals(rguidProjectType.ToString("B"), SolutionImpl.SolutionFolderType, StringComparison.OrdinalIgnoreCase))
                return VSConstants.E_NOTIMPL;
            ppProject = Marshal.GetIUnknownForObject(HierarchyOf(_dte.SolutionImpl.AddSolutionFolder(lpszName)));
            return VSConstants.S_OK;
        }

        /// <summary>A project stays loaded here: unloading and reloading only answer success.</summary>
        public int UnloadProject(ref Guid guidProjectID, uint dwUnloadStatus) => VSConstants.S_OK;
        public int ReloadProject(ref Guid guidProjectID) => VSConstants.S_OK;
    }

    internal sealed partial class HierarchyImpl : IVsHierarchy, IVsAggregatableProject, IProjectCapabilities
    {
        public HierarchyImpl(ProjectImpl project) => Project = project;

        internal ProjectImpl Project { get; }

        /// <summary>SDK-style projects are CPS projects.</summary>
        public string[] Capabilities => Project.IsSdk ? new[] { "CPS" } : new string[0];

        public int GetAggregateProjectTypeGuids(out string pbstrProjTypeGuids)
        {
            pbstrProjTypeGuids = Project.TypeGuids;
            return VSConstants.S_OK;
        }

        public int GetProperty(uint itemid, int propid, out object pvar)
        {
            // Only VSHPROPID_ExtObject is answered here, always with the project whatever the item
            // id, and every other property gives E_NOTIMPL; a Visual Studio project hierarchy
            // answers many more properties, such as its name.
            pvar = propid == (int)__VSHPROPID.VSHPROPID_ExtObject ? Project : null;
            return pvar == null ? VSConstants.E_NOTIMPL : VSConstants.S_OK;
        }
    }

    /// <summary>The running documents: those the stand-in opened.</summary>
    internal sealed partial class RunningDocumentTableImpl : IVsRunningDocumentTable
    {
        private readonly Dte _dte;
        private readonly Dictionary<uint, DocumentImpl> _cookies = new Dictionary<uint, DocumentImpl>();

        public RunningDocumentTableImpl(Dte dte) => _dte = dte;

        private uint CookieOf(DocumentImpl doc)
        {
            foreach (var pair in _cookies)
                if (pair.Value == doc)
                    return pair.Key;
            var cookie = (uint)_cookies.Count + 1;
            _cookies[cookie] = doc;
            return cookie;
        }

        private DocumentImpl Open(uint cookie) => _cookies.TryGetValue(cookie, out var d) && !d.IsClosed ? d : null;

        /// <summary>
        /// The lock type is ignored and no lock is counted, the document data is always IntPtr.Zero
        /// and a found document always gets item id 1, whereas Visual Studio locks the entry and
        /// returns the real document data and item id.
        /// </summary>
        public int FindAndLockDocument(uint dwRDTLockType, string pszMkDocument, out IVsHierarchy ppHier, out uint pitemid, out IntPtr ppunkDocData, out uint pdwCookie)
        {
            var doc = _dte.DocumentList.Find(pszMkDocument);
            ppunkDocData = IntPtr.Zero;
            ppHier = doc?.ProjectItemImpl == null ? null : ((VsSolutionImpl)ServiceProvider.GlobalProvider.GetService(typeof(SVsSolution)))?.HierarchyOf((ProjectImpl)doc.ProjectItemImpl.ContainingProject);
            pitemid = doc == null ? VSConstants.VSITEMID_NIL : 1;
            pdwCookie = doc == null ? 0 : CookieOf(doc);
            return doc == null ? VSConstants.S_FALSE : VSConstants.S_OK;
        }

        /// <summary>
        /// In this stub unlocking does nothing, while Visual Studio lowers the lock count for the
        /// cookie.
        /// </summary>
        public int UnlockDocument(uint grfRDTLockType, uint dwCookie) => VSConstants.S_OK;

        public int SaveDocuments(uint grfSaveOpts, IVsHierarchy pHier, uint itemid, uint docCookie)
        {
            if (docCookie != 0)
                Open(docCookie)?.Save();
            else
                foreach (var d in _dte.DocumentList.All.ToList())
                    d.Save();
            return VSConstants.S_OK;
        }

        public int GetRunningDocumentsEnum(out IEnumRunningDocuments ppenum)
        {
            ppenum = new EnumRunningDocumentsImpl(_dte.DocumentList.All.Select(CookieOf).ToList());
            return VSConstants.S_OK;
        }

        /// <summary>
        /// Flags are always 0, the read and edit lock counts are fixed at 1 for an open document,
        /// the hierarchy is always null and the item id is always 1, while Visual Studio reports
        /// the entry's real values.
        /// </summary>
        public int GetDocumentInfo(uint docCookie, out uint pgrfRDTFlags, out uint pdwReadLocks, out uint pdwEditLocks, out string pbstrMkDocument,
            out IVsHierarchy ppHier, out uint pitemid, out IntPtr ppunkDocData)
        {
            var doc = Open(docCookie);
            pgrfRDTFlags = 0;
            pdwReadLocks = doc == null ? 0u : 1u;
            pdwEditLocks = doc == null ? 0u : 1u;
            pbstrMkDocument = doc?.FullName;
            ppHier = null;
            pitemid = doc == null ? VSConstants.VSITEMID_NIL : 1;
            ppunkDocData = IntPtr.Zero;
            return doc == null ? VSConstants.E_FAIL : VSConstants.S_OK;
        }
    }

    internal sealed partial class EnumRunningDocumentsImpl : IEnumRunningDocuments
    {
        private readonly List<uint> _cookies;
        private int _next;

        public EnumRunningDocumentsImpl(List<uint> cookies) => _cookies = cookies;

        public int Next(uint celt, uint[] rgelt, out uint pceltFetched)
        {
            pceltFetched = 0;
            while (pceltFetched < celt && _next < _cookies.Count)
                rgelt[pceltFetched++] = _cookies[_next++];
            return pceltFetched == celt ? VSConstants.S_OK : VSConstants.S_FALSE;
        }
    }

    /// <summary>The text manager knows the active document's view only.</summary>
    internal sealed partial class TextManagerImpl : IVsTextManager
    {
        private readonly Dte _dte;
        public TextManagerImpl(Dte dte) => _dte = dte;

        /// <summary>
        /// fMustHaveFocus and pBuffer are ignored here, and each call wraps the active document's
        /// selection in a new view object; Visual Studio honours both arguments when choosing the
        /// view.
        /// </summary>
        public int GetActiveView(int fMustHaveFocus, IVsTextBuffer pBuffer, out IVsTextView ppView)
        {
            var doc = _dte.DocumentList.Active;
            ppView = doc == null ? null : new TextViewImpl((TextSelectionImpl)((TextDocumentImpl)doc.Object("TextDocument")).Selection);
            return doc == null ? VSConstants.E_FAIL : VSConstants.S_OK;
        }
    }

    /// <summary>A view on a document's selection (0-based lines and columns).</summary>
    internal sealed partial class TextViewImpl : IVsTextView, IWpfTextView, ITextCaret, ITextSnapshot
    {
        internal TextViewImpl(TextSelectionImpl selection) => Selection = selection;

        internal TextSelectionImpl Selection { get; }

        public int SetSelection(int iAnchorLine, int iAnchorCol, int iEndLine, int iEndCol)
        {
            Selection.MoveToLineAndOffset(iAnchorLine + 1, iAnchorCol + 1);
            Selection.MoveToLineAndOffset(iEndLine + 1, iEndCol + 1, true);
            return VSConstants.S_OK;
        }

        public ITextCaret Caret => this;
        /// <summary>The caret as a position in the file's text (line ends as written in the file).</summary>
        public CaretPosition Position
        {
            get
            {
                var p = (PointImpl)Selection.ActivePoint;
                return new CaretPosition(new SnapshotPoint(this, p.Offset + (p.Buffer.Eol.Length - 1) * (p.Line - 1)));
            }
        }
        public int Length => ((TextDocumentImpl)Selection.Parent).Buffer.Length;
        public string GetText() => ((TextDocumentImpl)Selection.Parent).Buffer.Text;
    }

    internal sealed class EditorAdaptersFactoryService : IVsEditorAdaptersFactoryService
    {
        public IWpfTextView GetWpfTextView(IVsTextView viewAdapter) => viewAdapter as IWpfTextView;
    }
}
