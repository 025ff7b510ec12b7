/*
 * Three classes live here: ExtremumBracket, a plain holder for three abscissas and their function
 * values, and two one-dimensional optimizers that narrow a bracket toward lower function values.
 * BrentOptimizer fits a parabola through the center and two remembered points and falls back to
 * golden-section steps. BrentDerivativeOptimizer takes secant steps on the derivative from the
 * center toward the same two points and falls back to bisection. In both, OnInit must run before
 * Iterate: it finds a bracket when IsBracketValid is false and seeds the remembered points. Each
 * Iterate then evaluates one trial point, moves O's bounds inward around the better of trial and
 * center, and shifts the remembered points so the second slot holds the next-best point and the
 * third slot the one before.
 */
using System;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
    /// <summary>
    /// Mutable bracket record; no setter checks that LowerBound &lt; Center &lt; UpperBound or that
    /// the values are consistent with the points.
    /// </summary>
    internal class ExtremumBracket
    {
        private double center;
        private double centerValue;
        private double lowerBound;
        private double lowerValue;
        private double upperBound;
        private double upperValue;

        public ExtremumBracket() { }

        public double LowerBound
        {
            get { return lowerBound; }
            set { lowerBound = value; }
        }

        public double LowerValue
        {
            get { return lowerValue; }
            set { lowerValue = value; }
        }

        public double UpperBound
        {
            get { return upperBound; }
            set { upperBound = value; }
        }

        public double UpperValue
        {
            get { return upperValue; }
            set { upperValue = value; }
        }

        public double Center
        {
            get { return center; }
            protected internal set { center = value; }
        }

        public double CenterValue
        {
            get { return centerValue; }
            protected internal set { centerValue = value; }
        }
    }
}

namespace Extreme.Mathematics.Optimization
{
    /// <summary>
    /// Derivative-based variant: it remembers value and derivative at three points and steps to
    /// where a secant through the derivatives crosses zero, bisecting toward the downhill side when
    /// no secant step is acceptable.
    /// </summary>
    public sealed class BrentDerivativeOptimizer : OneDimensionalOptimizer
    {
        private const double GoldenSectionRatio = 0.3819660112501051;

        // Nonlinear optimization variables
        private double thirdPoint;
        /// <summary>
        /// secondPoint is the best point seen other than the center and thirdPoint the one before
        /// it; each keeps its value and derivative so secant steps need no re-evaluation.
        /// </summary>
        private double thirdValue;
        private double thirdDerivative;
        private double secondPoint;
        private double secondValue;
        private double secondDerivative;
        /// <summary>
        /// lastStep is the step from the latest iteration and stepBeforeLast the one before; a
        /// secant step is kept only if it is at most half of the step from two iterations back,
        /// which forces the steps to shrink.
        /// </summary>
        private double lastStep;
        private double stepBeforeLast;

        /// <summary>
        /// Derivative at O.Center, updated together with O.CenterValue.
        /// </summary>
        private double currentDerivative;

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="BrentDerivativeOptimizer"/> class.
		/// </summary>
		public BrentDerivativeOptimizer()
			:this(ExtremumType.Minimum) {
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BrentDerivativeOptimizer"/> class
		/// with the specified extremum type.
		/// </summary>
		/// <param name="extremumType">The <see cref="Optimization.ExtremumType"/> of the function extremum.</param>
		public BrentDerivativeOptimizer(ExtremumType extremumType)
			: base(extremumType) {
		}

		#endregion

		#region Nonlinear optimization methods

		/// <summary>
		/// All three points start at O.Center, so no secant can be formed until a new point is
		/// accepted; on a fresh instance stepBeforeLast is zero, so the first Iterate bisects.
		/// </summary>
		protected override void OnInit() {
			base.OnInit();

            // The bracket must exist before O.Center is read below.
            if (!IsBracketValid)
                FindBracket();

            this.thirdPoint = O.Center;

            this.secondPoint = this.thirdPoint;

            // One value and one derivative evaluation are spent here; copying the derivative into
            // both history slots makes secondDerivative equal currentDerivative, so both secant
            // branches are skipped at first.
            double value = Evaluate(O.Center);
            O.CenterValue = value;

            this.thirdValue = value;
            this.secondValue = value;

            this.currentDerivative = EvaluateDerivative(O.Center);

            this.thirdDerivative = this.currentDerivative;
            this.secondDerivative = this.currentDerivative;
		}

		protected override void Iterate() {
			double trial;
			double trialValue;

			double center = O.Center;

			double centerValue = O.CenterValue;

			double lower = O.LowerBound;

			double upper = O.UpperBound;

			double middle = 0.5 * (lower + upper);

			// Half the larger of the absolute tolerance and the relative tolerance scaled by
			// |center|; e.g. AbsoluteTolerance 1e-8, RelativeTolerance 1e-6, center 50 gives
			// max(1e-8, 5e-5)/2 = 2.5e-5.
			double tolerance = (Math.Max(SolutionTest.AbsoluteTolerance, SolutionTest.RelativeTolerance * Math.Abs(center))) / 2d;

            // Convergence test, after which the iteration does nothing: e.g. lower 0, upper 4e-5,
            // center 1e-5, tolerance 2.5e-5 gives |1e-5 - 2e-5| = 1e-5 <= 5e-5 - 2e-5 = 3e-5, so
            // it returns.
            if (Math.Abs(center - middle) <= 2d * tolerance - 0.5 * (upper - lower)) {
				return;
			}

			// Secant steps are tried only while the step from two iterations back exceeds
			// tolerance; otherwise the outer else bisects.
			if (Math.Abs(this.stepBeforeLast) > tolerance)
			{
                double secondStep = 0d;
                double thirdStep = 0d;
                bool secondStepValid = false;
                bool thirdStepValid = false;

                if (this.secondDerivative != this.currentDerivative)
                {
                    // Secant root of the derivative between center and secondPoint: e.g. center 1
                    // with derivative 2 and secondPoint 0 with derivative -2 gives (0 - 1) * 2 /
                    // (2 + 2) = -0.5.
                    secondStep = (this.secondPoint - center) * this.currentDerivative / (this.currentDerivative - this.secondDerivative);

                    double secondTrial = center + secondStep;

                    // Valid only if the trial lies strictly inside (lower, upper), where the
                    // product of the two differences is positive, and the step points against the
                    // derivative, that is downhill.
                    secondStepValid = (lower - secondTrial) * (secondTrial - upper) > 0d && this.currentDerivative * secondStep <= 0d;
                }

                if (this.thirdDerivative != this.currentDerivative)
                {
                    // Same secant and validity rule, using thirdPoint.
                    thirdStep = (this.thirdPoint - center) * this.currentDerivative / (this.currentDerivative - this.thirdDerivative);

                    double thirdTrial = center + thirdStep;

                    thirdStepValid = (lower - thirdTrial) * (thirdTrial - upper) > 0d && this.currentDerivative * thirdStep <= 0d;
                }

                // oldStep keeps the step from two iterations back for the halving test, while the
                // step history shifts by one.
                double oldStep = this.stepBeforeLast;
                this.stepBeforeLast = this.lastStep;

                if (secondStepValid || thirdStepValid)
                {
                    if (secondStepValid && thirdStepValid)
                    {
                        // With both steps valid, the shorter one is taken.
                        this.lastStep = Math.Abs(secondStep) < Math.Abs(thirdStep) ? secondStep : thirdStep;
                    }
                    else
                    {
                        if (secondStepValid)
                            this.lastStep = secondStep;
                        else
                            this.lastStep = thirdStep;
                    }

                    // A step longer than half of oldStep is rejected in favour of bisection.
                    if (Math.Abs(this.lastStep) <= Math.Abs(0.5 * oldStep))
                    {
                        trial = center + this.lastStep;

                        // A trial within 2*tolerance of either end is replaced by a step of
                        // exactly tolerance toward the midpoint.
                        if (trial - lower < 2d * tolerance || upper - trial < 2d * tolerance)
                            this.lastStep = Math.Sign(middle - center) * tolerance;
                    }
                    else
                    {
                        // Bisection toward the downhill side: a non-negative derivative sends the
                        // step halfway to lower, otherwise halfway to upper; stepBeforeLast
                        // records the full distance.
                        this.lastStep = 0.5 * (this.stepBeforeLast = (this.currentDerivative >= 0.0 ? lower - center : upper - center));
                    }
                }
                else
                {
                    this.lastStep = 0.5 * (this.stepBeforeLast = (this.currentDerivative >= 0.0 ? lower - center : upper - center));
                }
            }
            else
            {
                this.lastStep = 0.5 * (this.stepBeforeLast = (this.currentDerivative >= 0.0 ? lower - center : upper - center));
            }

			// Steps shorter than tolerance are stretched to tolerance in the same direction; since
			// Math.Sign(0) is 0, a zero step leaves trial equal to center.
			if (Math.Abs(this.lastStep) >= tolerance) {
				trial = center + this.lastStep;
				trialValue = Evaluate(trial);
			} else {
                trial = center + Math.Sign(this.lastStep) * tolerance;
                trialValue = Evaluate(trial);

				// If the minimal step does not lower the value, the center is kept and the bracket
				// is left unchanged, and no derivative is evaluated.
				if (trialValue > centerValue) {
					O.Center = center;
					O.CenterValue = centerValue;
					return;
				}
			}

			// The trial's derivative is evaluated in both branches below, where the trial may
			// become the new center or enter the second or third slot.
			double trialDerivative = EvaluateDerivative(trial);

			// Trial no worse than center: the old center becomes the bound on the side away from
			// the trial, e.g. center 2 and trial 2.5 make 2 the new lower bound, and the history
			// shifts down one slot.
			if (trialValue <= centerValue)
			{
                if (trial >= center)
                {
                    O.LowerBound = center;
                }
                else
                {
                    O.UpperBound = center;
                }

                this.thirdPoint = this.secondPoint;

                this.thirdValue = this.secondValue;

                this.thirdDerivative = this.secondDerivative;

                this.secondPoint = center;

                this.secondValue = centerValue;

                this.secondDerivative = this.currentDerivative;

                O.Center = trial;

                O.CenterValue = trialValue;

                this.currentDerivative = trialDerivative;
			}
			else
			{
                // Trial worse than center: it becomes the bound on its own side, leaving the
                // center inside a narrower bracket.
                if (trial < center)
                {
                    O.LowerBound = trial;
                }
                else
                {
                    O.UpperBound = trial;
                }

                // The trial takes the second slot if it beats secondValue or if secondPoint still
                // equals center; the old second point moves to third.
                if (trialValue <= this.secondValue || this.secondPoint == center)
                {
                    this.thirdPoint = this.secondPoint;

                    this.thirdValue = this.secondValue;

                    this.thirdDerivative = this.secondDerivative;

                    this.secondPoint = trial;

                    this.secondValue = trialValue;

                    this.secondDerivative = trialDerivative;
                }
                else
                {
                    // Otherwise the trial replaces the third slot only if it beats thirdValue or
                    // the third point duplicates center or second; if not, it is dropped.
                    if (trialValue < this.thirdValue || this.thirdPoint == center || this.thirdPoint == this.secondPoint)
                    {
                        this.thirdPoint = trial;

                        this.thirdValue = trialValue;

                        this.thirdDerivative = trialDerivative;
                    }
                }
			}
		}
		#endregion
    }

    /// <summary>
    /// Derivative-free variant: parabolic interpolation through center, secondPoint and thirdPoint,
    /// with golden-section steps into the larger side when the parabola is unusable.
    /// </summary>
    public sealed class BrentOptimizer : OneDimensionalOptimizer
    {
        /// <summary>
        /// Fraction of the larger side of the bracket taken by a golden-section step.
        /// </summary>
        private const double GoldenSectionRatio = 0.3819660112501051;

        // Nonlinear optimization variables
        private double thirdPoint;
        /// <summary>
        /// Values at thirdPoint and secondPoint, kept so each parabola fit needs only the new
        /// evaluation.
        /// </summary>
        private double thirdValue;
        private double secondPoint;
        private double secondValue;
        private double lastStep;
        private double stepBeforeLast;

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="BrentOptimizer"/> class.
		/// </summary>
		public BrentOptimizer()
			:this(ExtremumType.Minimum) {
		}

		/// <summary>
		/// Initializes a new instance of the <see cref="BrentOptimizer"/> class
		/// with the specified extremum type.
		/// </summary>
		/// <param name="extremumType">The <see cref="Optimization.ExtremumType"/> of the function extremum.</param>
		public BrentOptimizer(ExtremumType extremumType)
			: base(extremumType) {
			// This constructor overwrites the relative tolerance set up by the base constructor.
			SolutionTest.RelativeTolerance = 4.470348358154297e-08;
		}

		#endregion

		#region Nonlinear optimization methods

		/// <summary>
		/// Both history points start at the golden-section point measured from LowerBound, e.g.
		/// bracket [0, 10] gives 3.8197; O.Center and O.CenterValue are not set here, so they must
		/// already come from the bracket.
		/// </summary>
		protected override void OnInit() {
			base.OnInit();

			if (!IsBracketValid)
                FindBracket();

            this.thirdPoint = O.LowerBound + GoldenSectionRatio * (O.UpperBound - O.LowerBound);

            this.secondPoint = this.thirdPoint;

            // One evaluation; both history values start equal.
            this.thirdValue = this.secondValue = Evaluate(this.thirdPoint);
		}

		protected override void Iterate() {
			double trial, trialValue;
			double numerator = 0d, denominator = 0d, previousStep = 0d;

			double center = O.Center;

			double centerValue = O.CenterValue;

			double lower = O.LowerBound;
			double upper = O.UpperBound;

			double middle = 0.5 * (lower + upper);

			// The tolerance comes directly from SolutionTest.Tolerance and there is no convergence
			// check, so each call evaluates exactly one new point.
			double tolerance = SolutionTest.Tolerance / 2d;

            double doubleTolerance;

            // Parabola through center, secondPoint and thirdPoint, whose vertex lies at center +
            // numerator / denominator with the sign moved so denominator is non-negative: for f(x)
            // = x² with center 1, second 0 and third 2, numerator -4 and denominator 4 give step
            // -1, the true minimum 0.
            if (Math.Abs(this.stepBeforeLast) > tolerance)
            {
                // previousStep holds a term of the fit here and is reassigned to the step from two
                // iterations back further down.
                previousStep = (center - this.secondPoint) * (centerValue - this.thirdValue);

                denominator = (center - this.thirdPoint) * (centerValue - this.secondValue);

                numerator = (center - this.thirdPoint) * denominator - (center - this.secondPoint) * previousStep;

                denominator = 2 * (denominator - previousStep);

                if (denominator > 0d)
                {
                    numerator = -numerator;
                }
                else
                {
                    denominator = -denominator;
                }

                previousStep = this.stepBeforeLast;

                this.stepBeforeLast = lastStep;
            }

			// The parabolic step is taken only if shorter than half the step from two iterations
			// back and the trial stays strictly inside the bracket; when the fit was skipped, all
			// three values are zero, 0 < 0 fails and a golden-section step follows.
			if (Math.Abs(numerator) < Math.Abs(0.5 * denominator * previousStep) && numerator < denominator * (center - lower) && numerator < denominator * (upper - center)) {
				doubleTolerance = 2d * tolerance;

				lastStep = numerator / denominator;

				trial = center + lastStep;

                // A trial within 2*tolerance of either end is replaced by a step of exactly
                // tolerance toward the midpoint.
                if (trial - lower < doubleTolerance || upper - trial < doubleTolerance)
                    lastStep = center < middle ? tolerance : -tolerance;
			}
			else {
                // Golden section into the larger side: e.g. lower 0, upper 10, center 3 gives
                // middle 5, stepBeforeLast 7 and lastStep about 2.674.
                this.stepBeforeLast = center < middle ? upper - center : lower - center;
                lastStep = GoldenSectionRatio * this.stepBeforeLast;
            }

            // Steps shorter than tolerance are stretched to tolerance; a zero step goes to
            // -tolerance.
            if (Math.Abs(lastStep) >= tolerance)
                trial = center + lastStep;
            else
                trial = center + (lastStep > 0.0 ? tolerance : -tolerance);

            trialValue = Evaluate(trial);

            // Strictly lower value: the trial becomes the center and the old center, with its
            // value, bounds the side away from the trial.
            if (trialValue < centerValue) {
                if (trial < center)
                {
                    O.UpperBound = center;

                    O.UpperValue = centerValue;
                }
                else
                {
                    O.LowerBound = center;

                    O.LowerValue = centerValue;
                }

                this.thirdPoint = this.secondPoint;

                this.secondPoint = center;

                O.Center = trial;

                this.thirdValue = this.secondValue;

                this.secondValue = centerValue;

                O.CenterValue = trialValue;
			}
			else {
                // Trial not lower: it bounds its own side together with its value.
                if (trial < center)
                {
                    O.LowerBound = trial;

                    O.LowerValue = trialValue;
                }
                else
                {
                    O.UpperBound = trial;

                    O.UpperValue = trialValue;
                }

                // The trial takes the second slot if no worse than secondValue or if secondPoint
                // still equals center.
                if (trialValue <= this.secondValue || this.secondPoint == center)
                {
                    this.thirdPoint = this.secondPoint;

                    this.secondPoint = trial;

                    this.thirdValue = this.secondValue;

                    this.secondValue = trialValue;
                }
                else
                {
                    // Otherwise it replaces the third slot only if no worse than thirdValue or the
                    // third point duplicates center or second.
                    if (trialValue <= this.thirdValue || this.thirdPoint == center || this.thirdPoint == this.secondPoint)
                    {
                        this.thirdPoint = trial;

                        this.thirdValue = trialValue;
                    }
                }
			}
		}
		#endregion
    }
}
