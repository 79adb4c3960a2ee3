/*
 * Turns an exception and a caller-supplied note into bindable text for an error window, and offers
 * four commands that act on it. The constructor walks the InnerException chain once, joining every
 * message and stack trace with newlines and keeping the type of the innermost exception. The save,
 * email and clipboard commands each build the same plain-text report through ReportStringAsync,
 * which switches to the Visual Studio main thread before reading the host's file version. Failures
 * in those three commands are shown in a message box and not rethrown. The continue command closes
 * whichever window is passed as its parameter.
 */
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Forms;
using System.Text;
using System.IO;
using System.Diagnostics;
using MultiLang;
using MultiLangBase;
using Microsoft.VisualStudio.Shell;
using System.Threading.Tasks;

namespace MultiLangServices
{
    class ExceptionViewModel
    {
        // Our exception information
        public string AdditionalInfo { get; }
        /// <summary>
        /// Stays the outermost exception; ReportStringAsync checks its type to add file-load
        /// details.
        /// </summary>
        private Exception _originalException;
        /// <summary>
        /// Ends as the innermost exception once the constructor's loop finishes; only its type is
        /// kept for display.
        /// </summary>
        private Exception _innerException;

        // The Exception itself
        public string ExceptionType { get; }
        /// <summary>
        /// Messages from the outermost to the innermost exception, one per line.
        /// </summary>
        public string Description { get; }
        /// <summary>
        /// Stack traces in the same order as Description, joined with newlines.
        /// </summary>
        public string StackTrace { get; }

        /// <summary>
        /// Read once from GlobalService at construction and reused in every report.
        /// </summary>
        public string VersionText { get; }

        // Simple commands supplying exception info
        public ICommand SaveReportCommand { get; private set; }
        /// <summary>
        /// The three report commands take no parameter and each rebuild the report text when they
        /// run.
        /// </summary>
        public ICommand EmailReportCommand { get; private set; }
        public ICommand ClipboardReportCommand { get; private set; }
        /// <summary>
        /// Typed on Window; the view must pass the window to close as the command parameter.
        /// </summary>
        public ICommand ContinueCommand { get; private set; }

        /// <summary>
        /// Used only to name the log file attached to the email report.
        /// </summary>
        private LoggingService _log;

        public ExceptionViewModel(Exception Exc, string additionalInfo)
        {
            _originalException = Exc;
            AdditionalInfo = additionalInfo;
            _log = LoggingService.GetService();

            // Starts at the outermost exception; each loop pass moves one level deeper. For A
            // wrapping B wrapping C, Description ends as the messages of A, B and C on three
            // lines, and ExceptionType becomes C's type.
            _innerException = _originalException;
            Description = _originalException.Message;
            StackTrace = _originalException.StackTrace;

            // Crawl the InnerException tree, collecting data
            while (_innerException.InnerException != null)
            {
                _innerException = _innerException.InnerException;
                Description = Description + Environment.NewLine + _innerException.Message;
                StackTrace = StackTrace + Environment.NewLine + _innerException.StackTrace;
            }
            ExceptionType = _innerException.GetType().ToString();

            VersionText = GlobalService.VersionString;

            // All report properties are set before the commands exist, so any command runs on
            // complete data.
            SaveReportCommand = new RelayCommand(Execute_SaveReportCommand);
            EmailReportCommand = new RelayCommand(Execute_EmailReportCommand);
            ClipboardReportCommand = new RelayCommand(Execute_ClipboardReportCommand);
            ContinueCommand = new RelayCommand<Window>(Execute_ContinueCommand);
        }



        /// <summary>
        /// Asks for a target file, suggesting MLError.txt with the text filter selected, and writes
        /// the report to it. A cancelled dialog writes nothing.
        /// </summary>
        public async void Execute_SaveReportCommand()
        {
            SaveFileDialog txtSaveDialog = new SaveFileDialog();

            txtSaveDialog.Filter = ml.ml_string(255, "txt files (*.txt)|*.txt|All files (*.*)|*.*");
            txtSaveDialog.FilterIndex = 1;
            // Restores the process's current directory after the dialog closes.
            txtSaveDialog.RestoreDirectory = true;
            txtSaveDialog.FileName = "MLError.txt";

            try
            {
                if (txtSaveDialog.ShowDialog() == DialogResult.OK)
                {
                    Stream myStream;
                    // Open the file specified by the user.
                    myStream = txtSaveDialog.OpenFile();
                    // Get a Stream Writer.
                    StreamWriter txtFile = new StreamWriter(myStream);
                    // The report is awaited before the writer closes, so the file is closed only
                    // after the full text has been written.
                    txtFile.Write(await ReportStringAsync());
                    // Complete writing.
                    txtFile.Close();
                    //Close the stream.
                    myStream.Close();
                }
            }
            catch (Exception exc)
            {
                // Any failure in the dialog, the file or the report build is shown with its
                // message. Because the method is async void, callers get no task to observe.
                System.Windows.MessageBox.Show(ml.ml_string(256, "Error saving report.") + exc.Message);
            }
        }


        /// <summary>
        /// Uses the report as the mail body, attaches the file named by the logging service and
        /// hands a fixed subject and recipient to SendMailPopup.
        /// </summary>
        public async void Execute_EmailReportCommand()
        {
            string Recipient = "bugreports@support.example";
            try
            {
                // use simple MAPI for simplest solution
                //http://www.codeproject.com/csharp/cs_sendmail.asp
                String strBody = await ReportStringAsync();

                String strSubject = "Error in Multi-Language for Visual Studio";

                MAPI mapi = new MAPI();
                mapi.AddAttachment(_log.LogName);
                mapi.AddRecipientTo(Recipient);
                mapi.SendMailPopup(strSubject, strBody);
            }
            catch (Exception exc)
            {
                // On failure, the message tells the user to save a report file and send it to the
                // same recipient by hand.
                System.Windows.MessageBox.Show(ml.ml_string(258, "Error sending email.") + exc.Message + " " + ml.ml_string(261, "Please save the information to a report file and send it via email to ") + Recipient);
            }

        }


        public async void Execute_ClipboardReportCommand()
        {
            try
            {
                // The report is built before the clipboard call, so a failure in either step lands
                // in the catch below.
                System.Windows.Clipboard.SetText(await ReportStringAsync());
            }
            catch (Exception ex)
            {
                System.Windows.MessageBox.Show("Error copying exception report to clipboard." + Environment.NewLine + ex.Message);
            }
        }

        public void Execute_ContinueCommand(Window win)
        {
            win.Close();
        }


        /// <summary>
        /// Switches to the main thread first, because reading the host's path through
        /// GlobalService.oDte is done there; callers therefore resume on the UI thread.
        /// </summary>
        private async Task<string> ReportStringAsync()
        {
            await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync();
            StringBuilder strReport = new StringBuilder();
            // The VS line is the host executable's file version in four dot-separated parts. For
            // example, major 16, minor 11, build 5 and private 1 give 16.11.5.1.
            FileVersionInfo fvi = FileVersionInfo.GetVersionInfo(GlobalService.oDte.FullName);
            string strFileVersion = string.Format("{0}.{1}.{2}.{3}", fvi.FileMajorPart, fvi.FileMinorPart, fvi.FileBuildPart, fvi.FilePrivatePart);
            // Padded labels keep the header values aligned in a fixed-width view.
            strReport.AppendLine("Date:  " + DateTime.Now);
            strReport.AppendLine("Vers:  " + VersionText);
            strReport.AppendLine("Win:   " + Environment.OSVersion.VersionString);
            strReport.AppendLine("VS:    " + strFileVersion);
            strReport.AppendLine("Excep: " + ExceptionType);
            strReport.AppendLine();
            strReport.AppendLine("Description:");
            strReport.AppendLine();
            strReport.AppendLine(Description);
            strReport.AppendLine();
            strReport.AppendLine("Additional Info:");
            strReport.AppendLine();
            strReport.AppendLine(AdditionalInfo);
            strReport.AppendLine();
            strReport.AppendLine("Stack Trace:");
            strReport.AppendLine();
            strReport.AppendLine(StackTrace);

            // Only the outermost exception is checked, so a nested FileNotFoundException adds no
            // section. These parts are appended with Append, without line breaks between them.
            if (_originalException is FileNotFoundException)
            {
                strReport.Append("FileNotFoundException:");
                var fnfe = _originalException as FileNotFoundException;
                strReport.Append("FileName: " + fnfe.FileName);
                strReport.Append("Source:   " + fnfe.Source);
                strReport.Append("FusionLog: ");
                strReport.Append(fnfe.FusionLog);
            }
            else if (_originalException is BadImageFormatException)
            {
                strReport.Append("BadImageFormatException:");
                var bife = _originalException as BadImageFormatException;
                strReport.Append("FileName: " + bife.FileName);
                strReport.Append("Source:   " + bife.Source);
                strReport.Append("FusionLog: ");
                strReport.Append(bife.FusionLog);
            }

            
            return strReport.ToString();
        }

    }
}
