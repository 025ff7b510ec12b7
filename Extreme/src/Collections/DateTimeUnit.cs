namespace Extreme.Collections
{
    /// <summary>
    /// Specifies a unit of time.
    /// </summary>
    /// <remarks>Recurrence indexes its tick lengths by the values up to Week, and the month
    /// lengths (1, 3, 6, 12) by the distance from Month.</remarks>
    public enum DateTimeUnit
    {
        None,
        Microsecond,
        Millisecond,
        Second,
        Minute,
        Hour,
        Day,
        Week,
        Month,
        Quarter,
        Semester,
        Year
    }
}
