using Microsoft.VisualStudio.Shell.Interop;

using MultiLangCommon;


namespace MultiLangProject
{
	/// <summary>
	/// Handler signature for a tracked project rename; receives that project's ProjectInfoEx.
	/// </summary>
	public delegate void ProcectInfoRenamed(ProjectInfoEx p);


}
