// Multi-Language: lets the user pick the language of the user interface (dialog IDD_SELECTLANGUAGE). LoadSettingsAndShow,
// called at the start of InitInstance, shows it until a language has been chosen once, then sets the saved one. Shown
// again with DoModal, it switches the language while the program runs.
#pragma once
#include <afxwin.h>

class CSelectLanguage : public CDialog
{
public:
  CSelectLanguage(CWnd* pParent = nullptr);
  void LoadSettingsAndShow();

protected:
  virtual BOOL OnInitDialog();
  virtual void OnOK();
};
