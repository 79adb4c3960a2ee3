#define USE_PROJECT_MLRUNTIME 0
#include "SelectLanguage.h"

using namespace System::Globalization;
using namespace System::IO;
using namespace System::Threading;

namespace MultiLang
{
  SelectLanguage::SelectLanguage()
  {
    Text = "Language"; //MLHIDE
    FormBorderStyle = Windows::Forms::FormBorderStyle::FixedDialog;
    StartPosition = FormStartPosition::CenterScreen;
    MinimizeBox = false;
    MaximizeBox = false;
    ClientSize = Drawing::Size(260, 240);
    lstLanguages = gcnew ListBox();
    lstLanguages->SetBounds(8, 8, 244, 188);
    Button^ btOK = gcnew Button();
    btOK->SetBounds(96, 204, 75, 26);
    btOK->Text = "OK"; //MLHIDE
    btOK->DialogResult = Windows::Forms::DialogResult::OK;
    Button^ btCancel = gcnew Button();
    btCancel->SetBounds(177, 204, 75, 26);
    btCancel->Text = "Cancel"; //MLHIDE
    btCancel->DialogResult = Windows::Forms::DialogResult::Cancel;
    AcceptButton = btOK;
    CancelButton = btCancel;
    Controls->AddRange(gcnew array<Control^> { lstLanguages, btOK, btCancel });
    for each (String^ Name in SupportedCultures)
      lstLanguages->Items->Add((gcnew CultureInfo(Name))->NativeName);
    lstLanguages->SelectedIndex = Array::IndexOf(SupportedCultures, CultureInfo::CurrentUICulture->Name);
  }

  String^ SelectLanguage::SettingsFile()
  {
    return Path::Combine(Application::LocalUserAppDataPath, "SelectedLanguage.txt"); //MLHIDE
  }

  void SelectLanguage::LoadSettingsAndShow()
  {
    String^ Saved = File::Exists(SettingsFile()) ? File::ReadAllText(SettingsFile())->Trim() : "";
    if (Array::IndexOf(SupportedCultures, Saved) >= 0)
      SetLanguage(Saved);
    else if (SupportedCultures->Length > 0)
      ShowDialog();
  }

  void SelectLanguage::OnFormClosed(FormClosedEventArgs^ e)
  {
    Form::OnFormClosed(e);
    if (DialogResult == Windows::Forms::DialogResult::OK && lstLanguages->SelectedIndex >= 0)
    {
      String^ Name = SupportedCultures[lstLanguages->SelectedIndex];
      File::WriteAllText(SettingsFile(), Name);
      SetLanguage(Name);
    }
  }

  void SelectLanguage::SetLanguage(String^ Name)
  {
    CultureInfo^ Culture = gcnew CultureInfo(Name);
    Thread::CurrentThread->CurrentUICulture = Culture;
    CultureInfo::DefaultThreadCurrentUICulture = Culture;
#if USE_PROJECT_MLRUNTIME
    MLRuntime::MLRuntime::BroadcastLanguageChanged();
#endif
  }
}
