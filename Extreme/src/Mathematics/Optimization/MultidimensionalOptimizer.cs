using System;
using System.Collections.Generic;
using System.Linq;
using Extreme.Mathematics.Algorithms;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// Represents the base class for those managed iterative algorithms used
    /// to perform unconstrained minimization of a multivariate objective function.
    /// </summary>
    public abstract class MultidimensionalOptimizer : ManagedIterativeAlgorithm<Vector>
    {
        private Func<Vector, double> objectiveFunction;
        private int dimensions;
        private ExtremumType extremumType;

        private DenseVector extremum;
        private DenseVector lastCorrection;
        private Vector initialGuess;
        private double valueAtExtremum;
        private double lastValueAtExtremum;
        private bool usesGradient;
        private SimpleConvergenceTest valueTest;
        private VectorConvergenceTest gradientTest;
        private VectorConvergenceTest solutionTest;
        private Vector minimum;
        private Vector maximum;
        private bool constraintsEnabled;
        private DenseVector gradientVector;
        private Func<Vector, Vector> gradientFunction;
        private Func<Vector, Vector, Vector> fastGradientFunction;
        private int gradientEvaluationsNeeded;

        /// <summary>
        /// Initializes a new instance of the <see cref="MultidimensionalOptimizer"/> class.
        /// </summary>
        /// <param name="usesGradient">Indicates whether the algorithm is to use gradient-based test.</param>
        protected MultidimensionalOptimizer(bool usesGradient)
        {
            // Runs before any setup, so an unlicensed construction fails right away.
            License.EnsureLicensed();

            this.usesGradient = usesGradient;

            valueTest = new SimpleConvergenceTest();
            // The default value tolerance is 2^-52, the spacing of doubles near 1.
            valueTest.Tolerance = Math.Pow(2.0, -52.0);

            gradientTest = new VectorConvergenceTest();
            // The gradient is judged by its largest component against an absolute tolerance.
            gradientTest.Norm = VectorConvergenceNorm.Maximum;
            gradientTest.ConvergenceCriterion = ConvergenceCriterion.WithinAbsoluteTolerance;

            solutionTest = new VectorConvergenceTest();
            solutionTest.Norm = VectorConvergenceNorm.EuclidianNorm;

            // Order of registration decides the order the tests run in.
            ConvergenceTests.Add(solutionTest);
            ConvergenceTests.Add(valueTest);
            ConvergenceTests.Add(gradientTest);
        }

        /// <summary>
        /// Gets or sets a value indicating whether points are clamped to the bounds before they are evaluated.
        /// </summary>
        internal bool ConstraintsEnabled
        {
            get { return constraintsEnabled; }
            set { constraintsEnabled = value; }
        }

        /// <summary>
        /// Gets or sets the objective function.
        /// </summary>
        /// <seealso cref="GradientFunction"/>
        public Func<Vector, double> ObjectiveFunction
        {
            get { return objectiveFunction; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();

                objectiveFunction = value;
            }
        }

        /// <summary>
        /// Gets or sets the number of dimensions of the optimization.
        /// </summary>
        public int Dimensions
        {
            get { return dimensions; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();

                dimensions = value;
            }
        }

        /// <summary>
        /// Gets the value of the most recently computed extremum.
        /// </summary>
        public DenseVector Extremum
        {
            get { return extremum; }
        }

        /// <summary>
        /// Gets the value of the objective function at the extremum.
        /// </summary>
        public double ValueAtExtremum
        {
            get { return valueAtExtremum; }
        }

        /// <summary>
        /// Returns the difference between the last two extremum values.
        /// </summary>
        private double ValueAtExtremumDifference()
        {
            // Error for the value test: current minus previous value, in sign-adjusted form.
            return valueAtExtremum - lastValueAtExtremum;
        }

        public ExtremumType ExtremumType
        {
            get { return extremumType; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();

                extremumType = value;
            }
        }

        /// <summary>
        /// Sets the value at extremum property.
        /// </summary>
        /// <param name="value">The value.</param>
        protected void SetValueAtExtremum(double value)
        {
            // Keeps the previous value so the value test can compare the last two.
            lastValueAtExtremum = valueAtExtremum;
            valueAtExtremum = value;
        }

        /// <summary>
        /// Gets or sets the gradient function.
        /// </summary>
        /// <value>The gradient function.</value>
        public Func<Vector, Vector> GradientFunction
        {
            get { return gradientFunction; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();

                gradientFunction = value;
                // Only one gradient form is kept; setting either clears the other.
                fastGradientFunction = null;
            }
        }

        /// <summary>
        /// Gets or sets the fast gradient function.
        /// </summary>
        /// <value>The fast gradient function.</value>
        public Func<Vector, Vector, Vector> FastGradientFunction
        {
            get { return fastGradientFunction; }
            set
            {
                if (Status == AlgorithmStatus.Busy)
                    throw AlgorithmException.CantSetPropertyWhileBusy();

                fastGradientFunction = value;
                gradientFunction = null;
            }
        }

        /// <summary>
        /// Gets a vector holding the most recent evaluation of the gradient.
        /// </summary>
        public DenseVector GradientVector
        {
            get { return gradientVector; }
        }

        /// <summary>
        /// Gets the gradient evaluations needed.
        /// </summary>
        /// <value>The gradient evaluations needed.</value>
        public int GradientEvaluationsNeeded
        {
            get { return gradientEvaluationsNeeded; }
        }

        protected override void OnInit()
        {
            base.OnInit();

            int n;

            if (initialGuess == null)
                ThrowHelper.ThrowInvalidOperation("solveNoInitialGuess");

            if (objectiveFunction == null)
                ThrowHelper.ThrowInvalidOperation("optNoObjectiveFunction");

            // set up values
            n = dimensions = initialGuess.Length;
            // Works on a dense copy, so the iterations never write into the caller's vector.
            extremum = initialGuess.ToDenseVector();
            lastCorrection = Vector.Create(n);

            // Missing bounds become infinite, so clamping leaves every coordinate unchanged.
            if (minimum == null || minimum.Length != n)
                minimum = new ConstantVector(n, Double.NegativeInfinity).ToDenseVector();
            if (maximum == null || maximum.Length != n)
                maximum = new ConstantVector(n, Double.PositiveInfinity).ToDenseVector();
            // Seeds the first correction above the solution tolerance so the step-size test cannot
            // report convergence before any step is taken. Only the first entry is set; the rest
            // stay zero. For example, with n = 3, tolerance 1e-8 and a largest starting magnitude
            // of 4, the entry is 3 * 2e-8 * 5 = 3e-7.
            lastCorrection[0] = n * (2.0 * SolutionTest.Tolerance * (1.0 + extremum.AbsoluteMax()));

            if (usesGradient)
            {
                gradientVector = Vector.Create(Dimensions);
                // Same idea for the gradient test: one entry at twice the tolerance keeps the
                // maximum-norm test from passing before a real gradient is stored here.
                gradientVector[0] = 2.0 * gradientTest.Tolerance;
                gradientTest.ErrorVector = gradientVector;
            }
            else
                gradientTest.Enabled = false;

            gradientEvaluationsNeeded = 0;

            // evaluate function at starting guess
            double valueAtExtremum;

            try
            {
                valueAtExtremum = Evaluate(extremum);
            }
            catch (DimensionMismatchException ex)
            {
                // Size or index errors from the objective at the starting point are reported as an
                // out-of-bounds optimum.
                throw OptimumOutOfBounds(ex);
            }
            catch (ArgumentOutOfRangeException ex)
            {
                throw OptimumOutOfBounds(ex);
            }

            // Calling the setter twice leaves the previous value at a point that differs from the
            // starting value by much more than the tolerance, so the value test fails on the first
            // check. This holds when the starting value is small; for a large one the seed is only
            // about 2 * tolerance * value.
            SetValueAtExtremum(2.0 * valueTest.Tolerance * (Math.Max(1.0, valueAtExtremum)));
            // Must follow the seed call, because each call shifts the current value into the
            // previous slot.
            SetValueAtExtremum(valueAtExtremum);

            // set up convergence tests
            if (valueTest.ErrorEvaluator == null)
                valueTest.ErrorEvaluator = ValueAtExtremumDifference;
            // Binds to the ValueAtExtremum getter by name, so renaming that property breaks this
            // at run time.
            if (valueTest.ValueEvaluator == null)
                valueTest.ValueEvaluator = (Func<double>)
                    Delegate.CreateDelegate(typeof(Func<double>), this, "get_ValueAtExtremum");

            // The tests keep references to these vectors, so steps must update them in place
            // rather than replace them.
            solutionTest.ErrorVector = lastCorrection;
            solutionTest.ValueVector = extremum;
        }

        /// <summary>
        /// The exception for an objective that fails at the starting point because the point lies
        /// outside the function's domain.
        /// </summary>
        private static ArgumentException OptimumOutOfBounds(Exception innerException)
        {
            return new ArgumentException(StringResources.GetString("optOptimumOutOfBounds"), "InitialGuess", innerException);
        }

        protected override void OnConvergence()
        {
            // Reports the extremum together with the last step-size error.
            ReportSuccess(Extremum, solutionTest.Error);
        }

        protected DenseVector LastCorrection
        {
            get { return lastCorrection; }
        }

        internal void EnforceConstraints(Vector point)
        {
            for (int i = 0; i < point.Length; i++)
            {
                // Upper bound is checked first, so if the bounds cross every coordinate ends at
                // the maximum.
                if (point[i] >= maximum[i]) point[i] = maximum[i];
                else if (point[i] <= minimum[i]) point[i] = minimum[i];
            }
        }

        /// <summary>
        /// Evaluates the value first, then fills the gradient into the given vector.
        /// </summary>
        protected double EvaluateFunctionAndGradient(Vector point, Vector gradient)
        {
            double value = Evaluate(point);
            Vector gradientVector = EvaluateGradient(point, gradient);
            return value;
        }

        protected double Evaluate(Vector point)
        {
            // Clamping changes the caller's vector in place, before evaluation.
            if (constraintsEnabled)
                EnforceConstraints(point);
            double result = objectiveFunction(point);
            IncrementEvaluations();
            // Maximization is run as minimization of the negated function, so stored values and
            // gradients carry the flipped sign.
            return extremumType == ExtremumType.Minimum ? result : -result;
        }

        protected virtual Vector EvaluateGradient(Vector input, Vector output)
        {
            if (constraintsEnabled)
                EnforceConstraints(input);

            // Counted before the call, so a gradient that throws is still counted.
            gradientEvaluationsNeeded++;

            // A null output gets a new vector of length Dimensions; callers should use the
            // returned vector, not the argument.
            if (object.ReferenceEquals(output, null))
                output = Vector.Create(Dimensions);
            // The fast form writes into the given output, while the plain form returns a new
            // vector that is copied over.
            if (fastGradientFunction != null)
            {
                fastGradientFunction(input, output);
            }
            else
            {
                Vector x = gradientFunction(input);
                if (object.ReferenceEquals(output, null))
                    output = x;
                else
                    x.CopyTo(output);
            }

            // for maximum, compute -gradient
            if (this.ExtremumType == ExtremumType.Maximum)
                output.MultiplyInPlace(-1.0);

            // return the gradient
            return output;
        }

        /// <summary>
        /// Gets or sets the initial guess for the extremum.
        /// </summary>
        public Vector InitialGuess
        {
            // Returns a copy, so changes to the result do not affect the stored guess.
            get { return initialGuess == null ? initialGuess : initialGuess.ToDenseVector(); }
            set
            {
                if (object.ReferenceEquals(value, null))
                {
                    initialGuess = value;
                }
                else
                {
                    // Reuses the stored vector when the length is unchanged, so the caller's
                    // vector is never held.
                    if (initialGuess == null || initialGuess.Length != value.Length)
                        initialGuess = value.ToDenseVector();
                    else
                        value.CopyTo(initialGuess);
                    // Setting the guess, or either bound, also resets Dimensions to that length.
                    dimensions = initialGuess.Length;
                }
            }
        }

        /// <summary>
        /// Gets or sets the constraint vector that specifies the minimum values of the parameters.
        /// </summary>
        /// <value>The bounds on the extremum parameters.</value>
        internal Vector Minimum
        {
            get { 
                // With no bound set, returns a new all-infinite vector each time, of the current
                // dimension.
                return minimum == null ? new ConstantVector(dimensions, Double.NegativeInfinity).ToDenseVector() : minimum; 
            }
            set
            {
                if (object.ReferenceEquals(value, null))
                    throw new ArgumentNullException("value");
                if (minimum == null || minimum.Length != value.Length)
                    minimum = value.ToDenseVector();
                else
                    value.CopyTo(minimum);
                dimensions = minimum.Length;
            }
        }

        /// <summary>
        /// Gets or sets the constraint vector that specifies the maximum values of the parameters.
        /// </summary>
        /// <value>The bounds on the extremum parameters.</value>
        internal Vector Maximum
        {
            get
            {
                return maximum == null ? new ConstantVector(dimensions, Double.PositiveInfinity).ToDenseVector() : maximum;
            }
            set
            {
                if (object.ReferenceEquals(value, null))
                    throw new ArgumentNullException("value");
                if (maximum == null || maximum.Length != value.Length)
                    maximum = value.ToDenseVector();
                else
                    value.CopyTo(maximum);
                dimensions = maximum.Length;
            }
        }

        /// <summary>
        /// Gets the convergence test that is based on the evaluation of the objective function.
        /// </summary>
        public SimpleConvergenceTest ValueTest
        {
            get { return valueTest; }
        }

        /// <summary>
        /// Gets the <see cref="VectorConvergenceTest" /> based on the modification of the extremum estimate.
        /// </summary>
        public VectorConvergenceTest SolutionTest
        {
            get { return solutionTest; }
        }

        /// <summary>
        /// Gets the <see cref="VectorConvergenceTest" /> based on the gradient vector.
        /// </summary>
        public VectorConvergenceTest GradientTest
        {
            get { return gradientTest; }
        }

        /// <summary>
        /// Invokes the algorithm to perform a multi-dimensional minimization.
        /// </summary>
        /// <returns>A vector with the best parameter estimates.</returns>
        public DenseVector FindExtremum()
        {
            SolutionReport<Vector> report = Run();
            // Returns the stored extremum and not the report solution; both come from the same
            // run.
            return Extremum;
        }
    }
}
