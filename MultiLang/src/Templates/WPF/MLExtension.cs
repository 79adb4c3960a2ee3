//MLHIDEFILE
#undef USE_PROJECT_MLRUNTIME
using System;
using System.Globalization;
using System.Resources;
using System.Windows;
using System.Windows.Markup;

namespace MultiLanguageMarkup
{
  /// <summary>
  /// Multi-Language: {m:Lang Name} in XAML gives the named resource Name of the project's Resources.resx in the
  /// current UI culture, the name itself when none is found. With the project's runtime library it follows each
  /// language change.
  /// </summary>
  public class LangExtension : MarkupExtension
  {
    public const int ML_EXTENSION_VERSION = 5;
    public static string RootNamespace = "";

    private static ResourceManager ResMgr;

    public LangExtension(string name)
    {
      Name = name;
    }

    [ConstructorArgument("name")]
    public string Name { get; set; }

    public static string GetText(string Name)
    {
      if (ResMgr == null)
        ResMgr = new ResourceManager((RootNamespace == "" ? "" : RootNamespace + ".") + "Properties.Resources", typeof(LangExtension).Assembly);
      string s = null;
      try
      {
        s = ResMgr.GetString(Name, CultureInfo.CurrentUICulture);
      }
      catch (MissingManifestResourceException)
      {
      }
      return s ?? Name;
    }

    public override object ProvideValue(IServiceProvider serviceProvider)
    {
#if USE_PROJECT_MLRUNTIME
      var target = serviceProvider.GetService(typeof(IProvideValueTarget)) as IProvideValueTarget;
      var obj = target?.TargetObject as DependencyObject;
      var prop = target?.TargetProperty as DependencyProperty;
      if (obj != null && prop != null)
      {
        string name = Name;
        MLRuntime.MLRuntime.LanguageChanged += () => obj.SetValue(prop, GetText(name));
      }
#endif
      return GetText(Name);
    }
  }

  /// <summary>What the tool leaves out of localization: the element (node), it and its children (tree), or nothing.</summary>
  public enum HideOption
  {
    node = 0,
    tree,
    none
  }

  /// <summary>m:Hide.Option: read by the tool from the XAML; nothing at run time.</summary>
  public static class Hide
  {
    public static HideOption GetOption(object obj)
    {
      return HideOption.node;
    }

    public static void SetOption(object obj, HideOption value)
    {
    }
  }

  /// <summary>m:Design.Culture: the culture the tool shows the window in; inherited by the children.</summary>
  public static class Design
  {
    public static readonly DependencyProperty CultureProperty =
      DependencyProperty.RegisterAttached("Culture", typeof(CultureInfo), typeof(Design),
        new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.Inherits));

    public static CultureInfo GetCulture(DependencyObject obj)
    {
      return (CultureInfo)obj.GetValue(CultureProperty);
    }

    public static void SetCulture(DependencyObject obj, CultureInfo value)
    {
      obj.SetValue(CultureProperty, value);
    }
  }
}
