using System;
using Extreme.Mathematics.Optimization;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// A non-linear model.
    /// </summary>
    /// <remarks>
    /// <para>Derivatives of non-linear models with respect to the free
    /// parameters and the independent variables are computed numerically
    /// unless the derived classes provide means to compute analytical
    /// derivatives. To do so, override the <see cref="FillPartialDerivatives"/>
    /// methods.</para>
    /// </remarks>
    public abstract class NonlinearCurve : Curve
    {
        /// <inheritdoc/>
        protected NonlinearCurve(int parameterCount)
            : base(parameterCount)
        {
        }

        /// <summary>
        /// Fills the vector of the partial derivatives of the curve with respect
        /// to the parameters at the specified point.
        /// </summary>
        /// <param name="x">The value for which to calculate the partial derivatives.</param>
        /// <param name="derivatives">A <see cref="DenseVector"/> with room for a
        /// number of partial derivatives equal to the number of parameters of the model
        /// curve.</param>
        /// <exception cref="ArgumentNullException"><paramref name="derivatives"/> is null.</exception>
        public virtual void FillPartialDerivatives(double x, DenseVector derivatives)
        {
            FillNumericalPartialDerivatives(x, derivatives);
        }

        /// <summary>
        /// Fills the vector of the partial derivatives of the curve with respect
        /// to the parameters at the specified point by numerical computation.
        /// </summary>
        /// <param name="x">The value for which to calculate the partial derivatives.</param>
        /// <param name="derivatives">A <see cref="DenseVector"/> with room for a
        /// number of partial derivatives equal to the number of parameters of the model
        /// curve.</param>
        /// <exception cref="ArgumentNullException"><paramref name="derivatives"/> is null.</exception>
        public void FillNumericalPartialDerivatives(double x,
                                                    DenseVector derivatives)
        {
            // A non-null vector is required, and it must hold at least Parameters.Count entries.
            if (object.ReferenceEquals(derivatives, null))
                throw new ArgumentNullException("derivatives");

            // The base value is computed once and shared by every forward difference, so the whole
            // vector costs Parameters.Count + 1 evaluations.
            double f = ValueAt(x);
            for (int i = 0; i < Parameters.Count; i++)
            {
                double oldParameter = Parameters[i];
                // The step is about 1.49e-8, which is 2^-26, the square root of double precision
                // epsilon. It is scaled by the parameter's magnitude but never drops below the absolute value
                // 1e0 times that, so zero and negative parameters still move. For example, p = 100
                // gives a step of about 1.49e-6, and p = -5 gives about 7.45e-8.
                Parameters[i] += 1.4901161193847656e-08 * Math.Max(Math.Abs(Parameters[i]), 1);
                // This divides by the step actually stored after rounding rather than by the
                // nominal step, so representation error in p + h does not bias the forward
                // difference.
                derivatives[i] = (ValueAt(x) - f) / (Parameters[i] - oldParameter);
                // The parameter is restored before the next one is perturbed, so each column
                // varies only one parameter and the curve is left as it was found.
                Parameters[i] = oldParameter;
            }
        }

        /// <summary>
        /// Sets the initial values for the free parameters of the curve based on an ordered
        /// set of x values and the corresponding y values.
        /// </summary>
        /// <param name="xValues">A <see cref="Vector"/> containing the x values of the independent variable.</param>
        /// <param name="yValues">A <see cref="Vector"/> containing the y values of the dependent variable.</param>
        /// <remarks>
        /// The implementing type should choose the initial values so that a non-linear
        /// curve fitting procedure will have the best chance to converge. The more values
        /// the curve has, the harder it will be to determine good initial values analytically.
        /// Therefore, this method should work under the assumption that all parameters but
        /// one (the one closest in the parameter list to the x variable) are already set
        /// to sensible values, and only the appropriate value of this one parameters must be
        /// determined by the method.
        /// </remarks>
        /// <exception cref="ArgumentException"><paramref name="xValues"/> and <paramref name="yValues"/> don't have the same length.</exception>
        [Obsolete("Use the GetInitialFitParameters method instead.")]
        public virtual void SetInitialValues(Vector xValues, Vector yValues)
        {
            if (object.ReferenceEquals(xValues, null))
                throw new ArgumentNullException("xValues");
            if (object.ReferenceEquals(yValues, null))
                throw new ArgumentNullException("yValues");
            if (xValues.Length != yValues.Length)
                ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");

            // This delegates to GetInitialFitParameters and copies the result into the curve's own
            // parameters. The returned vector needs at least Parameters.Count entries.
            var initialParameters = GetInitialFitParameters(xValues, yValues);
            for (int i = 0; i < Parameters.Count; i++)
                Parameters[i] = initialParameters.GetValue(i);
        }

        /// <summary>
        /// Gets an initial set of values for the free parameters of the curve based on an ordered
        /// set of x values and the corresponding y values.
        /// </summary>
        /// <param name="xValues">A <see cref="Vector"/> containing the x values of the independent variable.</param>
        /// <param name="yValues">A <see cref="Vector"/> containing the y values of the dependent variable.</param>
        /// <returns>
        /// A vector whose values will be used as initial values for the parameters
        /// in curve fitting.
        /// </returns>
        /// <remarks>
        /// <para>The implementing type should choose the initial values so that a non-linear
        /// curve fitting procedure will have the best chance to converge. The more parameters
        /// the curve has, the harder it will be to determine good initial values analytically.
        /// Therefore, this method should work under the assumption that all parameters but
        /// one (the one closest in the parameter list to the x variable) are already set
        /// to sensible values, and only the appropriate value of this one parameters must be
        /// determined by the method.</para>
        /// <para>The default implementation of this method simply returns the current values
        /// of the parameters.</para>
        /// </remarks>
        /// <exception cref="ArgumentException"><paramref name="xValues"/> and <paramref name="yValues"/> don't have the same length.</exception>
        public virtual Vector GetInitialFitParameters(Vector xValues, Vector yValues)
        {
            if (object.ReferenceEquals(xValues, null))
                throw new ArgumentNullException("xValues");
            if (object.ReferenceEquals(yValues, null))
                throw new ArgumentNullException("yValues");
            if (xValues.Length != yValues.Length)
                ThrowHelper.ThrowDimensionMismatch("xValues", "yValues");

            // The values are copied into a new array, so changing the returned vector does not
            // change the curve's parameters.
            return (DenseVector)Parameters.ToArray();
        }

        /// <inheritdoc/>
        public override CurveFitter GetCurveFitter()
        {
            // Every call creates a new fitter bound to this curve instance. Fitting changes this
            // curve's parameters.
            return new NonlinearCurveFitter()
            {
                Curve = this
            };
        }
    }
}
