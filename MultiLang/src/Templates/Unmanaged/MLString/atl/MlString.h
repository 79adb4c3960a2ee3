// Multi-Language: ML_STRING(id, "text") gives the text of string ID id from the string table of the current
// resource module (the language's satellite DLL), the text written beside the ID when none is found.
#pragma once
#include <atlstr.h>

namespace MultiLang
{
  ATL::CString ml_string(int StringID, const ATL::CString& Text);
}

#define ML_STRING(id, text) MultiLang::ml_string(id, text)
