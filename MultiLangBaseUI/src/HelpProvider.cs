using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using MultiLangServices;

namespace MultiLangBaseUI
{
    /// <summary>
    /// Help system implementation
    /// </summary>
    public class HelpProvider
    {
        /// <summary>
        /// Help topic dependency property
        /// </summary>
        public static readonly DependencyProperty HelpTopicProperty;

        /// <summary>
        /// Static constructor
        /// </summary>
        static HelpProvider()
        {
            HelpTopicProperty = DependencyProperty.RegisterAttached("HelpTopic", typeof(string), typeof(HelpProvider));
            // A static constructor runs once per AppDomain, so this class binding is registered
            // once. It applies to every FrameworkElement, but only after this type is first
            // touched, for example by using HelpTopicProperty.
            CommandManager.RegisterClassCommandBinding(typeof(FrameworkElement), new CommandBinding(ApplicationCommands.Help, ShowHelpExecuted, ShowHelpCanExecute));
        }

        /// <summary>
        /// Gets the help topic
        /// </summary>
        /// <param name="obj">Dependency object</param>
        public static string GetHelpTopic(DependencyObject obj)
        {
            return (string) obj.GetValue(HelpTopicProperty);
        }

        /// <summary>
        /// Sets the help topic
        /// </summary>
        /// <param name="obj">Dependency object</param>
        /// <param name="value">Value</param>
        public static void SetHelpTopic(DependencyObject obj, string value)
        {
            obj.SetValue(HelpTopicProperty, value);
        }

        /// <summary>
        /// Shows help table of contents
        /// </summary>
        public static void ShowHelpTableOfContents()
        {
            string helpFileName = MultiLangServices.SettingsService.GeneralSettings.HelpFileName.ExpandPathMacros();
            // The help file path is read from settings and macro-expanded on every call, so a
            // changed setting takes effect without a restart.
            System.Windows.Forms.Help.ShowHelp(null, helpFileName, System.Windows.Forms.HelpNavigator.TableOfContents);
        }

        /// <summary>
        /// Shows help topic
        /// </summary>
        /// <param name="helpTopic">Help topic string</param>
        public static void ShowHelpTopic(string helpTopic)
        {
            // Remove trailing period to always make sure we get a valid URL
            if (helpTopic.EndsWith("."))
            {
                // Only one trailing period is removed. For example, "Save as: file?." becomes
                // "Save as: file?" and then "Save_as__file_.htm". The ".htm" suffix is appended
                // only when ".htm" appears nowhere in the topic.
                helpTopic = helpTopic.Substring(0, helpTopic.Length - 1);
            }

            // Format topic as valid URL fragment (i.e. similar to MSDN Lib URLs)
            helpTopic =
                helpTopic.Replace(" ", "_").Replace(@"\", "_").Replace(
                    @"/", "_").Replace(":", "_").Replace(@"*", "_").Replace(
                        @"?", "_").Replace(@"""", "_").Replace(@">", "_").Replace(
                            @"<", "_").Replace(@"|", "_") + (helpTopic.IndexOf(".htm") == -1 ? ".htm" : "");

            // Passing null as the owner control shows help without tying the window to a Forms
            // parent.
            string helpFileName = MultiLangServices.SettingsService.GeneralSettings.HelpFileName.ExpandPathMacros();
            System.Windows.Forms.Help.ShowHelp(null, helpFileName, System.Windows.Forms.HelpNavigator.Topic, helpTopic);
        }

        /// <summary>
        /// CanExecute callback for the CommandBinding
        /// </summary>
        /// <param name="sender">Object</param>
        /// <param name="e">CanExecuteRoutedEventArgs</param>
        static void ShowHelpCanExecute(object sender, CanExecuteRoutedEventArgs e)
        {
            // CanExecute stays false for elements without a topic. The Help query then keeps
            // bubbling, so the nearest ancestor that has a HelpTopic answers F1.
            if (GetHelpTopic(sender as FrameworkElement) != null)
            {
                e.CanExecute = true;
            }
        }

        /// <summary>
        /// Executed callback for the CommandBinding
        /// </summary>
        /// <param name="sender">Object</param>
        /// <param name="e">ExecutedRoutedEventArgs</param>
        static void ShowHelpExecuted(object sender, ExecutedRoutedEventArgs e)
        {
            // Only reached after CanExecute was true for this sender, so the topic here is
            // non-null.
            ShowHelpTopic(GetHelpTopic(sender as FrameworkElement));
        }
    }
}
