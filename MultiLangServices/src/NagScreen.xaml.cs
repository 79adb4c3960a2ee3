using System.Diagnostics;
using System.Windows;
using System.Windows.Navigation;

namespace MultiLangServices
{
    /// <summary>
    /// The reminder an unlicensed copy shows when it reaches a trial limit; Continue closes it.
    /// </summary>
    public partial class NagScreen : Window
    {
        public NagScreen()
        {
            InitializeComponent();
        }

        private void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            Process.Start(new ProcessStartInfo(e.Uri.AbsoluteUri));
            e.Handled = true;
        }
    }
}
