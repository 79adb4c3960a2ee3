using EnvDTE;
using Microsoft.VisualStudio.Shell;
using MultiLangBase;
using System;
using System.Diagnostics;
using System.IO;
using System.Text;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;

namespace MultiLangServices
{
	internal class ExceptionViewModel
	{
		private Exception _originalException;

		private Exception _innerException;

		private LoggingService _log;

		public string ExceptionType { get; }

		public string Description { get; }

		public string StackTrace { get; }

		public string AdditionalInfo { get; }

		public string VersionText { get; }

		public ICommand SaveReportCommand { get; private set; }

		public ICommand EmailReportCommand { get; private set; }

		public ICommand ContinueCommand { get; private set; }

		public ExceptionViewModel(Exception Exc, string additionalInfo)
		{
			_originalException = Exc;
			AdditionalInfo = additionalInfo;
			_log = LoggingService.GetService();
			_innerException = _originalException;
			Description = _originalException.Message;
			StackTrace = _originalException.StackTrace;
			while (_innerException.InnerException != null)
			{
				_innerException = _innerException.InnerException;
				Description = Description + Environment.NewLine + _innerException.Message;
				StackTrace = StackTrace + Environment.NewLine + _innerException.StackTrace;
			}
			ExceptionType = _innerException.GetType().ToString();
			VersionText = GlobalService.VersionString;
			SaveReportCommand = new RelayCommand(Execute_SaveReportCommand);
			EmailReportCommand = new RelayCommand(Execute_EmailReportCommand);
			ContinueCommand = new RelayCommand<Window>(Execute_ContinueCommand);
		}

		public async void Execute_SaveReportCommand()
		{
			System.Windows.Forms.SaveFileDialog saveFileDialog = new System.Windows.Forms.SaveFileDialog
			{
				Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*",
				FilterIndex = 1,
				RestoreDirectory = true,
				FileName = "MLError.txt"
			};
			try
			{
				if (saveFileDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
				{
					Stream stream = saveFileDialog.OpenFile();
					StreamWriter streamWriter = new StreamWriter(stream);
					StreamWriter reportWriter = streamWriter;
					reportWriter.Write(await ReportStringAsync());
					streamWriter.Close();
					stream.Close();
				}
			}
			catch (Exception ex)
			{
				MessageBox.Show("Error saving report." + ex.Message);
			}
		}

		public async void Execute_EmailReportCommand()
		{
			string Recipient = "error-reports@multilang-support.example";
			try
			{
				string reportText = await ReportStringAsync();
				string MailSubject = "Error in Multi-Language for Visual Studio";
				MAPI mAPI = new MAPI();
				mAPI.AddAttachment(_log.LogName);
				mAPI.AddRecipientTo(Recipient);
				mAPI.SendMailPopup(MailSubject, reportText);
			}
			catch (Exception ex)
			{
				MessageBox.Show("Error sending email." + ex.Message + "Please save the information to a report file and send it via email to " + Recipient);
			}
		}

		public void Execute_ContinueCommand(Window win)
		{
			win.Close();
		}

		private async Task<string> ReportStringAsync()
		{
			await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
			StringBuilder stringBuilder = new StringBuilder();
			FileVersionInfo versionInfo = FileVersionInfo.GetVersionInfo(GlobalService.oDte.FullName);
			string value = $"{versionInfo.FileMajorPart}.{versionInfo.FileMinorPart}.{versionInfo.FileBuildPart}.{versionInfo.FilePrivatePart}";
			stringBuilder.AppendLine("Date:  " + DateTime.Now);
			stringBuilder.AppendLine("Vers:  " + VersionText);
			stringBuilder.AppendLine("Win:   " + Environment.OSVersion.VersionString);
			stringBuilder.AppendLine("VS:    " + value);
			stringBuilder.AppendLine("Excep: " + ExceptionType);
			stringBuilder.AppendLine();
			stringBuilder.AppendLine("Description:");
			stringBuilder.AppendLine();
			stringBuilder.AppendLine(Description);
			stringBuilder.AppendLine();
			stringBuilder.AppendLine("Additional Info:");
			stringBuilder.AppendLine();
			stringBuilder.AppendLine(AdditionalInfo);
			stringBuilder.AppendLine();
			stringBuilder.AppendLine("Stack Trace:");
			stringBuilder.AppendLine();
			stringBuilder.AppendLine(StackTrace);
			if (_originalException is FileNotFoundException)
			{
				stringBuilder.Append("FileNotFoundException:");
				FileNotFoundException ex = _originalException as FileNotFoundException;
				stringBuilder.Append("FileName: " + ex.FileName);
				stringBuilder.Append("Source:   " + ex.Source);
				stringBuilder.Append("FusionLog: ");
				stringBuilder.Append(ex.FusionLog);
			}
			else if (_originalException is BadImageFormatException)
			{
				stringBuilder.Append("BadImageFormatException:");
				BadImageFormatException ex2 = _originalException as BadImageFormatException;
				stringBuilder.Append("FileName: " + ex2.FileName);
				stringBuilder.Append("Source:   " + ex2.Source);
				stringBuilder.Append("FusionLog: ");
				stringBuilder.Append(ex2.FusionLog);
			}
			return stringBuilder.ToString();
		}
	}
}
