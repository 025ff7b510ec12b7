/*
 * Decides whether a vector-valued iteration has converged by reducing an error vector to one
 * number with a Euclidean, maximum or sum-of-absolute-values norm, and comparing that number with
 * a tolerance. The constructors and setters bind ErrorEvaluator and ValueEvaluator to the chosen
 * vector's norm method, and the base class uses them when ErrorMeasure is Norm. For any other
 * ErrorMeasure, TestConvergenceCore scales each error element itself: not at all, by the matching
 * value element, or by max(1, |value|). The relative and mixed tests index ValueVector at every
 * index of ErrorVector.
 */
using System;
using System.Linq;

namespace Extreme.Mathematics.Algorithms
{
    public class VectorConvergenceTest : SimpleConvergenceTest
    {
        private Vector errorVector;
        private Vector valueVector;
        /// <summary>
        /// Picks the norm for the bound evaluators and for the elementwise loops in the private
        /// tests.
        /// </summary>
        private VectorConvergenceNorm norm;
        private VectorConvergenceErrorMeasure errorMeasure;

        public VectorConvergenceTest() { }

        public VectorConvergenceTest(Vector vector, double tolerance,
            VectorConvergenceNorm norm)
        {
            this.errorVector = vector;
            this.ErrorEvaluator = CreateEvaluator(vector, norm);
            this.Tolerance = tolerance;
            this.norm = norm;
        }

        public VectorConvergenceTest(Vector vector, double tolerance) :
            this(vector, tolerance, VectorConvergenceNorm.EuclidianNorm) { }

        /// <summary>
        /// With only a vector, the default tolerance is used together with the Euclidean norm.
        /// </summary>
        public VectorConvergenceTest(Vector vector)
            : this(vector, 1.4901161193847656e-08, VectorConvergenceNorm.EuclidianNorm) { }

        /// <summary>
        /// Returns a delegate bound to this vector instance, so each call reads the vector's
        /// current elements; replacing the vector needs a new delegate, which is why the setters
        /// rebuild it.
        /// </summary>
        private static Func<double> CreateEvaluator(Vector vector,
            VectorConvergenceNorm norm)
        {
            switch (norm)
            {
                case VectorConvergenceNorm.EuclidianNorm:
                    return vector.Norm;
                case VectorConvergenceNorm.Maximum:
                    return vector.AbsoluteMax;
                case VectorConvergenceNorm.SumOfAbsoluteValues:
                    return vector.OneNorm;
                default:
                    throw new ArgumentOutOfRangeException("norm");
            }
        }

        #region Private methods

        private double ErrorTest()
        {
            return ErrorEvaluator();
        }

        /// <summary>
        /// Relative error: each error element is divided by the matching value element before the
        /// norm. Example: error (0.2, 0.1) and value (4, 0) give (0.05, 0.1), and a Euclidean
        /// result of sqrt(0.0125) ≈ 0.112.
        /// </summary>
        private double ErrorValueRatioTest()
        {
            double sum = 0d;
            double newVal;

            switch (norm)
            {
                case VectorConvergenceNorm.EuclidianNorm:
                    for (int i = 0; i < errorVector.Length; i++)
                    {
                        newVal = errorVector[i];
                        double den = valueVector[i];
                        // A zero value element leaves its error unscaled instead of dividing by
                        // zero.
                        if (den != 0) newVal /= den;
                        sum += newVal * newVal;
                    }
                    sum = Math.Sqrt(sum);
                    break;
                case VectorConvergenceNorm.Maximum:
                    for (int i = 0; i < errorVector.Length; i++)
                    {
                        newVal = errorVector[i];
                        double den = valueVector[i];
                        if (den != 0) newVal /= den;
                        // Starting from zero works because only absolute values are compared; an
                        // empty vector yields 0.
                        sum = Math.Max(sum, Math.Abs(newVal));
                    }
                    break;
                case VectorConvergenceNorm.SumOfAbsoluteValues:
                    for (int i = 0; i < errorVector.Length; i++)
                    {
                        newVal = errorVector[i];
                        double den = valueVector[i];
                        if (den != 0) newVal /= den;
                        sum += Math.Abs(newVal);
                    }
                    break;
            }
            return sum;
        }

        /// <summary>
        /// Mixed error: dividing by max(1, |value|) keeps the error absolute for values within [-1,
        /// 1] and relative beyond that. Example: error 0.3 gives 0.05 against value -6, but stays
        /// 0.3 against value 0.5.
        /// </summary>
        private double AnyTest()
        {
            double sum = 0d;
            double newVal;

            switch (norm)
            {
                case VectorConvergenceNorm.EuclidianNorm:
                    for (int i = 0; i < errorVector.Length; i++)
                    {
                        newVal = errorVector[i] / Math.Max(1d, Math.Abs(valueVector[i]));
                        sum += newVal * newVal;
                    }
                    sum = Math.Sqrt(sum);
                    break;
                case VectorConvergenceNorm.Maximum:
                    for (int i = 0; i < errorVector.Length; i++)
                    {
                        newVal = errorVector[i] / Math.Max(1d, Math.Abs(valueVector[i]));
                        sum = Math.Max(sum, Math.Abs(newVal));
                    }
                    break;
                case VectorConvergenceNorm.SumOfAbsoluteValues:
                    for (int i = 0; i < errorVector.Length; i++)
                    {
                        newVal = errorVector[i] / Math.Max(1d, Math.Abs(valueVector[i]));
                        sum += Math.Abs(newVal);
                    }
                    break;
            }
            return sum;
        }

        #endregion

        #region Public properties

        public VectorConvergenceNorm Norm
        {
            get { return norm; }
            set
            {
                norm = value;
                // Each evaluator is rebuilt only when its vector exists, so the norm can be
                // set before the vectors.
                if (errorVector != null)
                    this.ErrorEvaluator = CreateEvaluator(errorVector, norm);
                if (valueVector != null)
                    this.ValueEvaluator = CreateEvaluator(valueVector, norm);
            }
        }

        public Vector ErrorVector
        {
            get { return errorVector; }
            set
            {
                errorVector = value;
                // Unlike the ValueVector setter, this one rebuilds the evaluator without a null
                // check.
                this.ErrorEvaluator = CreateEvaluator(errorVector, norm);
            }
        }

        public Vector ValueVector
        {
            get { return valueVector; }
            set
            {
                valueVector = value;
                if (valueVector != null)
                    this.ValueEvaluator = CreateEvaluator(valueVector, norm);
            }
        }

        public VectorConvergenceErrorMeasure ErrorMeasure
        {
            get { return this.errorMeasure; }
            set { this.errorMeasure = value; }
        }

        #endregion

        /// <summary>
        /// The Norm measure defers entirely to the base class and its evaluators; the other
        /// measures compute the error here.
        /// </summary>
        protected override AlgorithmStatus TestConvergenceCore()
        {
            if (this.errorMeasure == VectorConvergenceErrorMeasure.Norm)
                return base.TestConvergenceCore();

            // A disabled test never reports convergence and keeps the algorithm running.
            if (!Enabled)
                return AlgorithmStatus.Busy;

            switch (this.ConvergenceCriterion)
            {
                case ConvergenceCriterion.WithinAbsoluteTolerance:
                    this.Error = ErrorTest();
                    break;
                case ConvergenceCriterion.WithinRelativeTolerance:
                    this.Error = ErrorValueRatioTest();
                    break;
                case ConvergenceCriterion.WithinAnyTolerance:
                    this.Error = AnyTest();
                    break;
                default:
                    throw new ArgumentOutOfRangeException("ConvergenceCriterion");
            }

            // NaN is checked first because NaN <= Tolerance is false, so without this step a
            // failed evaluation would only show as Busy.
            if (Elementary.IsNaN(this.Error))
                return AlgorithmStatus.BadFunction;

            // An infinite error, for example from an overflowing element, is reported as
            // divergence rather than left running.
            if (double.IsInfinity(this.Error))
                return AlgorithmStatus.Divergent;

            // The comparison is inclusive, so an error exactly equal to the tolerance counts as
            // converged.
            if (this.Error <= this.Tolerance)
                return AlgorithmStatus.Converged;

            return AlgorithmStatus.Busy;
        }
    }
}
