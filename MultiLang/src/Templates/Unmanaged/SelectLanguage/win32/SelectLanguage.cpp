#include "SelectLanguage.h"
#include "resource.h"
#include <string>

const wchar_t* SupportedCultures[] = { nullptr } ; //MLHIDE

static const wchar_t* SettingsKey = L"Software\\MultiLang\\SelectLanguage"; //MLHIDE

// The chosen language is kept per program (value name = the program's path).
static std::wstring ProgramPath()
{
  wchar_t Path[MAX_PATH];
  GetModuleFileNameW(nullptr, Path, MAX_PATH);
  return Path;
}

static void SetLanguage(const wchar_t* Name)
{
  SetThreadUILanguage(LANGIDFROMLCID(LocaleNameToLCID(Name, 0)));
}

static INT_PTR CALLBACK SelectLanguageProc(HWND hDlg, UINT Msg, WPARAM wParam, LPARAM)
{
  HWND List = GetDlgItem(hDlg, IDC_LANGUAGES);
  switch (Msg)
  {
  case WM_INITDIALOG:
    for (const wchar_t* Name : SupportedCultures)
    {
      if (Name == nullptr) continue;
      wchar_t Native[LOCALE_NAME_MAX_LENGTH * 4];
      if (GetLocaleInfoEx(Name, LOCALE_SNATIVEDISPLAYNAME, Native, _countof(Native)) == 0) wcscpy_s(Native, Name);
      LRESULT i = SendMessageW(List, LB_ADDSTRING, 0, (LPARAM)Native);
      SendMessageW(List, LB_SETITEMDATA, i, (LPARAM)Name);
    }
    return TRUE;
  case WM_COMMAND:
    if (LOWORD(wParam) == IDOK)
    {
      LRESULT i = SendMessageW(List, LB_GETCURSEL, 0, 0);
      if (i != LB_ERR)
      {
        const wchar_t* Name = (const wchar_t*)SendMessageW(List, LB_GETITEMDATA, i, 0);
        RegSetKeyValueW(HKEY_CURRENT_USER, SettingsKey, ProgramPath().c_str(), REG_SZ, Name, (DWORD)((wcslen(Name) + 1) * sizeof(wchar_t)));
        SetLanguage(Name);
      }
      EndDialog(hDlg, IDOK);
      return TRUE;
    }
    if (LOWORD(wParam) == IDCANCEL)
    {
      EndDialog(hDlg, IDCANCEL);
      return TRUE;
    }
    break;
  }
  return FALSE;
}

bool ShowSelectLanguage(HINSTANCE hInstance, HWND hParent)
{
  return DialogBoxParamW(hInstance, MAKEINTRESOURCEW(IDD_SELECTLANGUAGE), hParent, SelectLanguageProc, 0) == IDOK;
}

void LoadSettingsAndShow(HINSTANCE hInstance)
{
  wchar_t Saved[LOCALE_NAME_MAX_LENGTH] = L"";
  DWORD Size = sizeof(Saved);
  RegGetValueW(HKEY_CURRENT_USER, SettingsKey, ProgramPath().c_str(), RRF_RT_REG_SZ, nullptr, Saved, &Size);
  for (const wchar_t* Name : SupportedCultures)
  {
    if (Name != nullptr && wcscmp(Saved, Name) == 0)
    {
      SetLanguage(Name);
      return;
    }
  }
  ShowSelectLanguage(hInstance, nullptr);
}
