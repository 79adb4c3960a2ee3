// Stand-in for the WPF wizard control library: WpfWizard.Controls.Wizard, an ItemsControl of WizardSteps
// that shows one step at a time under its header, with Back, Next, Finish and Cancel buttons.
using System.Collections.Specialized;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

[assembly: ThemeInfo(ResourceDictionaryLocation.None, ResourceDictionaryLocation.SourceAssembly)]

namespace WpfWizard.Controls
{
    public class Wizard : ItemsControl
    {
        public static readonly RoutedUICommand BackCommand = new RoutedUICommand("Back", "Back", typeof(Wizard));
        public static readonly RoutedUICommand NextCommand = new RoutedUICommand("Next", "Next", typeof(Wizard));
        public static readonly RoutedUICommand FinishCommand = new RoutedUICommand("Finish", "Finish", typeof(Wizard));
        public static readonly RoutedUICommand CancelCommand = new RoutedUICommand("Cancel", "Cancel", typeof(Wizard));

        /// <summary>Executed by Finish (on the last step).</summary>
        public static readonly DependencyProperty FinishedCommandProperty =
            DependencyProperty.Register("FinishedCommand", typeof(ICommand), typeof(Wizard));
        public ICommand FinishedCommand
        {
            get { return (ICommand)GetValue(FinishedCommandProperty); }
            set { SetValue(FinishedCommandProperty, value); }
        }

        /// <summary>Executed by Cancel.</summary>
        public static readonly DependencyProperty CancelledCommandProperty =
            DependencyProperty.Register("CancelledCommand", typeof(ICommand), typeof(Wizard));
        public ICommand CancelledCommand
        {
            get { return (ICommand)GetValue(CancelledCommandProperty); }
            set { SetValue(CancelledCommandProperty, value); }
        }

        /// <summary>Executed by the Help button, which shows only when this is set.</summary>
        public static readonly DependencyProperty HelpCommandProperty =
            DependencyProperty.Register("HelpCommand", typeof(ICommand), typeof(Wizard));
        public ICommand HelpCommand
        {
            get { return (ICommand)GetValue(HelpCommandProperty); }
            set { SetValue(HelpCommandProperty, value); }
        }

        private static readonly DependencyPropertyKey CurrentStepPropertyKey =
            DependencyProperty.RegisterReadOnly("CurrentStep", typeof(WizardStep), typeof(Wizard), null);
        public static readonly DependencyProperty CurrentStepProperty = CurrentStepPropertyKey.DependencyProperty;
        public WizardStep CurrentStep
        {
            get { return (WizardStep)GetValue(CurrentStepProperty); }
        }

        private int _index;

        static Wizard()
        {
            DefaultStyleKeyProperty.OverrideMetadata(typeof(Wizard), new FrameworkPropertyMetadata(typeof(Wizard)));
        }

        public Wizard()
        {
            CommandBindings.Add(new CommandBinding(BackCommand, (s, e) => ShowStep(_index - 1), (s, e) => e.CanExecute = _index > 0));
            CommandBindings.Add(new CommandBinding(NextCommand, (s, e) => ShowStep(_index + 1),
                (s, e) => e.CanExecute = _index < Items.Count - 1 && CurrentStep != null && CurrentStep.CanGoNext));
            CommandBindings.Add(new CommandBinding(FinishCommand, (s, e) => Run(FinishedCommand),
                (s, e) => e.CanExecute = _index == Items.Count - 1 && CurrentStep != null && CurrentStep.CanGoNext));
            CommandBindings.Add(new CommandBinding(CancelCommand, (s, e) => Run(CancelledCommand)));
        }

        private static void Run(ICommand command)
        {
            if (command != null && command.CanExecute(null))
                command.Execute(null);
        }

        /// <summary>
        /// Shows the step at index (clamped to the steps there are) and hides the others.
        /// </summary>
        private void ShowStep(int index)
        {
            _index = System.Math.Max(0, System.Math.Min(index, Items.Count - 1));
            for (int i = 0; i < Items.Count; i++)
            {
                if (Items[i] is UIElement step)
                    step.Visibility = (i == _index) ? Visibility.Visible : Visibility.Collapsed;
            }
            SetValue(CurrentStepPropertyKey, Items.Count > 0 ? Items[_index] as WizardStep : null);
            CommandManager.InvalidateRequerySuggested();
        }

        protected override void OnItemsChanged(NotifyCollectionChangedEventArgs e)
        {
            base.OnItemsChanged(e);
            int index = _index;
            // A step removed before the current one moves the current one down by one.
            if (e.Action == NotifyCollectionChangedAction.Remove && e.OldStartingIndex < _index)
                index--;
            ShowStep(index);
        }

        protected override bool IsItemItsOwnContainerOverride(object item)
        {
            return item is WizardStep;
        }

        protected override DependencyObject GetContainerForItemOverride()
        {
            return new WizardStep();
        }
    }
}
