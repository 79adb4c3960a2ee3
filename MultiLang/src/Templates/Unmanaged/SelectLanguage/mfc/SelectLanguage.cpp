#include "SelectLanguage.h"
#include "resource.h"

const wchar_t* SupportedCultures[] = { nullptr } ; //MLHIDE

// The resources of a language come from the satellite DLL <program>_<language>.dll beside the program where one
// exists, else from the program's own resources in that language.
static void SetLanguage(const CString& Name)
{
  wchar_t Path[MAX_PATH];
  GetModuleFileNameW(nullptr, Path, MAX_PATH);
  CString Dll(Path);
  Dll = Dll.Left(Dll.ReverseFind(L'.')) + L"_" + Name + L".dll"; //MLHIDE
  HINSTANCE Res = LoadLibraryExW(Dll, nullptr, LOAD_LIBRARY_AS_DATAFILE);
  AfxSetResourceHandle(Res != nullptr ? Res : AfxGetInstanceHandle());
  SetThreadUILanguage(LANGIDFROMLCID(LocaleNameToLCID(Name, 0)));
}

CSelectLanguage::CSelectLanguage(CWnd* pParent) : CDialog(IDD_SELECTLANGUAGE, pParent)
{
}

void CSelectLanguage::LoadSettingsAndShow()
{
  CString Saved = AfxGetApp()->GetProfileString(L"MultiLang", L"Language"); //MLHIDE
  for (const wchar_t* Name : SupportedCultures)
  {
    if (Name != nullptr && Saved == Name)
    {
      SetLanguage(Saved);
      return;
    }
  }
  DoModal();
}

BOOL CSelectLanguage::OnInitDialog()
{
  CDialog::OnInitDialog();
  CListBox* List = (CListBox*)GetDlgItem(IDC_LANGUAGES);
  for (const wchar_t* Name : SupportedCultures)
  {
    if (Name == nullptr) continue;
    wchar_t Native[LOCALE_NAME_MAX_LENGTH * 4];
    if (GetLocaleInfoEx(Name, LOCALE_SNATIVEDISPLAYNAME, Native, _countof(Native)) == 0) wcscpy_s(Native, Name);
    List->SetItemDataPtr(List->AddString(Native), (void*)Name);
  }
  return TRUE;
}

void CSelectLanguage::OnOK()
{
  CListBox* List = (CListBox*)GetDlgItem(IDC_LANGUAGES);
  if (List->GetCurSel() != LB_ERR)
  {
    CString Name = (const wchar_t*)List->GetItemDataPtr(List->GetCurSel());
    AfxGetApp()->WriteProfileString(L"MultiLang", L"Language", Name); //MLHIDE
    SetLanguage(Name);
  }
  CDialog::OnOK();
}
