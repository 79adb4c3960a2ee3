using System.Globalization;
using System.Resources;
using System.Web;

namespace MultiLang
{
  /// <summary>
  /// Multi-Language: gives the text of a string ID in the current UI culture, read from the project's
  /// MultiLang.resx resources (key "_" and the ID); the text written beside the ID when none is found.
  /// ml_j1_string and ml_j2_string give it escaped for a JavaScript string in single or double quotes.
  /// </summary>
  public class ml
  {
    public static string RootNamespace = ""; //MLHIDE
    public static string[] SupportedCultures = { }; //MLHIDE

    private static ResourceManager ResMgr;

    public static string ml_string(int StringID, string Text)
    {
      if (ResMgr == null)
        ResMgr = new ResourceManager((RootNamespace == "" ? "" : RootNamespace + ".") + "MultiLang", typeof(ml).Assembly); //MLHIDE
      string s = null;
      try
      {
        s = ResMgr.GetString("_" + StringID.ToString(CultureInfo.InvariantCulture), CultureInfo.CurrentUICulture); //MLHIDE
      }
      catch (MissingManifestResourceException)
      {
      }
      return s ?? Text;
    }

    public static string ml_j1_string(int StringID, string Text)
    {
      return HttpUtility.JavaScriptStringEncode(ml_string(StringID, Text));
    }

    public static string ml_j2_string(int StringID, string Text)
    {
      return HttpUtility.JavaScriptStringEncode(ml_string(StringID, Text));
    }
  }
}
