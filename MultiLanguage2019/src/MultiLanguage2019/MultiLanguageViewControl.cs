/*
 * The content control of the tool window. Its constructor creates the view model, registers itself
 * in GlobalService.WPFToolWindow, and runs the synchronous part of the legacy model's
 * initialization with the pane and three grids. It then starts the asynchronous part and exposes
 * it as InitCompleted. It subscribes to model events that move focus, handle the first selected
 * project and open incremental search. The submenu handlers forward to the model so it can update
 * menu items before they show.
 */
using System;
using System.Threading.Tasks;
using System.Windows;
using MultiLangServices;
using MultiLang;
using Microsoft.VisualStudio.Shell;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Media;

namespace MultiLanguage2019
{
	public partial class MultiLanguageViewControl
	{
		MultiLanguageViewModel _vm;
		/// <summary>
		/// MultiLanguageCommand awaits this before it calls into the model.
		/// </summary>
		public Task InitCompleted { get; private set; }

		public MultiLanguageViewControl(ToolWindowPane wp)
		{
			try
			{
				InitializeComponent();
				_vm = new MultiLanguageViewModel();
				DataContext = _vm;
				GlobalService.WPFToolWindow = this;
				// The synchronous part gets the pane and the three grids, and it runs before the
				// asynchronous part is started.
				_vm.LegacyModel.InitFromWpfVersion_Sync
					(
						wp,
						tgvControls,
						tgvSource,
						tgvResources
					);
				InitCompleted = _vm.LegacyModel.InitFromWpfVersion_Async();
				_vm.LegacyModel.OnFirstProjectSelected += LegacyModel_OnFirstProjectSelected;
				_vm.LegacyModel.StartIncrementalSearch += StartIncrementalSearch;
				_vm.LegacyModel.SetFocusControlsGrid += LegacyModel_SetFocusControlsGrid;
				_vm.LegacyModel.SetFocusSourceGrid += LegacyModel_SetFocusSourceGrid;
				_vm.LegacyModel.SetFocusResourcesGrid += LegacyModel_SetFocusResourcesGrid;
			}
			catch (Exception ex)
			{
				_ = ErrorMessageService.ShowErrorDialogAsync(ex, "Exception in constructor of MultiLanguageViewControl");
			}
		}
		/// <summary>
		/// Switching to the main thread first lets the model raise these events from any thread
		/// before the grid is touched.
		/// </summary>
		private async void LegacyModel_SetFocusSourceGrid()
		{
			await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
			tgvSource.Focus();
		}
		private async void LegacyModel_SetFocusControlsGrid()
		{
			await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
			tgvControls.Focus();
		}
		private async void LegacyModel_SetFocusResourcesGrid()
		{
			await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
			tgvResources.Focus();
		}
		/// <summary>
		/// Warns if the log file could not be opened. A licensed user without a company license
		/// starts the UDP logon; an unlicensed user gets the modal license dialog. The language
		/// dialog follows in every case that does not throw.
		/// </summary>
		private async void LegacyModel_OnFirstProjectSelected()
		{
			try
			{
				await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
				LoggingService log = LoggingService.GetService();
				if (!log.IsInitialised)
				{
					MessageBox.Show(string.Format("Failed to open log file in directory {0}", log.LogDirectory), "Multi-Language");
				}
				if (LicenseService.IsLicensed)
				{
					if (!LicenseService.IsCompanyLicense)
					{
						log.Log("Starting License Check");
                        UDPService.InitializeAndLogOn(1261);
					}
				}
				else
				{
					log.Log("Creating License Dialog");
					Window f = new LicenseEditorView
					{
						Owner = Window.GetWindow(this)
					};
					log.Log("Showing License Dialog");
					f.ShowDialog();
				}
				log.Log("Before showing language dialog");
				new SelectLanguage().LoadSettingsAndShow();
				log.Log("After showing language dialog");
			}
			catch (Exception ex)
			{
				_ = ErrorMessageService.ShowErrorDialogAsync(ex, "Exception in MultiLanguageViewControl.OnLoaded");
			}
		}
		private async void RescanMenu_SubmenuOpened(object sender, RoutedEventArgs e)
		{
			await _vm.LegacyModel.RefreshMenuOpeningAsync();
		}
		private void RuntimeSupportMenu_SubmenuOpened(object sender, RoutedEventArgs e)
		{
			_vm.LegacyModel.RuntimeSupportMenuOpening();
		}
		private void ExcelMenu_SubmenuOpened(object sender, RoutedEventArgs e)
		{
			_vm.LegacyModel.ExcelMenuOpening();
		}
		private void PlusMinusMenu_SubmenuOpened(object sender, RoutedEventArgs e)
		{
			_vm.LegacyModel.PlusMinusMenuOpening();
		}
		private void ToolsMenu_SubmenuOpened(object sender, RoutedEventArgs e)
		{
			_vm.LegacyModel.ToolsMenuOpening();
		}

		/// <summary>
		/// Opens the search dialog with the typed character already in it and the caret after it.
		/// Setting IncrementalSearch on the view model starts the legacy search.
		/// </summary>
		private void StartIncrementalSearch(char firstCharacter)
		{
			try
			{
				IncrementalSearch dlg = new IncrementalSearch()
				{
					Owner = Window.GetWindow(this),
				};

				dlg.searchText.Text = firstCharacter.ToString();
				dlg.searchText.CaretIndex = 1;
				_vm.IncrementalSearch = dlg.searchText.Text;
				dlg.DataContext = _vm;
				// TranslatePoint gives the tab control's offset inside MyToolWindow in device
				// independent pixels, but PointToScreen returns device pixels, so the screen
				// origin is converted before the two are added.
				Point DataGridTL = tabControl.TranslatePoint(new Point(0, 0), MyToolWindow);
				Point absolute = MyToolWindow.PointToScreen(new Point(0, 0));
				// Absolute position as device independent pixels. 
				Point DpiIndependentPosition = PresentationSource.FromVisual(this).CompositionTarget.TransformFromDevice.Transform(absolute);
				// With the origin at (300,200) device pixels at 150% DPI, the result is
				// (200,133.3); with a tab offset of (0,30), Left is 220 and Top is 183.3.
				dlg.Left = DpiIndependentPosition.X + DataGridTL.X + 20;
				dlg.Top = DpiIndependentPosition.Y + DataGridTL.Y + 20;

				dlg.ShowDialog();
			}
			catch (Exception ex)
			{
				_ = ErrorMessageService.ShowErrorDialogAsync(ex);
			}
		}

    }
}
