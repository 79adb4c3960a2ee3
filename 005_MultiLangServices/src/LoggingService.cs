using EnvDTE;
using MultiLangServices;
using System;
using System.Diagnostics;
using System.Text;
using System.Windows;
using System.IO;
using Microsoft.VisualStudio.Shell;

namespace MultiLangServices
{
    /// <summary>
    /// Single shared logger; GetService returns null until one of the Init methods has run, and
    /// each Init replaces the instance.
    /// </summary>
    public class LoggingService
    {
        private static string _Version;
        private static LoggingService _Service;
        private static bool _IsUnitTest;

        static LoggingService()
        {
        }

        public string LogName { get { return _LogName; } }
        public OutputWindowPane OutputPane { get { return _OutputPane; } }

        public static LoggingService InitService(string VersionString)
        {
            _IsUnitTest = false;
            _Version = VersionString;
            _Service = new LoggingService();
            return _Service;
        }

        public static LoggingService InitServiceForUnitTests()
        {
            _IsUnitTest = true;
            _Version = "Unit tests";
            _Service = new LoggingService();
            return _Service;
        }

        public static LoggingService GetService()
        {
            return _Service;
        }

        private string _LogName;
        private StreamWriter _LogFile;
        private OutputWindowPane _OutputPane;

        public LoggingService()
        {
            // The log directory must already exist, because StreamWriter does not create it.
            string LogDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments), @"MultiLang\Log");
            _LogName = LogDirectory + @"\MultiLang.log";
            _LogFile = null;
            try { _LogFile = new StreamWriter(_LogName, false, Encoding.UTF8); }
            catch
            { }
            int Counter = 0;
            // If the main log can't be opened, tries MultiLang0.log to MultiLang19.log in turn; if
            // all fail, a message box reports it and every Log call does nothing.
            while (_LogFile == null && Counter < 20)
            {
                _LogName = string.Format(@"{0}\MultiLang{1}.log", LogDirectory, Counter);
                ++Counter;
                try { _LogFile = new StreamWriter(_LogName, false, Encoding.UTF8); }
                catch
                { }
            }
            if (_LogFile == null)
                MessageBox.Show(string.Format("Failed to open log file in directory {0}", LogDirectory), "Multi-Language", MessageBoxButton.OK);
            else
            {
                // Each line is flushed at once so the log stays complete if the IDE stops
                // abruptly.
                _LogFile.AutoFlush = true;
                _LogFile.WriteLine("MultiLang.NET Version " + _Version);
                _LogFile.WriteLine(Environment.OSVersion.VersionString);
                // The lines below need the IDE automation object and the UI thread, so unit tests
                // skip them.
                if (!_IsUnitTest)
                {
                    ThreadHelper.ThrowIfNotOnUIThread();
                    FileVersionInfo VersionInfo = FileVersionInfo.GetVersionInfo(GlobalService.oDte.FullName);
                    string VisualStudioVersionNumber = string.Format(@"{0}.{1}.{2}.{3}",
                       VersionInfo.FileMajorPart, VersionInfo.FileMinorPart, VersionInfo.FileBuildPart, VersionInfo.FilePrivatePart);
                    _LogFile.WriteLine("Visual Studio Version " + VisualStudioVersionNumber);
                    _LogFile.WriteLine(DateTime.Now.ToString());
                    // This reflects the licence state at this moment, so CalcLicenseCount must run
                    // before the service is created.
                    if (LicenseService.IsLicensed)
                        _LogFile.WriteLine("Licensed to: {0}", LicenseService.LicenseOwner);
                    else
                        _LogFile.WriteLine("Unlicensed");
                }
            }
            if(!_IsUnitTest)
                _OutputPane = GetOutputWindoWPane("Multi-Language");
        }

        public void Log(string LogText)
        {
            if (_LogFile != null)
            {
                _LogFile.Write(DateTime.Now.ToString("HH:mm:ss.ffffff: "));
                _LogFile.WriteLine(LogText);
                // The text goes to the output pane only when debug messages are enabled;
                // LogWithOutputPane echoes it regardless.
                if (!_IsUnitTest && SettingsService.GeneralSettings.ShowDebugMessages)
                    ToOutputPane(LogText + Environment.NewLine);
            }
        }

        public void LogWithoutTimestamp(string LogText)
        {
            if (_LogFile != null)
            {
                _LogFile.WriteLine(LogText);
                if (!_IsUnitTest && SettingsService.GeneralSettings.ShowDebugMessages)
                    ToOutputPane(LogText + Environment.NewLine);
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
        /// Text containing braces must not be passed as Format, since string.Format throws on it.
        /// </summary>
        public void Log(string Format, params object[] Arg)
        {
            Log(string.Format(Format, Arg));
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
            EnvDTE.Window window = GlobalService.oDte.Windows.Item(Constants.vsWindowKindOutput);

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
