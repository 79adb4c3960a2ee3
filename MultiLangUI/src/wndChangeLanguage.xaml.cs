using System.Windows;

namespace MultiLangUI
{
    /// <summary>
    /// Dialog that replaces a project language by another language or country; the view model's
    /// commands close it.
    /// </summary>
    public partial class wndChangeLanguage : Window
    {
        public wndChangeLanguage(vmChangeLanguage vm)
        {
            InitializeComponent();
            vm.Wnd = this;
            this.DataContext = vm;
        }
    }
}
