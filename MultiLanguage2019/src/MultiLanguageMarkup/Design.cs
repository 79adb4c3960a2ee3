/*
 * Declares an inheritable attached Culture property of type CultureInfo, read and written through
 * the static Get/Set pair, for WPF elements.
 */
namespace MultiLanguageMarkup {
	using System.Windows;
	using Sys = System.Runtime.CompilerServices;
	using System.Globalization;


	static class Design {

		public static CultureInfo GetCulture(DependencyObject obj)
			{
			return (CultureInfo) obj.GetValue(CultureProperty);
			}

		public static void SetCulture(DependencyObject obj, CultureInfo value)
			{
			obj.SetValue(CultureProperty, value);
			}

		/// <summary>
		/// Default is null, so GetCulture returns null unless this element or an ancestor set a
		/// culture.
		/// </summary>
		public static readonly DependencyProperty CultureProperty = DependencyProperty.RegisterAttached(
			"Culture", typeof(CultureInfo), typeof(Design), new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.Inherits));

		}
	}
