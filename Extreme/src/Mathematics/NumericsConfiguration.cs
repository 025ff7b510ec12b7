using System;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Settings shared by the whole library.
    /// </summary>
    public static class NumericsConfiguration
    {
        private static Random defaultRandomNumberGenerator = new Random();
        private static readonly SummaryOptions summaryOptions = new SummaryOptions();

        /// <summary>Gets or sets the random number generator used where none is given.</summary>
        public static Random DefaultRandomNumberGenerator
        {
            get { return defaultRandomNumberGenerator; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");
                defaultRandomNumberGenerator = value;
            }
        }

        /// <summary>Gets how text summaries are laid out where no options are given.</summary>
        public static SummaryOptions SummaryOptions
        {
            get { return summaryOptions; }
        }
    }
}
