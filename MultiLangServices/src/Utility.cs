/*
 * Supplies design-time helpers for property editing and notifications. CultureDisplayNameComparer
 * orders cultures by display name, and EnumDescConverter maps enum members to display text and
 * back, looking first at DisplayAttribute.Name, then DescriptionAttribute, then the field name; a
 * null or invariant culture uses raw member names instead. MediaColorEditor lets the WinForms
 * ColorEditor edit a WPF Color by converting ARGB channels in both directions. PopupService keeps
 * one shared instance whose bindable Title, Description, IsOpen and KeepOpen describe a
 * notification popup; ShowMessage logs the text, opens the popup and holds KeepOpen true until a
 * 500 ms timer clears it.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using Microsoft.CodeAnalysis;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using MultiLangBase;
using System.Drawing.Design;
using System.Globalization;
using System.Collections.Generic;
using MultiLang;

namespace MultiLangServices
{
    /// <summary>
    /// Sorts cultures by display name, ignoring case.
    /// </summary>
    public class CultureDisplayNameComparer :IComparer<CultureInfo>
    {
        public int Compare(CultureInfo x, CultureInfo y)
        {
            // CaseInsensitiveComparer.Default follows the current thread's culture, so for example
            // "english" sorts before "French". A null x or y throws when its DisplayName is read.
            return  CaseInsensitiveComparer.Default.Compare(x.DisplayName, y.DisplayName);
        }
    }

    /// <summary>
    /// Base class for localized enumeration value converter
    /// <example>
    /// For example:
    /// <code>
    /// [TypeConverterAttribute(typeof(EnumDescConverter))]
    /// public enum ABCDEnum
    /// {
    /// [Category("BBB"), DescriptionAttribute("AAA")]
    /// [Display("CCC")]
    /// A,
    /// B, C, D
    /// }
    /// </code>
    ///
    /// Base class for localized enumeration value converter is a helper class for String converter of enumeration properties in the .NET Framework PropertyGrid. In effect, converter can show <see cref="Enum"/> value as a transformed string.
    /// </example> 
    /// </summary>
    public class EnumDescConverter : EnumConverter
    {
        /// <summary>
        /// The enum type handed to the constructor; every lookup by name, description or field uses
        /// it.
        /// </summary>
        protected Type _val;
        public EnumDescConverter(Type type) : base(type)
        {
            _val = type;
        }


        /// <summary>
        /// Get the description for the enum value.
        /// </summary>
        /// <param name="value"></param>
        /// <returns>Returns <see cref="DescriptionAttribute.Description"/> if available, otherwise <see cref="FieldInfo.Name"/>.</returns>
        public string GetEnumDescription_FromValue(Enum value)
        {
            // A flags combination such as "A, B", or an undefined numeric value, gives a string
            // with no matching field, so fi is null and the raw ToString text is returned.
            FieldInfo fi = value.GetType().GetField(value.ToString());
            if (fi == null) return value.ToString();
            return GetEnumDescription_FromFieldInfo(fi);
        }

        /// <summary>
        /// Get the description for the enum value.
        /// </summary>
        /// <param name="name"></param>
        /// <returns>Returns <see cref="DescriptionAttribute.Description"/> if available, otherwise <see cref="FieldInfo.Name"/>.</returns>
        public string GetEnumDescription_FromName(string name)
        {
            // Unlike the value overload there is no null check, so name must be the exact,
            // case-sensitive name of a field of _val.
            FieldInfo fi = _val.GetField(name);
            return GetEnumDescription_FromFieldInfo(fi);
        }

        /// <summary>
        /// Fixed priority: a DisplayAttribute wins over a DescriptionAttribute, which wins over the
        /// bare field name; only the first attribute of each kind is read.
        /// </summary>
        private string GetEnumDescription_FromFieldInfo(FieldInfo fi)
        {
            object[] attr = fi.GetCustomAttributes(typeof(DisplayAttribute), false);

            if (attr.Length > 0)
            {
                return ((DisplayAttribute)attr[0]).Name;
            }

            attr = fi.GetCustomAttributes(typeof(DescriptionAttribute), false);

            if (attr.Length > 0)
            {
                return ((DescriptionAttribute)attr[0]).Description;
            }

            return fi.Name;
        }

        /// <summary>
        /// Walks fields in the order GetFields returns them and, for each, tries the display name,
        /// then the description, then the field name, using case-sensitive string equality; the
        /// first field matching any of the three wins. With the example enum, both "CCC" and "A"
        /// give A. When nothing matches, the result is a boxed int 0, not a value of the enum type.
        /// </summary>
        public object GetEnumValue_FromDescription(string description)
        {
            foreach (FieldInfo field in _val.GetFields())
            {
                object[] attr1 = field.GetCustomAttributes(typeof(DisplayAttribute), false);

                if (attr1.Length > 0 && ((DisplayAttribute)attr1[0]).Name == description)
                {
                    // For static enum members GetValue ignores its object argument, so passing
                    // field.Name does not affect the result.
                    return field.GetValue(field.Name);
                }

                object[] attr2 = field.GetCustomAttributes(typeof(DescriptionAttribute), false);

                if (attr2.Length > 0 && ((DescriptionAttribute)attr2[0]).Description == description)
                {
                    return field.GetValue(field.Name);
                }

                if (field.Name == description)
                {
                    return field.GetValue(field.Name);
                }
            }
            return 0;
        }
        /// <summary>
        /// Matches only the member name, case-sensitively, with the same boxed int 0 result on no
        /// match.
        /// </summary>
        public object GetEnumValue_FromName(string name)
        {
            foreach (FieldInfo field in _val.GetFields())
            {
                if (field.Name == name)
                {
                    return field.GetValue(field.Name);
                }
            }
            return 0;
        }

        /// <summary>
        /// Only conversion to string is handled here. A null or invariant culture gives the raw
        /// member name; otherwise a string is treated as a member name and an enum value is mapped
        /// to its display text. ConvertFrom reverses this, so text produced with a culture must be
        /// read back with a non-invariant culture.
        /// </summary>
        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string))
            {
                if (culture == null || culture == CultureInfo.InvariantCulture)
                {
                    return value.ToString();
                }
                string val = value as string;
                if (val != null)
                {
                    return GetEnumDescription_FromName(val);
                }
                Enum ev = value as Enum;
                if (ev != null)
                {
                    return GetEnumDescription_FromValue(ev);
                }
                return base.ConvertTo(context, culture, value, destinationType);
            }
            return base.ConvertTo(context, culture, value, destinationType);
        }
        /// <summary>
        /// The culture picks the reverse lookup: null or invariant expects raw member names, and
        /// any other culture expects display text, falling back to the member name. Non-string
        /// input goes to EnumConverter.
        /// </summary>
        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            string val = value as string;
            if (val != null)
            {
                if (culture == null || culture == CultureInfo.InvariantCulture)
                {
                    return GetEnumValue_FromName(val);
                }
                else
                {
                    return GetEnumValue_FromDescription(val);
                }
            }
            return base.ConvertFrom(context, culture, value);
        }

        /// <summary>
        /// Only members decorated with DisplayAttribute or DescriptionAttribute are offered, so in
        /// the example enum only A appears in the list and B, C and D do not.
        /// </summary>
        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            ArrayList objArray2 = new ArrayList();
            foreach (FieldInfo field in _val.GetFields())
            {
                object[] attr1 = field.GetCustomAttributes(typeof(DisplayAttribute), false);
                object[] attr2 = field.GetCustomAttributes(typeof(DescriptionAttribute), false);

                if (attr1.Length > 0 || attr2.Length > 0)
                {
                    objArray2.Add(field.GetValue(field.Name));
                }
            }

            return new StandardValuesCollection(objArray2);
        }
    }

    /// <summary>
    /// Adapts the WinForms ColorEditor to properties of type System.Windows.Media.Color.
    /// </summary>
    internal class MediaColorEditor : ColorEditor
    {
        /// <summary>
        /// True only while base.EditValue runs; paint calls made by the base editor in that window
        /// already carry a System.Drawing.Color and must not be converted again.
        /// </summary>
        bool _DrawingColorMode = false;
        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            // The value must be a boxed WPF Color, or the cast throws.
            System.Windows.Media.Color oldColor = (System.Windows.Media.Color)value;
            // Copies each channel as is, so alpha survives both ways; for example A=128, R=255,
            // G=0, B=0 comes back with the same four values.
            System.Drawing.Color newColor = System.Drawing.Color.FromArgb(oldColor.A, oldColor.R, oldColor.G, oldColor.B);
            _DrawingColorMode = true;
            newColor = (System.Drawing.Color)base.EditValue(context, provider, newColor);
            _DrawingColorMode = false;
            System.Windows.Media.Color result = System.Windows.Media.Color.FromArgb(newColor.A, newColor.R, newColor.G, newColor.B);
            return result;
        }

        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return base.GetEditStyle(context);
        }

        public override bool GetPaintValueSupported(ITypeDescriptorContext context)
        {
            // Always true, so the grid draws a colour swatch next to the value.
            return true;
        }

        public override void PaintValue(PaintValueEventArgs e)
        {
            if (_DrawingColorMode == true)
            {
                base.PaintValue(e);
                return;
            }
            
            // Outside an edit the grid passes the WPF colour, so it is converted and repackaged
            // with the same context, graphics and bounds before the base editor paints it.
            System.Windows.Media.Color oldColor = (System.Windows.Media.Color)e.Value;
            System.Drawing.Color newColor = System.Drawing.Color.FromArgb(oldColor.A, oldColor.R, oldColor.G, oldColor.B);
            PaintValueEventArgs newe = new PaintValueEventArgs(e.Context, newColor, e.Graphics, e.Bounds);
            base.PaintValue(newe);
        }
    }

    /// <summary>
    /// Bindable state for a notification popup; all four properties store their values through the
    /// base SetProperty.
    /// </summary>
    public class PopupService : BindableBase 
    {
        private string _title;
        public string Title
        {
            get
            {
                return _title;
            }

            set
            {
                SetProperty(ref _title, value);
            }
        }
            

        private string _description;
        public string Description
        {
            get
            {
                return _description;
            }

            set
            {
                SetProperty(ref _description, value);
            }
        }

        private bool _isOpen;
        public bool IsOpen
        {
            get
            {
                return _isOpen;
            }

            set
            {
                SetProperty(ref _isOpen, value);
            }
        }

        private bool _keepOpen;
        public bool KeepOpen
        {
            get 
            {
                return _keepOpen;
            }

            set
            {
                SetProperty(ref _keepOpen, value);
            }
        }


        /// <summary>
        /// Shared instance; InitService creates it on first call and returns the same one
        /// afterwards, while GetService returns null until InitService has run. The public
        /// constructor can still make separate instances that the static members never see.
        /// </summary>
        static PopupService _Service;
        public static PopupService InitService()
        {
            if (_Service == null)
            {
                _Service = new PopupService();
            }
            return _Service;
        }
        public static PopupService GetService()
        {
            return _Service;
        }

        /// <summary>
        /// Show messages in the notification popup, if the service has been initialized.
        /// </summary>
        /// <param name="titleParameter"></param>
        /// <param name="descriptionParameter"></param>
        public static void StaticShowMessage(string titleParameter, string descriptionParameter)
        {
            // Does nothing when InitService has not been called yet.
            _Service?.ShowMessage(titleParameter, descriptionParameter);
        }
        /// <summary>
        /// Show messages in the notification popup.
        /// </summary>
        /// <param name="titleParameter"></param>
        /// <param name="descriptionParameter"></param>
        public void ShowMessage(string titleParameter, string descriptionParameter)
        {
            // Logs the title with a prefix and the description as two separate entries before
            // updating the popup.
            var loggingService = LoggingService.GetService();
            loggingService.Log("Popup message: " + titleParameter);
            loggingService.Log(descriptionParameter);
            Title = titleParameter;
            Description = descriptionParameter;
            // This class sets IsOpen to true but never clears it itself; only KeepOpen is reset
            // later.
            IsOpen = true;
            KeepOpen = true;

            // Stopping before starting restarts the countdown, so repeated messages keep KeepOpen
            // true until 500 ms after the last one.
            _timer.Stop();
            _timer.Start();
        }

        private System.Windows.Threading.DispatcherTimer _timer;
        public PopupService()
        {
            // The parameterless DispatcherTimer binds to the dispatcher of the thread running the
            // constructor, and Tick runs on that thread.
            _timer = new System.Windows.Threading.DispatcherTimer();
            _timer.Interval = TimeSpan.FromMilliseconds(500);
            _timer.Tick += timer_Tick;
        }
        private void timer_Tick(object sender, EventArgs e)
        {
            // Stopping here makes the timer fire once per ShowMessage rather than every 500 ms.
            _timer.Stop();
            KeepOpen = false;
        }
    }

}
