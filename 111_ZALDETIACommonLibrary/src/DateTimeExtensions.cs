using System;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public static class DateTimeExtensions
    {
        /// <summary>
        /// Minimum SMALLDATETIME value 1900-01-01 00:00:00
        /// </summary>
        /// <param name="sqlDateTime">The SQL date time.</param>
        /// <returns></returns>
        public static DateTime MinValueForSmallDateTime(this DateTime sqlDateTime)
        {
            // The receiver is ignored; any DateTime gives the same fixed limit, so call it as
            // DateTime.MinValue.MinValueForSmallDateTime().
            return new DateTime(1900, 1, 1, 0, 0, 0);
        }

        /// <summary>
        /// Maximum SMALLDATETIME value 2079-06-06 23:59:00
        /// </summary>
        /// <param name="sqlDateTime">The SQL date time.</param>
        /// <returns></returns>
        public static DateTime MaxValueForSmallDateTime(this DateTime sqlDateTime)
        {
            // Seconds are zero because SMALLDATETIME stores time only to the minute.
            return new DateTime(2079, 06, 06, 23, 59, 00);
        }

        /// <summary>
        /// Maximum SMALLDATE value 2079-06-06 00:00:00
        /// (does not support time)
        /// </summary>
        /// <param name="sqlDateTime">The SQL date time.</param>
        /// <returns></returns>
        public static DateTime MaxValueForSmallDate(this DateTime sqlDateTime)
        {
            return new DateTime(2079, 06, 06, 00, 00, 00);
        }

        public static string ToUniversalSortableString(this DateTime time)
        {
            // The pattern appends a literal 'Z' but does not convert to UTC, so the value is
            // written in whatever kind it already has.
            return time.ToString(CultureInfo.InvariantCulture.DateTimeFormat.UniversalSortableDateTimePattern);
        }

        public static DateTime ParseUniversalSortableString(this string value)
        {
            // Input must match the pattern exactly, for example "2020-01-31 13:45:00Z", or a
            // FormatException is thrown.
            return DateTime.ParseExact(value, CultureInfo.InvariantCulture.DateTimeFormat.UniversalSortableDateTimePattern, CultureInfo.InvariantCulture);
        }
    }
}
