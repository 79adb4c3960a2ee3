/*
 * Pairs a display label with a selection category. ToString returns the label. The label is set
 * through SetProperty, while the category is fixed at construction and is read-only.
 */
using static MultiLangBase.ExtensionMethodsBase;

namespace MultiLangDteUtil
{
	public class ProjectInfoDummy : MultiLangBase.BindableBase
	{
		protected string _ProjectName;
		protected enumSelectionType _selectionType;

		public enum enumSelectionType
		{
			NoProject = 0, 
			SelectProjects = 1, 
			Unknown = 2
		}
		public string ProjectName
		{
			get
			{
				return _ProjectName;
			}

			set
			{
				this.SetProperty(ref _ProjectName, value);
			}
		}

		public enumSelectionType SelectionType
		{
			get
			{
				return _selectionType;
			}
		}


		public ProjectInfoDummy(enumSelectionType selectionType, string text)
		{
			_selectionType = selectionType;
			// Writes the field directly rather than through the ProjectName setter, so SetProperty
			// is not involved.
			_ProjectName = text;
		}

		public override string ToString()
		{
			return _ProjectName;
		}
	}
}
