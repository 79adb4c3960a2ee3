/*
 * Window that creates its own view model as the data context, starts clicked hyperlinks as
 * processes and closes itself from its close button.
 */
using System.Diagnostics;
using System.Windows;
using System.Windows.Navigation;

namespace MultiLangServices
{
    /// <summary>
    /// Interaktionslogik für LicenseEditorView.xaml
    /// </summary>
    public partial class LicenseEditorView : Window
    {
        public LicenseEditorView()
        {
            InitializeComponent();
            this.DataContext = new LicenseEditorViewModel();
        }

        private void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            // Starts the link's absolute URI as a process. Marking the event handled stops any
            // further handling of that navigation.
            Process.Start(new ProcessStartInfo(e.Uri.AbsoluteUri));
            e.Handled = true;
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            this.Close();
        }

    }
}
