using System;

namespace Extreme.Statistics.TimeSeriesAnalysis
{
    /// <summary>
    /// A division of a range of dates and times into consecutive intervals of one unit.
    /// </summary>
    public class DateTimeScale
    {
        private readonly DateTime[] bounds;

        /// <summary>
        /// Initializes a scale of intervals of one <paramref name="unit"/> that covers the range
        /// from <paramref name="lowerBound"/> to <paramref name="upperBound"/>.
        /// </summary>
        public DateTimeScale(DateTime lowerBound, DateTime upperBound, DateTimeUnit unit)
        {
            bounds = DateTimeScaleHelper.GetBounds(lowerBound, upperBound, 1, unit,
                BoundaryIntervalBehavior.Include, BoundaryIntervalBehavior.Include, 0, DateTimeUnit.None);
        }

        /// <summary>Gets the bounds of the intervals: interval i runs from Bounds[i] to Bounds[i + 1].</summary>
        public DateTime[] Bounds
        {
            get { return (DateTime[])bounds.Clone(); }
        }
    }

    /// <summary>
    /// Works out the bounds of intervals of whole calendar units.
    /// </summary>
    internal static class DateTimeScaleHelper
    {
        /// <summary>
        /// Returns the bounds of intervals of <paramref name="unitCount"/> units from about
        /// <paramref name="lowerBound"/> to about <paramref name="upperBound"/>. The intervals start
        /// at the beginning of a unit (a day at midnight, a week on Monday, a month, quarter,
        /// semester or year on its first day), moved by <paramref name="offset"/> units of
        /// <paramref name="offsetUnit"/>. The interval that holds <paramref name="lowerBound"/> is
        /// kept unless <paramref name="startBehavior"/> is Exclude and it starts before the bound;
        /// the interval that holds <paramref name="upperBound"/> likewise for
        /// <paramref name="endBehavior"/>.
        /// </summary>
        public static DateTime[] GetBounds(DateTime lowerBound, DateTime upperBound, int unitCount, DateTimeUnit unit,
            BoundaryIntervalBehavior startBehavior, BoundaryIntervalBehavior endBehavior, int offset, DateTimeUnit offsetUnit)
        {
            if (upperBound <= lowerBound)
                throw Exceptions.InvalidDateTimeRange();
            if (unitCount <= 0)
                throw new ArgumentOutOfRangeException("unitCount");
            if (unit == DateTimeUnit.None)
                throw new ArgumentOutOfRangeException("unit");
            DateTime start = Add(StartOfUnit(lowerBound, unit), offset, offsetUnit);
            while (start > lowerBound)
                start = Add(start, -unitCount, unit);
            if (startBehavior == BoundaryIntervalBehavior.Exclude && start < lowerBound)
                start = Add(start, unitCount, unit);
            System.Collections.Generic.List<DateTime> result = new System.Collections.Generic.List<DateTime>();
            result.Add(start);
            DateTime bound = start;
            while (bound < upperBound)
            {
                bound = Add(start, unitCount * result.Count, unit);
                if (bound > upperBound && endBehavior == BoundaryIntervalBehavior.Exclude)
                    break;
                result.Add(bound);
            }
            return result.ToArray();
        }

        private static DateTime StartOfUnit(DateTime value, DateTimeUnit unit)
        {
            switch (unit)
            {
                case DateTimeUnit.Second: return new DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, value.Second);
                case DateTimeUnit.Minute: return new DateTime(value.Year, value.Month, value.Day, value.Hour, value.Minute, 0);
                case DateTimeUnit.Hour: return new DateTime(value.Year, value.Month, value.Day, value.Hour, 0, 0);
                case DateTimeUnit.Day: return value.Date;
                case DateTimeUnit.Week: return value.Date.AddDays(-(((int)value.DayOfWeek + 6) % 7));
                case DateTimeUnit.Month: return new DateTime(value.Year, value.Month, 1);
                case DateTimeUnit.Quarter: return new DateTime(value.Year, value.Month - (value.Month - 1) % 3, 1);
                case DateTimeUnit.Semester: return new DateTime(value.Year, value.Month - (value.Month - 1) % 6, 1);
                case DateTimeUnit.Year: return new DateTime(value.Year, 1, 1);
                default: return value;
            }
        }

        private static DateTime Add(DateTime value, int count, DateTimeUnit unit)
        {
            switch (unit)
            {
                case DateTimeUnit.Second: return value.AddSeconds(count);
                case DateTimeUnit.Minute: return value.AddMinutes(count);
                case DateTimeUnit.Hour: return value.AddHours(count);
                case DateTimeUnit.Day: return value.AddDays(count);
                case DateTimeUnit.Week: return value.AddDays(7 * count);
                case DateTimeUnit.Month: return value.AddMonths(count);
                case DateTimeUnit.Quarter: return value.AddMonths(3 * count);
                case DateTimeUnit.Semester: return value.AddMonths(6 * count);
                case DateTimeUnit.Year: return value.AddYears(count);
                default: return value;
            }
        }
    }
}
