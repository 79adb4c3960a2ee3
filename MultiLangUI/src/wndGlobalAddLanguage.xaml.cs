using System.Windows;

namespace MultiLangUI
{
    /// <summary>
    /// Dialog that picks a language for the global translation database; the view model's
    /// commands close it and refuse a language already there.
    /// </summary>
    public partial class wndGlobalAddLanguage : Window
    {
        public wndGlobalAddLanguage(vmGlobalAddLanguage vm)
        {
            InitializeComponent();
            vm.Wnd = this;
            this.DataContext = vm;
        }
    }
}
