/*
 * A dialog that shows the trace buffer, bound to the object returned by
 * TraceBufferService.GetService().
 */
using System.Windows;
using MultiLangServices;

namespace MultiLanguage2019
{
	/// <summary>
	/// Interaction logic for TraceBufferView.xaml
	/// </summary>
	public partial class TraceBufferView : Window
    {
        public TraceBufferView()
        {
            InitializeComponent();
            DataContext = TraceBufferService.GetService();
        }
    }
}
