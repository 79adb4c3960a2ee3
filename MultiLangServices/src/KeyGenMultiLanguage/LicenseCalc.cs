using System;

namespace KeyGenMultiLanguage
{
    internal class LicenseCalc
    {
        private const int LIC_COUNTMAX = 255;
        private const Int64 Mask32 = 0xffffffff;

        private long mlQuersumme;
        private long lXOR;

        /// <summary>
        /// Besides returning the basis, this sets mlQuersumme and lXOR, which the encode and decode
        /// steps read. It must run before them.
        /// </summary>
        private Int64 BasisKey(string sLicenseOwner)
        {
            // placeholder: the private table of 100 divisor values goes here
            int[] mlDivisor = new int[100];
            mlQuersumme = 0;

            int p = 0;
            Int64 x = 0;
            int y = 0;

            p = sLicenseOwner.Length;
            // Only the first 99 characters count. Divisor index 0 is never used, because character
            // y-1 pairs with divisor y.
            if (p >= mlDivisor.Length)
            {
                p = mlDivisor.Length - 1;
            }
            for (y = 1; y <= p; y++)
            {
                char sChar = sLicenseOwner[y-1];
                x = x + Convert.ToInt64(mlDivisor[y]) * Convert.ToUInt16(sChar);
                mlQuersumme = mlQuersumme + Convert.ToUInt16(sChar); // Quersumme
            }
            mlQuersumme = mlQuersumme & 0x7FFF;
            // Multiplication binds before &. For owner "AB": sum 131, lXOR = 131 + (131*65536 &
            // 0x3FFFFFFF) = 8585347.
            lXOR = mlQuersumme + (0x10000 * mlQuersumme & 0x3FFFFFFF);
            return x;
        }

        private Int64 EncodeLicenseCount(int lCount)
        {
                return (mlQuersumme * lCount * 100) ^ lXOR;
        }

        private int DecodeLicenseCount(Int64 lKey)
        {
            int mLicenseCount = 0;
            Double d = 0;
            d = ((lKey ^ lXOR) / (Double)mlQuersumme) / 100;
            // Only a whole count from 1 to 255 is accepted. Anything else decodes as 0.
            if (Convert.ToInt32(d) == d && d <= LIC_COUNTMAX && d > 0)
            {
                mLicenseCount = Convert.ToInt32(d);
            }
            else
            {
                mLicenseCount = 0;
            }
            return mLicenseCount;
        }

        internal Int64 CalcKey(string LicenseOwner, int LicenseCount)
        {
            // Order matters: BasisKey sets the state that EncodeLicenseCount uses.
            Int64 Basis = BasisKey(LicenseOwner);
            Int64 Encoded = EncodeLicenseCount(LicenseCount);
            return Basis + Encoded;
        }

        internal int CalcLicenseCount(string LicenseOwner, string Key)
        {
            Int64 BasisK = 0, Encoded = 0;
            int result = 0;
            // A null or empty owner always gives 0 seats.
            if (!String.IsNullOrEmpty(LicenseOwner))
            {
                Int64 intKey = UnformatKey(Key);
                BasisK = BasisKey(LicenseOwner);
                // The formatted key carries only 32 bits, so the difference is compared in that
                // same width.
                Encoded = (intKey - BasisK) & Mask32;
                result = DecodeLicenseCount(Encoded);
            }
            return result;
        }

        public string FormatKey(Int64 Key)
        {
            // The bytes are little-endian, so bytes 0-1 hold the low 16 bits and bytes 2-3 the
            // next 16. Bits above 32 are dropped. Example: 0x00012345 gives "00001-09029".
            byte[] b = BitConverter.GetBytes(Key);
            UInt16 lowByte = BitConverter.ToUInt16(b, 0);
            UInt16 highByte = BitConverter.ToUInt16(b, 2);
            return String.Format("{0:00000}-{1:00000}", highByte, lowByte);
        }

        private Int64 UnformatKey(string Key)
        {
            string[] a = null;
            int highUint = 0, lowUint = 0;
            Int64 key = 0;
            a = Key.Split('-');
            // Any other number of parts gives key 0. A half that does not parse counts as 0.
            if (a.Length == 2)
            {
                int.TryParse(a[0], out highUint);
                int.TryParse(a[1], out lowUint);
                key = (Convert.ToInt64(highUint) * 65536) + Convert.ToInt64(lowUint);
                key = key & Mask32;
            }
            return key;
        }

        public string CalcAndFormatKey(string LicenseOwner, int LicenseCount)
        {
            long mKey = CalcKey(LicenseOwner, LicenseCount);
            return FormatKey(mKey);
        }

    }
}
