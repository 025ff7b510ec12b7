/*
 * Line-search framework for multidimensional optimizers: a subclass sets CurrentDirection and
 * calls DoLineSearch, which runs a one-dimensional optimizer on the objective along the ray
 * Extremum + step * direction and then moves Extremum by the chosen step. OnInit supplies a
 * default line search when none is set, a derivative-based one or a BrentOptimizer with relative
 * tolerance 0.01, and wires it to EvaluateAlongDirection and, when derivatives are used,
 * EvaluateDerivativeAlongDirection. trialPoint caches the last point visited, keyed by trialStep,
 * so calls at an unchanged step reuse it.
 */
using Extreme.Mathematics.Algorithms;
using Extreme.Mathematics.Optimization.LineSearches;
using System;
using System.Collections.Generic;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization {
	/// <summary>
	/// Base class for a multidimensional extremum searches along a set of directions.
	/// </summary>
	public abstract class DirectionalOptimizer : MultidimensionalOptimizer {
		/// <summary>
		/// Direction copied into searchDirection at each DoLineSearch, so the callbacks use a fixed
		/// direction during one search.
		/// </summary>
		private Extreme.Mathematics.LinearAlgebra.DenseVector currentDirection;
		private Extreme.Mathematics.LinearAlgebra.DenseVector searchDirection;
		/// <summary>
		/// trialStep is the step trialPoint currently stands for and gradientStep the step at which
		/// GradientVector was last computed.
		/// </summary>
		private double trialStep;
		private double gradientStep;
		private Extreme.Mathematics.LinearAlgebra.DenseVector trialPoint;
		private bool usesDerivatives;
		private OneDimensionalOptimizer lineSearch;
		
		protected DirectionalOptimizer(bool usesDerivatives): base(true)
		{ 
			this.usesDerivatives = usesDerivatives;
		}

		protected override void OnInit() {
			base.OnInit();

            // NaN marks both caches empty, since NaN compares unequal to every step, zero
            // included.
            ValueTest.Enabled = false;
            trialStep = gradientStep = double.NaN;

            this.trialPoint = Vector.Create(Dimensions);

			if (lineSearch == null) {
				if (usesDerivatives) lineSearch = new Extreme.Mathematics.Optimization.LineSearches.MoreThuenteLineSearch(this);
				else {
					lineSearch = new BrentOptimizer();
                    lineSearch.SolutionTest.RelativeTolerance = 0.01;
					lineSearch.SolutionTest.ConvergenceCriterion = ConvergenceCriterion.WithinRelativeTolerance;
				}
			}
            
            lineSearch.ObjectiveFunction = new Func<double, double>(EvaluateAlongDirection);
			if (usesDerivatives) lineSearch.DerivativeOfObjectiveFunction = new Func<double, double>(EvaluateDerivativeAlongDirection);
			this.searchDirection = Vector.Create(Dimensions);

			// Evaluating at step 0 fills the cache with Extremum and its value, and with
			// derivatives its gradient, before the first search.
			this.EvaluateAlongDirection(0d);
			if (usesDerivatives) this.EvaluateDerivativeAlongDirection(0d);
		}
		

		/// <summary>
		/// Rebuilds trialPoint only when the step changes: Extremum plus step times
		/// searchDirection.
		/// </summary>
		private void MoveToTrialPoint(double step) {
			if (step != trialStep) {
				this.Extremum.CopyTo(this.trialPoint);
				if (step != 0d) {
					this.trialPoint.AddScaledInPlace(step, searchDirection);
				}

				trialStep = step;
			}
		}
		
		private double EvaluateAlongDirection(double step) {
			if (step != trialStep) {
				this.MoveToTrialPoint(step);
				return this.Evaluate(this.trialPoint);
			}
			else {
                // At the cached step no evaluation is made; the counter is lowered by one and
                // ValueAtExtremum is returned.
                this.IncrementEvaluations(-1);

				return this.ValueAtExtremum;
			}
		}
		

		/// <summary>
		/// Evaluates the derivative of the objective function 
		/// along the current direction <see cref="CurrentDirection" />.
		/// </summary>
		private double EvaluateDerivativeAlongDirection(double step) {
			// The gradient is recomputed unless both step and gradientStep are zero; the result is
			// its dot product with searchDirection.
			if (step != 0d || gradientStep != 0d) {
				this.MoveToTrialPoint(step);

                this.EvaluateGradient(this.trialPoint, this.GradientVector);
				
				gradientStep = step;
			}

			return searchDirection.DotProduct(this.GradientVector);
		}
		
		protected double DoLineSearch() {
			this.CurrentDirection.CopyTo(searchDirection);

			LineSearch.MaxEvaluations = this.EvaluationsRemaining;

			double step;
			// Without a derivative, the line search first brackets starting from steps 0 and 1.
			if (LineSearch.DerivativeOfObjectiveFunction == null) LineSearch.FindBracket(0d, 1d);

			step = LineSearch.FindExtremum();

			this.IncrementEvaluations(LineSearch.EvaluationsNeeded);
			// On failure Extremum is left unchanged, BadFunction is reported and
			// LineSearch.Extremum is returned as the step.
			if (LineSearch.Status != AlgorithmStatus.Converged) {
                this.ReportFailure(this.Extremum, this.EstimatedError, AlgorithmStatus.BadFunction);
				return LineSearch.Extremum;
			}

			// If the chosen step is the cached one, trialPoint already holds the new point; both
			// caches are then marked as step 0.
			if (step == trialStep) {
				this.trialPoint.CopyTo(this.Extremum);
				trialStep = 0d;
				gradientStep = 0d;
			}
			else {
                // Otherwise Extremum moves directly and the trialPoint cache is emptied;
                // gradientStep keeps its value.
                this.Extremum.AddScaledInPlace(step, this.CurrentDirection);
				trialStep = double.NaN;
			}
			this.SetValueAtExtremum(LineSearch.ValueAtExtremum);
			// LastCorrection ends as step times the direction, the displacement just taken.
			this.CurrentDirection.CopyTo(this.LastCorrection);
            this.LastCorrection.MultiplyInPlace(step);
			return step;
		}
		
		/// <summary>
		/// Gets or sets the optimizer used to search for
		/// a function extremum along the current direction.
		/// </summary>
		public OneDimensionalOptimizer LineSearch {
			set { lineSearch = value; }
			get{ return lineSearch; }
		}
		

		/// <summary>
		/// Gets or sets the current search direction.
		/// </summary>
		public Extreme.Mathematics.LinearAlgebra.DenseVector CurrentDirection {
			set { currentDirection = value; }
			get{ return currentDirection; }
		}
		
	}
}
