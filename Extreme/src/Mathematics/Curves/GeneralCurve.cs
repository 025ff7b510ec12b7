using System;
using Extreme.Mathematics.Calculus;
using Extreme.Mathematics.EquationSolvers;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Represents a curve given by a general function.
    /// </summary>
    public class GeneralCurve : Curve
    {
        Func<double, double> function;
        Func<double, double> derivativeFunction;
        Func<double, double> integralFunction;

        /// <summary>
        /// Initializes a new instance of the <see cref="GeneralCurve"/> class from a function.
        /// </summary>
        //
        /// <param name="valueFunction">A <see cref="Func{double, double}"/> delegate representing
        ///  the function to create the curve from.</param>
        public GeneralCurve(Func<double, double> valueFunction)
            : base(0)
        {
            // The base is given 0 parameters, so this curve has nothing to fit and is fixed by its
            // delegate.
            this.function = valueFunction;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="GeneralCurve"/> class from a function and
        /// its derivative.
        /// </summary>
        //
        /// <param name="valueFunction">A <see cref="Func{double, double}"/> delegate representing
        ///  the function to create the curve from.</param>
        /// <param name="derivativeFunction">A <see cref="Func{double, double}"/> delegate representing
        ///  the derivative of the function to create the curve from.</param>
        public GeneralCurve(Func<double, double> valueFunction, Func<double, double> derivativeFunction)
            : base(0)
        {
            this.function = valueFunction;
            this.derivativeFunction = derivativeFunction;
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="GeneralCurve"/> class from a function and
        /// its derivative.
        /// </summary>
        //
        /// <param name="valueFunction">A <see cref="Func{double, double}"/> delegate representing
        ///  the function to create the curve from.</param>
        /// <param name="derivativeFunction">A <see cref="Func{double, double}"/> delegate representing
        ///  the derivative of the function to create the curve from.</param>
        /// <param name="integralFunction">A <see cref="Func{double, double}"/> delegate representing
        ///  the integral of the function to create the curve from.</param>
        public GeneralCurve(Func<double, double> valueFunction, Func<double, double> derivativeFunction,
            Func<double, double> integralFunction)
            : base(0)
        {
            this.function = valueFunction;
            this.derivativeFunction = derivativeFunction;
            this.integralFunction = integralFunction;
        }

        /// <summary>
        /// Computes the value of the curve at the given point.
        /// </summary>
        //
        /// <param name="x">Position of the point to return the curve value
        ///for.</param>
        ///
        /// <returns>The value of the curve at position <paramref name="x"/>.</returns>
        public override double ValueAt(double x)
        {
            return function(x);
        }

        /// <summary>
        /// Computes the slope (first derivative) of the curve at the given
        /// position.
        /// </summary>
        //
        /// <param name="x">The position to compute the slope at.</param>
        public override double SlopeAt(double x)
        {
            if (null == derivativeFunction)
                return FunctionMath.Derivative(function, x);
            else
                return derivativeFunction(x);
        }

        /// <summary>
        /// Computes the integral of a numeric expression over the interval
        /// between the two given points.
        /// </summary>
        //
        /// <returns>
        /// The integral of the numerical value represented by the curve
        /// from the position of the curve given by <paramref name="lowerBound"/>
        /// to the position given by <paramref name="upperBound" />.
        /// </returns>
        //
        /// <param name="lowerBound">The position of the lower boundary of the interval to
        /// integrate over.</param>
        /// <param name="upperBound">The position of the upper boundary of the interval to
        /// integrate over.</param>
        public override double Integral(double lowerBound, double upperBound)
        {
            if (null == integralFunction)
            {
                AdaptiveIntegrator integrator = new AdaptiveIntegrator();
                // Numeric quadrature of the value function is used when no antiderivative was
                // supplied.
                return integrator.Integrate(function, lowerBound, upperBound);
            }
            else
            {
                // Fundamental theorem of calculus: F(b) - F(a), e.g. F(x)=x² over [1,3] gives 9 -
                // 1 = 8.
                return integralFunction(upperBound) - integralFunction(lowerBound);
            }
        }

        /// <summary>
        /// Computes the derivative of the curve.
        /// </summary>
        public override Curve GetDerivative()
        {
            if (null == derivativeFunction)
                derivativeFunction = FunctionMath.GetNumericalDifferentiator(function);

            return new GeneralCurve(derivativeFunction);
        }


        /// <summary>
        /// Computes the roots of the curve, if any roots can be found.
        /// </summary>
        public override double[] FindRoots()
        {
            if (null == derivativeFunction)
                derivativeFunction = FunctionMath.GetNumericalDifferentiator(function);

            // Newton-Raphson started at 0 finds at most one root, whichever the iteration reaches
            // from there.
            NewtonRaphsonSolver solver = new NewtonRaphsonSolver(function, derivativeFunction, 0.0);
            double root = solver.Solve();

            // No convergence is reported as an empty result rather than an exception.
            if (solver.Status != AlgorithmStatus.Converged)
                return new double[0];

            return new double[] { root };
        }
    }
}
