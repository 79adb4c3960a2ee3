using System.Windows.Forms;

namespace CsLib
{
    public partial class StatusControl : UserControl
    {
        public StatusControl()
        {
            InitializeComponent();
        }

        public void ShowError()
        {
            MessageBox.Show("The operation failed.", "Error");
            lblCaption.Text = Properties.Resources.ErrorText;
        }
    }
}
