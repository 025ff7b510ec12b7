using System;
using Extreme.Mathematics;

namespace Extreme
{
    /// <summary>
    /// The double routines call the generic auxiliary routines of GenericLapackRoutines by their overloads, so LapackRoutines
    /// derives from GenericLapackRoutines&lt;double&gt;.
    /// </summary>
    internal partial class LapackRoutines : GenericLapackRoutines<double>
    {
        /// <summary>
        /// Delegates to Cabs1, each created on first use by the routine that reads it.
        /// </summary>
        private static Func<DoubleComplex, double> ags, agt, agv, agw, agz, ahc, ahd, ahe, ahf, ahg;

        /// <summary>
        /// CABS1: |Re z| + |Im z|, the cheap magnitude the complex routines use for pivoting and
        /// scaling tests.
        /// </summary>
        private static double Cabs1(DoubleComplex z)
        {
            return Math.Abs(z.Re) + Math.Abs(z.Im);
        }
    }
}
