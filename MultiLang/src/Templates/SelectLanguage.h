// Multi-Language: lets the user pick the language of the user interface. LoadSettingsAndShow, called at start-up, shows it
// until a language has been chosen once, then sets the saved one. Shown again with ShowDialog, it switches the language
// while the program runs.
#pragma once

namespace MultiLang
{
  using namespace System;
  using namespace System::Windows::Forms;

  public ref class SelectLanguage : public Form
  {
  private: static array<String^>^ SupportedCultures = { } ; //MLHIDE

  public:
    SelectLanguage();
    void LoadSettingsAndShow();

  protected:
    virtual void OnFormClosed(FormClosedEventArgs^ e) override;

  private:
    ListBox^ lstLanguages;
    static String^ SettingsFile();
    static void SetLanguage(String^ Name);
  };
}
