using System;
using System.Globalization;
using Windows.Globalization;
using Windows.UI.Xaml;
using Windows.UI.Xaml.Controls;
using Windows.UI.Xaml.Navigation;

namespace MultiLang
{
  /// <summary>
  /// What OnLaunched navigated to before the language selection: the app's start page and its arguments.
  /// </summary>
  public class SelectLanguageParameters
  {
    public Type MainPageType { get; set; }
    public object Arguments { get; set; }
  }

  /// <summary>
  /// Multi-Language (Windows Store apps): the page OnLaunched navigates to first. Until a language has been chosen once,
  /// it lets the user pick the language of the user interface (kept as the app's primary language override), then shows
  /// the app's start page.
  /// </summary>
  public sealed partial class SelectLanguage : Page
  {
    private static string[] SupportedCultures = { }; //MLHIDE

    private SelectLanguageParameters Parameters;

    public SelectLanguage()
    {
      InitializeComponent();
      foreach (string Name in SupportedCultures)
        lstLanguages.Items.Add(new CultureInfo(Name).NativeName);
      lstLanguages.SelectedIndex = Array.IndexOf(SupportedCultures, ApplicationLanguages.PrimaryLanguageOverride);
    }

    protected override void OnNavigatedTo(NavigationEventArgs e)
    {
      Parameters = (SelectLanguageParameters)e.Parameter;
      if (Array.IndexOf(SupportedCultures, ApplicationLanguages.PrimaryLanguageOverride) >= 0 || SupportedCultures.Length == 0)
        ShowMainPage();
    }

    private void btOK_Click(object sender, RoutedEventArgs e)
    {
      if (lstLanguages.SelectedIndex >= 0)
        ApplicationLanguages.PrimaryLanguageOverride = SupportedCultures[lstLanguages.SelectedIndex];
      ShowMainPage();
    }

    private void ShowMainPage()
    {
      Frame.Navigate(Parameters.MainPageType, Parameters.Arguments);
    }
  }
}
