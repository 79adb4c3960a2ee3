/*
 * Uses a Visual Studio service provider to get shell-level data for a DTE project: either a type
 * resolution service or the aggregate project type GUID string. Each method must run on the UI
 * thread, finds the project hierarchy by its unique name, and swallows any exception so that the
 * caller gets a default result.
 */
using System;
using System.ComponentModel.Design;
using System.Linq;
using Microsoft.VisualStudio;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Design;
using Microsoft.VisualStudio.Shell.Interop;
using EnvDTE;
using static MultiLangBase.ExtensionMethodsBase;

namespace MultiLangDteUtil
{
	public class VisualStudioSdkUtil
	{
		IServiceProvider _ServiceProvider;

		public VisualStudioSdkUtil(IServiceProvider serviceProvider)
		{

			_ServiceProvider = serviceProvider;
		}

		/// <summary>
		/// Get Type Resolvers from Project
		/// </summary>
		public ITypeResolutionService GetTypeResolver(Project DTEProject)
		{
			ThreadHelper.ThrowIfNotOnUIThread("VisualStudioSdkUtil.GetTypeResolver");
			ITypeResolutionService ret = null;
			try
			{
				IVsSolution solution =
					_ServiceProvider.GetService(typeof(SVsSolution)) as IVsSolution;
				DynamicTypeService dynamicTypeService = _ServiceProvider.GetService(
					typeof(DynamicTypeService)) as DynamicTypeService;
				if (solution != null && dynamicTypeService != null)
				{
					IVsHierarchy pHier = null;
					// The returned HRESULT is not checked, so on failure pHier may stay null and
					// is passed on unchanged.
					solution.GetProjectOfUniqueName(DTEProject.UniqueName, out pHier);

					ret = dynamicTypeService.GetTypeResolutionService(pHier);
				}
			}
			catch (Exception) { }
			return ret;
		}//GetTypeResolver

		/// <summary>
		/// Get Project Type Guids
		/// </summary>
		public string GetProjectTypeGuids(Project DTEProject)
		{
			ThreadHelper.ThrowIfNotOnUIThread("VisualStudioSdkUtil.GetProjectTypeGuids");
			// This is the fallback result: the project's own Kind, upper-cased, returned when the
			// lookup or the GUID query fails or throws.
			string result = DTEProject.Kind.ToUpper();
			try
			{
				IVsSolution solution =
						_ServiceProvider.GetService(typeof(SVsSolution)) as IVsSolution;
				if (solution != null)
				{
					IVsHierarchy hierarchy = null;
					int hr = solution.GetProjectOfUniqueName(DTEProject.UniqueName,
							 out hierarchy);
					string guids = null;

					// If the hierarchy is not an IVsAggregatableProject, this cast throws, and the
					// catch keeps the Kind fallback.
					if (hr == VSConstants.S_OK)
						hr = ((IVsAggregatableProject)hierarchy).GetAggregateProjectTypeGuids
								(out guids);

					if (hr == VSConstants.S_OK)
						result = guids.ToUpper();
				}
			}
			catch (Exception) { }
			return result;
		}//GetProjectTypeGuids
	}//class
}
