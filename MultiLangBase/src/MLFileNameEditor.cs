using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace MultiLangBase
{
    /// <summary>
    /// Property-grid editor of the options' template file names: an open-file dialog for an
    /// existing file of any type. OK stores the chosen full path, Cancel keeps the value.
    /// </summary>
    public class MLFileNameEditor : FileNameEditor
    {
        protected override void InitializeDialog(OpenFileDialog openFileDialog)
        {
            base.InitializeDialog(openFileDialog);
            openFileDialog.Title = "Select a file";
            openFileDialog.Filter = "All files (*.*)|*.*";
            openFileDialog.CheckFileExists = true;
        }
    }
}
