using KeyGenMultiLanguage;
using System;
using static System.Math;
using System.Windows;

namespace MultiLangServices
{
    /// <summary>
    /// Licence state lives in statics, so one result applies process-wide and each call to
    /// CalcLicenseCount overwrites it.
    /// </summary>
    public class LicenseService
    {
        public static string LicenseKey { get; private set; }
        public static string LicenseOwner { get; private set; }
        public static int LicenseCount { get; private set; }
        public static bool IsLicensed { get; internal set; }
        public static bool IsCompanyLicense { get; private set; }
        public static int ChancesLeft { get; set; } = 3;

        public static void CalcLicenseCount(string Owner, string Key)
        {
            LicenseOwner = Owner;
            LicenseKey = Key;
            IsLicensed = false;

            // These two owner names are refused whatever the key.
            if(LicenseOwner == "JonArbuckle")
                LicenseCount = 0;
            else if (LicenseOwner == "board4all")
                LicenseCount = 0;
            else
            {
                LicenseCalc LC = new LicenseCalc();
                LicenseCount = LC.CalcLicenseCount(Owner, Key);
            }
            if (LicenseCount > 0)
            {
                IsLicensed = true;
                // Counts of 243 and above are company licences mapped to a power of two, e.g. 243
                // becomes 2^2 = 4; the result can never be 240.
                if(LicenseCount >= 243)
                {
                    IsCompanyLicense = true;
                    LicenseCount = (int)Pow(2.0, LicenseCount -241);
                }
                if (LicenseCount == 240) // trial period
                {
                    try
                    {
                        // The owner must start with the end date as yyyyMMdd; a short owner, a
                        // non-numeric owner or an impossible date lands in the catch and turns the
                        // licence off.
                        string YearPart = LicenseOwner.Substring(0, 4);
                        string MonthPart = LicenseOwner.Substring(4, 2);
                        string DayPart = LicenseOwner.Substring(6, 2);
                        int YearAsInt = Convert.ToInt32(YearPart);
                        int MonthAsInt = Convert.ToInt32(MonthPart);
                        int DayAsInt = Convert.ToInt32(DayPart);
                        DateTime Now = DateTime.Now;
                        DateTime End = new DateTime(YearAsInt, MonthAsInt, DayAsInt);
                        // Adding a day keeps the trial valid through the whole end day.
                        if (End.AddDays(1) > Now) 
                            LicenseCount = 1;
                        else
                        {
                            LicenseCount = 0;
                            IsLicensed = false;
                            MessageBox.Show(string.Format("Trial period expired on {0:D}", End), "Multi-Language", MessageBoxButton.OK);
                        }
                    }
                    catch (Exception )
                    {
                        MessageBox.Show("Exception decoding end of trial period", "Multi-Language", MessageBoxButton.OK);
                        LicenseCount = 0;
                        IsLicensed = false;
                    }
                }
            }
        }
    }
}
