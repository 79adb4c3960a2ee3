using System.Collections.ObjectModel;
using System.Globalization;
using Windows.ApplicationModel.Resources;

namespace MultiLang
{
  /// <summary>
  /// Multi-Language (Windows Store apps): gives the text of a named resource of the app's Strings\[language]\Resources.resw
  /// in the current language; a resource "Page.Title" is read as ml.GetString("Page/Title").
  /// </summary>
  public class ml
  {
    public static string RootNamespace = ""; //MLHIDE
    public static string[] SupportedCultures = { }; //MLHIDE
    public static ObservableCollection<CultureInfo> SupportedCultureObjects = new ObservableCollection<CultureInfo> { }; //MLHIDE

    private static ResourceLoader Loader;

    public static string GetString(string ResourceName)
    {
      if (Loader == null)
        Loader = ResourceLoader.GetForCurrentView();
      return Loader.GetString(ResourceName);
    }
  }
}
