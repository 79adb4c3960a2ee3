using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Design;
using Microsoft.VisualStudio.Shell.Interop;
using EnvDTE;
using static MultiLangBase.ExtensionMethodsBase;
using MultiLangCommon;
using VSLangProj;
using System.ComponentModel.Design;

namespace MultiLangDteUtil
{
    public class ProjectUtil
    {
		/// <summary>
		/// Returns the lower-case extension including the dot, or an empty string for a null item
		/// or a name without extension.
		/// </summary>
		public static string DotExtension(ProjectItem Pit)
		{
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.DotExtension");
			if (Pit == null)
				return string.Empty;

			return  Path.GetExtension(Pit.Name).ToLower();
        }

		/// <summary>
		/// Query the <see cref="MultiLangCommon.enumProgrammingLanguage">enum </see> of given 
		/// <see cref="ProjectItem"/> depending on file extension.
		/// </summary>
		/// <param name="Pit"><see cref="ProjectItem"/> to test for Programming language</param>
		/// <param name="Lang">falls through</param>
		/// <returns>True if project item has known source extension and enum fills in accordingly
		/// otherwise false and enum stays unchanged.</returns>
		public static bool ComputerLanguage(ProjectItem Pit, ref enumProgrammingLanguage Lang)
		{
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.ComputerLanguage");
			switch (DotExtension(Pit).ToLower())
			{
				case (".vb" ):
					Lang = enumProgrammingLanguage.clVisualBasic;
					return true;
				case (".cs" ):
					Lang = enumProgrammingLanguage.clCSharp;
					return true;
				case (".c"):
				case (".cpp"):
				case (".h"):
				case (".hpp"):
					Lang = enumProgrammingLanguage.clCpp;
					return true;
				default:
					return false;
			}
		}

		/// <summary>
		/// Recursive function determines the <see cref="enumProgrammingLanguage"/> of the first
		/// project item with a known source extension.
		/// Expected usage Project.ProjectItems 
		/// </summary>
		/// <param name="Pits"><see cref="EnvDTE.Project"/> to look into</param>
		/// <param name="Lang">Resulting <see cref="MultiLangCommon.enumProgrammingLanguage"/>
		/// </param>
		/// <returns>True if a language was found otherwise False</returns>
		public static bool FindProjectItemWithLanguage(
				ProjectItems Pits, ref enumProgrammingLanguage Lang)
        {
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.FindProjectItemWithLanguage");
			foreach (ProjectItem item in Pits)
			{
				if (item != null)
				{
					if (ComputerLanguage(item, ref Lang))
						return true;
					if (item.ProjectItems != null && item.ProjectItems.Count > 0)
						if (FindProjectItemWithLanguage(item.ProjectItems, ref Lang))
							return true;
				}
			}
			return false; // do not stack on
        }

		/// <summary>
		/// Function searchs solution or solutionfolder recursive for a project with the given file name.
		/// Expected usage Env.Solutio | Project(SolutionFolder).ProjectItems 
		/// </summary>
		/// <param name="solution"><see cref="Solution"/> to look into</param>
		/// <param name="projectFile">File name to find</param>
		public static Project FindProjectInSolution(Solution solution, string projectFile)
		{
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.FindProjectInSolution");
			// The kind compared below is the solution-folder kind; folders are walked recursively,
			// while every other project is matched by exact, case-sensitive FullName.
			foreach (Project project in solution.Projects)
			{
				if (project.Kind.ToUpper() == "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}")
				{
					Project project2 = FindProjectInSolutionFolder(project, projectFile);
					if (project2 != null)
						return project2;
				}
				else
				{
					if (project.FullName == projectFile)
						return project;
				}
			}
			return null;
		}

		/// <summary>
		///  Search recursive for File in given <see cref="EnvDTE.Project"/> folder.
		/// </summary>
		/// <param name="Folder"><see cref="EnvDTE.Project"/> folder to look into</param>
		/// <param name="projectFile">File name to find</param>
		/// <returns>Found <see cref="EnvDTE.Project"/> or null if fails</returns>
		private static Project FindProjectInSolutionFolder(Project Folder, string projectFile)
		{
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.FindProjectInSolutionFolder");
			foreach (ProjectItem proItem in Folder.ProjectItems)
			{
				Project project = proItem.SubProject;
				if (project != null)
				{
					if (project.Kind.ToUpper() == "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}")
					{
						Project project2 =
							FindProjectInSolutionFolder(project, projectFile);
						if (project2 != null)
							return project2;
					}
					else
					{
						if (project.FullName == projectFile)
							return project;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Search for given File recursive in members of given Folder with the given name.
		/// </summary>
		/// <param name="Pits"><see cref="ProjectItems"/> to look into</param>
		/// <param name="FileName">File name to find</param>
		/// <returns>Found <see cref="ProjectItem"/> or null if fails</returns>
		public static ProjectItem FindProjectItemRecursive(ProjectItems Pits, string FileName)
        {
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.FindProjectItemRecursive");
            ProjectItem PrItm;

			try	{
				PrItm = Pits.Item(FileName);
			} catch
			{
				PrItm = null;
			}

            if (PrItm == null)
            {
				foreach (ProjectItem pit in Pits)
				{
					if (pit != null)
					{
						// Only items of the physical-file kind match, compared ignoring case;
						// anything else with children is searched further.
						if ((pit.Kind == "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}") &&
							 String.Compare(pit.Name, FileName, true) == 0)
						{
							PrItm = pit;
							break;
						}
						else if ((pit.ProjectItems != null) && (pit.ProjectItems.Count > 0))
						{
							PrItm = FindProjectItemRecursive(pit.ProjectItems, FileName);
							if (PrItm != null)
								break;
						}
					}
				}
			}
            return PrItm;
        }//FindProjectItemRecursive

		/// <summary>
		/// Search for First project item that ends with given parameter.
		/// </summary>
		/// <param name="Pits"><see cref="EnvDTE.Project"/> folder to look into</param>
		/// <param name="EndsWith_1">Search pattern</param>
		/// <param name="EndsWith_2">Optional second search pattern</param>
		/// <returns>File name if found or null if fails.</returns>
		public static async Task<string> FindProjectItemEndsWithRecursiveAsync(
			ProjectItems Pits, string EndsWith_1,string EndsWith_2 = null)
		{
			await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
			string ret = null;
			foreach (ProjectItem pit in Pits)
			{
				if (pit != null)
				{
					// Lower-casing is redundant with the ignore-case comparison; EndsWith_2 is
					// tested only when it has content.
					if (pit.Name.ToLower().EndsWith(EndsWith_1,
						StringComparison.InvariantCultureIgnoreCase) ||
						(EndsWith_2.HasRealContent() &&
						pit.Name.ToLower().EndsWith(EndsWith_2,
							StringComparison.InvariantCultureIgnoreCase)))
					{
						// A name match alone is not enough: the first file name must exist on
						// disk, otherwise the search carries on into the item's children.
						string fn = pit.FileNames[0];
						if (File.Exists(fn))
						{
							ret = fn;
							break;
						}
					}
					if (pit.ProjectItems != null && pit.ProjectItems.Count > 0)
					{
						// A failed child search resets ret to null, so a later sibling can still
						// match.
						ret = await FindProjectItemEndsWithRecursiveAsync(
							pit.ProjectItems, EndsWith_1, EndsWith_2);
						if (ret != null)
							break;
					}
				}
			}
			return ret;
		}

		/// <summary>
		/// Search for First project item that ends with given parameter.
		/// </summary>
		/// <param name="Pits"><see cref="EnvDTE.Project"/> folder to look into</param>
		/// <param name="EndsWith_1">Search pattern</param>
		/// <param name="EndsWith_2">Optional second search pattern</param>
		/// <returns>Found <see cref="ProjectItem"/> or null if fails.</returns>
		public static ProjectItem FindProjectItemEndsWithRecursive2(
			ProjectItems Pits, string EndsWith_1,string EndsWith_2 = null)
		{
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.FindProjectItemEndsWithRecursive");
			ProjectItem ret = null;
			foreach (ProjectItem pit in Pits)
			{
				if (pit != null)
				{
					if (pit.Name.ToLower().EndsWith(EndsWith_1,
						StringComparison.InvariantCultureIgnoreCase) ||
						(EndsWith_2.HasRealContent() &&
						pit.Name.ToLower().EndsWith(EndsWith_2,
							StringComparison.InvariantCultureIgnoreCase)))
					{
						if(File.Exists(pit.FileNames[0]))
						{
							ret = pit;
							break;
						}
					}
					if (pit.ProjectItems != null && pit.ProjectItems.Count > 0)
					{
						ret = FindProjectItemEndsWithRecursive2(pit.ProjectItems,
							EndsWith_1, EndsWith_2);
						if (ret != null)
							break;
					}
				}
			}
			return ret;
		}

		/// <summary>
		/// Check user items for project. For Example settings.xml
		/// </summary>
		/// <param name="sln">Solution with projects</param>
		/// <param name="EndsWith">User item name to search</param>
		/// <returns>Item full name or null</returns>
		public static async Task<string> FindSolutionItemEndsWithAsync(Solution sln, string EndsWith)
        {
			await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
			return FindSolutionItemEndsWith(sln, EndsWith);
        }

		/// <summary>
		/// Check user items for project. For Example settings.xml
		/// </summary>
		/// <param name="sln">Solution with projects</param>
		/// <param name="EndsWith">User item name to search</param>
		/// <returns>Item full name or null</returns>
		public static string FindSolutionItemEndsWith(Solution sln, string EndsWith)
        {
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.FindSolutionItemEndsWith");
			string result = null;
			foreach (Project proj in sln.Projects)
			{
				// Only the solution folder whose UniqueName begins with "Solution Items" is
				// searched, and only its top level.
				if (proj.Kind.ToUpper() == "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" &&
					proj.UniqueName.StartsWith("Solution Items",
						StringComparison.InvariantCultureIgnoreCase))
				{
					foreach (ProjectItem itm in proj.ProjectItems)
                    {
						// Only the item name is lowered, so EndsWith must be given in lower case
						// to match.
						if (itm.Name.ToLower().EndsWith(EndsWith))
						{
							// FileNames on a DTE item is indexed from 1 here, unlike the lookups
							// above that use index 0.
							result = itm.FileNames[1];
							if (File.Exists(result))
								break;
							// Reset so a name match whose file is missing does not leak out as the
							// result.
							result = null;
						}
                    }
					
					if (!string.IsNullOrEmpty(result))
						break;
				}
			}
			return result;
        }

		/// <summary>
		/// Adds a new file to the project
		/// </summary>
		/// <param name="Pits">Projects <see cref="ProjectItems"/> collection</param>
		/// <param name="ProjectDirectory">projects base directory</param>
		/// <param name="FileName">fully qualified filename e.g. from <see cref="ProjectItem.FileNames"/></param>
		/// <returns>The added / found <see cref="ProjectItem"/> or <see langword="null"/></returns>
		public static ProjectItem AddProjectItem(
			ProjectItems Pits, string ProjectDirectory, string FileName)
		{
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.AddProjectItem");
			// Files outside ProjectDirectory are never added; the method returns null for them.
			if (FileName.StartsWith(ProjectDirectory, StringComparison.OrdinalIgnoreCase))
			{
				// Skips the separator when the directory has no trailing backslash, e.g. "C:\P"
				// plus "C:\P\A\b.cs" leaves "A\b.cs", split into "A" and "b.cs".
				int offset = ProjectDirectory.Length;
				if (!ProjectDirectory.EndsWith("\\"))
					offset++;
				string[] path_onlY = FileName.Substring(offset).Split('\\');
				string filenameOnly = path_onlY.Last();
				//check/create folders
				for (int i = 0; i < path_onlY.Length - 1; i++)
				{
					ProjectItem pi = null;
					foreach (ProjectItem item in Pits)
					{
						if (item.Kind == "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" &&
							string.Equals(item.Name, path_onlY[i],
							StringComparison.OrdinalIgnoreCase))
						{
							pi = item;
							break;
						}
					}
					if (pi == null)
						pi = Pits.AddFolder(path_onlY[i], "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}");
					Pits = pi.ProjectItems;
				}
				ProjectItem pi2 = null;
				foreach (ProjectItem item in Pits)
				{
					// An already present file item is returned as is, so repeated calls do not add
					// a duplicate.
					if (item.Kind == "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}" &&
						string.Equals(item.Name, filenameOnly,
						StringComparison.OrdinalIgnoreCase))
					{
						pi2 = item;
						break;
					}
				}
				if (pi2 == null)
					pi2 = Pits.AddFromFile(FileName);
				return pi2;
			}
			return null;
		}//AddProjectItem

		/// <summary>
		/// Examines Project and detects singel sided references to given shared project.
		/// </summary>
		/// <param name="Proj"><see cref="Project"/> to check for references</param>
		/// <param name="TargetSharedProject">Shared <see cref="Project"/> to check for
		/// references to</param>
		/// <returns><see cref="Project"/> that holds single file reference or null
		/// if no reference could be found.</returns>
		public static Project CheckForReferenceToSharedProject(Project Proj,
			Project TargetSharedProject)
		{
			ThreadHelper.ThrowIfNotOnUIThread("ProjectUtil.CheckForReferenceToSharedProject");
			Project fp = null;
			// Only the three project kinds listed have their references inspected; a solution
			// folder is searched recursively, and any other kind yields null.
			switch (Proj.Kind.ToUpper())
			{
				case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}":
				case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}":
				case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}":  // better to be save
					// The cast result is checked for null, since not every one of these kinds
					// exposes a VSProject.
					VSProject vsproj = Proj.Object as VSProject;
					if (vsproj != null)
					foreach (Reference proref in vsproj.References)
					{
						// Reference equality against the shared project object; the name match and
						// the "Windows" reference below also count as hits.
						if (proref.SourceProject == TargetSharedProject)
						{
							// yes we compare with object
							fp = Proj;
							break;
						}
						if (proref.Name == TargetSharedProject.Name)
						{
							fp = Proj;
							break;
						}
						if (proref.Name.EqualsNoCase("Windows"))
						{
							fp = Proj;
							break;
						}
					}
					break;
				case "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}":
					foreach (ProjectItem item in Proj.ProjectItems)
                    {
						if (item.SubProject != null && item.SubProject != null)
                        {
							fp = CheckForReferenceToSharedProject(item.SubProject,
								TargetSharedProject);
							if (fp != null)
								break;
						}
                    }
					break;
			}//switch
			return fp;
		}//CheckForReferenceToSharedProject

	}//class
}
