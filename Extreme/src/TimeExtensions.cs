using System;
namespace Extreme
{
    /// <summary>
    /// Offers various extension to System.DateTime.
    /// </summary>
    static class TimeExtensions
    {
        #region Constants
        const long TicksPerMicrosecond = 10L;
        const long TicksPerMillisecond = TicksPerMicrosecond * 1000L;
        const long TicksPerSecond = TicksPerMillisecond * 1000L;
        const long TicksPerMinute = TicksPerSecond * 60L;
        const long TicksPerHour = TicksPerMinute * 60L;
        const long TicksPerDay = TicksPerHour * 24L;
        #endregion
        #region Public methods
        /// <summary>
        /// Update specified date-time value with a new hour.
        /// </summary>
        public static DateTime StartOfHour(this DateTime date)
        {
            // Drops all ticks below a whole hour and keeps the DateTime value as given.
            return new DateTime(date.Ticks - date.Ticks % TimeExtensions.TicksPerHour);
        }
        public static DateTime EndOfHour(this DateTime date)
        {
            // Gives the last whole second of the hour, hh:59:59, and ignores any sub-second part.
            return new DateTime(date.Ticks - date.Ticks %
                TimeExtensions.TicksPerHour + TimeExtensions.TicksPerHour
                - TimeExtensions.TicksPerSecond);
        }
        public static DateTime StartOfDay(this DateTime date)
        {
            // Drops the time of day; the new DateTime is built from ticks alone.
            return new DateTime(date.Ticks - date.Ticks %
                TimeExtensions.TicksPerDay);
        }
        public static DateTime EndOfDay(this DateTime date)
        {
            // Gives 23:59:59 on the same day.
            return new DateTime(date.Ticks - date.Ticks %
                TimeExtensions.TicksPerDay + TimeExtensions.TicksPerDay - TimeExtensions.TicksPerSecond);
        }
        /// <summary>
        /// Update specified date-time value with a new month start date.
        /// </summary>
        public static DateTime StartOfMonth(this DateTime date)
        {
            // The result is always at midnight and drops any time of day.
            return new DateTime(date.Year, date.Month, 1);
        }
        public static DateTime EndOfMonth(this DateTime date)
        {
            // The month rolls over into the next year, so December becomes 1 January of the
            // following year, minus one day, which is 31 December.
            int year = date.Year, month = date.Month + 1;
            if (month > 12) {
                month -= 12;
                year++;
            }
            return new DateTime(year, month, 1).AddDays(-1.0);
        }
        /// <summary>
        /// Update specified date-time value with a new year start date.
        /// </summary>
        public static DateTime StartOfYear(this DateTime date)
        {
            return new DateTime(date.Year, 1, 1);
        }
        /// <summary>
        /// Update specified date-time value with a new year end date.
        /// </summary>
        public static DateTime EndOfYear(this DateTime date)
        {
            // The result is 31 December at midnight, not the last tick of the year.
            return new DateTime(date.Year + 1, 1, 1).AddDays(-1.0);
        }
        #endregion
    }
}
