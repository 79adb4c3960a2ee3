using System.Windows;

namespace MultiLangUI
{
    /// <summary>
    /// Dialog that picks a language to add to the projects; the view model's commands close it.
    /// </summary>
    public partial class wndAddLanguage : Window
    {
        public wndAddLanguage(vmLanguageViewModel vm)
        {
            InitializeComponent();
            vm.Wnd = this;
            this.DataContext = vm;
        }
    }
}
