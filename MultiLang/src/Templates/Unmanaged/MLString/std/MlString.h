// Multi-Language: ML_STRING(id, "text") gives the text of string ID id from the string table of the program's resources
// in the current UI language, the text written beside the ID when none is found.
#pragma once
#include <string>

namespace MultiLang
{
  std::wstring ml_string(int StringID, const wchar_t* Text);
  std::wstring ml_string(int StringID, const char* Text);
}

#define ML_STRING(id, text) MultiLang::ml_string(id, text)
