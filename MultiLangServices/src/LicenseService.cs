using System;
using System.Windows;

using EnvDTE;

using KeyGenMultiLanguage;

using Microsoft.VisualStudio.Shell;
using Microsoft.VisualStudio.Shell.Interop;
using Microsoft.VisualStudio.ComponentModelHost;
using Microsoft.VisualStudio.TextManager.Interop;
using Microsoft.VisualStudio.LanguageServices;
using Microsoft.VisualStudio.Text;
using Microsoft.VisualStudio.Editor;
using Microsoft.VisualStudio.Text.Editor;

using MultiLang;

namespace MultiLangServices
{
	/// <summary>
	/// The class MultiLang uses to access license information
	/// </summary>
	public class LicenseService
	{
		/////////////////////
		// static methods: //
		/////////////////////

		static bool _Initialized = false;

		/// <summary>
		/// Get the license key
		/// </summary>
		public static string LicenseKey { get; private set; }

		/// <summary>
		/// Get the license owner name
		/// </summary>
		public static string LicenseOwner { get; private set; }

		/// <summary>
		/// Returns number of remaining licensed projects
		/// </summary>
		public static int LicenseCount { get; private set; }

		/// <summary>
		/// Returns true if current installation is licensed
		/// </summary>
		public static bool IsLicensed { get; internal set; }

		/// <summary>
		/// Returns true for a company license
		/// </summary>
		public static bool IsCompanyLicense { get; private set; }

		/// <summary>
		/// Number of times do display a nag dialog or similar before disabling the function
		/// </summary>
		public static int ChancesLeft { get; set; } = 3;

		/// <summary>
		/// Initialize the service
		/// </summary>
		public static void InitService(string Owner, string Key)
		{
			// Only the first call computes the licence. Later calls are ignored even when they
			// pass another owner or key; use CalcLicenseCount to recompute.
			if (!_Initialized)
			{
				CalcLicenseCount(Owner, Key);
				_Initialized = true;
			}
		}

		/// <summary>
		/// Calculate license value
		/// </summary>
		/// <param name="Owner">Owner name</param>
		/// <param name="Key">The encrypted license key</param>
		public static void CalcLicenseCount(string Owner, string Key)
		{
			LicenseOwner = Owner;
			LicenseKey = Key;
			// Reset before evaluation, so any path that ends with a count of 0 reports unlicensed.
			IsLicensed = false;

			// These owner names always get a count of 0, and the key is not checked for them.
			if (LicenseOwner == "JaneDoe")
				{ LicenseCount = 0; }
			else
				if (LicenseOwner == "board4all")
				{ LicenseCount = 0;}
				else
				{
					LicenseCalc calc = new LicenseCalc();
					LicenseCount = calc.CalcLicenseCount(Owner, Key);
				}

			//Post process license
			if (LicenseCount > 0)
			{
				IsLicensed = true;
				// Counts of 243 and above become 2 raised to (count - 241). For example, 243 gives
				// 2^2 = 4 and 245 gives 2^4 = 16.
				if (LicenseCount >= 243)
				{
					IsCompanyLicense = true;
					LicenseCount = (int)Math.Pow(2, LicenseCount - 241);
				}

				// The trial branch needs the owner to start with yyyyMMdd. Any non-numeric or
				// out-of-range date goes to the catch block below.
				if (LicenseCount == 240)
				{ //Trial (24 hours)
					try
					{
						int lYear = Convert.ToInt32(LicenseOwner.Substring(0, 4));
						int lMonth = Convert.ToInt32(LicenseOwner.Substring(4, 2));
						int lDay = Convert.ToInt32(LicenseOwner.Substring(6, 2));
						DateTime Now = DateTime.Now;
						DateTime Stop = new DateTime(lYear, lMonth, lDay);
						// The stop date has midnight as its time, so the trial is valid until
						// midnight at the end of the following day, by local time.
						if (Stop.AddDays(1) > Now)
							LicenseCount = 1;
						else
						{
							LicenseCount = 0;
							IsLicensed = false;
							System.Windows.Forms.MessageBox.Show(
								string.Format(ml.ml_string(252, "Trial period expired on {0:D}"), Stop), "Multi-Language", System.Windows.Forms.MessageBoxButtons.OK);
						}
					}
					catch (System.Exception)
					{
						System.Windows.Forms.MessageBox.Show("Exception decoding end of trial period", "Multi-Language", System.Windows.Forms.MessageBoxButtons.OK);
						LicenseCount = 0;
						IsLicensed = false;
					}
				}
			}
		}

		/// <summary>
		/// Show a window that's displayed by unlicensed copies each time the tool runs.
		/// </summary>
		public static void ShowNagScreen()
		{
			if (IsLicensed)
				return;

			// Shown modally on every call while unlicensed, and owned by the window that hosts the
			// tool window.
			NagScreen win = new NagScreen();
			win.Owner = System.Windows.Window.GetWindow(GlobalService.WPFToolWindow);
			win.ShowDialog();
		}
	}
}
