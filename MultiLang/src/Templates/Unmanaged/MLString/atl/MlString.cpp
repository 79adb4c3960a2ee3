#include "MlString.h"

namespace MultiLang
{
  const wchar_t* SupportedCultures[] = { nullptr } ; //MLHIDE

  ATL::CString ml_string(int StringID, const ATL::CString& Text)
  {
    ATL::CString s;
    if (s.LoadString(StringID)) return s;
    return Text;
  }
}
