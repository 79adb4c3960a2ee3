namespace MultiLanguageMarkup {
	using System.Windows;
	using Sys = System.Runtime.CompilerServices;


	/// <summary>
	/// Attached property to hide actual problem XML attributes. Only for MultiLanguage use (not to be included in real application).
	/// </summary>
	static class Hide {

		public static HideOption GetOption(object obj)
			{
			// Ignores the element and always reports HideOption.node, so nothing is stored per
			// element.
			return HideOption.node;
			}

		public static void SetOption(object obj, HideOption value)
			{
			}
		}
	}
