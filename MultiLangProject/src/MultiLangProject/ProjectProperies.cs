using Microsoft.VisualStudio.Shell.Interop;

using MultiLangCommon;


namespace MultiLangProject
{
	/// <summary>
	/// Handler signature for a tracked project rename; receives that project's ProjectInfoEx.
	/// </summary>
	public delegate void ProcectInfoRenamed(ProjectInfoEx p);

	/// <summary>
	/// Handler signature for a project added to the cache; receives its ProjectInfoEx.
	/// </summary>
	public delegate void ProcectInfoAdded(ProjectInfoEx p);

	/// <summary>
	/// Handler signature for a project removed from the cache; receives its ProjectInfoEx.
	/// </summary>
	public delegate void ProcectInfoRemoved(ProjectInfoEx p);

	/// <summary>
	/// Handler signature for the cache being cleared or filled.
	/// </summary>
	public delegate void ProcectCacheInitialised();


}
