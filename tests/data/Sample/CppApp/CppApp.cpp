#include <afxwin.h>
#include "resource.h"

class CSampleApp : public CWinApp
{
public:
    BOOL InitInstance() override
    {
        CString text;
        text.LoadString(IDS_HELLO);
        AfxMessageBox(text);
        return FALSE;
    }
};

CSampleApp theApp;
