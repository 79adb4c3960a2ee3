using System.ComponentModel;
using System.Windows;
using System.Windows.Markup;
using KeyGenMultiLanguage;
using MultiLangServices;

namespace MultiLang
{
    /// <summary>
    /// The text is looked up when the attribute object is built, which happens when reflection
    /// reads it (for example, in the property grid).
    /// </summary>
    class ma_DescriptionAttribute: DescriptionAttribute
    {
        /// <summary>
        /// With no HiddenSettings the culture is null, and ResourceManager then uses the current UI
        /// culture. An unknown name yields null text.
        /// </summary>
        public ma_DescriptionAttribute(string ResourceName):
                base(MultiLangServices.Properties.Resources.ResourceManager.GetString(ResourceName, MultiLangServices.SettingsService.HiddenSettings?.UiCulture))
        {
            
        }
    }

    class ma_DisplayNameAttribute: DisplayNameAttribute
    {
        public ma_DisplayNameAttribute(string ResourceName):
                base(MultiLangServices.Properties.Resources.ResourceManager.GetString(ResourceName, MultiLangServices.SettingsService.HiddenSettings?.UiCulture))
        {
            
        }
    }

    class ma_CategoryAttribute: CategoryAttribute
    {
        public ma_CategoryAttribute(string ResourceName):
                base(MultiLangServices.Properties.Resources.ResourceManager.GetString(ResourceName, MultiLangServices.SettingsService.HiddenSettings?.UiCulture))
        {
            
        }
    }

    /// <summary>
    /// Passes both the ID and the inline text to ml.ml_string, so the declaration carries its own
    /// text beside the ID.
    /// </summary>
    class ml_DescriptionAttribute: DescriptionAttribute
    {
        public ml_DescriptionAttribute(int StringID, string Text):
                            base(ml.ml_string(StringID, Text))
        {
            
        }
    }

    class ml_DisplayNameAttribute: DisplayNameAttribute
    {
        public ml_DisplayNameAttribute(int StringID, string Text):
                            base(ml.ml_string(StringID, Text))
        {
            
        }
    }

    class ml_CategoryAttribute: CategoryAttribute
    {
        public ml_CategoryAttribute(int StringID, string Text):
                            base(ml.ml_string(StringID, Text))
        {
            
        }
    }
}
