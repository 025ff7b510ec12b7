using System;

namespace Extreme.Mathematics.Algorithms
{
    /// <summary>
    /// Makes the exceptions that iterative algorithms throw.
    /// </summary>
    internal static class AlgorithmException
    {
        /// <summary>A property was set while the algorithm was running.</summary>
        public static InvalidOperationException CantSetPropertyWhileBusy()
        {
            return new InvalidOperationException(StringResources.GetString("algCantSetPropertyWhileBusy"));
        }
    }
}
