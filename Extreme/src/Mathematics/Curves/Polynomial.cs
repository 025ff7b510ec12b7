using System;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// A polynomial a_0 + a_1*x + ... + a_n*x^n given by its coefficients.
    /// </summary>
    [Serializable]
    public class Polynomial : PolynomialBase
    {
        /// <summary>Initializes a polynomial from its coefficients, lowest power first.</summary>
        public Polynomial(params double[] coefficients)
            : base(coefficients)
        {
        }

        /// <summary>Evaluates the polynomial with the given coefficients (lowest power first) at x.</summary>
        public static double Evaluate(double[] coefficients, double x)
        {
            if (object.ReferenceEquals(coefficients, null))
                throw new ArgumentNullException("coefficients");
            double result = 0.0;
            for (int i = coefficients.Length - 1; i >= 0; i--)
                result = result * x + coefficients[i];
            return result;
        }

        /// <summary>Returns the value of the polynomial at x.</summary>
        public override double ValueAt(double x)
        {
            double result = 0.0;
            for (int i = Degree; i >= 0; i--)
                result = result * x + Parameters[i];
            return result;
        }

        /// <summary>
        /// Gets the basis of the polynomial: the powers 1, x, ..., x^n, which curve fitting
        /// combines.
        /// </summary>
        public override FunctionBasis Basis
        {
            get
            {
                int count = Parameters.Count;
                Func<double, double>[] powers = new Func<double, double>[count];
                Func<double, double>[] derivatives = new Func<double, double>[count];
                for (int i = 0; i < count; i++)
                {
                    int k = i;
                    powers[i] = x => Math.Pow(x, k);
                    derivatives[i] = x => k == 0 ? 0.0 : k * Math.Pow(x, k - 1);
                }
                return new GeneralFunctionBasis(powers, derivatives);
            }
        }

        /// <summary>Returns the slope of the polynomial at x.</summary>
        public override double SlopeAt(double x)
        {
            double result = 0.0;
            for (int i = Degree; i >= 1; i--)
                result = result * x + i * Parameters[i];
            return result;
        }
    }
}
