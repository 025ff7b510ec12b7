using Extreme.Mathematics.Optimization.LineSearches;
using System;
using System.Collections.Generic;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Mathematics.Optimization {
	/// <summary>
	/// The Fletcher-Reeves, Polak-Ribiere, and Positive Polak-Ribiere 
	/// conjugate gradient search methods.
	/// </summary>
	public sealed class ConjugateGradientOptimizer : DirectionalOptimizer {
		private Extreme.Mathematics.LinearAlgebra.DenseVector previousGradient;
		private int restartIterations;
		
		private ConjugateGradientMethod method;
		private double restartThreshold;
		
		
		/// <summary>
		/// Initializes a new instance of the <see cref="ConjugateGradientOptimizer"/> class.
		/// </summary>
		public ConjugateGradientOptimizer()
			:this(ConjugateGradientMethod.PositivePolakRibiere) {
		}
		
		/// <summary>
		/// Initializes a new instance of the <see cref="ConjugateGradientOptimizer"/> class
		/// with the specified method.
		/// </summary>
		/// <param name="method">A value specifying the conjugate gradient method used.</param>
		public ConjugateGradientOptimizer(ConjugateGradientMethod method): base(true) {
			this.method = method;
			restartThreshold = 0.1;
			
		}
		

		/// <summary>
		/// Gets or sets a value specifying the preferred conjugate gradient
		/// search method.
		/// </summary>
		public ConjugateGradientMethod Method {
			set { method = value; }
			get{ return method; }
		}
						

		/// <summary>
		/// Gets or sets a value specifying the threshold
		/// value for the gradient correction direction.
		/// </summary>
		/// <remarks>
		/// Corrections associated with a violation of a
		/// conjugacy condition will result in a restart of the process.
		/// </remarks>
		public double RestartThreshold {
            get
            {
                return restartThreshold;
            }
			set {
				if (value < 0d || value > 1d) throw new System.ArgumentOutOfRangeException("value");
                restartThreshold = value;
			}
		}
		
		/// <summary>
		/// Gets or sets the iteration step at which to restart.
		/// </summary>
		public int RestartIterations {
			set {
				if (value < 0) throw new System.ArgumentOutOfRangeException("value");
				restartIterations = value;
			}
            get
            {
                return restartIterations;
            }
		}


		/// <summary>
		/// The backtracking line search is installed before base.OnInit so that the base class does
		/// not create a default line search of its own.
		/// </summary>
		protected override void OnInit() {
			if (object.ReferenceEquals(LineSearch, null)) LineSearch = new Extreme.Mathematics.Optimization.LineSearches.BacktrackingLineSearch(this);
			
			base.OnInit();

			// A restart period below zero becomes the number of dimensions.
			if (restartIterations < 0) restartIterations = Dimensions;
			this.previousGradient = Vector.Create(Dimensions);

            Extreme.Mathematics.Optimization.LineSearches.MoreThuenteLineSearch moreThuente = LineSearch as MoreThuenteLineSearch;

			if (!object.ReferenceEquals(moreThuente, null)) {
				// Wolfe factors for the Moré-Thuente line search, with a curvature factor of 0.1.
				moreThuente.DescentFactor = 0.01;
				moreThuente.CurvatureFactor = 0.1;
			}

			this.EvaluateGradient(this.Extremum, this.GradientVector);
			// The first direction is steepest descent.
			this.CurrentDirection = -this.GradientVector;
		}
		

		/// <summary>
		/// Makes one full iteration, consisting of a number of steps.
		/// </summary>
		protected override void Iterate() {
			double beta = 0d;

			if (this.IterationsNeeded > 0) {
				double previousNormSquared = this.previousGradient.NormSquared();

				double normSquared = this.GradientVector.NormSquared();

				double dotProduct = this.previousGradient.DotProduct(this.GradientVector);

				bool restart = false;
				// Restarts when successive gradients are far from orthogonal, for example when the
				// absolute value of g_prev·g exceeds 0.1·|g|² at the default threshold, or at
				// every restart period.
				if (restartThreshold > 0d && System.Math.Abs(dotProduct) > restartThreshold * normSquared) restart = true;
				else {
					if (restartIterations > 0 && (1 + this.IterationsNeeded) % restartIterations == 0) restart = true;
				}
				
				if (restart) {
					this.CurrentDirection.SetToZero().SubtractInPlace(this.GradientVector);
				}
				else {
					switch (method) {
					case ConjugateGradientMethod.FletcherReeves:
						// Fletcher-Reeves uses beta = |g|²/|g_prev|².
						beta = normSquared / previousNormSquared;
						break;
					case ConjugateGradientMethod.PolakRibiere:
                        beta = (normSquared - dotProduct) / previousNormSquared;
						break;
					case ConjugateGradientMethod.PositivePolakRibiere:
						// Negative Polak-Ribiere values are clamped to 0, which turns the step
						// into a steepest-descent restart.
						beta = System.Math.Max((normSquared - dotProduct) / previousNormSquared, 0d);
						break;
					}
					this.CurrentDirection.MultiplyInPlace(beta).SubtractInPlace(this.GradientVector);

                    double slope = this.CurrentDirection.DotProduct(this.GradientVector);

					// If the new direction does not point downhill, it is replaced by the negative
					// gradient.
					if (slope >= 0d) {
                        this.CurrentDirection.SetToZero().SubtractInPlace(this.GradientVector);
					}
				}
			}
			
            // The gradient is saved before the line search, which updates GradientVector.
            this.GradientVector.CopyTo(this.previousGradient);

            this.DoLineSearch();
		}
		
		
	}
}
