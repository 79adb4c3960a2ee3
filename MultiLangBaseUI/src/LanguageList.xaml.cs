/*
 * Provides a WPF control that shows system cultures in a grid and keeps a two-way bindable
 * SelectedCulture. The constructor, and any later change to OnlyNeutral or ShowCustom, rebuilds
 * CultureList from CultureInfo.GetCultures and then asks the grid to sort by its first column. A
 * new InternalCulture, whether from the grid or from QuickSearch, is copied into SelectedCulture
 * by its change callback, and a grid selection change scrolls the selected row into view. The
 * display flags such as ShowNativeName are only stored and have no change callbacks.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;

namespace MultiLangBaseUI
{
    /// <summary>
    /// Language selector usercontrol
    /// </summary>
    public partial class LanguageList
    {
        /// <summary>
        /// Currently selected culture
        /// </summary>
        public static readonly DependencyProperty SelectedCultureProperty
            = DependencyProperty.Register("SelectedCulture", typeof (CultureInfo), typeof (LanguageList),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                    OnSelectedCultureChanged));
        /// <summary>
        /// Nothing in this class reacts to a new value, because its registered callback is empty,
        /// so setting it from outside leaves InternalCulture and the grid selection as they were.
        /// </summary>
        public CultureInfo SelectedCulture
        {
            get { return (CultureInfo)GetValue(SelectedCultureProperty); }
            set { SetValue(SelectedCultureProperty, value); }
        }

        /// <summary>
        /// Registered with no metadata, so its default is null and no callback runs;
        /// OnlyNeutralChanged replaces the whole list rather than editing it in place.
        /// </summary>
        public static readonly DependencyProperty CultureListProperty =
            DependencyProperty.Register("CultureList", typeof(List<CultureInfo>),
            typeof(LanguageList), null);
        public List<CultureInfo> CultureList
        {
            get { return (List<CultureInfo>)GetValue(CultureListProperty); }
            set { SetValue(CultureListProperty, value); }
        }


        /// <summary>
        /// If true display only neutral cultures in list
        /// </summary>
        public static readonly DependencyProperty OnlyNeutralProperty =
            DependencyProperty.Register("OnlyNeutral", typeof(bool), typeof(LanguageList),
                new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                OnOnlyNeutralChanged));
        /// <summary>
        /// Defaults to true, so a freshly built control lists only neutral cultures until this is
        /// cleared.
        /// </summary>
        public bool OnlyNeutral
        {
            get { return (bool)GetValue(OnlyNeutralProperty); }
            set { SetValue(OnlyNeutralProperty, value); }
        }


        /// <summary>
        /// If true show custom cultures
        /// </summary>
        public static readonly DependencyProperty ShowCustomProperty =
            DependencyProperty.Register("ShowCustom", typeof(bool), typeof(LanguageList),
                new FrameworkPropertyMetadata(false, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                OnOnlyNeutralChanged));
        /// <summary>
        /// Registered with OnOnlyNeutralChanged as its callback, so toggling it rebuilds
        /// CultureList exactly as toggling OnlyNeutral does.
        /// </summary>
        public bool ShowCustom
        {
            get { return (bool)GetValue(ShowCustomProperty); }
            set { SetValue(ShowCustomProperty, value); }
        }


        /// <summary>
        /// Selected culture
        /// </summary>
        public static readonly DependencyProperty InternalCultureProperty =
            DependencyProperty.Register("InternalCulture", typeof(CultureInfo), typeof(LanguageList),
                new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                OnInternalCultureChanged));
        /// <summary>
        /// Setting this is the only path in the shown code that changes SelectedCulture, through
        /// OnInternalCultureChanged.
        /// </summary>
        public CultureInfo InternalCulture
        {
            get { return (CultureInfo)GetValue(InternalCultureProperty); }
            set { SetValue(InternalCultureProperty, value); }
        }

        /// <summary>
        /// Show native language name?
        /// </summary>
        public static readonly DependencyProperty ShowNativeNameProperty =
            DependencyProperty.Register("ShowNativeName", typeof (bool), typeof (LanguageList),
                new FrameworkPropertyMetadata(false));
        /// <summary>
        /// No change callback is registered for this or the other Show flags below, so changing
        /// them does not rebuild CultureList or re-sort the grid.
        /// </summary>
        public bool ShowNativeName
        {
            get { return (bool)GetValue(ShowNativeNameProperty); }
            set { SetValue(ShowNativeNameProperty, value); }
        }


        /// <summary>
        /// Show English language name?
        /// </summary>
        public static readonly DependencyProperty ShowEnglishNameProperty =
            DependencyProperty.Register("ShowEnglishName", typeof (bool), typeof (LanguageList),
                new FrameworkPropertyMetadata(false));
        public bool ShowEnglishName
        {
            get { return (bool)GetValue(ShowEnglishNameProperty); }
            set { SetValue(ShowEnglishNameProperty, value); }
        }


        /// <summary>
        /// Show IETF culture tag?
        /// </summary>
        public static readonly DependencyProperty ShowIetfTagProperty =
            DependencyProperty.Register("ShowIetfTag", typeof (bool), typeof (LanguageList),
                new FrameworkPropertyMetadata(true));
        public bool ShowIetfTag
        {
            get { return (bool)GetValue(ShowIetfTagProperty); }
            set { SetValue(ShowIetfTagProperty, value); }
        }

        /// <summary>
        /// Show ISO 639-2/T three char culture tag?
        /// </summary>
        public static readonly DependencyProperty ShowThreeCharTagProperty =
            DependencyProperty.Register("ShowThreeCharTag", typeof (bool), typeof (LanguageList),
                new FrameworkPropertyMetadata(false));
        public bool ShowThreeCharTag
        {
            get { return (bool)GetValue(ShowThreeCharTagProperty); }
            set { SetValue(ShowThreeCharTagProperty, value); }
        }

        /// <summary>
        /// Show LCID as integer
        /// </summary>
        public static readonly DependencyProperty ShowLCIDProperty =
            DependencyProperty.Register("ShowLCID", typeof (bool), typeof (LanguageList),
                new FrameworkPropertyMetadata(false));
        public bool ShowLCID
        {
            get { return (bool)GetValue(ShowLCIDProperty); }
            set { SetValue(ShowLCIDProperty, value); }
        }

        /// <summary>
        /// Show LCID as hex
        /// </summary>
        public static readonly DependencyProperty ShowLCIDHexProperty =
            DependencyProperty.Register("ShowLCIDHex", typeof (bool), typeof (LanguageList),
                new FrameworkPropertyMetadata(false));
        public bool ShowLCIDHex
        {
            get { return (bool)GetValue(ShowLCIDHexProperty); }
            set { SetValue(ShowLCIDHexProperty, value); }
        }


        /// <summary>
        /// Quicksearch
        /// </summary>
        public static readonly DependencyProperty QuickSearchProperty =
            DependencyProperty.Register("QuickSearch", typeof(string), typeof(LanguageList),
                new FrameworkPropertyMetadata(OnQuickSearchChanged));
        public string QuickSearch
        {
            get { return (string)GetValue(QuickSearchProperty); }
            set { SetValue(QuickSearchProperty, value); }
        }

        
        /// <summary>
        /// Property callbacks fire only on a change, not for default values, so the first list is
        /// built by an explicit call here.
        /// </summary>
        public LanguageList()
        {
            // Must run before OnlyNeutralChanged, which uses the LanguageGrid field and its first
            // column, both created by InitializeComponent.
            InitializeComponent();
            
            OnlyNeutralChanged();
        }

        /// <summary>
        /// Fires when selected culture changes
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void OnSelectedCultureChanged(DependencyObject d,
                                                     DependencyPropertyChangedEventArgs e)
        {
        }


        /// <summary>
        /// Fires when internal culture changes
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void OnInternalCultureChanged(DependencyObject d,
                                                     DependencyPropertyChangedEventArgs e)
        {
            ((d as LanguageList)).SelectedCulture = ((d as LanguageList)).InternalCulture;
        }


        /// <summary>
        /// Fires when OnlyNeutral changes
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void OnOnlyNeutralChanged(DependencyObject d,
                                                 DependencyPropertyChangedEventArgs e)
        {
            (d as LanguageList).OnlyNeutralChanged();
        }


        /// <summary>
        /// Fires when QuickSearch string changes
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void OnQuickSearchChanged(DependencyObject d,
                                                 DependencyPropertyChangedEventArgs e)
        {
            // The callback is registered only on LanguageList, so d is expected to be this control
            // type.
            LanguageList ll = (d as LanguageList);
            // Clearing the search leaves the current selection unchanged.
            if (ll.QuickSearch == null)
            {
                return;
            }
            // Takes the first culture in CultureList order whose DisplayName starts with the
            // search text, ignoring case under invariant rules; an empty string matches the first
            // entry because every string starts with it. For example, typing "fr" selects the
            // first listed culture whose display name begins with "Fr", wherever it sits in the
            // list.
            CultureInfo culture = ll.CultureList.FirstOrDefault(x => x.DisplayName.StartsWith(ll.QuickSearch,
                                                    StringComparison.InvariantCultureIgnoreCase));
            // With no match the selection stays where it was, so typing text that matches nothing
            // does not clear it.
            if (culture != null)
            {
                // This sets InternalCulture, which is the property the grid's SelectedItem binds
                // to; SelectedCulture follows through its change callback.
                ll.InternalCulture = culture;
            }
            
        }
        


        /// <summary>
        /// Do something when OnlyNeutral changes
        /// </summary>
        private void OnlyNeutralChanged()
        {
            // A new list is built each time and assigned as a whole, so a binding to CultureList
            // sees a new value and refreshes.
            List<CultureInfo> cultures = new List<CultureInfo>();
            foreach (CultureInfo culture in CultureInfo.GetCultures(CultureTypes.AllCultures))
            {
                // Cultures with no IETF tag, such as the invariant culture, are never listed,
                // whatever the flags say.
                if (!String.IsNullOrEmpty(culture.IetfLanguageTag))
                {
                    // With OnlyNeutral true only neutral cultures pass; with it false both neutral
                    // and specific cultures are kept.
                    if (OnlyNeutral && !culture.IsNeutralCulture)
                    {
                        continue;
                    }
                    // When ShowCustom is false, any culture whose LCID equals 0x1000 is dropped;
                    // with it true those cultures stay in the list.
                    if (!ShowCustom && culture.LCID == 0x1000)
                    {
                        continue;
                    }

                    cultures.Add(culture);
                }
            }

            // Setting this dependency property updates whatever is bound to it, which is how a
            // rebuilt list reaches the grid.
            CultureList = cultures;


            ///////HACK alert//////
            MethodInfo info = typeof (DataGrid).GetMethod("PerformSort",
                                               BindingFlags.NonPublic | BindingFlags.Instance);

                // The method is looked up by name among DataGrid's non-public instance members; if
                // the lookup returns null, the new list simply keeps the order GetCultures gave
                // it.
                if (info != null)
                {
                    // Sorts by the grid's first column, so that column must exist whenever the
                    // list is rebuilt.
                    info.Invoke(LanguageGrid, new object[] {LanguageGrid.Columns[0]});
                }
        }

        /// <summary>
        /// Scroll to selected language
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void LanguageGrid_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Any exception from scrolling is caught and ignored, so a failed scroll leaves the
            // selection as it is and is never reported.
            try
            {
                // SelectedItem can be null, for example when the selection is cleared, and there
                // is then no row to scroll to.
                if (LanguageGrid.SelectedItem != null)
                {
                    LanguageGrid.ScrollIntoView(LanguageGrid.SelectedItem);
                }

            }
            catch (Exception)
            {
            }

        }
    }
}
