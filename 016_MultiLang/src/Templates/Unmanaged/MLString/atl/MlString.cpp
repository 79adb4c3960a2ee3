#include "MlString.h"

namespace MultiLang
{
  const wchar_t* SupportedCultures[] = { nullptr } ;

  ATL::CString ml_string(int StringID, const wchar_t* Text)
  {
    ATL::CString s;
    if (s.LoadString(StringID)) return s;
    return Text;
  }
}
