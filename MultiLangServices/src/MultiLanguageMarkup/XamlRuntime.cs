using System.Globalization;
using System.Windows;
using System.Windows.Markup;

namespace MultiLanguageMarkup
{
    static class Hide
    {
        /// <summary>
        /// Get/Set pair in the attached-property naming pattern, so XAML can write Hide.Option. The
        /// setter stores nothing and the getter always returns HideOption.node.
        /// </summary>
        public static HideOption GetOption(object obj)
        {
            return HideOption.node;
        }
        public static void SetOption(object obj, HideOption value)
        {
        }
    }

    static class Design
    {
        /// <summary>
        /// Inherits flows the culture down to child elements. The default is null.
        /// </summary>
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
