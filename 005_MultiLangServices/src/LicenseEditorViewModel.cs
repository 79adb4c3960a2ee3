using MultiLangBase;
using System;
using System.Windows;
using System.Windows.Input;

namespace MultiLangServices
{
	public class LicenseEditorViewModel : BindableBase
	{
		public string LicenseOwner { get; set; }

		public string LicenseKey { get; set; }

		public int LicenseCount { get; private set; }

		public string LicenseText { get; private set; }

		public string CloseCaption { get; private set; }

		public ICommand HelpCommand { get; private set; }

		public ICommand UseTrialCommand { get; private set; }

		public ICommand CheckCommand { get; private set; }

		public LicenseEditorViewModel()
		{
			LicenseOwner = LicenseService.LicenseOwner;
			LicenseKey = LicenseService.LicenseKey;
			LicenseCount = LicenseService.LicenseCount;
			if (LicenseService.IsCompanyLicense)
			{
				LicenseText = $"Company License on the basis of {LicenseCount} developers";
			}
			else
			{
				LicenseText = LicenseCount.ToString();
			}
			if (LicenseService.IsLicensed)
			{
				CloseCaption = "Close";
			}
			else
			{
				CloseCaption = "Use Trial Version";
			}
			HelpCommand = new RelayCommand(Execute_HelpCommand);
			CheckCommand = new RelayCommand(Execute_CheckCommand, CanExecute_CheckCommand);
		}

		private void Execute_HelpCommand()
		{
			try
			{
				string helpFile = SettingsService.GeneralSettings.HelpFileName.ExpandPathMacros();
				System.Windows.Forms.Help.ShowHelp(null, helpFile, "The_License_Editor_Dialog.htm");
			}
			catch (Exception exc)
			{
				ErrorMessageService.ShowErrorDialog(exc);
			}
		}

		private void Execute_CheckCommand()
		{
			try
			{
				if (LicenseService.ChancesLeft <= 0)
				{
					MessageBox.Show("Only three chances allowed.", "Multi-Language", MessageBoxButton.OK, MessageBoxImage.Exclamation);
					return;
				}
				LicenseService.CalcLicenseCount(LicenseOwner, LicenseKey);
				if (LicenseService.IsLicensed)
				{
					LicenseCount = LicenseService.LicenseCount;
					RegistrySettings.LicenseOwner = LicenseOwner;
					RegistrySettings.LicenseKey = LicenseKey;
					RegistrySettings.SaveToRegistry();
					if (!LicenseService.IsCompanyLicense)
					{
						UDPService.InitializeAndLogOn();
					}
					if (LicenseService.IsCompanyLicense)
					{
						LicenseText = $"Company License on the basis of {LicenseCount} developers";
					}
					else
					{
						LicenseText = LicenseCount.ToString();
					}
					CloseCaption = "Close";
				}
				else
				{
					LicenseService.ChancesLeft--;
					LicenseText = $"Invalid key. {LicenseService.ChancesLeft} chances left!";
					CloseCaption = "Use Trial Version";
				}
				OnPropertyChanged("CloseCaption");
				OnPropertyChanged("LicenseText");
				OnPropertyChanged("LicenseCount");
			}
			catch (Exception exc)
			{
				ErrorMessageService.ShowErrorDialog(exc);
			}
		}

		private bool CanExecute_CheckCommand()
		{
			if (LicenseOwner.HasContent())
			{
				return LicenseKey.HasContent();
			}
			return false;
		}
	}
}
