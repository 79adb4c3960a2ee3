using System.Windows;

namespace CsWpfApp
{
    public partial class App : Application
    {
    }
}
