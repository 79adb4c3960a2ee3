// Multi-Language: ML_STRING(id, "text") gives the text of string ID id in the current UI culture, read from the
// project's MultiLang.resx resources (key "_" and the ID); the text written beside the ID when none is found.
#pragma once

namespace MultiLang
{
  using namespace System;
  using namespace System::Globalization;
  using namespace System::Resources;

  public ref class ml
  {
  private: static String^ RootNamespace = "" ; //MLHIDE
  public: static array<String^>^ SupportedCultures = { } ; //MLHIDE
  private: static ResourceManager^ ResMgr;

  public:
    static String^ ml_string(int StringID, String^ Text)
    {
      if (ResMgr == nullptr)
        ResMgr = gcnew ResourceManager((RootNamespace == "" ? "" : RootNamespace + ".") + "MultiLang", ml::typeid->Assembly); //MLHIDE
      String^ s = nullptr;
      try
      {
        s = ResMgr->GetString("_" + StringID.ToString(CultureInfo::InvariantCulture), CultureInfo::CurrentUICulture); //MLHIDE
      }
      catch (MissingManifestResourceException^)
      {
      }
      return s == nullptr ? Text : s;
    }
  };
}

#define ML_STRING(id, text) MultiLang::ml::ml_string(id, text)
