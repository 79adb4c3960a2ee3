/*
 * A small search window that puts focus in its text box when it loads and closes itself once two
 * seconds pass without a key press in that box.
 */
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;

namespace MultiLanguage2019
{
    public partial class IncrementalSearch : Window
    {
        DispatcherTimer _searchTimer;
        public IncrementalSearch()
        {
            InitializeComponent();
            this.Loaded += (s, e) => { searchText.Focus(); };
        }

        private void searchText_KeyDown(object sender, KeyEventArgs e)
        {
            // Stopping and then starting the timer restarts its interval, so each key press pushes
            // the close back to a full two seconds.
            _searchTimer.Stop();
            _searchTimer.Start();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            _searchTimer = new DispatcherTimer();
            _searchTimer.Interval = TimeSpan.FromSeconds(2);
            _searchTimer.Tick += SearchTimer_Tick;
            _searchTimer.Start();
        }

        private void SearchTimer_Tick(object sender, EventArgs e)
        {
            _searchTimer.Stop();
            _searchTimer = null;
            Close();
        }
    }
}
