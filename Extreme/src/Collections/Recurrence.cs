/*
 * Builds sequences of DateTime values from a step (a count of a time unit) and an optional offset
 * inside each period. The public presets and the builder methods Day, Month and Monday to Sunday
 * only construct immutable instances. Each CreateDateIndex overload fills a buffer through one of
 * the two Generate methods. Generate first snaps the start with Close to get an anchor. It then
 * picks one of five strategies through GetRecurrenceType and computes every date from that anchor
 * plus a whole number of steps and the offset. Tick-sized parts go through ConvertToTicks and
 * month-sized parts through ConvertToMonths. The weekday strategy moves forward to the chosen day
 * of the week.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Globalization;
using SortOrder = Extreme.Statistics.SortOrder;
namespace Extreme.Collections
{
    /// <summary>
    /// Create recurring date and time series.
    /// </summary>
    public class Recurrence
    {
        /// <summary>
        /// Recurrence method.
        /// </summary>
        private enum RecurrenceType
        {
            /// <summary>
            /// TimeSpan recurrence.
            /// </summary>
            TimeSpan,
            /// <summary>
            /// Month and TimeSpan recurrence.
            /// </summary>
            Monthly,
            /// <summary>
            /// TimeSpan and Month recurrence.
            /// </summary>
            TimeSpanByMonth,
            /// <summary>
            /// Month and Month recurrence.
            /// </summary>
            YearlyByMonth,
            /// <summary>
            /// Nth weekday of the month recurrence.
            /// </summary>
            YearlyByWeekday
        }
        #region Ticks => TimeSpan conversions
        /// <summary>
        /// A DateTime tick is 100 nanoseconds, so 10 ticks make a microsecond, and each larger
        /// constant is built from the one before it.
        /// </summary>
        private const long TicksPerMicrosecond = 10;
        private const long TicksPerMillisecond = TicksPerMicrosecond * 1000;
        private const long TicksPerSecond = TicksPerMillisecond * 1000;
        private const long TicksPerMinute = TicksPerSecond * 60;
        private const long TicksPerHour = TicksPerMinute * 60;
        private const long TicksPerDay = TicksPerHour * 24;
        /// <summary>
        /// ConvertToTicks indexes this table by the unit's integer value, so its order must match
        /// DateTimeUnit's order; entry 0 gives zero ticks and the last entry holds seven days.
        /// </summary>
        private static readonly long[] timeUnitTimeSpan =
            new [] { 0L, TicksPerMicrosecond, TicksPerMillisecond, TicksPerSecond, TicksPerMinute,
                TicksPerHour, TicksPerDay, TicksPerDay * 7 };
        #endregion
        #region Month => TimeUnit conversions
        // number -> time unit
        private static readonly int[] monthTimeUnit = new[] { 1, 3, 6, 12 };
        #endregion
        #region Overloads

        /// <summary>
        /// Repeat daily.
        /// </summary>
        public static readonly Recurrence Daily
            = new Recurrence(1, DateTimeUnit.Day);

        /// <summary>
        /// Repeat monthly.
        /// </summary>
        public static readonly Recurrence Monthly
            = new Recurrence(1, DateTimeUnit.Month);

        /// <summary>
        /// Repeat weekly.
        /// </summary>
        public static readonly Recurrence Weekly
            = new Recurrence(1, DateTimeUnit.Week);

        /// <summary>
        /// Repeat quarterly.
        /// </summary>
        public static readonly Recurrence Quarterly
            = new Recurrence(1, DateTimeUnit.Quarter);

        /// <summary>
        /// Repeat yearly.
        /// </summary>
        public static readonly Recurrence Yearly
            = new Recurrence(1, DateTimeUnit.Year);

        /// <summary>
        /// Repeat daily, with no offset.
        /// </summary>
        public static readonly Recurrence StartOfDay
            = new Recurrence(1, DateTimeUnit.Day, 0, DateTimeUnit.Hour);

        /// <summary>
        /// Repeat monthly, with no offset.
        /// </summary>
        public static readonly Recurrence StartOfMonth
            = new Recurrence(1, DateTimeUnit.Month, 0, DateTimeUnit.Day);

        /// <summary>
        /// Repeat quarterly, with no offset.
        /// </summary>
        public static readonly Recurrence StartOfQuarter
            = new Recurrence(1, DateTimeUnit.Quarter, 0, DateTimeUnit.Month);

        /// <summary>
        /// Repeat yearly, with no offset.
        /// </summary>
        public static readonly Recurrence StartOfYear
            = new Recurrence(1, DateTimeUnit.Year, 0, DateTimeUnit.Month);

        /// <summary>
        /// Repeat daily, starting a minute before midnight.
        /// </summary>
        public static readonly Recurrence EndOfDay
            = new Recurrence(1, DateTimeUnit.Day, -1, DateTimeUnit.Minute);

        /// <summary>
        /// Repeat monthly, at last day of the month (midnight).
        /// </summary>
        public static readonly Recurrence EndOfMonth
            = new Recurrence(1, DateTimeUnit.Month, -1, DateTimeUnit.Day);

        /// <summary>
        /// Repeat quarterly, at last day of the quarter (midnight).
        /// </summary>
        public static readonly Recurrence EndOfQuarter
            = new Recurrence(1, DateTimeUnit.Quarter, -1, DateTimeUnit.Day);

        /// <summary>
        /// Repeat yearly, at last day of the last month (midnight).
        /// </summary>
        public static readonly Recurrence EndOfYear
            = new Recurrence(1, DateTimeUnit.Year, -1, DateTimeUnit.Day);
        #endregion

        #region Private constructors

        /// <summary>
        /// Get the recurrence type.
        /// </summary>
        private RecurrenceType GetRecurrenceType()
        {
            // Units are compared by enum order. A recurrence of Month or longer steps with
            // AddMonths, and shorter ones step in ticks. For example, Monthly.Friday(2) pairs
            // Month with Week and gives YearlyByWeekday, StartOfYear pairs Year with Month and
            // gives YearlyByMonth, and EndOfMonth pairs Month with Day and gives Monthly.
            if (recurrenceTimeUnit >= DateTimeUnit.Month) {
                // With a month-based step, the offset unit decides whether the offset is added as
                // months, as a weekday search or as ticks.
                if (timeSpanTimeUnit >= DateTimeUnit.Month)
                    return RecurrenceType.YearlyByMonth;
                else if (timeSpanTimeUnit == DateTimeUnit.Week)
                    return RecurrenceType.YearlyByWeekday;
                else
                    return RecurrenceType.Monthly;
            }
            else if (timeSpanTimeUnit >= DateTimeUnit.Month)
                return RecurrenceType.TimeSpanByMonth;
            else
                return RecurrenceType.TimeSpan;
        }
        /// <summary>
        /// The offset number stays 0 and the offset unit keeps its default value, so the step alone
        /// sets the spacing.
        /// </summary>
        private Recurrence(int number, DateTimeUnit recurrenceTimeUnit) {
            this.recurrenceNumber = number;
            this.recurrenceTimeUnit = recurrenceTimeUnit;
            this.inclusive = false;
        }
        /// <summary>
        /// The offset counts units from the start of each period when it is zero or positive, and
        /// back from the start of the next period when it is negative (see Close).
        /// </summary>
        private Recurrence(int number, DateTimeUnit recurrenceTimeUnit,
            int timeSpanNumber, DateTimeUnit timeSpanTimeUnit) {
            this.recurrenceNumber = number;
            this.recurrenceTimeUnit = recurrenceTimeUnit;
            this.timeSpanNumber = timeSpanNumber;
            // A zero offset keeps its unit, so Close still snaps the start date to the period
            // start and the zero tick or month offset adds nothing.
            this.timeSpanTimeUnit = timeSpanTimeUnit;
            // A Week offset needs a target weekday, and the culture's first day of the week serves
            // as that target.
            if (timeSpanTimeUnit == DateTimeUnit.Week)
                this.firstWeekday = CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek;
            this.inclusive = false;
        }
        /// <summary>
        /// fromEnd negates the count, which makes Close move the anchor to the next period start;
        /// the weekday generator then steps back whole weeks from there.
        /// </summary>
        private Recurrence(int number, DateTimeUnit recurrenceTimeUnit,
            int timeSpanNumber, DateTimeUnit timeSpanTimeUnit, DayOfWeek firstWeekday, bool fromEnd) {
            this.recurrenceNumber = number;
            this.recurrenceTimeUnit = recurrenceTimeUnit;
            this.timeSpanNumber = fromEnd ? -timeSpanNumber : timeSpanNumber;
            // A zero count stores None as the offset unit, so Close does not snap the start and
            // GetRecurrenceType does not choose the weekday branch.
            this.timeSpanTimeUnit = timeSpanNumber == 0 ? DateTimeUnit.None
                : timeSpanTimeUnit;
            this.firstWeekday = firstWeekday;
            this.inclusive = false;
        }
        #endregion
        #region Instance members
        /// <summary>
        /// Fields describing the recurrence.
        /// </summary>
        readonly int recurrenceNumber;
        /// <summary>
        /// Together with recurrenceNumber this sets the distance between consecutive dates.
        /// </summary>
        readonly DateTimeUnit recurrenceTimeUnit;
        /// <summary>
        /// Zero-based offset inside a period; a negative value counts back from the end of the
        /// period.
        /// </summary>
        readonly int timeSpanNumber;
        readonly DateTimeUnit timeSpanTimeUnit;
        readonly bool inclusive;
        /// <summary>
        /// Read only by the weekday branches, which move each candidate date forward to this day.
        /// </summary>
        readonly DayOfWeek firstWeekday;
        #endregion
        #region Public methods

        /// <summary>
        /// Create a discrete sequence of DateTime objects.
        /// </summary>
        /// <param name="startDate">Starting date.</param>
        /// <param name="length">Length of the sequence.</param>
        /// <param name="sortOrder">Sort order.</param>
        /// <returns>DateTime index.</returns>
        public Index<DateTime> CreateDateIndex(DateTime startDate, int length,
            SortOrder sortOrder = SortOrder.Ascending)
        {
            // A negative length makes the array allocation throw OverflowException, and a zero
            // length yields an empty index because Generate returns at once.
            DateTime[] dates = new DateTime[length];
            Generate(startDate, length, sortOrder, dates);
            return Index.Create((IEnumerable<DateTime>)dates, false);
        }
        /// <summary>
        /// Create a continuous sequence of DateTime objects.
        /// </summary>
        /// <param name="startDate">Starting date.</param>
        /// <param name="endDate">End date.</param>
        /// <remarks>The resulting index will contain all dates from the
        /// specified range, both inclusive.</remarks>
        /// <returns>DateTime index.</returns>
        public Index<DateTime> CreateDateIndex(DateTime startDate,
            DateTime endDate)
        {
            // The range overload fixes no count, so the list grows as dates are produced, in
            // ascending or descending order depending on which bound is later.
            List<DateTime> dates = new List<DateTime>();
            Generate(startDate, endDate, dates);
            return Index.Create((IEnumerable<DateTime>)dates, false);
        }
        /// <summary>
        /// Create a discrete sequence of DateTime objects.
        /// </summary>
        /// <param name="startDate">Starting date.</param>
        /// <param name="timeSpan">TimeSpan.</param>
        /// <returns>DateTime index.</returns>
        public Index<DateTime> CreateDateIndex(DateTime startDate, TimeSpan timeSpan)
        {
            // A negative span puts the end before the start, so the range is produced in
            // descending order.
            return CreateDateIndex(startDate, startDate.Add(timeSpan));
        }
        #endregion
        #region Discrete sequence of DateTime objects
        /// <summary>
        /// Add periods.
        /// </summary>
        private DateTime Add(DateTime date, int periods = 1)
        {
            // Moves by periods times one recurrence unit, ignoring recurrenceNumber; Close calls
            // it with 1 to reach the start of the next period.
            switch (recurrenceTimeUnit) {
                case DateTimeUnit.Microsecond:
                    // Microseconds are added as ticks, 10 per microsecond.
                    return date.AddTicks(periods * TicksPerMicrosecond);
                case DateTimeUnit.Millisecond:
                    return date.AddMilliseconds(periods);
                case DateTimeUnit.Second:
                    return date.AddSeconds(periods);
                case DateTimeUnit.Minute:
                    return date.AddMinutes(periods);
                case DateTimeUnit.Hour:
                    return date.AddHours(periods);
                case DateTimeUnit.Day:
                    return date.AddDays(periods);
                case DateTimeUnit.Week:
                    return date.AddDays(periods * 7);
                case DateTimeUnit.Month:
                    // AddMonths clamps to the last valid day, so the 31st plus one month lands on
                    // the 30th when the next month has 30 days.
                    return date.AddMonths(periods);
                case DateTimeUnit.Quarter:
                    return date.AddMonths(periods * 3);
                case DateTimeUnit.Semester:
                    return date.AddMonths(periods * 6);
                case DateTimeUnit.Year:
                    return date.AddYears(periods);
                default:
                    // Units with no case here, such as None, leave the date unchanged.
                    return date;
            }
        }
        /// <summary>
        /// Close date to the start of the recurrence period.
        /// </summary>
        private DateTime Close(DateTime date)
        {
            // The start is snapped only when an offset unit is set, so offset-free patterns start
            // from the exact given time.
            if (timeSpanTimeUnit != DateTimeUnit.None) date = Close(date, recurrenceTimeUnit);
            // A negative offset counts from the period end. For EndOfMonth, a start on the 15th
            // snaps to the 1st and moves to the 1st of the next month. The -1 day offset then
            // gives the last day of the start month.
            if (timeSpanNumber < 0) date = Add(date, 1);
            return date;
        }
        /// <summary>
        /// Close date back up to specified time period.
        /// </summary>
        /// <param name="date">Date to close.</param>
        /// <param name="timePeriod">TimePeriod to use for close.</param>
        /// <returns>Closed up date.</returns>
        private DateTime Close(DateTime date, DateTimeUnit timePeriod)
        {
            switch (timePeriod) {
                case DateTimeUnit.Microsecond:
                    // Subtracting the remainder truncates the ticks to a whole unit; the minute
                    // case below removes seconds and anything smaller.
                    return new DateTime(date.Ticks - date.Ticks % TicksPerMicrosecond);
                case DateTimeUnit.Millisecond:
                    return new DateTime(date.Ticks - date.Ticks % TicksPerMillisecond);
                case DateTimeUnit.Second:
                    return new DateTime(date.Ticks - date.Ticks % TicksPerSecond);
                case DateTimeUnit.Minute:
                    return new DateTime(date.Ticks - date.Ticks % TicksPerMinute);
                case DateTimeUnit.Hour:
                    return date.StartOfHour();
                case DateTimeUnit.Day:
                    return date.StartOfDay();
                case DateTimeUnit.Week:
                    // Gives days from the input back to the culture's first weekday, moved into the
                    // range -6..0 so the result is never later than the input.
                    int daysDiff = (int)CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek - (int)date.DayOfWeek;
                    // A positive difference means the first weekday falls later in the numbering;
                    // 7 is taken off to make it a step back. A negative difference already is the
                    // step back within the week and is used as it stands.
                    if (daysDiff > 0) daysDiff -= 7;
                    return date.AddDays(daysDiff);
                case DateTimeUnit.Month:
                    return date.StartOfMonth();
                case DateTimeUnit.Quarter:
                    date = date.StartOfMonth();
                    // The C# remainder keeps the sign of the dividend: month 5 gives (1-5)%3 = -1
                    // and lands on April, month 4 gives 0, and month 1 gives 0.
                    return date.AddMonths((1 - date.Month) % 3);
                case DateTimeUnit.Semester:
                    date = date.StartOfMonth();
                    // Month 9 gives (1-9)%6 = -2 and lands on July, the start of the second
                    // half-year.
                    return date.AddMonths((1 - date.Month) % 6);
                case DateTimeUnit.Year:
                    return date.StartOfYear();
                default:
                    return date;
            }
        }
        /// <summary>
        /// Convert timeUnit and number to recurrence conversion factor.
        /// </summary>
        private int ConvertToMonths(DateTimeUnit timeUnit, int number)
        {
            // An offset of 0 to 3 from Month selects 1, 3, 6 or 12 months per unit. Callers pass
            // only units that GetRecurrenceType found at or after Month; a unit before Month would
            // give a negative index and throw IndexOutOfRangeException.
            return monthTimeUnit[timeUnit - DateTimeUnit.Month]
                * number;
        }
        /// <summary>
        /// Convert timeUnit and number to TimeSpan conversion factor.
        /// </summary>
        private long ConvertToTicks(DateTimeUnit timeUnit, int number)
        {
            // A negative count gives a negative tick span, which is how end-relative offsets move
            // back.
            return timeUnitTimeSpan[(int)timeUnit] * number;
        }
        /// <summary>
        /// Generate a continuous sequence of DateTime objects.
        /// </summary>
        /// <param name="startDate">Start date.</param>
        /// <param name="endDate">End date.</param>
        /// <param name="dates">List of dates.</param>
        private void Generate(DateTime startDate, DateTime endDate,
            IList<DateTime> dates)
        {
            // Descending output is chosen when the start lies after the end, and the loops then
            // walk the steps backwards.
            bool descending = startDate > endDate;
            // The anchor can fall before startDate, so each loop filters its output against
            // startDate.
            DateTime startTime = Close(startDate);
            // step counts whole periods from the anchor and becomes negative in descending mode.
            int step = 0;
            long step2, timeSpanStepSize;
            DateTime nextDate;
            int monthStepSize;
            int monthTimeSpanStepSize;
            switch (GetRecurrenceType()) {
                case RecurrenceType.TimeSpan:
                    // For example, a two-hour step with a 30-minute offset gives step2 =
                    // 72,000,000,000 ticks and timeSpanStepSize = 18,000,000,000 ticks.
                    step2 = ConvertToTicks(recurrenceTimeUnit, recurrenceNumber);
                    timeSpanStepSize = ConvertToTicks(timeSpanTimeUnit, timeSpanNumber);
                    nextDate = startTime.AddTicks(timeSpanStepSize);
                    if (descending) {
                        while (nextDate >= endDate) {
                            // Dates between the anchor and the start are walked past but not
                            // emitted.
                            if (nextDate <= startDate) dates.Add(nextDate);
                            step--;
                            // Every date is recomputed from the anchor instead of from the
                            // previous date, so a rounding or clamping in one step never carries
                            // into the next.
                            nextDate = startTime.AddTicks(step * step2 + timeSpanStepSize);
                        }
                    }
                    else {
                        while (nextDate <= endDate) {
                            if (nextDate >= startDate) dates.Add(nextDate);
                            step++;
                            nextDate = startTime.AddTicks(step * step2 + timeSpanStepSize);
                        }
                    }
                    break;
                // Steps in months and then adds a fixed tick offset, such as -1 day for period
                // ends.
                case RecurrenceType.Monthly:
                    monthStepSize = ConvertToMonths(recurrenceTimeUnit, recurrenceNumber);
                    timeSpanStepSize = ConvertToTicks(timeSpanTimeUnit, timeSpanNumber);
                    nextDate = startTime.AddTicks(timeSpanStepSize);
                    if (descending) {
                        while (nextDate >= endDate) {
                            if (nextDate <= startDate) dates.Add(nextDate);
                            step--;
                            // Computing from the anchor keeps the day from drifting. An anchor on
                            // the 31st gives the 30th one month later but the 31st again two
                            // months later.
                            nextDate = startTime.AddMonths(step * monthStepSize).AddTicks(timeSpanStepSize);
                        }
                    }
                    else {
                        while (nextDate <= endDate) {
                            if (nextDate >= startDate) dates.Add(nextDate);
                            step++;
                            nextDate = startTime.AddMonths(step * monthStepSize).AddTicks(timeSpanStepSize);
                        }
                    }
                    break;
                // Steps in ticks and then shifts each date by a fixed number of months.
                case RecurrenceType.TimeSpanByMonth:
                    step2 = ConvertToTicks(recurrenceTimeUnit, recurrenceNumber);
                    monthStepSize = ConvertToMonths(timeSpanTimeUnit, timeSpanNumber);
                    nextDate = startTime.AddMonths(monthStepSize);
                    if (descending) {
                        while (nextDate >= endDate) {
                            if (nextDate <= startDate) dates.Add(nextDate);
                            step--;
                            nextDate = startTime.AddTicks(step * step2).AddMonths(monthStepSize);
                        }
                    }
                    else {
                        while (nextDate <= endDate) {
                            if (nextDate >= startDate) dates.Add(nextDate);
                            step++;
                            nextDate = startTime.AddTicks(step * step2).AddMonths(monthStepSize);
                        }
                    }
                    break;
                // For Yearly.Month(3) the anchor is January 1st, the offset is 2 months, and the
                // loop yields March 1st of each year.
                case RecurrenceType.YearlyByMonth:
                    monthStepSize = ConvertToMonths(recurrenceTimeUnit, recurrenceNumber);
                    monthTimeSpanStepSize = ConvertToMonths(timeSpanTimeUnit, timeSpanNumber);
                    nextDate = startTime.AddMonths(monthTimeSpanStepSize);
                    if (descending) {
                        while (nextDate >= endDate) {
                            if (nextDate <= startDate) dates.Add(nextDate);
                            step--;
                            nextDate = startTime.AddMonths(step * monthStepSize + monthTimeSpanStepSize);
                        }
                    }
                    else {
                        while (nextDate <= endDate) {
                            if (nextDate >= startDate) dates.Add(nextDate);
                            step++;
                            nextDate = startTime.AddMonths(step * monthStepSize + monthTimeSpanStepSize);
                        }
                    }
                    break;
                case RecurrenceType.YearlyByWeekday:
                    monthStepSize = ConvertToMonths(recurrenceTimeUnit, recurrenceNumber);
                    // Seeds the loop condition with the anchor; the real candidate is computed
                    // inside the loop.
                    nextDate = startTime;
                    if (descending) {
                        while (nextDate >= endDate) {
                            nextDate = startTime.AddMonths(step * monthStepSize);
                            // A positive count n skips n-1 weeks from the period start before the
                            // weekday search. A negative count steps back |n| weeks from the next
                            // period start, so Friday(1, true) searches the last seven days of the
                            // month.
                            if (timeSpanNumber > 0)
                                nextDate = nextDate.AddDays((timeSpanNumber - 1) * 7);
                            else
                                nextDate = nextDate.AddDays(timeSpanNumber * 7);
                            // daysDiff is adjusted to 0..6, so the search only moves forward, to
                            // the first matching weekday on or after the candidate.
                            int daysDiff = (int)firstWeekday - (int)nextDate.DayOfWeek;
                            if (daysDiff < 0) daysDiff += 7;
                            nextDate = nextDate.AddDays(daysDiff);
                            // The bound is checked after the candidate is computed, because the
                            // while condition only sees the previous candidate.
                            if (nextDate < endDate) break;
                            if (nextDate <= startDate) dates.Add(nextDate);
                            step--;
                        }
                    }
                    else {
                        while (nextDate <= endDate) {
                            nextDate = startTime.AddMonths(step * monthStepSize);
                            if (timeSpanNumber > 0)
                                nextDate = nextDate.AddDays((timeSpanNumber - 1) * 7);
                            else
                                nextDate = nextDate.AddDays(timeSpanNumber * 7);
                            // With Monthly.Friday(2), the candidate is the 1st plus 7 days, and
                            // the next Friday on or after it is the second Friday of the month.
                            int daysDiff = (int)firstWeekday - (int)nextDate.DayOfWeek;
                            if (daysDiff < 0) daysDiff += 7;
                            nextDate = nextDate.AddDays(daysDiff);
                            // The loop stops at the first candidate past endDate, and that
                            // candidate is not emitted.
                            if (nextDate > endDate) break;
                            if (nextDate >= startDate) dates.Add(nextDate);
                            step++;
                        }
                    }
                    break;
            }
        }
        /// <summary>
        /// Generate a discrete sequence of DateTime objects.
        /// </summary>
        /// <param name="startDate">Start date.</param>
        /// <param name="length">Sequence length.</param>
        /// <param name="sortOrder">Sort order.</param>
        /// <param name="dates">Array to store result.</param>
        private void Generate(DateTime startDate, int length, SortOrder sortOrder, DateTime[] dates)
        {
            // The array length is the count, so no bound check or filter is needed in the loops.
            if (length == 0) return;
            // The sign of the step sets the direction. Descending output walks periods back from
            // the anchor rather than sorting afterwards.
            int step = sortOrder == SortOrder.Ascending ? 1 : -1, monthsStep = step;
            // A long step keeps i * ticksStep * step2 in 64-bit arithmetic, so large indexes times
            // tick sizes do not overflow int.
            long ticksStep = step;
            long step2, timeSpanStepSize;
            int monthStepSize, monthTimeSpanStepSize;
            // Unlike the range overload, nothing is filtered here, so the first element is the
            // snapped anchor plus offset and may fall before the given start.
            startDate = Close(startDate);
            switch (GetRecurrenceType()) {
                case RecurrenceType.TimeSpan:
                    step2 = ConvertToTicks(recurrenceTimeUnit, recurrenceNumber);
                    timeSpanStepSize = ConvertToTicks(timeSpanTimeUnit, timeSpanNumber);
                    for (int i = 0; i < length; i++)
                        dates[i] = startDate.AddTicks(i * ticksStep * step2 + timeSpanStepSize);
                    return;
                case RecurrenceType.Monthly:
                    monthStepSize = ConvertToMonths(recurrenceTimeUnit, recurrenceNumber);
                    timeSpanStepSize = ConvertToTicks(timeSpanTimeUnit, timeSpanNumber);
                    for (int i = 0; i < length; i++)
                        dates[i] = startDate.AddMonths(i * monthsStep * monthStepSize).AddTicks(timeSpanStepSize);
                    return;
                case RecurrenceType.TimeSpanByMonth:
                    step2 = ConvertToTicks(recurrenceTimeUnit, recurrenceNumber);
                    monthStepSize = ConvertToMonths(timeSpanTimeUnit, timeSpanNumber);
                    for (int i = 0; i < length; i++)
                        dates[i] = startDate.AddTicks(i * ticksStep * step2).AddMonths(monthStepSize);
                    return;
                case RecurrenceType.YearlyByMonth:
                    monthStepSize = ConvertToMonths(recurrenceTimeUnit, recurrenceNumber);
                    monthTimeSpanStepSize = ConvertToMonths(timeSpanTimeUnit, timeSpanNumber);
                    for (int i = 0; i < length; i++)
                        dates[i] = startDate.AddMonths(i * monthsStep * monthStepSize + monthTimeSpanStepSize);
                    return;
                case RecurrenceType.YearlyByWeekday:
                    monthStepSize = ConvertToMonths(recurrenceTimeUnit, recurrenceNumber);
                    for (int i = 0; i < length; i++) {
                        // Applies the same week-skip and forward weekday search as the range
                        // overload, once per month step.
                        DateTime date = startDate.AddMonths(i * monthsStep * monthStepSize);
                        if (timeSpanNumber > 0)
                            date = date.AddDays((timeSpanNumber - 1) * 7);
                        else
                            date = date.AddDays(timeSpanNumber * 7);
                        int daysDiff = (int)firstWeekday - (int)date.DayOfWeek;
                        if (daysDiff < 0) daysDiff += 7;
                        dates[i] = date.AddDays(daysDiff);
                    }
                    return;
            }
        }
        #endregion
        #region Recurrence builders
        /// <summary>
        /// Turns a one-based day into a zero-based offset. Day(1) gives offset 0, the period start,
        /// and Day(1, true) gives -1, the last day, through Close's end-relative shift.
        /// </summary>
        public Recurrence Day(int day, bool fromEnd = false) {
            if (fromEnd)
                day = -day;
            else
                day--;
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit,
                day, DateTimeUnit.Day);
        }
        /// <summary>
        /// Month(3) gives an offset of 2 months and Month(1, true) gives -1, the last month of the
        /// period. A Day offset made by Day is replaced, because each builder keeps only the step.
        /// </summary>
        public Recurrence Month(int month, bool fromEnd = false) {
            if (fromEnd)
                month = -month;
            else
                month--;
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit,
                month, DateTimeUnit.Month);
        }
        /// <summary>
        /// Weekday patterns need a step unit of exactly Month, so quarterly and yearly steps throw
        /// here. The count is passed unchanged because the generator subtracts one week for
        /// positive counts.
        /// </summary>
        public Recurrence Monday(int count, bool fromEnd = false) {
            if (this.recurrenceTimeUnit != DateTimeUnit.Month)
                throw new InvalidOperationException("This method is only available for monthly recurrence patterns.");
            // Each builder returns a new instance and never modifies this one, so the static
            // presets can serve as shared starting points.
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit, count,
                DateTimeUnit.Week, DayOfWeek.Monday, fromEnd);
        }
        public Recurrence Tuesday(int count, bool fromEnd = false) {
            if (this.recurrenceTimeUnit != DateTimeUnit.Month)
                throw new InvalidOperationException("This method is only available for monthly recurrence patterns.");
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit, count,
                DateTimeUnit.Week, DayOfWeek.Tuesday, fromEnd);
        }
        public Recurrence Wednesday(int count, bool fromEnd = false) {
            if (this.recurrenceTimeUnit != DateTimeUnit.Month)
                throw new InvalidOperationException("This method is only available for monthly recurrence patterns.");
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit, count,
                DateTimeUnit.Week, DayOfWeek.Wednesday, fromEnd);
        }
        public Recurrence Thursday(int count, bool fromEnd = false) {
            if (this.recurrenceTimeUnit != DateTimeUnit.Month)
                throw new InvalidOperationException("This method is only available for monthly recurrence patterns.");
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit, count, 
                DateTimeUnit.Week, DayOfWeek.Thursday, fromEnd);
        }
        public Recurrence Friday(int count, bool fromEnd = false) {
            if (this.recurrenceTimeUnit != DateTimeUnit.Month)
                throw new InvalidOperationException("This method is only available for monthly recurrence patterns.");
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit, count,
                DateTimeUnit.Week, DayOfWeek.Friday, fromEnd);
        }
        public Recurrence Saturday(int count, bool fromEnd = false) {
            if (this.recurrenceTimeUnit != DateTimeUnit.Month)
                throw new InvalidOperationException("This method is only available for monthly recurrence patterns.");
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit, count,
                DateTimeUnit.Week, DayOfWeek.Saturday, fromEnd);
        }
        public Recurrence Sunday(int count, bool fromEnd = false) {
            if (this.recurrenceTimeUnit != DateTimeUnit.Month)
                throw new InvalidOperationException("This method is only available for monthly recurrence patterns.");
            return new Recurrence(this.recurrenceNumber, this.recurrenceTimeUnit, count,
                DateTimeUnit.Week, DayOfWeek.Sunday, fromEnd);
        }
        #endregion
    }
}
