namespace Extreme.Mathematics
{
    using System;

    /// <summary>
    /// The machine constants and intrinsics of the Fortran routines that the special functions follow.
    /// </summary>
    internal static class FortranLibrary
    {
        /// <summary>
        /// Double-precision machine constants: 1 the smallest positive normal number, 2 the largest
        /// number, 3 the smallest relative spacing (2^-53), 4 the largest relative spacing
        /// (2^-52), 5 log10(2).
        /// </summary>
        public static double D1Mach(int i)
        {
            switch (i)
            {
                case 1: return 2.2250738585072014e-308;
                case 2: return Double.MaxValue;
                case 3: return 1.1102230246251565e-16;
                case 4: return 2.220446049250313e-16;
                case 5: return 0.3010299956639812;
                default: throw new ArgumentOutOfRangeException("i");
            }
        }

        /// <summary>Truncates toward zero (Fortran AINT).</summary>
        public static double AInt(double x)
        {
            return Math.Truncate(x);
        }
    }
}
