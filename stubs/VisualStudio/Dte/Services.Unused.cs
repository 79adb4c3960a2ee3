// Stand-in for Visual Studio: members of the interfaces that the code never calls.
using System;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class VsSolutionImpl
    {
        /// <summary>
        /// Every member of this class throws NotImplementedException, while the Visual Studio
        /// solution service answers these calls: it enumerates and looks up projects, opens and
        /// creates solutions, and delivers solution events to sinks registered through
        /// AdviseSolutionEvents.
        /// </summary>
        public int GetProjectEnum(uint grfEnumFlags, ref System.Guid rguidEnumOnlyThisType, out Microsoft.VisualStudio.Shell.Interop.IEnumHierarchies ppenum) => throw new NotImplementedException();
        public int GenerateUniqueProjectName(string lpszRoot, out string pbstrProjectName) => throw new NotImplementedException();
        public int GetProjectOfGuid(ref System.Guid rguidProjectID, out Microsoft.VisualStudio.Shell.Interop.IVsHierarchy ppHierarchy) => throw new NotImplementedException();
        public int GetSolutionInfo(out string pbstrSolutionDirectory, out string pbstrSolutionFile, out string pbstrUserOptsFile) => throw new NotImplementedException();
        public int AdviseSolutionEvents(Microsoft.VisualStudio.Shell.Interop.IVsSolutionEvents pSink, out uint pdwCookie) => throw new NotImplementedException();
        public int UnadviseSolutionEvents(uint dwCookie) => throw new NotImplementedException();
        public int SaveSolutionElement(uint grfSaveOpts, Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHier, uint docCookie) => throw new NotImplementedException();
        public int CloseSolutionElement(uint grfCloseOpts, Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHier, uint docCookie) => throw new NotImplementedException();
        public int GetProjectOfProjref(string pszProjref, out Microsoft.VisualStudio.Shell.Interop.IVsHierarchy ppHierarchy, out string pbstrUpdatedProjref, Microsoft.VisualStudio.Shell.Interop.VSUPDATEPROJREFREASON[] puprUpdateReason) => throw new NotImplementedException();
        public int GetProjrefOfProject(Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHierarchy, out string pbstrProjref) => throw new NotImplementedException();
        public int GetProjectInfoOfProjref(string pszProjref, int propid, out object pvar) => throw new NotImplementedException();
        public int AddVirtualProject(Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHierarchy, uint grfAddVPFlags) => throw new NotImplementedException();
        public int GetItemOfProjref(string pszProjref, out Microsoft.VisualStudio.Shell.Interop.IVsHierarchy ppHierarchy, out uint pitemid, out string pbstrUpdatedProjref, Microsoft.VisualStudio.Shell.Interop.VSUPDATEPROJREFREASON[] puprUpdateReason) => throw new NotImplementedException();
        public int GetProjrefOfItem(Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHierarchy, uint itemid, out string pbstrProjref) => throw new NotImplementedException();
        public int GetItemInfoOfProjref(string pszProjref, int propid, out object pvar) => throw new NotImplementedException();
        public int GetUniqueNameOfProject(Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHierarchy, out string pbstrUniqueName) => throw new NotImplementedException();
        public int GetProperty(int propid, out object pvar) => throw new NotImplementedException();
        public int SetProperty(int propid, object var) => throw new NotImplementedException();
        public int OpenSolutionFile(uint grfOpenOpts, string pszFilename) => throw new NotImplementedException();
        public int QueryEditSolutionFile(out uint pdwEditResult) => throw new NotImplementedException();
        public int CreateSolution(string lpszLocation, string lpszName, uint grfCreateFlags) => throw new NotImplementedException();
        public int GetProjectFactory(uint dwReserved, System.Guid[] pguidProjectType, string pszMkProject, out Microsoft.VisualStudio.Shell.Interop.IVsProjectFactory ppProjectFactory) => throw new NotImplementedException();
        public int GetProjectTypeGuid(uint dwReserved, string pszMkProject, out System.Guid pguidProjectType) => throw new NotImplementedException();
        public int OpenSolutionViaDlg(string pszStartDirectory, int fDefaultToAllProjectsFilter) => throw new NotImplementedException();
        public int AddVirtualProjectEx(Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHierarchy, uint grfAddVPFlags, ref System.Guid rguidProjectID) => throw new NotImplementedException();
        public int QueryRenameProject(Microsoft.VisualStudio.Shell.Interop.IVsProject pProject, string pszMkOldName, string pszMkNewName, uint dwReserved, out int pfRenameCanContinue) => throw new NotImplementedException();
        public int OnAfterRenameProject(Microsoft.VisualStudio.Shell.Interop.IVsProject pProject, string pszMkOldName, string pszMkNewName, uint dwReserved) => throw new NotImplementedException();
        public int RemoveVirtualProject(Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHierarchy, uint grfRemoveVPFlags) => throw new NotImplementedException();
        public int CreateNewProjectViaDlg(string pszExpand, string pszSelect, uint dwReserved) => throw new NotImplementedException();
        public int GetVirtualProjectFlags(Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHierarchy, out uint pgrfAddVPFlags) => throw new NotImplementedException();
        public int GenerateNextDefaultProjectName(string pszBaseName, string pszLocation, out string pbstrProjectName) => throw new NotImplementedException();
        public int GetProjectFilesInSolution(uint grfGetOpts, uint cProjects, string[] rgbstrProjectNames, out uint pcProjectsFetched) => throw new NotImplementedException();
        public int CanCreateNewProjectAtLocation(int fCreateNewSolution, string pszFullProjectFilePath, out int pfCanCreate) => throw new NotImplementedException();
        public int WriteUserOptsFile() => throw new NotImplementedException();
        public int IsBackgroundSolutionLoadEnabled(out bool pfIsEnabled) => throw new NotImplementedException();
        public int EnsureProjectsAreLoaded(uint cProjects, System.Guid[] guidProjects, uint grfFlags) => throw new NotImplementedException();
        public int EnsureProjectIsLoaded(ref System.Guid guidProject, uint grfFlags) => throw new NotImplementedException();
        public int EnsureSolutionIsLoaded(uint grfFlags) => throw new NotImplementedException();
    }

    internal sealed partial class HierarchyImpl
    {
        /// <summary>
        /// Each member here throws NotImplementedException, whereas a Visual Studio hierarchy
        /// supports siting, closing, GUID and other item properties, and event subscription through
        /// AdviseHierarchyEvents.
        /// </summary>
        public int SetSite(Microsoft.VisualStudio.OLE.Interop.IServiceProvider psp) => throw new NotImplementedException();
        public int GetSite(out Microsoft.VisualStudio.OLE.Interop.IServiceProvider ppSP) => throw new NotImplementedException();
        public int QueryClose(out int pfCanClose) => throw new NotImplementedException();
        public int Close() => throw new NotImplementedException();
        public int GetGuidProperty(uint itemid, int propid, out System.Guid pguid) => throw new NotImplementedException();
        public int SetGuidProperty(uint itemid, int propid, ref System.Guid rguid) => throw new NotImplementedException();
        public int SetProperty(uint itemid, int propid, object var) => throw new NotImplementedException();
        public int GetNestedHierarchy(uint itemid, ref System.Guid iidHierarchyNested, out System.IntPtr ppHierarchyNested, out uint pitemidNested) => throw new NotImplementedException();
        public int GetCanonicalName(uint itemid, out string pbstrName) => throw new NotImplementedException();
        public int ParseCanonicalName(string pszName, out uint pitemid) => throw new NotImplementedException();
        public int Unused0() => throw new NotImplementedException();
        public int AdviseHierarchyEvents(Microsoft.VisualStudio.Shell.Interop.IVsHierarchyEvents pEventSink, out uint pdwCookie) => throw new NotImplementedException();
        public int UnadviseHierarchyEvents(uint dwCookie) => throw new NotImplementedException();
        public int Unused1() => throw new NotImplementedException();
        public int Unused2() => throw new NotImplementedException();
        public int Unused3() => throw new NotImplementedException();
        public int Unused4() => throw new NotImplementedException();
        public int SetInnerProject(object punkInner) => throw new NotImplementedException();
        public int InitializeForOuter(string pszFilename, string pszLocation, string pszName, uint grfCreateFlags, ref System.Guid iidProject, out System.IntPtr ppvProject, out int pfCanceled) => throw new NotImplementedException();
        public int OnAggregationComplete() => throw new NotImplementedException();
        public int SetAggregateProjectTypeGuids(string lpstrProjTypeGuids) => throw new NotImplementedException();
    }

    internal sealed partial class RunningDocumentTableImpl
    {
        /// <summary>
        /// Each member throws NotImplementedException, so documents cannot be registered, locked,
        /// renamed or watched for saves and changes through this table, as the Visual Studio
        /// running document table allows.
        /// </summary>
        public int RegisterAndLockDocument(uint grfRDTLockType, string pszMkDocument, Microsoft.VisualStudio.Shell.Interop.IVsHierarchy pHier, uint itemid, System.IntPtr punkDocData, out uint pdwCookie) => throw new NotImplementedException();
        public int LockDocument(uint grfRDTLockType, uint dwCookie) => throw new NotImplementedException();
        public int RenameDocument(string pszMkDocumentOld, string pszMkDocumentNew, System.IntPtr pHier, uint itemidNew) => throw new NotImplementedException();
        public int AdviseRunningDocTableEvents(Microsoft.VisualStudio.Shell.Interop.IVsRunningDocTableEvents pSink, out uint pdwCookie) => throw new NotImplementedException();
        public int UnadviseRunningDocTableEvents(uint dwCookie) => throw new NotImplementedException();
        public int NotifyDocumentChanged(uint dwCookie, uint grfDocChanged) => throw new NotImplementedException();
        public int NotifyOnAfterSave(uint dwCookie) => throw new NotImplementedException();
        public int NotifyOnBeforeSave(uint dwCookie) => throw new NotImplementedException();
        public int RegisterDocumentLockHolder(uint grfRDLH, uint dwCookie, Microsoft.VisualStudio.Shell.Interop.IVsDocumentLockHolder pLockHolder, out uint pdwLHCookie) => throw new NotImplementedException();
        public int UnregisterDocumentLockHolder(uint dwLHCookie) => throw new NotImplementedException();
        public int ModifyDocumentFlags(uint docCookie, uint grfFlags, int fSet) => throw new NotImplementedException();
    }

    internal sealed partial class EnumRunningDocumentsImpl
    {
        /// <summary>
        /// Skip, Reset and Clone throw NotImplementedException here, whereas a Visual Studio
        /// enumerator of running documents advances, restarts or copies its position.
        /// </summary>
        public int Skip(uint celt) => throw new NotImplementedException();
        public int Reset() => throw new NotImplementedException();
        public int Clone(out Microsoft.VisualStudio.Shell.Interop.IEnumRunningDocuments ppenum) => throw new NotImplementedException();
    }

    internal sealed partial class TextManagerImpl
    {
        /// <summary>
        /// Each member throws NotImplementedException, while the Visual Studio text manager
        /// registers views and buffers, reads and sets user and per-language preferences, and
        /// navigates to positions in a buffer.
        /// </summary>
        public int RegisterView(Microsoft.VisualStudio.TextManager.Interop.IVsTextView pView, Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer) => throw new NotImplementedException();
        public int UnregisterView(Microsoft.VisualStudio.TextManager.Interop.IVsTextView pView) => throw new NotImplementedException();
        public int EnumViews(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer, out Microsoft.VisualStudio.TextManager.Interop.IVsEnumTextViews ppEnum) => throw new NotImplementedException();
        public int CreateSelectionAction(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer, out Microsoft.VisualStudio.TextManager.Interop.IVsTextSelectionAction ppAction) => throw new NotImplementedException();
        public int MapFilenameToLanguageSID(string pszFileName, out System.Guid pguidLangSID) => throw new NotImplementedException();
        public int GetRegisteredMarkerTypeID(ref System.Guid pguidMarker, out int piMarkerTypeID) => throw new NotImplementedException();
        public int GetMarkerTypeInterface(int iMarkerTypeID, out Microsoft.VisualStudio.TextManager.Interop.IVsTextMarkerType ppMarkerType) => throw new NotImplementedException();
        public int GetMarkerTypeCount(out int piMarkerTypeCount) => throw new NotImplementedException();
        public int GetUserPreferences(Microsoft.VisualStudio.TextManager.Interop.VIEWPREFERENCES[] pViewPrefs, Microsoft.VisualStudio.TextManager.Interop.FRAMEPREFERENCES[] pFramePrefs, Microsoft.VisualStudio.TextManager.Interop.LANGPREFERENCES[] pLangPrefs, Microsoft.VisualStudio.TextManager.Interop.FONTCOLORPREFERENCES[] pColorPrefs) => throw new NotImplementedException();
        public int SetUserPreferences(Microsoft.VisualStudio.TextManager.Interop.VIEWPREFERENCES[] pViewPrefs, Microsoft.VisualStudio.TextManager.Interop.FRAMEPREFERENCES[] pFramePrefs, Microsoft.VisualStudio.TextManager.Interop.LANGPREFERENCES[] pLangPrefs, Microsoft.VisualStudio.TextManager.Interop.FONTCOLORPREFERENCES[] pColorPrefs) => throw new NotImplementedException();
        public int SetFileChangeAdvise(string pszFileName, int fStart) => throw new NotImplementedException();
        public int SuspendFileChangeAdvise(string pszFileName, int fSuspend) => throw new NotImplementedException();
        public int NavigateToPosition(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer, ref System.Guid guidDocViewType, int iPos, int iLen) => throw new NotImplementedException();
        public int NavigateToLineAndColumn(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer, ref System.Guid guidDocViewType, int iStartRow, int iStartIndex, int iEndRow, int iEndIndex) => throw new NotImplementedException();
        public int GetBufferSccStatus(Microsoft.VisualStudio.TextManager.Interop.IVsUserData pBufData, out int pbNonEditable) => throw new NotImplementedException();
        public int RegisterBuffer(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer) => throw new NotImplementedException();
        public int UnregisterBuffer(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer) => throw new NotImplementedException();
        public int EnumBuffers(out Microsoft.VisualStudio.TextManager.Interop.IVsEnumTextBuffers ppEnum) => throw new NotImplementedException();
        public int GetPerLanguagePreferences(Microsoft.VisualStudio.TextManager.Interop.LANGPREFERENCES[] pLangPrefs) => throw new NotImplementedException();
        public int SetPerLanguagePreferences(Microsoft.VisualStudio.TextManager.Interop.LANGPREFERENCES[] pLangPrefs) => throw new NotImplementedException();
        public int AttemptToCheckOutBufferFromScc(Microsoft.VisualStudio.TextManager.Interop.IVsUserData pBufData, out int pfCheckoutSucceeded) => throw new NotImplementedException();
        public int GetShortcutManager(out Microsoft.VisualStudio.TextManager.Interop.IVsShortcutManager ppShortcutMgr) => throw new NotImplementedException();
        public int RegisterIndependentView(object pUnk, Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer) => throw new NotImplementedException();
        public int UnregisterIndependentView(object pUnk, Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer) => throw new NotImplementedException();
        public int IgnoreNextFileChange(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer) => throw new NotImplementedException();
        public int AdjustFileChangeIgnoreCount(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer, int fIgnore) => throw new NotImplementedException();
        public int GetBufferSccStatus2(string pszFileName, out int pbNonEditable, out int piStatusFlags) => throw new NotImplementedException();
        public int AttemptToCheckOutBufferFromScc2(string pszFileName, out int pfCheckoutSucceeded, out int piStatusFlags) => throw new NotImplementedException();
        public int EnumLanguageServices(out Microsoft.VisualStudio.TextManager.Interop.IVsEnumGUID ppEnum) => throw new NotImplementedException();
        public int EnumIndependentViews(Microsoft.VisualStudio.TextManager.Interop.IVsTextBuffer pBuffer, out Microsoft.VisualStudio.TextManager.Interop.IVsEnumIndependentViews ppEnum) => throw new NotImplementedException();
    }

    internal sealed partial class TextViewImpl
    {
        /// <summary>
        /// Each member throws NotImplementedException, whereas a Visual Studio text view tracks its
        /// caret, selection and scrolling and hands back its buffer and text.
        /// </summary>
        public int Initialize(Microsoft.VisualStudio.TextManager.Interop.IVsTextLines pBuffer, System.IntPtr hwndParent, uint InitFlags, Microsoft.VisualStudio.TextManager.Interop.INITVIEW[] pInitView) => throw new NotImplementedException();
        public int CloseView() => throw new NotImplementedException();
        public int GetCaretPos(out int piLine, out int piColumn) => throw new NotImplementedException();
        public int SetCaretPos(int iLine, int iColumn) => throw new NotImplementedException();
        public int GetSelectionSpan(Microsoft.VisualStudio.TextManager.Interop.TextSpan[] pSpan) => throw new NotImplementedException();
        public int GetSelection(out int piAnchorLine, out int piAnchorCol, out int piEndLine, out int piEndCol) => throw new NotImplementedException();
        public Microsoft.VisualStudio.TextManager.Interop.TextSelMode GetSelectionMode() => throw new NotImplementedException();
        public int SetSelectionMode(Microsoft.VisualStudio.TextManager.Interop.TextSelMode iSelMode) => throw new NotImplementedException();
        public int ClearSelection(int fMoveToAnchor) => throw new NotImplementedException();
        public int CenterLines(int iTopLine, int iCount) => throw new NotImplementedException();
        public int GetSelectedText(out string pbstrText) => throw new NotImplementedException();
        public int GetSelectionDataObject(out Microsoft.VisualStudio.OLE.Interop.IDataObject ppIDataObject) => throw new NotImplementedException();
        public int GetTextStream(int iTopLine, int iTopCol, int iBottomLine, int iBottomCol, out string pbstrText) => throw new NotImplementedException();
        public int GetBuffer(out Microsoft.VisualStudio.TextManager.Interop.IVsTextLines ppBuffer) => throw new NotImplementedException();
        public int SetBuffer(Microsoft.VisualStudio.TextManager.Interop.IVsTextLines pBuffer) => throw new NotImplementedException();
        public System.IntPtr GetWindowHandle() => throw new NotImplementedException();
        public int GetScrollInfo(int iBar, out int piMinUnit, out int piMaxUnit, out int piVisibleUnits, out int piFirstVisibleUnit) => throw new NotImplementedException();
        public int SetScrollPosition(int iBar, int iFirstVisibleUnit) => throw new NotImplementedException();
        public int AddCommandFilter(Microsoft.VisualStudio.OLE.Interop.IOleCommandTarget pNewCmdTarg, out Microsoft.VisualStudio.OLE.Interop.IOleCommandTarget ppNextCmdTarg) => throw new NotImplementedException();
        public int RemoveCommandFilter(Microsoft.VisualStudio.OLE.Interop.IOleCommandTarget pCmdTarg) => throw new NotImplementedException();
        public int UpdateCompletionStatus(Microsoft.VisualStudio.TextManager.Interop.IVsCompletionSet pCompSet, uint dwFlags) => throw new NotImplementedException();
        public int UpdateTipWindow(Microsoft.VisualStudio.TextManager.Interop.IVsTipWindow pTipWindow, uint dwFlags) => throw new NotImplementedException();
        public int GetWordExtent(int iLine, int iCol, uint dwFlags, Microsoft.VisualStudio.TextManager.Interop.TextSpan[] pSpan) => throw new NotImplementedException();
        public int RestrictViewRange(int iMinLine, int iMaxLine, Microsoft.VisualStudio.TextManager.Interop.IVsViewRangeClient pClient) => throw new NotImplementedException();
        public int ReplaceTextOnLine(int iLine, int iStartCol, int iCharsToReplace, string pszNewText, int iNewLen) => throw new NotImplementedException();
        public int GetLineAndColumn(int iPos, out int piLine, out int piIndex) => throw new NotImplementedException();
        public int GetNearestPosition(int iLine, int iCol, out int piPos, out int piVirtualSpaces) => throw new NotImplementedException();
        public int UpdateViewFrameCaption() => throw new NotImplementedException();
        public int CenterColumns(int iLine, int iLeftCol, int iColCount) => throw new NotImplementedException();
        public int EnsureSpanVisible(Microsoft.VisualStudio.TextManager.Interop.TextSpan span) => throw new NotImplementedException();
        public int PositionCaretForEditing(int iLine, int cIndentLevels) => throw new NotImplementedException();
        public int GetPointOfLineColumn(int iLine, int iCol, Microsoft.VisualStudio.OLE.Interop.POINT[] ppt) => throw new NotImplementedException();
        public int GetLineHeight(out int piLineHeight) => throw new NotImplementedException();
        public int HighlightMatchingBrace(uint dwFlags, uint cSpans, Microsoft.VisualStudio.TextManager.Interop.TextSpan[] rgBaseSpans) => throw new NotImplementedException();
        public int SendExplicitFocus() => throw new NotImplementedException();
        public int SetTopLine(int iBaseLine) => throw new NotImplementedException();
    }
}
