using System.Windows;

namespace MultiLangServices
{
	public partial class ExceptionView : Window
	{
		public ExceptionView()
		{
			InitializeComponent();
		}
	}
}
