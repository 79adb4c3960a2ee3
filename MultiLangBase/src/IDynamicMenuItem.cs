using System.Collections.ObjectModel;
using System.Windows.Input;

namespace MultiLangBase
{
    /// <summary>
    /// An entry of a menu built at run time: WPF menus bind to its header, children and command.
    /// </summary>
    public interface IDynamicMenuItem
    {
        string Header { get; }
        ObservableCollection<IDynamicMenuItem> Children { get; }
        ICommand Command { get; }
        bool IsChecked { get; set; }
        bool IsCheckable { get; }
    }
}
