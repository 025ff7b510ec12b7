using System;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    public sealed partial class ManagedLapack
    {
        /// <summary>
        /// CABS1: |Re z| + |Im z|.
        /// </summary>
        private static double Cabs1(DoubleComplex z)
        {
            return Math.Abs(z.Re) + Math.Abs(z.Im);
        }

        /// <summary>
        /// CABS2: |Re z / 2| + |Im z / 2|, which cannot overflow where CABS1 might.
        /// </summary>
        private static double Cabs2(DoubleComplex z)
        {
            return Math.Abs(z.Re / 2.0) + Math.Abs(z.Im / 2.0);
        }
    }
}
