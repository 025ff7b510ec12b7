namespace Extreme.Mathematics
{
    /// <summary>
    /// Mathematical constants used by the curves.
    /// </summary>
    internal static class MathConstants
    {
        /// <summary>The square root of 2.</summary>
        public const double Sqrt2 = 1.4142135623730950488016887242097;

        /// <summary>The square root of pi.</summary>
        public const double SqrtPi = 1.7724538509055160272981674833411;

        /// <summary>Pi divided by 2.</summary>
        public const double PiOverTwo = 1.5707963267948966192313216916398;
    }
}
