/*
 * Code-behind for a WPF window that does nothing beyond loading its XAML content when constructed.
 */
using System.Windows;

namespace MultiLangServices
{
    /// <summary>
    /// Interaktionslogik für ExceptionView.xaml
    /// </summary>
    public partial class ExceptionView : Window
    {
        public ExceptionView()
        {
            InitializeComponent();
        }
    }
}
