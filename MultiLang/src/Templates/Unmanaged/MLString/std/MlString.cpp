#include "MlString.h"
#include <windows.h>

namespace MultiLang
{
  const wchar_t* SupportedCultures[] = { nullptr } ; //MLHIDE

  std::wstring ml_string(int StringID, const wchar_t* Text)
  {
    const wchar_t* s = nullptr;
    int n = LoadStringW(GetModuleHandleW(nullptr), StringID, (LPWSTR)&s, 0);
    if (n > 0) return std::wstring(s, n);
    return Text;
  }

  std::wstring ml_string(int StringID, const char* Text)
  {
    std::wstring w(MultiByteToWideChar(CP_ACP, 0, Text, -1, nullptr, 0), L'\0');
    MultiByteToWideChar(CP_ACP, 0, Text, -1, &w[0], (int)w.size());
    w.resize(w.size() - 1);
    return ml_string(StringID, w.c_str());
  }
}
