/*
 * Static helpers that parse strings into DateTime, convert between DateTime and seconds since
 * 1970-01-01, and build dates safely, substituting the current local time when input is invalid.
 */
using System;

namespace DbCapCommon
{
    public class V1Date
    {
        public static DateTime SetDateTime(string strvalue)
        {
            DateTime objReturn;
            if (DateTime.TryParse(strvalue, out objReturn))
            {
                return objReturn;
            }
            // An unparseable or null string yields the current time, so callers cannot tell a
            // failed parse from a real value.
            objReturn = DateTime.Now;
            return objReturn;

        }

        public static double ConvertDateToSeconds(DateTime objdate)
        {
            DateTime epochDate = new DateTime(1970,1,1,0,0,0);
            TimeSpan tstemp;
            tstemp = objdate - epochDate;
            // Integer tick division truncates toward zero before widening to double, so 1.9 s
            // gives 1 and -1.5 s gives -1.
            double returnval = (tstemp.Ticks / TimeSpan.TicksPerSecond);

            return returnval;
        }

        public static DateTime ConvertSecondsToDate(double dateseconds)
        {
            DateTime epoch = new DateTime(1970, 1, 1, 0, 0, 0);
            // Fractional seconds survive to tick precision; 0.5 becomes 5,000,000 ticks.
            long longNanoSecs = System.Convert.ToInt64(dateseconds * TimeSpan.TicksPerSecond);

            TimeSpan spandate = new TimeSpan(longNanoSecs);

            return epoch.Add(spandate);
        }

        public static bool TryCreate(int year, int month, int day, int hour, int min, int second, out DateTime objdate)
        {
            try
            {
                objdate = new DateTime(year, month, day, hour, min, second);
                return true;
            }
            catch (Exception ex)
            {
                // Out-of-range parts land here; the out value is only meaningful when true is
                // returned.
                objdate = DateTime.Now;
                return false;
            }
        }

    }//class
}//namespace
