/*
 * Holds one level's bit, initialization flag and optional expiry, and estimates the days left
 * until that expiry.
 */
using System;
using System.Security.Cryptography;

namespace A
{
    internal class LevelInfo
    {
        #region Constructors

        public LevelInfo()
        {
        }
        #endregion


        uint bit;

        bool initialized;

        public bool Expires;

        public short ExpiryYear; //year

        public short ExpiryMonth; //month
        
        public short ExpiryDay; //day

        public uint Bit
        {
            get { return bit; }
            set { bit = value; }
        }

        public bool Initialized
        {
            get { return initialized; }
            set { initialized = value; }
        }

        /// <summary>
        /// An estimate using 365-day years and 30-day months. For an expiry of year+1, month 3, day
        /// 10 seen on month 1, day 15: 1*365 + 2*30 + (10-15) = 420. Returns 99 when the level does
        /// not expire.
        /// </summary>
        internal int DaysRemaining()
        {
            if (Expires==true)
            {
                int x = ExpiryYear - System.DateTime.Now.Year;
                int y = ExpiryMonth - System.DateTime.Now.Month;
                // DaysInMonth throws when ExpiryMonth is outside 1..12.
                int z = Math.Min(System.DateTime.Now.Day, System.DateTime.DaysInMonth(ExpiryYear, ExpiryMonth));
                int zz = ExpiryDay - z;

                return x * 365 + (y * 30) + (zz);
            }
            else
                return 99;
        }
    }
}
