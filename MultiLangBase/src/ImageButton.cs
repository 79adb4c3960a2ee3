using System.Windows.Controls;

namespace MultiLangBase
{
    /// <summary>
    /// The dialogs' command button (OK, Cancel ...): a WPF button whose content is its caption.
    /// </summary>
    public class ImageButton : Button
    {
    }
}
