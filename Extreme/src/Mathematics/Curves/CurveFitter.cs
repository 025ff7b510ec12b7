using System;
using System.Globalization;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Statistics;

namespace Extreme.Mathematics.Curves
{
    /// <summary>
    /// Provides the interface for functionality common to curve fitting algorithms.
    /// </summary>
    public abstract class CurveFitter
    {
        /// <summary>
        /// Gets the prediction interval bandwidth for a specified value of the independent variable for a given curve fit and confidence level.
        /// </summary>
        public abstract double GetPredictionBandwidth(double x, double confidenceLevel);

        /// <summary>
        /// Gets the confidence interval bandwidth for a specified value of the independent variable for a given curve fit and confidence level.
        /// </summary>
        public abstract double GetConfidenceBandwidth(double x, double confidenceLevel);

        // Fields that hold copies of the fit parameters.
        Vector y;
        /// <summary>
        /// Null means every point gets weight 1; the getter then returns a constant vector of ones
        /// instead of storing one.
        /// </summary>
        Vector w;
        Vector initial;
        /// <summary>
        /// Null means no scaling; Scale and Unscale then leave vectors unchanged and ScaleVector
        /// reports ones.
        /// </summary>
        Vector scale;

        // Fields that hold the results of the fit.
        DenseVector residuals;
        /// <summary>
        /// Passed by reference to ComputeFit, so a derived fitter fills it; nothing else in this
        /// class reads it.
        /// </summary>
        DenseVector allParameters;
        /// <summary>
        /// Stays null until Fit has run, so GetStandardDeviations fails before the first fit.
        /// </summary>
        SymmetricMatrix varianceCovarianceMatrix;
        double standardError;

        Func<double, double, double> weightFunction;
        /// <summary>
        /// Remembers which delegate produced the current contents of w, so weights are recomputed
        /// only when the delegate or the data changes.
        /// </summary>
        Func<double, double, double> lastUsedWeightFunction;

        /// <summary>
        /// When implemented in a derived class, gets or sets the type of curve to use in the fit.
        /// </summary>
        /// <value>A <see cref="Extreme.Mathematics.Curves.Curve"/> object
        /// representing the type of curve to be used in
        /// curve fitting. For example, to fit a polynomial curve, one could
        /// set this property to a new instance of the
        /// <see cref="Extreme.Mathematics.Curves.Polynomial"/> class.</value>
        /// <remarks>If the curve has values assigned to any of its parameters, these
        /// values will be used as the initial guesses for the corresponding
        /// parameters of the best fit curve.</remarks>
        public abstract Curve Curve
        {
            get;
            set;
        }

        /// <summary>
        /// Gets the best-fit parameters as a new <see cref="Vector">Vector</see> object.
        /// </summary>
        public DenseVector BestFitParameters
        {
            get
            {
                // Builds a new vector on each call, so callers can change it without touching the
                // curve's parameters.
                return Vector.Create(Curve.Parameters.ToArray());
            }
        }

        /// <summary>
        /// Gets a copy of the initial guess vector.
        /// </summary>
        public Vector InitialGuess
        {
            get
            {
                // Hands out a dense copy, so changes made by a caller never reach the stored
                // guess; the setter, however, keeps the caller's reference.
                return (initial == null) ? null : initial.ToDenseVector();
            }

            set
            {
                initial = value;
            }
        }

        Vector xValuesVector;

        /// <summary>
        /// Gets or sets the independent variable values.
        /// </summary>
        public Vector XValues
        {
            get
            {
                return xValuesVector;
            }
            set
            {
                xValuesVector = value;
                if (weightFunction != null)
                    w = null;
                lastUsedWeightFunction = null;
            }
        }

        /// <summary>
        /// Gets or sets the dependent variable values.
        /// </summary>
        public Vector YValues
        {
            get
            {
                return y;
            }
            set
            {
                y = value;
                if (weightFunction != null)
                    w = null;
                lastUsedWeightFunction = null;
            }
        }

        /// <summary>
        /// Gets or sets the scale vector.
        /// </summary>
        public Vector ScaleVector
        {
            get
            {
                // Requires XValues to be set; with no scale vector every element is treated as
                // scale 1.
                if (scale == null)
                    return new ConstantVector(xValuesVector.Length, 1.0);
                else
                    return scale;
            }

            set
            {
                scale = value;
            }
        }

        /// <summary>
        /// Gets the residuals.
        /// </summary>
        public DenseVector Residuals
        {
            get
            {
                return residuals;
            }
        }

        /// <summary>
        /// Gets or sets the weight vector.
        /// </summary>
        public Vector WeightVector
        {
            get
            {
                // An assigned weight function takes priority over any vector set through the
                // setter; its results are written into w.
                if (weightFunction != null)
                {
                    if (w == null)
                        w = Vector.Create(xValuesVector.Length);

                    // Reference comparison of delegates: the same delegate leaves cached weights
                    // alone; setting XValues or YValues clears the cache so weights follow new
                    // data.
                    if (weightFunction != lastUsedWeightFunction)
                    {
                        for (int index = 0; index < xValuesVector.Length; index++)
                            w[index] = weightFunction(xValuesVector[index], y[index]);

                        lastUsedWeightFunction = weightFunction;
                    }
                }                

                if (w == null)
                    return new ConstantVector(xValuesVector.Length, 1.0);
                else
                    return w;
            }

            set
            {
                w = value;
                // An explicit vector switches off the weight function; clearing the cache marker
                // forces recomputation if a function is assigned again later.
                weightFunction = null;
                lastUsedWeightFunction = null;
            }
        }

        /// <summary>
        /// Gets or sets a function that is used to determine the weight to give
        /// to a data point based on the value of the dependent and independent
        /// variables.
        /// </summary>
        //
        /// <returns>
        /// When a delegate is assigned to this property, the <see cref="WeightVector"/> property
        /// will be ignored in fitting. Instead, this function will be evaluated for all data
        /// points to determine the weights. The delegate must have two parameters of type
        /// <see cref="System.Double"/>, to which the independent variable and dependent variable
        /// will be passed. The result returned must be a non-negative <see cref="System.Double"/>.
        /// </returns>
        public Func<double, double, double> WeightFunction
        {
            get { return weightFunction; }
            set
            {
                // Assigning a different delegate invalidates the cache so the next WeightVector
                // read recomputes; reassigning the same one keeps it.
                if (value != lastUsedWeightFunction)
                    lastUsedWeightFunction = null;
                weightFunction = value;
            }
        }

        /// <summary>
        /// Divides the elements of a vector by the scale vector, if one was specified.
        /// </summary>
        /// <exception cref="ArgumentNullException"><paramref name="vector"/> is null.</exception>
        protected void Scale(DenseVector vector)
        {
            if (Object.ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");

            if (scale != null)
                vector.ElementwiseDivideInPlace(scale);
        }

        protected Vector Scale(Vector vector)
        {
            if (Object.ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");

            if (scale != null)
                vector = vector.ToDenseVector().ElementwiseDivideInPlace(scale);
            
            return vector;
        }

        protected void Unscale(DenseVector vector)
        {
            if (Object.ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");

            if (scale != null)
                vector.ElementwiseMultiplyInPlace(scale);
        }

        protected Vector Unscale(Vector vector)
        {
            if (Object.ReferenceEquals(vector, null))
                throw new ArgumentNullException("vector");

            if (scale != null)
                vector = vector.ToDenseVector().ElementwiseMultiplyInPlace(scale);

            return vector;
        }

        /// <summary>
        /// Returns the standard deviations of all the parameters.
        /// </summary>
        public DenseVector GetStandardDeviations()
        {
            // Square root of each variance on the diagonal, e.g. a variance of 0.04 gives a
            // standard deviation of 0.2.
            DenseVector deviations = (DenseVector)Vector.Apply(new Func<double, double>(Math.Sqrt), varianceCovarianceMatrix.GetDiagonal());

            return deviations;
        }

        /// <summary>
        /// Returns the standard error of the fit, which is the standard deviation of the
        /// residuals.
        /// </summary>
        public double StandardError
        {
            get
            {
                return standardError;
            }
        }

        /// <summary>
        /// Returns the prediction interval bandwidth for a specified value of the
        /// independent variable for the best fit curve and 95% confidence level.
        /// </summary>
        /// <param name="x">The independent variable value whose prediction interval is to
        /// be found.</param>
        /// <returns>The prediction interval bandwidth for the given value of the independent
        /// variable, using the best fit curve. If this point were to be used in another fit,
        /// with the same fit type, the obtained curve could result in a value
        /// within this bandwidth of the existing best fit curve with a 95% probability.</returns>
        public double GetPredictionBandwidth(double x)
        {
            return GetPredictionBandwidth(x, 0.95);
        }

        /// <summary>
        /// Returns the confidence interval bandwidth for a specified value of the
        /// independent variable for the best fit curve and 95% confidence level.
        /// </summary>
        /// <param name="x">The independent variable value to be checked.</param>
        /// <returns>The confidence interval bandwidth for the given value of the
        /// dependent variable, using the best fit curve.</returns>
        /// <remarks>
        /// <para>If the given value of the independent variable is used in a fit, there is a
        /// 95% chance that the mean of the fit value for the dependent variable will be within
        /// a range centered around the current best fit mean with the returned bandwidth.
        /// </para>
        /// </remarks>
        public double GetConfidenceBandwidth(double x)
        {
            return GetConfidenceBandwidth(x, 0.95);
        }

        /// <summary>
        /// Returns the variance-covariance matrix for the best fit parameters.
        /// </summary>
        //
        /// <returns>
        /// A matrix that represents the variance-covariance matrix from the fit, or
        /// <see langword="null"/> if the fit was not yet performed.
        /// </returns>
        public SymmetricMatrix GetVarianceCovarianceMatrix()
        {
            return varianceCovarianceMatrix;
        }

        /// <summary>
        /// Performs a fit of the type given by the <see cref="Curve"/>
        /// property to the data given and returns the best-fit curve object.
        /// </summary>
        /// <returns>The best fit curve.</returns>
        /// <exception cref="InvalidOperationException">
        /// The <see cref="XValues"/>, <see cref="YValues"/> or
        /// <see cref="Curve"/> properties have not been set.
        /// </exception>
        /// <exception cref="InsufficientDataException">The number of data points
        /// is fewer than required by the degrees of freedom of the curve.</exception>
        public Curve Fit()
        {
            if (Object.ReferenceEquals(XValues, null))
                throw PropertyNotSet("XValues");

            if (Object.ReferenceEquals(YValues, null))
                throw PropertyNotSet("YValues");

            if (Object.ReferenceEquals(Curve, null))
                throw PropertyNotSet("Curve");

            // Only the lengths are compared; the weight and scale vectors are not checked here.
            if (XValues.Length != YValues.Length)
                ThrowHelper.ThrowDimensionMismatch("XValues", "YValues");

            // Equal counts are allowed, e.g. 3 points for a 3-parameter curve; that leaves zero
            // degrees of freedom for the statistics.
            if (XValues.Length < Curve.Parameters.Count)
                throw new InsufficientDataException("The number of data points must be greater than or equal to the number of curve parameters.", Curve.Parameters.Count, XValues.Length);

            // A fresh residual vector on each fit, sized to the data, so results from an earlier
            // fit are not mixed in.
            residuals = Vector.Create(XValues.Length);

            // The returned curve replaces the Curve property, so a later Fit starts from this best
            // fit as its initial guess.
            Curve = ComputeFit(ref allParameters, ref varianceCovarianceMatrix, ref standardError);

            return Curve;
        }

        static InvalidOperationException PropertyNotSet(string propertyName)
        {
            return new InvalidOperationException(String.Format(CultureInfo.CurrentCulture, StringResources.GetString("fitPropertyNotSet"), propertyName));
        }

        /// <summary>
        /// Computes and returns the curve that is the optimal fit of the given type to the
        /// given data.
        /// </summary>
        /// <returns>
        /// This function returns the curve that is the best fit to the given data.
        /// </returns>
        /// <param name="solution">Used to return a copy of the best fit curve parameters.</param>
        /// <param name="varianceCovarianceMatrix">Used to return the variance-covariance matrix for the parameters in the
        /// best fit.</param>
        /// <param name="standardError">Used to return the standard error of the fit.</param>
        protected abstract Curve ComputeFit(ref DenseVector solution, ref SymmetricMatrix varianceCovarianceMatrix, ref double standardError);
    }
}
