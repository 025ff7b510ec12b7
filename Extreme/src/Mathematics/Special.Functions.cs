/*
 * Declares class-wide state for the static Special class: two private numeric constants, a public
 * bound for gamma arguments, twenty-four Chebyshev series, a value array, a jagged table array and
 * eleven double-to-double delegates. None of the fields has an initializer, so every reference
 * field starts as null, and each is a single copy shared by all callers of Special.
 */
namespace Extreme.Mathematics
{
    using System;
    using Curves;

    /// <summary>
    /// Defines functions that are part of the standard mathematical function library.
    /// </summary>
    public static partial class Special
    {
        /// <summary>
        /// Private constants are compile-time values that are inlined at each use, so changing one
        /// changes every expression that reads it.
        /// </summary>
        private const double firstConstant = 3.6998328;
        private const double secondConstant = 5.5407;

        /// <summary>
        /// The largest argument accepted by the gamma function.
        /// </summary>
        public const double MaxGammaArgument = 171.0;

        /// <summary>
        /// Static reference fields without initializers default to null, so any read of a series
        /// before it is assigned sees null.
        /// </summary>
        private static ChebyshevSeries chebyshevSeries1;
        private static ChebyshevSeries chebyshevSeries2;
        private static ChebyshevSeries chebyshevSeries3;
        /// <summary>
        /// A one-dimensional double array, and null until it is assigned.
        /// </summary>
        private static double[] values;
        private static ChebyshevSeries chebyshevSeries4;
        private static ChebyshevSeries chebyshevSeries5;
        private static ChebyshevSeries chebyshevSeries6;
        private static ChebyshevSeries chebyshevSeries7;
        private static ChebyshevSeries chebyshevSeries8;
        private static ChebyshevSeries chebyshevSeries9;
        private static ChebyshevSeries chebyshevSeries10;
        private static ChebyshevSeries chebyshevSeries11;
        private static ChebyshevSeries chebyshevSeries12;
        private static ChebyshevSeries chebyshevSeries13;
        private static ChebyshevSeries chebyshevSeries14;
        private static ChebyshevSeries chebyshevSeries15;
        private static ChebyshevSeries chebyshevSeries16;
        private static ChebyshevSeries chebyshevSeries17;
        private static ChebyshevSeries chebyshevSeries18;
        private static ChebyshevSeries chebyshevSeries19;
        private static ChebyshevSeries chebyshevSeries20;
        private static ChebyshevSeries chebyshevSeries21;
        private static ChebyshevSeries chebyshevSeries22;
        private static ChebyshevSeries chebyshevSeries23;
        private static ChebyshevSeries chebyshevSeries24;
        /// <summary>
        /// Jagged array: each row is a separate double array that may have its own length, and the
        /// outer array and its rows are null until assigned.
        /// </summary>
        private static double[][] valueTables;
        /// <summary>
        /// Each delegate maps one double to one double, and invoking one that is still null throws
        /// a NullReferenceException.
        /// </summary>
        private static Func<double, double> function1;
        private static Func<double, double> function2;
        private static Func<double, double> function3;
        private static Func<double, double> function4;
        private static Func<double, double> function5;
        private static Func<double, double> function6;
        private static Func<double, double> function7;
        private static Func<double, double> function8;
        private static Func<double, double> function9;
        private static Func<double, double> function10;
        private static Func<double, double> function11;
    } // Special

} // Extreme.Mathematics
