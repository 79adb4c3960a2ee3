using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;

namespace MultiLangBase
{
    /// <summary>
    /// Shows a CultureInfo as its display name in the property grid and offers every culture,
    /// sorted by display name, as the only choices.
    /// </summary>
    public class CultureDisplayNameConverter : TypeConverter
    {
        public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
        {
            return destinationType == typeof(string) || base.CanConvertTo(context, destinationType);
        }

        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        /// <summary>
        /// Any value that is not a CultureInfo, null included, shows as "Not a CultureInfo".
        /// </summary>
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string))
            {
                CultureInfo ci = value as CultureInfo;
                return ci == null ? "Not a CultureInfo" : ci.DisplayName;
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }

        /// <summary>
        /// Takes a display name (what ConvertTo gives) or a culture name such as "en-US"; the first
        /// match wins, no match gives null.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            string s = value as string;
            if (s != null)
            {
                foreach (CultureInfo ci in CultureInfo.GetCultures(CultureTypes.AllCultures))
                {
                    if (ci.DisplayName == s || ci.Name == s)
                    {
                        return ci;
                    }
                }
                return null;
            }
            return base.ConvertFrom(context, culture, value);
        }

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            CultureInfo[] languages = CultureInfo.GetCultures(CultureTypes.AllCultures);
            Array.Sort(languages, (x, y) => CaseInsensitiveComparer.Default.Compare(x.DisplayName, y.DisplayName));
            return new StandardValuesCollection(languages);
        }
    }
}
