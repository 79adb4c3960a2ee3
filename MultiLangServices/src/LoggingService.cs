using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading;

using EnvDTE;
using EnvDTE80;

using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.ComponentModelHost;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.CodeAnalysis;
using Microsoft.VisualStudio.Text.Editor;
using Microsoft.VisualStudio.Editor;
using Microsoft.VisualStudio.Text;
using Microsoft.CodeAnalysis.Simplification;
using Microsoft.CodeAnalysis.Editing;
using Microsoft.VisualStudio.TextManager.Interop;

namespace MultiLangServices
{
	/// <summary>
	/// Class supporting logging
	/// </summary>
	public class LoggingService
	{
		static string _Version; //Multi-Language version

		/////////////////////
		// static methods: //
		/////////////////////

		static LoggingService _Service;

		/// <summary>
		/// Name of the log file
		/// </summary>
		public string LogName { get { return _LogName; } }

		/// <summary>
		/// Directory containing log files
		/// </summary>
		public string LogDirectory { get { return _LogDirectory; } }

		public OutputWindowPane OutputPane { get { return _OutputPane; } }

		/// <summary>
		/// Set once by whichever Init method runs first. It decides whether the header reads the
		/// Visual Studio version.
		/// </summary>
		static bool _IsUnitTest;

		private string _LogDirectory;
		private string _LogName;
		private StreamWriter _LogFile;
		private OutputWindowPane _OutputPane;

		/// <summary>
		/// Return true if this class has been initialised
		/// </summary>
		public bool IsInitialised
		{
			get { return _LogFile != null; }
		}

		/// <summary>
		/// Intialise the logging service.
		/// </summary>
		public static LoggingService InitService()
		{
			// Only the first Init call creates the singleton. A later InitServiceForUnitTests does
			// not switch an existing instance into test mode.
			if (_Service == null)
			{
				_IsUnitTest = false;
				_Version = GlobalService.VersionString;
				_Service = new LoggingService();
			}
			return _Service;
		}

		public static LoggingService InitService(string VersionString)
		{
			_IsUnitTest = false;
			_Version = VersionString;
			_Service = new LoggingService();
			return _Service;
		}

		/// <summary>
		/// Intialise when running xUnit unit tests
		/// </summary>
		public static LoggingService InitServiceForUnitTests()
		{
			if (_Service == null)
			{
				_IsUnitTest = true;
				_Version = "Unit tests";
				_Service = new LoggingService();
			}
			return _Service;
		}

		/// <summary>
		/// Get the current instance of this class
		/// </summary>
		public static LoggingService GetService()
		{
			// Returns null until one of the Init methods has run.
			return _Service;
		}

		private Object _lock = new Object();

		/// <summary>
		/// Class constructor
		/// </summary>
		public LoggingService()
		{
			string DocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments);
			_LogDirectory = Path.Combine(DocumentsFolder, "MultiLang", "Log");
			// Creating a directory that already exists succeeds, so this is safe on every start.
			Directory.CreateDirectory(_LogDirectory);
			_LogName = Path.Combine(_LogDirectory, "MultiLang.log");
			lock (_lock)
			{
				_LogFile = null;
				try
				{
					// Opening with append set to false overwrites the previous session's log. It
					// throws if another instance holds the file open.
					_LogFile = new StreamWriter(_LogName, false, System.Text.Encoding.UTF8);
				}
				catch
				{
				}
				//Try up to 20 different file names
				int idx = 0;
				// Falls back to MultiLang0.log through MultiLang19.log. If all 20 are locked,
				// _LogFile stays null and every Log call does nothing.
				while ((_LogFile == null) && (idx < 20))
				{
					_LogName = Path.Combine(_LogDirectory, string.Format("MultiLang{0}.log", idx));
					idx++;
					try
					{
						_LogFile = new StreamWriter(_LogName, false, System.Text.Encoding.UTF8);
					}
					catch
					{
					}
				}
				if (_LogFile == null)
					return;
				// AutoFlush keeps the file complete even if the process ends without disposing the
				// writer.
				_LogFile.AutoFlush = true;

				_LogFile.WriteLine("MultiLang.NET Version " + _Version);
				
				_LogFile.WriteLine(Environment.OSVersion.VersionString);
				if (!_IsUnitTest)
				{
					// Reading the DTE needs the UI thread, so in normal mode the first InitService
					// call must come from it.
					ThreadHelper.ThrowIfNotOnUIThread();
					FileVersionInfo ver = FileVersionInfo.GetVersionInfo(((_DTE)GlobalService.oDte).FullName);
					string sDteVersion = string.Format("{0}.{1}.{2}.{3}", ver.FileMajorPart, ver.FileMinorPart, ver.FileBuildPart, ver.FilePrivatePart);

					_LogFile.WriteLine("Visual Studio Version " + sDteVersion);
					_LogFile.WriteLine(DateTime.Now.ToString());
					// The licence state is read when the log is opened, so LicenseService should
					// be initialised before this.
					if (LicenseService.IsLicensed)
					{
						_LogFile.WriteLine("Licensed to: {0}", LicenseService.LicenseOwner);
					}
					else
					{
						_LogFile.WriteLine("Unlicensed");
					}
				}
			}
			if(!_IsUnitTest)
				_OutputPane = GetOutputWindoWPane("Multi-Language");
		}

		/// <summary>
		/// Log a message to the file
		/// </summary>
		/// <param name="LogText">Information to be logged</param>
		public void Log(string LogText)
		{
			lock (_lock)
			{
				if (_LogFile != null)
				{
					// Each line starts with a timestamp with microseconds and a thread id padded
					// to two digits, for example "14:02:07.123456 [09] ".
					_LogFile.Write(DateTime.Now.ToString("HH:mm:ss.ffffff "));
					_LogFile.Write(string.Format("[{0:D2}] ", System.Threading.Thread.CurrentThread.ManagedThreadId));
					_LogFile.WriteLine(LogText);
					// The text goes to the output pane only when debug messages are enabled;
					// LogWithOutputPane echoes it regardless.
					if (!_IsUnitTest && SettingsService.GeneralSettings.ShowDebugMessages)
						ToOutputPane(LogText + Environment.NewLine);
				}
			}
		}

		/// <summary>
		/// Log information to the file without a timestamp
		/// </summary>
		/// <param name="LogText">Information to be logged</param>
		public void LogWithoutTimestamp(string LogText)
		{
			lock (_lock)
			{
				if (_LogFile != null)
				{
					_LogFile.WriteLine(LogText);
					if (!_IsUnitTest && SettingsService.GeneralSettings.ShowDebugMessages)
						ToOutputPane(LogText + Environment.NewLine);
				}
			}
		}

		public void LogWithOutputPane(string LogText)
		{
			if (_LogFile != null)
			{
				_LogFile.Write(DateTime.Now.ToString("HH:mm:ss.ffffff: "));
				_LogFile.WriteLine(LogText);
				ToOutputPane(LogText + Environment.NewLine);
			}
		}

		/// <summary>
		/// Log a formatted message to the file
		/// </summary>
		/// <param name="Format">Message format</param>
		/// <param name="Arg">Values to insert into the format string</param>
		public void Log(string Format, params object[] Arg)
		{
			// Braces in Format must be escaped, because string.Format throws on unmatched ones.
			Log(string.Format(Format, Arg));
		}

		/// <summary>
		/// Log a message when an exception has been caught
		/// </summary>
		/// <param name="ex">Exception</param>
		/// <param name="FunctionName">name of function where exception caught</param>
		public void LogException(System.Exception ex, [CallerMemberName] string FunctionName = null)
		{
			// Each part goes out as a separate Log call, so lines from other threads may be
			// interleaved between them.
			Log("Unhandled error in " + FunctionName);
			Log(ex.GetType().ToString());
			Log(ex.Message);
			Log(ex.StackTrace);
		}

		public void ToOutputPane(string LogText)
		{
			// Off the UI thread the text is dropped from the pane and kept only in the file.
			if (ThreadHelper.CheckAccess())
			{
				ThreadHelper.ThrowIfNotOnUIThread();
				_OutputPane?.OutputString(LogText);
			}
		}

		private OutputWindowPane GetOutputWindoWPane(string Name, bool show = true)
		{
			ThreadHelper.ThrowIfNotOnUIThread();
			EnvDTE.Window window = GlobalService.oDte.Windows.Item(EnvDTE.Constants.vsWindowKindOutput);

			if (show)
			{
				window.Visible = true;
			}

			OutputWindow ow = window.Object as OutputWindow;
			OutputWindowPane owp;
			try
			{
				// Item throws when no pane has this name, so the catch creates it.
				owp = ow.OutputWindowPanes.Item(Name);
			}
			catch (Exception)
			{
				owp = ow.OutputWindowPanes.Add(Name);
			}

			owp.Activate();
			return owp;
		}
	}
}
