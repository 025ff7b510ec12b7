using System;

namespace Extreme.Statistics
{
    /// <summary>
    /// The exception for data that holds a missing value where the operation allows none.
    /// </summary>
    [Serializable]
    public class MissingValueException : Exception
    {
        /// <summary>Initializes a new instance with the standard message.</summary>
        public MissingValueException()
            : base(StringResources.GetString("statMissingValue")) { }
    }
}
