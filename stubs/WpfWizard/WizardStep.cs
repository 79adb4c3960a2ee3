// Stand-in for the WPF wizard control library: WpfWizard.Controls.WizardStep, one page of a Wizard
// (Header is the step's title, Content its page).
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace WpfWizard.Controls
{
    public class WizardStep : HeaderedContentControl
    {
        static WizardStep()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(WizardStep), new FrameworkPropertyMetadata(typeof(WizardStep)));
        }

        /// <summary>
        /// While false, the wizard does not leave this step forward (Next/Finish disabled).
        /// </summary>
        public static readonly DependencyProperty CanGoNextProperty =
            DependencyProperty.Register("CanGoNext", typeof(bool), typeof(WizardStep),
                new FrameworkPropertyMetadata(true, (d, e) => CommandManager.InvalidateRequerySuggested()));
        public bool CanGoNext
        {
            get { return (bool)GetValue(CanGoNextProperty); }
            set { SetValue(CanGoNextProperty, value); }
        }
    }
}
