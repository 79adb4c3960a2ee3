#undef USE_PROJECT_MLRUNTIME
using System;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows;

namespace MultiLang
{
  /// <summary>
  /// Multi-Language: lets the user pick the language of the user interface. LoadSettingsAndShow, called at
  /// start-up, shows it until a language has been chosen once, then sets the saved one. Shown again with
  /// ShowDialog, it switches the language while the program runs.
  /// </summary>
  public partial class SelectLanguage : Window
  {
    private static string[] SupportedCultures = { }; //MLHIDE

    private static string SettingsFile
    {
      get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetEntryAssembly().Location) + ".SelectedLanguage.txt"); } //MLHIDE
    }

    public SelectLanguage()
    {
      InitializeComponent();
      foreach (string Name in SupportedCultures)
        lstLanguages.Items.Add(new CultureInfo(Name).NativeName);
      lstLanguages.SelectedIndex = Array.IndexOf(SupportedCultures, CultureInfo.CurrentUICulture.Name);
    }

    /// <summary>Sets the saved language; asks for one first when none is saved yet.</summary>
    public void LoadSettingsAndShow()
    {
      string Saved = File.Exists(SettingsFile) ? File.ReadAllText(SettingsFile).Trim() : "";
      if (Array.IndexOf(SupportedCultures, Saved) >= 0)
        SetLanguage(Saved);
      else if (SupportedCultures.Length > 0)
        ShowDialog();
    }

    private void btOK_Click(object sender, RoutedEventArgs e)
    {
      if (lstLanguages.SelectedIndex >= 0)
      {
        string Name = SupportedCultures[lstLanguages.SelectedIndex];
        File.WriteAllText(SettingsFile, Name);
        SetLanguage(Name);
      }
      DialogResult = true;
    }

    private static void SetLanguage(string Name)
    {
      CultureInfo Culture = new CultureInfo(Name);
      Thread.CurrentThread.CurrentUICulture = Culture;
      CultureInfo.DefaultThreadCurrentUICulture = Culture;
#if USE_PROJECT_MLRUNTIME
      MLRuntime.MLRuntime.BroadcastLanguageChanged();
#endif
    }
  }
}
