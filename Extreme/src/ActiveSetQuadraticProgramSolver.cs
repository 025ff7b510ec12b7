using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.LinearAlgebra.IterativeSolvers;
using Extreme.Mathematics.Optimization;

namespace Extreme
{
	/// <summary>
	/// Implementation of an active set method to solve a quadratic programming problem.
	/// </summary>
	class ActiveSetQuadraticProgramSolver : MultidimensionalOptimizer
	{
		#region Private fields
		// Method to use for solving the equality constrained subproblems.
		SolveMethod method;

		QuadraticProgramData qpInternal;

		// Whether the solver has been initialized.
		bool initialized;

		// The number of variables
		int variableCount;

		// The number of equality constraints
		int equalityConstraintCount;

		// The gradient of the objective at the current point
		DenseVector terms;

		// The quadratic term of the objective
		Matrix inverseCost;

		// The linear term of the objective
		DenseVector inverseSolution;

		// The active set
		ActiveSet activeInverseCost;

		// The current point
		DenseVector currentPoint;

		// The search direction.
		DenseVector r;

		// Corresponding Lagrange multipliers of active set.
		DenseVector multipliers;

		// Cholesky decomposition.
		CholeskyDecomposition cholesky;

		// Square root of the machine precision
		double sqrtEpsilon = 1.4901161193847656e-08;

		bool initCalled = false;

		// Whether the Cholesky decomposition can be used
		bool choleskyUsable = false;

		#endregion

		#region Constructors

		/// <summary>
		/// Initializes a new instance, using the specified quadratic program.
		/// </summary>
		/// <param name="program">The quadratic program.</param>
		public ActiveSetQuadraticProgramSolver(QuadraticProgram program)
			: base(false)
		{
			this.qpInternal = new QuadraticProgramData(program);
			// The optimizer evaluates the objective at the initial guess before OnInit runs.
			inverseSolution = Vector.Create(qpInternal.ColumnCount, qpInternal.amn, true);
			inverseCost = qpInternal.QuadraticTerms;
			ObjectiveFunction = Evaluate;
		}

		internal ActiveSetQuadraticProgramSolver(QuadraticProgramData program)
			: base(false)
		{
			this.qpInternal = program;
			// The optimizer evaluates the objective at the initial guess before OnInit runs.
			inverseSolution = Vector.Create(qpInternal.ColumnCount, qpInternal.amn, true);
			inverseCost = qpInternal.QuadraticTerms;
			ObjectiveFunction = Evaluate;
		}

		/// <summary>
		/// Solves the optimization problem.
		/// </summary>
		public void Solve()
		{
			SolutionReport<Vector> report = Run();
		}

		bool dumpCholesky = false;

		/// <summary>
		/// Gets or sets a value indicating whether to dump the Cholesky decomposition.
		/// </summary>
		public bool DumpCholesky
		{
			get { return dumpCholesky; }
			set { dumpCholesky = value; }
		}
		/// <summary>
		/// Gets the active set.
		/// </summary>
		public ActiveSet Cost
		{
			get { return activeInverseCost; }
		}

		#endregion

		#region Public overridden methods

		/// <summary>
		/// Creates the solution report object that is to be populated by the optimizer.
		/// </summary>
		/// <returns>A solution report instance.</returns>
		protected override SolutionReport<Vector> CreateSolutionReport()
		{
			return new OptimizationSolutionReport();
		}

		internal LinearProgramSolutionReport Reduce()
		{
			RevisedSimplex solver = new RevisedSimplex();
			solver.set_Model(qpInternal.WithBoundColumns());
			OptimizationModelStatus modelStatus = solver.dtd();
			return (LinearProgramSolutionReport)solver.SolutionReport;
		}

		public void Init()
		{
			OnInit();
		}

		/// <summary>
		/// Occurs when initialization is done, just before the iterations begin.
		/// </summary>
		protected override void OnInit()
		{
			base.OnInit();

			variableCount = qpInternal.ColumnCount;
			equalityConstraintCount = qpInternal.RowCount;

			// See whether we first need to reduce the problem. This may take a while.
			bool onlyEqualities = !initialized;
			// A starting point can be built directly only when there is no guess, this is the
			// first initialization, and there are no equality constraints. With bounds alone, a
			// bound value is always feasible.
			if (InitialGuess == null && !initialized && equalityConstraintCount == 0)
			{
				currentPoint = Vector.Create(variableCount);
				for (int i = 0; i < variableCount; i++)
				{
					// Each variable starts at its lower bound if that is finite, otherwise at its
					// upper bound, otherwise at zero.
					if (Elementary.IsFinite(qpInternal.amo[i])) currentPoint[i] = qpInternal.amo[i];
					else if (Elementary.IsFinite(qpInternal.amp[i])) currentPoint[i] = qpInternal.amp[i];
				}

				// No need to create an initial feasible point, since one
				// obviously exists already. And no need to reduce
				onlyEqualities = false;
			}
			else if (InitialGuess != null)
			{
				currentPoint = InitialGuess.ToDenseVector();
			}

			if (currentPoint != null)
			{
				// See whether it's feasible
				onlyEqualities = false;
				if (equalityConstraintCount > 0)
				{
					DenseVector residuals = Vector.Create(equalityConstraintCount);
					if (qpInternal.amu == null)
						qpInternal.amt.AddProductToVector(1, currentPoint, TransposeOperation.None, 0, residuals);
					else
						qpInternal.amu.AddProductToVector(1, currentPoint, TransposeOperation.Transpose, 0, residuals);

					// Use the bounds of the equality constraints to detect possible incompatibilities
					for (int i = 0; i < equalityConstraintCount; i++)
					{
						// Equality bounds are stored negated after the variable bounds, at index
						// variableCount + i, so the residual's lower limit comes from the stored
						// upper bound. For example, a stored ub of 3 gives a residual lower limit
						// of -3.
						double lb = -qpInternal.amp[variableCount + i];
						double ub = -qpInternal.amo[variableCount + i];

						if (Elementary.IsFinite(lb) && residuals[i] - lb < 0
							|| Elementary.IsFinite(ub) && ub - residuals[i] < 0)
						{
							// Still need to reduce, since an incompatibility is possible in the equality constraints
							onlyEqualities = lb != ub;
							// The first violated row decides, so later rows are not examined.
							break;
						}
					}
				}
				else
				{
					// No equality constraints: move the point inside the bounds
					for (int i = 0; i < variableCount; i++)
					{
						// Clamping to the lower bound first and then the upper bound means the
						// upper bound wins if lb > ub.
						if (Elementary.IsFinite(qpInternal.amo[i]))
							currentPoint[i] = Math.Max(qpInternal.amo[i], currentPoint[i]);
						if (Elementary.IsFinite(qpInternal.amp[i]))
							currentPoint[i] = Math.Min(qpInternal.amp[i], currentPoint[i]);
					}
				}
			}

			// The reduced problem is solved to obtain a feasible starting point. On failure its
			// model status is copied and the run is marked divergent before any active set is
			// created.
			if (onlyEqualities)
			{
				LinearProgramSolutionReport result = Reduce();
				if (result.ModelStatus != OptimizationModelStatus.Optimal
					&& result.ModelStatus != OptimizationModelStatus.Feasible)
				{
					OptimizationSolutionReport report = (OptimizationSolutionReport)SolutionReport;
					report.ModelStatus = result.ModelStatus;
					report.Status = AlgorithmStatus.Divergent;
					return;
				}
				// Only the first variableCount entries of the reduced solution are the original
				// variables.
				currentPoint = result.Result.GetSubvector(0, variableCount - 1).AsDenseVector();
			}

			// The iterations move the optimizer's extremum, which the report gives at the end.
			currentPoint = (DenseVector)currentPoint.CopyTo(Extremum);

			// Only the initialization of the active set here.
			if (!initialized)
			{
				activeInverseCost = new ActiveSet(qpInternal);
				inverseSolution = Vector.Create(variableCount, qpInternal.amn, true);
				inverseCost = qpInternal.QuadraticTerms;
				terms = Vector.Create(variableCount);
			}

			// The gradient is rebuilt as q + Q*x in terms, because activeInverseCost.Init needs it
			// at the starting point.
			Vector linearTerms = inverseSolution.CopyTo(terms);
			Vector f = inverseCost.AddProductToVector(1, currentPoint, TransposeOperation.None, 1, terms);

			if (!initialized)
			{
				activeInverseCost.Init(currentPoint, terms);
				r = Vector.Create(variableCount);
				multipliers = Vector.Create(activeInverseCost.MaxActiveCount);
			}

			// Decide how to solve the equality constrained subproblems:
			// 1) For small or large numbers of variables, solve the full augmented system.
			// 2) Otherwise, use the Cholesky factorization of Q if it is usable,
			//    and an orthogonal factorization of the active constraints if not.
			cholesky = inverseCost.GetCholeskyDecomposition();
			// Methods based on a dense inverse are chosen only for 20 to 400 variables. Outside
			// that range the augmented system is always used.
			bool denseInverseAllowed = inverseCost.RowCount <= 400 && inverseCost.RowCount >= 20;
			if (!denseInverseAllowed)
				method = SolveMethod.Augmented;
			else
			{
				// If Q is not positive definite, or close to singular, we cannot use Cholesky.
				choleskyUsable = cholesky.TryDecompose() && cholesky.EstimateConditionNumber() < 1e12;
				if (choleskyUsable)
					method = SolveMethod.AGP1;
				else
					method = SolveMethod.AGP2;
			}

			// This is set last, so that an early return after a failed reduction leaves the solver
			// uninitialized for the next call.
			initialized = true;

		}

		internal void Clean()
		{
			qpInternal.ClearCachedMatrices();
			if (multipliers != null)
				multipliers.SetToZero();
			if (activeInverseCost != null)
				activeInverseCost.Clean();
		}

		int FindDropVariable()
		{
			// Look for the constraint with the most negative Lagrange multiplier
			int drop = -1;
			// Starting at zero means only strictly negative (sign-adjusted) multipliers qualify.
			// If none qualify, -1 is returned, which signals optimality.
			double minmult = 0;

			for (int i = 0; i < activeInverseCost.ActiveCount; i++)
			{
				// Ignore constraints that are bound.
				if (activeInverseCost.IsBound(i)) continue;

				// But find most negative Lagrange Multiplier
				double val = multipliers[i];
				// Multipliers of constraints active at their upper side have the opposite sign
				// convention, so the sign is flipped before comparing.
				if (activeInverseCost.GreaterThanBound(i)) val = -val;
				if (val < minmult)
				{
					drop = i;
					minmult = val;
				}
			}
			return drop;
		}

		/// <summary>
		/// Occurs in an iteration.
		/// </summary>
		protected override void Iterate()
		{
			Matrix Uq = activeInverseCost.ColumnSpaceBasis;
			DenseVector t = activeInverseCost.Vector;
			// The gradient q + Q*x is recomputed from the current point on every iteration, since
			// the point moved in the previous step.
			Vector linearTerms = inverseSolution.CopyTo(terms);
			Vector F0 = inverseCost.AddProductToVector(1, currentPoint, TransposeOperation.None, 1, terms);
			// t = Uq' * x - t
			DenseVector F = Uq.AddProductToVector(1, currentPoint, TransposeOperation.Transpose, -1, t);

			switch (method)
			{
				case SolveMethod.Augmented:
					{
						SolveAugmented(inverseCost, terms, Uq, t, r, multipliers);
					}; break;
				case SolveMethod.AGP1:
					{
						AGP1(inverseCost, terms, Uq, t, r, multipliers);
					}; break;
				case SolveMethod.AGP2:
					{
						AGP2(inverseCost, terms, Uq, t, r, multipliers);
					}; break;
			}

			// Check optimality
			double rinfo = r.Norm();
			int drop;

			// Convergence test
			if (rinfo < 1e-8 * (1 + currentPoint.AbsoluteMax()))
			{
				drop = FindDropVariable();
				// A zero step with no negative multiplier is the optimum. Otherwise one constraint
				// is released and the next iteration re-solves.
				if (drop == -1)
				{
					ReportSuccess(currentPoint, rinfo);
				}
				else
				{
					activeInverseCost.Remove(drop);
				}
			}
			else // No convergence yet
			{
				// Step along the search direction up to the first blocking constraint.
				int add;
				bool decreasing;
				double steplen = activeInverseCost.GetNextPosition(currentPoint, r,
					out add, out decreasing);
				// With as many active constraints as variables the point is a vertex, so no
				// further movement is possible without dropping a constraint.
				if (add >= 0 && activeInverseCost.ActiveCount == variableCount)
				{
					// A constraint has been added that has forced the number of active constraints to be equal
					// to the number of variables. Therefore, check the Lagrange multipliers. If no constraint
					// can be dropped, convergence has been reached.
					drop = FindDropVariable();
					if (drop >= 0)
						activeInverseCost.Remove(drop);
					else
						ReportSuccess(currentPoint, steplen * r.AbsoluteMax());
				}

				// The point moves before the blocking constraint is inserted, so the constraint is
				// added at the point where it becomes active.
				Vector x = currentPoint.AddScaledInPlace(steplen, r);
				if (add >= 0)
					activeInverseCost.Insert(add, decreasing);
			}
		}

		/// <summary>
		/// Occurs when convergence was successful.
		/// </summary>
		protected override void OnConvergence()
		{
			// Compute optimal value
			base.OnConvergence();
			OptimizationSolutionReport report = (OptimizationSolutionReport)SolutionReport;
			report.OptimalValue = this.Evaluate(report.Result);

			int n = 0;
			foreach (Vector column in activeInverseCost.ColumnSpaceBasis.Columns)
				if (column.NonzeroCount == 1)
					n++;
		}

		/// <summary>
		/// Gets the multipliers (Lagrange multipliers).
		/// </summary>
		public Vector Multipliers
		{
			get { return multipliers; }
		}

		/// <summary>
		/// Evaluates the quadratic programming objective function for the specified point.
		/// </summary>
		/// <param name="point">The point x as a vector.</param>
		/// <returns>The value of Q(p).</returns>
		internal double Evaluate(Vector point)
		{
			// Objective: c0 + q'x + 0.5 x'Qx.
			return qpInternal.amm + point.DotProduct(inverseSolution)
				+ 0.5 * point.DotProduct(inverseCost * point);
		}

		#endregion

		#region Private methods

		private void AGP1(Matrix QF, Vector F0, Matrix Uq, Vector t, DenseVector r, DenseVector mult)
		{
			int variableCount = QF.RowCount;
			int k = Uq.ColumnCount;

			// Special case: no active constraints.
			if (k == 0)
			{
				Vector linearTerms = F0.CopyTo(r);
				Vector c = r.MultiplyInPlace(-1);
			}
			else
			{
				// Only the first k entries of mult correspond to the k active constraints.
				mult = (DenseVector)mult.GetSubvector(0, k - 1);

				// Compute r = QF\F0.
				Vector F = F0.CopyTo(r);
				// r = Q^-1 F0 via Cholesky.
				cholesky.Solve(r, true);

				// mult = Uq'*r - t
				Vector F2 = t.CopyTo(mult);
				DenseVector I = Uq.AddProductToVector(1, r, TransposeOperation.Transpose, -1, mult);

				// Solve (Uq'*QF^-1*Uq) mult = Uq'*r - t using the QR decomposition of L\Uq.
				Matrix Q1Uq = cholesky.LowerTriangularFactor.Solve(Uq);
				QRDecomposition uqtQFQr = Q1Uq.GetQRDecomposition();
				Matrix UqTQF = uqtQFQr.TrimmedUpperTriangularFactor;
				// Solving with R' and then R gives (R'R) mult = rhs, where R'R = Uq' Q^-1 Uq.
				UqTQF.SolveTranspose(mult, true);
				DenseVector uqa = UqTQF.Solve(mult, true);

				// r = Uq*mult - F0
				Vector F3 = F0.CopyTo(r);
				DenseVector uqm = Uq.AddProductToVector(1, mult, TransposeOperation.None, -1, r);
			}

			// The final direction is Q^-1 applied to r.
			DenseVector direction = cholesky.Solve(r, true);
		}

		private void AGP2(Matrix QF, Vector F0, Matrix Uq, Vector t, DenseVector r, DenseVector mult)
		{
			int variableCount = QF.RowCount;
			int k = Uq.ColumnCount;

			// Special case k=0
			if (Uq.ColumnCount == 0)
			{
				Vector linearTerms = F0.CopyTo(r);
				QF.Solve(r, true);
				r.MultiplyInPlace(-1);
			}
			else
			{
				// Split the space into the range of Uq and its orthogonal complement.
				QRDecomposition qr = Uq.GetQRDecomposition();
				Matrix qrQ = qr.OrthogonalFactor.ToDenseMatrix();
				Matrix Uq2 = qrQ.GetSubmatrix(0, variableCount - 1, 0, k - 1);
				// rn = -t, the negated constraint values that the step must satisfy.
				DenseVector rn = (DenseVector)t.ToDenseVector().MultiplyInPlace(-1);

				// The range-space component solves R' y = -t.
				DenseVector x_ = qr.TrimmedUpperTriangularFactor.SolveTranspose(rn, true);

				if (k < variableCount)
				{
					Matrix TC = qrQ.GetSubmatrix(0, variableCount - 1, k, variableCount - 1);

					// S is the reduced Hessian, Q projected onto the null space of the active
					// constraints.
					Matrix S = TC.Transpose() * QF * TC;

					DenseVector x = S.Solve((DenseVector)(TC.Transpose() * (cholesky.BaseMatrix * (Uq2 * rn) + F0)), true);
					Vector xn_ = x.MultiplyInPlace(-1);

					(Uq2 * rn + TC * x).CopyTo(r);
				}
				else
				{
					// With k equal to variableCount there is no null space, so the step is fixed
					// by the constraints alone.
					Vector nrn = (Uq2 * rn).CopyTo(r);
				}

				// Compute the multipliers from Uq2'*(F0 + QF*r)
				mult = (DenseVector)mult.GetSubvector(0, k - 1);
				Vector Y2 = (Uq2.Transpose() * (F0 + QF * r)).CopyTo(mult);

				qr.TrimmedUpperTriangularFactor.Solve(mult, true);
				// QR pivots columns, so multipliers are permuted back to active-set order.
				mult.Permute(qr.ColumnPermutation, false);
			}
		}

		// Solves the full augmented system [[QF Uq][Uq' 0]].
		private void SolveAugmented(Matrix QF, Vector F0, Matrix Uq, Vector t, DenseVector r, DenseVector mult)
		{
			int n = QF.RowCount;
			int k = Uq.ColumnCount;

			// Create the right hand side
			DenseVector Button_FT = Vector.Create(n + k);
			F0.CopyTo(Button_FT, 0);
			Vector linF = t.CopyTo(Button_FT, n);

			// Just compute dense solution.
			if (QF.RowCount < 200 || !QF.IsSparse)
			{
				Matrix M2 = Matrix.Create(n + k, n + k);
				Matrix Md = QF.CopyTo(M2.GetSubmatrix(0, n - 1, 0, n - 1));
				if (k > 0)
				{
					// Lower left block
					Matrix upperMatrix = Uq.Transpose().CopyTo(M2.GetSubmatrix(n, n + k - 1, 0, n - 1));

					// Upper right block
					Uq.CopyTo(M2.GetSubmatrix(0, n - 1, n, n + k - 1));
				}

				Vector rn = M2.Solve(Button_FT, true);
			}
			else
			{
				Matrix M2 = (SparseCompressedColumnMatrix)QF.Clone();
				((IResizableMatrix)M2).AppendColumns(Uq);

				CholeskyDecomposition cd = M2.GetCholeskyDecomposition();

				// If the sparse Cholesky of the augmented system fails, the QR-based method is
				// used instead.
				if (cd.TryDecompose() == false)
				{
					AGP2(QF, F0, Uq, t, r, mult);
					return;
				}
				cd.Solve(Button_FT, true);
			}

			Vector r2 = Button_FT.GetSubvector(0, n - 1).CopyTo(r);
			if (k > 0)
			{
				Vector mult2 = Button_FT.GetSubvector(n, n + k - 1).CopyTo(mult, 0);
			}

			// The solution gives the step with the opposite sign, so it is negated to point
			// downhill.
			r.MultiplyInPlace(-1);
		}

		// Solves the equality constrained subproblem using the Cholesky factorization when possible,
		// and the full augmented system otherwise.
		private void SolveRangeSpace(Matrix QF, Vector F0, Matrix Uq, Vector t, DenseVector r, DenseVector mult)
		{
			int variableCount = QF.RowCount;
			int k = Uq.ColumnCount;

			// Special case k=0
			if (Uq.ColumnCount == 0)
			{
				F0.CopyTo(r);

				DenseVector r0 = choleskyUsable ? cholesky.Solve(r, true) : QF.Solve(r, true);
				r.MultiplyInPlace(-1);
			}
			else
			{
				// Keep track of whether the Cholesky approach succeeded in the following boolean variable.
				bool approach_worked = false;

				if (choleskyUsable)
				{
					Vector F = F0.CopyTo(r);

					Vector vT = t.CopyTo(mult);
					if (k == 0)
					{
						cholesky.Solve(r, true);
					}
					else
					{
						mult = (DenseVector)mult.GetSubvector(0, k - 1);

						Matrix L1t = cholesky.LowerTriangularFactor;
						Matrix B5 = L1t.Solve(Uq);
						Matrix B3 = Uq.Transpose() * B5;
						// x = Q^-1*f
						DenseVector x = cholesky.Solve(r, true);

						// alpha = Uq' * x - t
						DenseVector alpha = Uq.AddProductToVector(1, r, TransposeOperation.Transpose, -1, mult);

						// lambda = B3 \ alpha
						B3.Solve(mult, true);

						// beta1 = f - Uq * lambda
						F0.CopyTo(r);
						DenseVector beta1 = Uq.AddProductToVector(-1, mult, TransposeOperation.None, 1, r);

						// r = Q^-1 * beta1
						DenseVector r2 = cholesky.Solve(r, true);
					}

					approach_worked = true;
				}

				// Otherwise solve the full augmented system.
				if (approach_worked == false)
				{
					int n = QF.RowCount;
					DenseVector Button_FT = Vector.Create(n + k);
					F0.CopyTo(Button_FT, 0);
					Vector linF = t.CopyTo(Button_FT, n);

					Matrix M2;

					// From 50 rows on, the augmented matrix is stored sparse and solved
					// iteratively with QMR.
					if (n + k >= 50)
						M2 = Matrix.CreateSparse(n + k, n + k);
					else
						M2 = Matrix.Create(n + k, n + k);

					// Left upper:
					Matrix Md = QF.CopyTo(M2.GetSubmatrix(0, n - 1, 0, n - 1));
					if (k > 0)
					{
						// Lower left block
						Matrix upperMatrix = Uq.Transpose().CopyTo(M2.GetSubmatrix(n, n + k - 1, 0, n - 1));

						// Upper right block
						Uq.CopyTo(M2.GetSubmatrix(0, n - 1, n, n + k - 1));
					}

					if (M2.IsSparse)
					{
						QuasiMinimalResidualSolver solver = new QuasiMinimalResidualSolver(M2);
						solver.RightHandSide = Button_FT;
						Button_FT = solver.Solve();
					}
					else
					{
						M2.Solve(Button_FT, true);
					}

					Vector r2 = Button_FT.GetSubvector(0, n - 1).CopyTo(r);
					if (k > 0)
					{
						Vector mult2 = Button_FT.GetSubvector(n, n + k - 1).CopyTo(mult, 0);
					}
				}

				// The step is negated for both paths above.
				r.MultiplyInPlace(-1);
			}
		}

		#endregion

		#region Helper classes

		private enum SolveMethod
		{
			Augmented = 0,
			AGP1 = 1,
			AGP2 = 2
		}

		// The augmented matrix [[Q U][U' 0]]
		class QMatrix : SparseMatrix
		{
			Matrix Q, Uq;

			public QMatrix(Matrix Q, Matrix U) : base(Q.RowCount + U.ColumnCount,
				Q.ColumnCount + U.ColumnCount, MatrixStructure.Symmetric, MatrixTriangle.Both,
				MatrixDiagonal.NonUnitDiagonal)
			{
				// A = [[Q U][U' 0]]

				this.Q = Q;
				this.Uq = U;
			}

			public override DenseVector AddProductToVector(double alpha, Vector vector, TransposeOperation trans, double beta, DenseVector resultVector)
			{
				// resultVector is scaled by beta first. This is skipped when beta is 1, and the
				// product is then accumulated into it.
				if (beta != 1d) resultVector.MultiplyInPlace(beta);

				// With alpha zero only the beta scaling applies.
				if (alpha == 0d) return resultVector;

				// r = A * vector
				// r1 = Q * x1 + U * x2
				// r2 = U'* x1
				int qm = Q.ColumnCount;
				int k = Uq.ColumnCount;

				// x1 = x[0:n-1]
				Vector x1 = vector.GetSubvector(0, qm - 1);

				// x2 = x[n:m+n-1]
				Vector x2 = vector.GetSubvector(qm, qm + k - 1);

				// r1 = r[0:n-1]
				DenseVector r1 = (DenseVector)resultVector.GetSubvector(0, qm - 1);

				// r2 = r[n:m+n-1]
				DenseVector r2 = (DenseVector)resultVector.GetSubvector(qm, qm + k - 1);

				// r1 = Q * x1 + U * x2
				DenseVector Qx1 = Q.AddProductToVector(alpha, x1, TransposeOperation.None, 1, r1);
				// The blocks r1 and r2 are subvectors of resultVector, so these calls write into
				// the result directly.
				Uq.AddProductToVector(alpha, x2, TransposeOperation.None, 1, r1);

				// r2 = U'* x1
				DenseVector UqTx1 = Uq.AddProductToVector(alpha, x1, TransposeOperation.Transpose, 1, r2);


				return resultVector;
			}

			public override double[] GetNonzeroComponents(out int[] rows, out int[] columns)
			{
				throw new NotSupportedException();
			}

			protected override double SparseGetValue(int row, int column)
			{
				if (row < Q.RowCount)
				{
					if (column < Q.ColumnCount)
						return Q.GetValue(row, column);
					else
						return Uq.GetValue((column - Q.ColumnCount), row);
				}
				else
				{
					if (column < Q.ColumnCount)
						return Uq.GetValue((row - Q.RowCount), column);
					else
						return 0;
				}
			}

			protected override void SparseSetValue(double value, int row, int column)
			{
				throw new NotSupportedException();
			}

			public override void InsertEntry(double value, int row, int column)
			{
				throw new NotSupportedException();
			}
		}

		#endregion

	}
}
