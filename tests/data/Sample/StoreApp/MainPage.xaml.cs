using Windows.UI.Xaml.Controls;

namespace StoreApp
{
    public sealed partial class MainPage : Page
    {
        public MainPage()
        {
            this.InitializeComponent();
        }

        public string Greeting()
        {
            return "Welcome to the store";
        }
    }
}
