using System;
using System.Collections;													//IEnumerator
using System.ComponentModel;												//TypeConverter, ...
using System.Globalization;													//CultureInfo
using System.Reflection;													//MemberInfo
using MultiLang;

namespace MultiLangServices
{
  /// <summary>
  /// Shows enum values by their ml_Description resource text; values without one fall back to the
  /// standard enum conversion.
  /// </summary>
  public class EnumDescConverter : EnumConverter
  {
    // simply passes the enum type to the base constructor
    public EnumDescConverter(Type cType) : base(cType) { }

    // overrides the ConvertTo method of EnumConverter
    public override object ConvertTo(ITypeDescriptorContext context,
      CultureInfo culture, object value, Type destType)
    {
      string sDisplay = "";

      // Only non-null enum values converted to string are translated; every other conversion goes
      // to the base converter.
      if ((value != null) && (value is Enum) && (destType == typeof(string)))
      {
        // default name
        sDisplay = Enum.GetName(EnumType, (Enum)value);

        // check attribute: could have multiple ml, but we only use one
        FieldInfo fi = EnumType.GetField(sDisplay);

        // Plain Description attributes are not read here, so those values show their member names
        // through the base converter.
        object[] attributes = fi.GetCustomAttributes(typeof(ml_DescriptionAttribute), false);

        if (attributes.Length > 0)
        {
          if (attributes[0] is ml_DescriptionAttribute ml)
          {
            string s = Generated.LM.Resources.Get(ml.Id);
            // A lookup that returns the failure text counts as missing, so the bug is logged and a
            // placeholder is shown instead.
            if (s != Resource1.Localisation_Failed)
              return s;

            // string not found - construct and return from options.cs
            MultiLang.LM.logBug($"_#Item GetEnumValue:{ml.Id} missing");

            // Placeholder is the column header plus the id, e.g. header "X" and id 14 give "X_14".
            return Options.Column0Header + "_" + ml.Id;
          }
        }
      }
      // in case of failure
      return base.ConvertTo(context, culture, value, destType);

    } // ConvertTo

  } // class
} // namespace
