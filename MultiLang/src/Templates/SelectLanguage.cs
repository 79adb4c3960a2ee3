#undef USE_PROJECT_MLRUNTIME
using System;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;

namespace MultiLang
{
  /// <summary>
  /// Multi-Language: lets the user pick the language of the user interface. LoadSettingsAndShow, called at
  /// start-up, shows it until a language has been chosen once, then sets the saved one. Shown again with
  /// ShowDialog, it switches the language while the program runs.
  /// </summary>
  public class SelectLanguage : Form
  {
    private static string[] SupportedCultures = { }; //MLHIDE

    private readonly ListBox lstLanguages = new ListBox();
    private readonly Button btOK = new Button();
    private readonly Button btCancel = new Button();

    private static string SettingsFile
    {
      get { return Path.Combine(Application.LocalUserAppDataPath, "SelectedLanguage.txt"); } //MLHIDE
    }

    public SelectLanguage()
    {
      Text = "Language"; //MLHIDE
      FormBorderStyle = FormBorderStyle.FixedDialog;
      StartPosition = FormStartPosition.CenterScreen;
      MinimizeBox = false;
      MaximizeBox = false;
      ClientSize = new System.Drawing.Size(260, 240);
      lstLanguages.SetBounds(8, 8, 244, 188);
      btOK.SetBounds(96, 204, 75, 26);
      btOK.Text = "OK"; //MLHIDE
      btOK.DialogResult = DialogResult.OK;
      btCancel.SetBounds(177, 204, 75, 26);
      btCancel.Text = "Cancel"; //MLHIDE
      btCancel.DialogResult = DialogResult.Cancel;
      AcceptButton = btOK;
      CancelButton = btCancel;
      Controls.AddRange(new Control[] { lstLanguages, btOK, btCancel });
      foreach (string Name in SupportedCultures)
        lstLanguages.Items.Add(new CultureInfo(Name).NativeName);
      lstLanguages.SelectedIndex = Array.IndexOf(SupportedCultures, CultureInfo.CurrentUICulture.Name);
      lstLanguages.DoubleClick += (s, e) => btOK.PerformClick();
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

    protected override void OnFormClosed(FormClosedEventArgs e)
    {
      base.OnFormClosed(e);
      if (DialogResult == DialogResult.OK && lstLanguages.SelectedIndex >= 0)
      {
        string Name = SupportedCultures[lstLanguages.SelectedIndex];
        File.WriteAllText(SettingsFile, Name);
        SetLanguage(Name);
      }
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
