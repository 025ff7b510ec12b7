using System;

namespace Extreme.Mathematics
{
    /// <summary>
    /// Numerical operations on functions of one variable.
    /// </summary>
    public static class FunctionMath
    {
        /// <summary>
        /// Returns the derivative of <paramref name="function"/> at <paramref name="x"/> by
        /// central differences, extrapolated from step h and h/2 (Richardson), which cancels the
        /// h^2 error term.
        /// </summary>
        public static double Derivative(Func<double, double> function, double x)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            double h = 1e-3 * Math.Max(1.0, Math.Abs(x));
            double coarse = (function(x + h) - function(x - h)) / (2 * h);
            double fine = (function(x + h / 2) - function(x - h / 2)) / h;
            return (4 * fine - coarse) / 3;
        }

        /// <summary>
        /// Returns the integral of <paramref name="function"/> from <paramref name="lowerBound"/>
        /// to <paramref name="upperBound"/> by adaptive Gauss-Kronrod quadrature.
        /// </summary>
        public static double Integrate(Func<double, double> function, double lowerBound, double upperBound)
        {
            return new Calculus.AdaptiveIntegrator().Integrate(function, lowerBound, upperBound);
        }

        /// <summary>Returns a function that computes the derivative of <paramref name="function"/> numerically.</summary>
        public static Func<double, double> GetNumericalDifferentiator(Func<double, double> function)
        {
            if (function == null)
                throw new ArgumentNullException("function");
            return x => Derivative(function, x);
        }
    }
}
