/*
 * Solves a quadratic program, minimizing a constant plus linear plus half-quadratic objective
 * under general linear constraints and variable bounds, with a dual active set method on 1-based
 * views of the problem data. BB turns the problem rows into one-sided columns of A with equalities
 * first (QP_GET_A), sets every field, runs QP_QL0002, and maps its INFO code to IFAIL and the
 * solution report. QP_QL0002 factors the Hessian, then repeatedly picks the most violated
 * constraint with QP_SELECT, steps toward it, drops blocking inequalities through QP_CCHOSE and
 * QP_RMVQ, and adds the new constraint. The helpers share state through fields: the active list
 * IACT with multipliers in S, the triangle RMAT, the transform ZMAT and workspace slices of D. BB
 * must run first, since it sets every dimension and array.
 */
using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Algorithms;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.Optimization;
using LinearAlgebra = Extreme.Mathematics.LinearAlgebra;

namespace Extreme {
	/// <summary>
	/// Dual active set algorithm for convex quadratic programming problems
	/// with linear constraints and bounds.
	/// </summary>
	internal class DualActiveSetQuadraticProgramSolver : ManagedIterativeAlgorithm<Vector> {
		private const double StepRatio = 1.5;
		// Problem dimensions
		private int MNNLS, MA, MAXCON, N, NMAX, NMULT;
		/// <summary>
		/// C and R are both 1-based views of the storage of P, so a write through C is seen through
		/// R.
		/// </summary>
		private Array2D<double> C;
		private Array1D<double> LINEAR;
		/// <summary>
		/// Column j of A with B[j] is read by QP_SELECT as the constraint A_j·x &gt;= B[j], or
		/// A_j·x = B[j] when j &lt;= MA.
		/// </summary>
		private Array2D<double> A;
		private Array1D<double> B;
		private Array1D<double> LOWER;
		private Array1D<double> UPPER;
		private Array1D<double> X;
		/// <summary>
		/// 1-based view of SX, indexed by constraint number.
		/// </summary>
		private Array1D<double> MULT;
		private int IFAIL;
		private Array1D<double> D;
		/// <summary>
		/// Holds the active constraint numbers and has room for N of them; IACT is the same array.
		/// </summary>
		private Array1D<int> IACTIV;
		private double EPS;
		/// <summary>
		/// MC = MNNLS + N. Constraint numbers 1..MNNLS are columns of A, MNNLS+1..MC are lower
		/// bounds and MC+1..MC+N are upper bounds.
		/// </summary>
		private int MC;
		/// <summary>
		/// When true, R is used as the full Hessian; otherwise products use only its upper
		/// triangle.
		/// </summary>
		private bool FACTORIZE;
		private Array1D<double> GRAD;
		private Array2D<double> R;
		private int NACTIV;
		private Array1D<int> IACT;
		/// <summary>
		/// Set by BB to 40*(MNNLS + N) selections of a violated constraint.
		/// </summary>
		private int MAXITN;
		/// <summary>
		/// Tolerance for violations, Cholesky pivots and negligible multipliers; BB sets it to EPS.
		/// </summary>
		private double DELTA;
		/// <summary>
		/// 0 on success, 1 at the iteration limit, 2 on a stall, and minus a constraint number when
		/// that constraint cannot be satisfied.
		/// </summary>
		private int INFO;
		/// <summary>
		/// Amount added to the Hessian diagonal by QP_ZUPDT.
		/// </summary>
		private double TDIST;
		// Workspace
		private Array1D<double> S;
		/// <summary>
		/// Packed upper triangle, column by column, of the Hessian or of its Cholesky factor.
		/// </summary>
		private Array1D<double> ZI;
		private Array1D<double> WS1;
		private Array1D<double> WD;
		private Array1D<double> WX;
		/// <summary>
		/// Reciprocal constraint norms; a value &lt;= 0 makes QP_SELECT skip the constraint, and
		/// the sign is flipped when a constraint enters or leaves the active set.
		/// </summary>
		private Array1D<double> U;
		/// <summary>
		/// Column of RMAT currently being worked on; reassigned as the active set grows or shrinks.
		/// </summary>
		private Array1D<double> RCOL;
		/// <summary>
		/// Starts as the inverse of the Cholesky factor and is rotated along with RMAT, so its
		/// first NACTIV columns span the active normals in transformed space.
		/// </summary>
		private Array2D<double> ZMAT;
		/// <summary>
		/// Upper triangle for the active set, with one spare column that holds RCOL at the top of
		/// each outer pass.
		/// </summary>
		private Array2D<double> RMAT;
		private Array1D<double> WY;
		/// <summary>
		/// XMAG is the largest step measure seen by QP_SMALLSTEP, and XMAGR scales that measure.
		/// </summary>
		private double XMAG;
		private double XMAGR;
		private LinearAlgebra.DenseVector Q;
		private Matrix P;
		private LinearAlgebra.DenseVector SX;
		private QuadraticProgramData problem;
		private double constant = 1.49011611938476562e-08;

		/// <summary>
		/// Initializes a new instance of <see cref="VS" />.
		/// </summary>
		public DualActiveSetQuadraticProgramSolver(QuadraticProgram problem) {
			// Wraps the public problem in the internal data form that all methods read.
			this.problem = new QuadraticProgramData(problem);
		}

		internal DualActiveSetQuadraticProgramSolver(QuadraticProgramData problem) {
			this.problem = problem;
		}

		/// <summary>
		/// Computes the reciprocal norms of the constraint gradients.
		/// </summary>
		private bool QP_GET_U() {
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			// Stores 1/||A_j|| in U[j]. A zero column gets U[j] = 0, which makes QP_SELECT skip
			// it; if B[j] is nonzero, INFO becomes -j, and the solve stops when 0 >= B[j] or 0 =
			// B[j] cannot hold.
			for (int j = 1; j <= MNNLS; j++) {
				var z = A.ColumnFrom(1, j);
				double ss = la.DotProduct(N, z, z);
				if (ss > 0) {
					ss = 1.0 / Math.Sqrt(ss);
				} else {
					if (B[j] != 0) {
						INFO = -j;
						// An inequality with B[j] < 0 always holds, so it continues with U[j] = 0.
						if (j <= MA || B[j] > 0)
							return false;
					}
				}
				U[j] = ss;
			}

			// Bound constraints are not scaled, so their reciprocal norm is 1.
			CoreImplementations.ArrayFunctions.SetValue(N, 1.0, U.From(MNNLS + 1));
			for (int j = 1; j <= N; j++) {
				// A free variable gets -1 so that neither of its bounds is ever selected. A single
				// infinite bound needs no mark, because its distance in QP_SELECT is never
				// positive.
				if (Elementary.IsInfinite(LOWER[j]) && Elementary.IsInfinite(UPPER[j]))
					U[MNNLS + j] = -1.0;
			}

			return true;
		}

		/// <summary>
		/// Computes the Cholesky factor of the Hessian, adding a multiple of the
		/// diagonal where needed to make the matrix positive definite.
		/// </summary>
		/// <returns>The amount added to the diagonal.</returns>
		private double QP_ZUPDT() {
			// TDIST becomes an estimate of the shift the diagonal needs: at least DELTA minus each
			// diagonal entry, and for each pair i, j a 2x2 test; with a = b = 1 and off-diagonal
			// 2, SC = -1 + 4/2 = 1.
			TDIST = 0.0;
			double GS = 0.0;
			ArraySlice<double> dd = R.Diagonal(0);
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			var fv = CoreImplementations.ArrayFunctions;
			for (int i = 0; i < N; i++) {
				double RII = dd[i + 1];
				// The original diagonal is saved in WD; QP_QL0002 copies it back after the solve
				// or on failure.
				WD[i + 1] = RII;
				TDIST = Math.Max(TDIST, DELTA - RII);

				if (i != N - 1) {
					ArraySlice<double> AI = R.Row(i + 1);
					for (int j = i + 2; j <= N; j++) {
						double aj = dd[j];
						double ajj = AI[j];
						double SC = -Math.Min(RII, aj);
						double A1 = Math.Abs(RII - aj) + Math.Abs(ajj);
						if (A1 > 0)
							SC += ajj*ajj/A1;
						TDIST = Math.Max(TDIST, SC);
					}
				}
			}

			// Tries a packed Cholesky factorization into ZI; when a pivot falls below DELTA, it
			// raises TDIST and tries again with the diagonal shifted from the saved WD.
			while (true) {
				if (TDIST > 0.0) {
					TDIST = 2.0*TDIST;
					// The shift is doubled before use, so each retry moves the diagonal further.
					fv.Add(N, WD.From(1), TDIST, dd.From(1));
				}

				int ic = 0;
				int column = 1;
				bool factored = true;
				for (; column <= N; column++) {
					int l = 0;
					Array1D<double> s1 = ZI.From(ic + 1);
					Array1D<double> ri = R.ColumnFrom(1, column);
					for (int j = 0; j < column; j++) {
						// GS is the column entry minus its product with the rows of the factor
						// already built; on the diagonal (j = column - 1) it is the pivot.
						GS = ri[j] - la.DotProduct(j, s1, ZI.From(l + 1));
						l += j;
						ic++;
						l++;

						if (j + 1 < column)
							ZI[ic] = GS/ZI[l];
					}

					// A pivot below DELTA stops the factorization at this column.
					if (GS < DELTA) {
						factored = false;
						break;
					}

					ZI[ic] = Math.Sqrt(GS);
				}

				if (factored) {
					// On success the packed factor is spread into the columns of RMAT, and the
					// final shift is returned (0 when none was needed).
					UnpackUpperTriangle(N, ZI.From(1), RMAT.From(1, 1));
					return TDIST;
				}

				// Back-substitutes a unit vector through the partial factor into S; SIGMA is 1
				// plus its squared norm, and DELTA - GS/SIGMA is added to TDIST for the next
				// attempt.
				ZI[column] = 1.0;
				double SIGMA = 1.0;
				int kk = column;
				do {
					double value = 0.0;
					value -= la.DotProduct(column + 1 - kk, S.From(1), ZI.From(ic));
					ic -= kk;
					kk--;
					double AMI = value/ZI[ic];
					S[kk] = AMI;
					SIGMA += AMI*AMI;
				} while (kk >= 2);

				TDIST += DELTA - GS/SIGMA;
			}
		}

		/// <summary>
		/// Copies the upper triangle of the Hessian into packed storage.
		/// </summary>
		private void QP_PACK() {
			// Writes the upper triangle of R into ZI starting at position 1, column by column, the
			// same layout QP_ZUPDT builds.
			double[] values = ZI.Values;
			int index = ZI.Offset + 1;
			for (int j = 1; j <= N; j++) {
				Array1D<double> column = R.Column(j);
				for (int i = 1; i <= j; i++)
					values[index++] = column[i];
			}
		}

		/// <summary>
		/// Copies a packed upper triangular matrix into the columns of a matrix.
		/// </summary>
		private void UnpackUpperTriangle(int count, Array1D<double> packed, Array2D<double> target) {
			double[] x1 = packed.Values;
			double[] x2 = target.Values;
			int id1 = packed.Offset, id2 = target.Offset;

			// Column i of the target receives the i+1 packed entries of column i; the target
			// column stride is assumed to equal count, and entries below the diagonal are not
			// written.
			for (int i = 0; i < count; i++) {
				int k = i + 1;
				Array.Copy(x1, id1, x2, id2, k);
				id1 += k;
				id2 += count;
			}
		}

		private void Q_INVERT() {
			// Turns the packed factor into ZMAT and inverts it in place. With H = RᵀR, this gives
			// Z = R⁻¹ and H⁻¹ = Z Zᵀ.
			UnpackUpperTriangle(N, ZI.From(1), ZMAT.From(1, 1));
			int m1 = 0;
			CoreImplementations.Decompositions.TriangularInvert(MatrixTriangle.Upper, MatrixDiagonal.NonUnitDiagonal, N,
				ZMAT.From(1, 1), out m1);
		}

		/// <summary>
		/// Computes the gradient at the current point and the residuals of the
		/// active constraints.
		/// </summary>
		private int QP_BMAT1(bool reset_dir) {
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			// Reset: restarts from the origin with WS1 set to the plain gradient and all
			// multipliers zeroed, and loads into RCOL each active constraint's right-hand side in
			// one-sided form (B, LOWER, or -UPPER). Returns 1.
			if (reset_dir) {
				// Start again from the origin.
				ArrayKernels.O(N, 0.0, X.From(1));
				la.Copy(N, GRAD.From(1), WS1.From(1));
				ArrayKernels.O(NACTIV, 0.0, S.From(1));
				for (int i = 1; i <= NACTIV; i++) {
					int j = IACT[i];
					if (j <= MNNLS)
						RCOL[i] = B[j];
					else if (j <= MC)
						RCOL[i] = LOWER[j - MNNLS];
					else
						RCOL[i] = -UPPER[j - MC];
				}

				XMAG = 0.0;
				XMAGR = 1.0;

				return 1;
			} else {
				// Otherwise WS1 becomes the gradient GRAD + H·X at the current point.
				if (FACTORIZE) {
					la.Copy(N, GRAD.From(1), WS1.From(1));
					la.MultiplyAndAddInPlace(TransposeOperation.None, N, N, 1.0,
						R.From(1, 1), X.From(1), 1.0, WS1.From(1));
				} else {
					for (int i = 1; i <= N; i++) {
						WS1[i] = GRAD[i];
						double sum = 0.0;
						for (int k = i; k <= N; k++)
							sum += R[i, k]*X[k];
						WD[i] = sum;
						for (int k = 1; k <= i; k++)
							WS1[i] += R[k, i]*WD[k];
					}
				}

				// Subtracts each active multiplier times its normal from WS1, and stores each
				// active constraint's residual in RCOL. Returns 2.
				for (int i = 1; i <= NACTIV; i++) {
					int j = IACT[i];

					if (j > MC) {
						// Upper bound
						int k = j - MC;
						WS1[k] += S[i];
						RCOL[i] = -UPPER[k] + X[k];
					} else if (j > MNNLS) {
						// Lower bound
						int k = j - MNNLS;
						WS1[k] -= S[i];
						RCOL[i] = LOWER[k] - X[k];
					} else {
						Array1D<double> column = A.ColumnFrom(1, j);
						RCOL[i] = B[j] - la.DotProduct(N, column, X.From(1));
						la.MultiplyAndAddInPlace(N, -S[i], column, WS1.From(1));
					}
				}
				return 2;
			}
		}

		/// <summary>
		/// Main loop of the dual active set method.
		/// </summary>
		private void QP_QL0002() {
			double violation, residual;
			double ratio = double.NaN;
			double step = double.NaN;
			double totalStep = double.NaN;
			int dropIndex = -1;
			int constraint = -1;
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			INFO = 0;
			TDIST = double.NaN;

			// RMAT gets N+1 columns so that the column after the active ones can hold RCOL or a
			// new normal.
			RMAT = new Array2D<double>(NMAX, NMAX + 1).From(-1, -1);
			ZMAT = S.AsArray2DFrom(NMAX + 1, NMAX).From(-1, -1);
			ZI = S.From(NMAX + NMAX*NMAX);
			WS1 = ZI.From(NMAX*(NMAX + 3)/2);
			WD = WS1.From(NMAX);
			WX = WD.From(NMAX);
			U = WX.From(NMAX);
			WY = new Array1D<double>(N);
			XMAGR = 1.0;
			int refineInterval = 10;
			int maxCount = Math.Max(10, N);
			NACTIV = 0;

			// A general constraint with a zero normal that cannot hold ends the solve with INFO =
			// -j.
			if (!QP_GET_U())
				return;

			if (FACTORIZE) {
				TDIST = QP_ZUPDT();
				// A shift that is not small beside the largest Hessian entry means the Hessian is
				// not usable: IFAIL = 9 and the diagonal is restored. BB then reports NoResult,
				// because INFO is still 0.
				if (TDIST != 0.0 && TDIST > 1e-08*la.FullMatrixNorm(MatrixNorm.Maximum, N, N, R.From(1, 1))) {
					IFAIL = 9;
					la.Copy(N, WD.From(1), R.Diagonal(0).From(1));
					return;
				}
			} else
				QP_PACK();

			Q_INVERT();
			int iteration = 1;
			int restarts = 0;
			// The counter starts at -maxCount, so the first stall test happens only after maxCount
			// + refineInterval selections (20 for N = 3), and then every 10.
			int counter = -maxCount;
			bool reset = true;
			bool stop = false;

			while (true) {
				RCOL = RMAT.Column(N + 1);
				int mode = QP_BMAT1(reset);
				reset = false;

				// Moves X onto the active constraints by solving RMATᵀy = RCOL, adding
				// Z(:,1:NACTIV)·y to X and its Hessian product to the gradient WS1.
				if (NACTIV > 0) {
					la.TriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal,
						NACTIV, RMAT.From(1, 1), RCOL.From(1));
					if (FACTORIZE) {
						la.MultiplyAndAddInPlace(TransposeOperation.None, N, NACTIV, 1.0, ZMAT.From(1, 1), RCOL.From(1), 0.0, WY);
						la.MultiplyAndAddInPlace(N, 1.0, WY, X.From(1));
						la.MultiplyAndAddInPlace(TransposeOperation.Transpose, N, N, 1.0, R.From(1, 1), WY, 1.0, WS1);
					} else {
						for (int row = 1; row <= N; row++) {
							double increment = la.DotProduct(NACTIV, RCOL.From(1), ZMAT.RowFrom(row, 1));
							X[row] = X[row] + increment;
							WD[row] = 0.0;
							for (int col = row; col <= N; col++)
								WD[row] = WD[row] + R[row, col]*increment;
							for (int col = 1; col <= row; col++)
								WS1[row] = WS1[row] + R[col, row]*WD[col];
						}
					}
				}

				// RCOL = Zᵀ·gradient. Its components past NACTIV give a Newton step in the free
				// subspace; with nothing active and X = 0 this sets X = -Z Zᵀ g = -H⁻¹g.
				la.MultiplyAndAddInPlace(TransposeOperation.Transpose, N, N, 1.0, ZMAT.From(1, 1), WS1.From(1), 0.0, RCOL.From(1));
				if (NACTIV != N) {
					la.MultiplyAndAddInPlace(TransposeOperation.None, N, N - NACTIV, -1.0, ZMAT.From(1, NACTIV + 1),
						RCOL.From(NACTIV + 1), 1.0, X.From(1));
					INFO = 0;
				}

				// Corrects the multipliers with the solution of RMAT·w = RCOL over the active
				// part.
				if (NACTIV != 0) {
					QP_SOLVE_R();
					la.MultiplyAndAddInPlace(NACTIV, 1.0, WS1.From(1), S.From(1));
				}

				QP_SMALLSTEP();
				if (mode == restarts)
					continue;

				// Drop inequality constraints with negative multipliers.
				for (int index = 1; index <= NACTIV; index++) {
					if (S[index] < 0.0 && IACT[index] > MA)
						QP_RMVQ(ref NACTIV, index, NACTIV);
				}

				bool restart = false;
				while (true) {
					// INFO is cleared after each selection, so a nonzero INFO at the end comes
					// from the exits below.
					constraint = QP_SELECT(out violation, out residual);
					INFO = 0;
					if (Elementary.IsNaN(violation) || violation <= DELTA)
						break;

					counter++;
					// At a stall test, QP_STALLED compares X with the snapshot in WX; a failed
					// test ends the inner loop with INFO = 2.
					if (counter == refineInterval) {
						if (QP_STALLED()) {
							INFO = 2;
							break;
						}
						counter = 0;
						INFO = 0;
					}

					// When the counter reaches zero, X is saved in WX as the reference point for
					// the next stall test.
					if (counter == 0)
						la.Copy(N, X.From(1), WX.From(1));

					iteration++;
					if (iteration > MAXITN) {
						INFO = 1;
						stop = true;
						break;
					}

					// Compute the normal of the new constraint in the transformed space.
					RCOL = RMAT.Column(NACTIV + 1);
					if (constraint > MNNLS) {
						ArrayKernels.O(N, 0.0, WS1.From(1));
						int boundIndex = constraint - MNNLS;
						if (boundIndex > N) {
							boundIndex = constraint - MC;
							WS1[boundIndex] = -1.0;
							la.Copy(N, ZMAT.RowFrom(boundIndex, 1), RCOL.From(1));
							la.MultiplyInPlace(N, -1.0, RCOL.From(1));
						} else {
							WS1[boundIndex] = 1.0;
							la.Copy(N, ZMAT.RowFrom(boundIndex, 1), RCOL.From(1));
						}
					} else {
						la.Copy(N, A.ColumnFrom(1, constraint), WS1.From(1));
						la.MultiplyAndAddInPlace(TransposeOperation.Transpose, N, N, 1.0, ZMAT.From(1, 1), WS1.From(1), 0.0,
							RCOL.From(1));
					}

					totalStep = 0.0;
					bool skipRatio = false;
					// With N constraints active there is no free direction left, so only the
					// multiplier direction is solved. Otherwise QP_ROTATE reduces the new column
					// below NACTIV+1 into the next free column of Z.
					if (NACTIV == N) {
						QP_SOLVE_R();
					} else {
						QP_ROTATE(N);
						if (NACTIV == 0) {
							skipRatio = true;
						} else {
							double product = 0.0;
							double absProduct = 0.0;
							double norm = 0.0;
							Array1D<double> column = ZMAT.Column(NACTIV + 1);
							for (int row = 1; row <= N; row++) {
								double value = WS1[row];
								double zValue = column[row];
								product += value*zValue;
								absProduct += Math.Abs(value*zValue);
								norm += zValue*zValue;
							}

							// The pattern a + 0.1|p| > a and a + 0.2|p| > a + 0.1|p| holds only
							// when |p| is big enough to change a in floating point. For a = 1 and
							// p = 1e-20 it fails, so p counts as negligible; the same test is used
							// throughout.
							double test1 = absProduct + 0.1*Math.Abs(product);
							double test2 = absProduct + 0.2*Math.Abs(product);
							if (!(test1 <= absProduct) && !(test2 <= test1) && absProduct > DELTA) {
								norm = Math.Sqrt(norm);
								// For a general constraint the norm is divided by U, which
								// multiplies it by the constraint's own norm.
								if (constraint <= MNNLS)
									norm /= U[constraint];
								test1 = norm + 0.1*Math.Abs(product);
								test2 = norm + 0.2*Math.Abs(product);
								if (test1 > norm && test2 > test1) {
									skipRatio = true;
								} else {
									QP_SOLVE_R();
									if (QP_DEPENDENT(constraint))
										skipRatio = true;
								}
							} else {
								QP_SOLVE_R();
							}
						}
					}

					if (!skipRatio) {
						// QP_CCHOSE returns the active inequality whose multiplier reaches zero
						// first. A return of 0 leaves INFO = -constraint, which BB turns into
						// IFAIL = 10 + constraint (13 for constraint 3) and an Infeasible status.
						dropIndex = QP_CCHOSE(residual, ref ratio);
						INFO = -constraint;
						if (dropIndex == 0)
							break;
						step = ratio;
						totalStep = step;
					}

					while (true) {
						if (!skipRatio) {
							// Update the multipliers of the active constraints.
							for (int y = 1; y <= NACTIV; y++) {
								// Multipliers move against the solved direction, and inequality
								// multipliers are kept at zero or above.
								S[y] = S[y] - step*WS1[y];
								if (IACT[y] > MA)
									S[y] = Math.Max(0.0, S[y]);
							}

							if (dropIndex == 0)
								break;

							// Removing the blocking constraint also rotates the new column (last =
							// NACTIV+1). The column is then copied one RMAT column to the left,
							// since RMAT has N rows, and RCOL follows it.
							int last = NACTIV + 1;
							QP_RMVQ(ref NACTIV, dropIndex, last);
							last = Math.Min(N, last);
							la.Copy(last, RCOL.From(1), RCOL.From(1 - N));
							RCOL = RCOL.From(-N);
							QP_ROTATE(last);
						}
						skipRatio = false;

						// The pivot is the new normal's component along the free direction
						// Z(:,NACTIV+1). A primal step of -residual/pivot along that direction
						// zeroes the residual, and the dual step is -residual/pivot².
						double pivot = RCOL[NACTIV + 1];
						double stepLength = -residual/pivot;
						step = stepLength/pivot;
						if (NACTIV > 0) {
							QP_SOLVE_R();
							dropIndex = QP_CCHOSE(residual, ref ratio);
							if (dropIndex != 0) {
								// A blocking multiplier allows only part of the step; the residual
								// shrinks by the same fraction. For residual -2, pivot 1 and ratio
								// 0.5: step 2, reduction 0.75, stepLength 0.5, new residual -1.5.
								double reduction = 1.0 - ratio/step;
								if (reduction <= 0.0)
									dropIndex = 0;
								else {
									stepLength = ratio*pivot;
									step = ratio;
									residual = reduction*residual;
								}
							}
						}

						la.MultiplyAndAddInPlace(N, stepLength, ZMAT.ColumnFrom(1, NACTIV + 1), X.From(1));
						totalStep += step;
						if (NACTIV < 1)
							break;
					}

					// Add the constraint to the active set.
					NACTIV++;
					S[NACTIV] = totalStep;
					IACT[NACTIV] = constraint;
					int signIndex = constraint;
					// An upper bound MC+k maps to MNNLS+k, so both bounds of a variable share one
					// U entry and both stop being selected while one is active.
					if (constraint > MC)
						signIndex -= N;
					U[signIndex] = -U[signIndex];
					// A step that is small beside earlier ones restarts the outer pass from the
					// origin through QP_BMAT1, limiting the build-up of rounding error.
					reset = QP_SMALLSTEP();
					if (reset || restarts > 0) {
						restart = true;
						break;
					}
				}

				if (stop)
					break;
				if (restart)
					continue;

				// The first time the inner loop ends without a restart, the outer loop runs one
				// more pass (restarts = 1) to recompute X and the multipliers; the next time it
				// exits.
				if (iteration != 0) {
					restarts++;
					counter = -1;
					if (restarts == 1)
						continue;
				}
				break;
			}

			// Undoes the diagonal shift made by QP_ZUPDT.
			if (FACTORIZE)
				la.Copy(N, WD.From(1), R.Diagonal(0).From(1));
		}

		/// <summary>
		/// Sum of |x_i·y_i|, used as the size scale in the rounding tests.
		/// </summary>
		private double AbsDotProduct(int count, Array1D<double> x, Array1D<double> y) {
			double[] xValues = x.Values;
			int shift = y.Offset - x.Offset;
			double[] yValues = y.Values;
			double sum = 0.0;
			int end = x.Offset + N;
			for (int i = x.Offset; i < end; i++)
				sum += Math.Abs(xValues[i]*yValues[i + shift]);
			return sum;
		}

		/// <summary>
		/// Same sum with y read at its own stride, such as a row of a column-major matrix.
		/// </summary>
		private double AbsDotProduct(int count, Array1D<double> x, ArraySlice<double> y) {
			double[] xValues = x.Values;
			double[] yValues = y.Values;
			double sum = 0.0;
			int end = x.Offset + N;
			int j = y.Offset;
			int stride = y.Stride;
			for (int i = x.Offset; i < end; i++) {
				sum += Math.Abs(xValues[i]*yValues[j]);
				j += stride;
			}
			return sum;
		}

		/// <summary>
		/// Tests whether the iterations since the last reference point have
		/// failed to reduce the objective function.
		/// </summary>
		private bool QP_STALLED() {
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			double sum = 0.0;
			double absSum = 0.0;
			// With R as the symmetric Hessian, each term is (2g + H(X + WX))_e, so sum equals
			// 2(f(X) - f(WX)).
			if (FACTORIZE) {
				la.Copy(N, WX.From(1), WY);
				la.MultiplyAndAddInPlace(N, 1.0, X.From(1), WY);
			}

			for (int e = 1; e <= N; e++) {
				double term = 2.0*GRAD[e];
				double absTerm = Math.Abs(term);
				if (FACTORIZE) {
					ArraySlice<double> row = R.RowFrom(e, 1);
					term += la.DotProduct(N, row, WY);
					absTerm += AbsDotProduct(N, WY, row);
				} else {
					WD[e] = la.DotProduct(N - (e - 1), R.RowFrom(e, e), WD.From(1))
						- la.DotProduct(N - (e - 1), R.RowFrom(e, e), X.From(1));
					for (int m = 1; m <= e; m++) {
						double value = R[m, e]*WD[m];
						term += value;
						absTerm += Math.Abs(value);
					}
				}

				sum += term*(X[e] - WX[e]);
				absSum += absTerm*Math.Abs(X[e] - WX[e]);
			}

			// Returns true unless sum is positive and large enough to register beside absSum, that
			// is, unless the objective rose measurably since WX was saved.
			return absSum + sum <= absSum || absSum + 1.5*sum <= absSum + sum;
		}

		/// <summary>
		/// Tests whether the last step was small compared to the largest step so far.
		/// </summary>
		private bool QP_SMALLSTEP() {
			// sum measures the size of X through its gradient and curvature terms.
			double sum = 0.0;
			for (int i = 1; i <= N; i++) {
				sum += Math.Abs(X[i])*XMAGR*(Math.Abs(GRAD[i]) + Math.Abs(R[i, i]*X[i]));
				if (!FACTORIZE && !(sum < 1e-30)) {
					XMAGR = 1e-10*XMAGR;
					sum = 1e-10*sum;
					XMAG = 1e-10*XMAG;
				}
			}

			XMAG = Math.Max(XMAG, sum);
			// For example, with XMAG = 100 a sum of 0.5 is below 1, so the caller restarts.
			return sum < 0.01*XMAG;
		}

		private void QP_SOLVE_R() {
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			// Solves RMAT·WS1 = RCOL over the first NACTIV entries, overwriting WS1 with how the
			// multipliers change per unit step.
			la.Copy(NACTIV, RCOL.From(1), WS1.From(1));
			la.TriangularSolveInPlace(MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, NACTIV,
				RMAT.From(1, 1), WS1.From(1));
		}

		/// <summary>
		/// Tests whether the constraint is linearly dependent on the active constraints.
		/// </summary>
		private bool QP_DEPENDENT(int constraint) {
			double sum, absSum, term, test1, test2;
			ArraySlice<double> row;
			int index;
			// For each variable k, forms the new normal's component minus the WS1-weighted
			// components of the active normals. A lower bound contributes WS1[n] at its own
			// variable and an upper bound contributes -WS1[n]; row k of A supplies component k of
			// each general normal.
			if (constraint > MNNLS) {
				int bound = constraint - MNNLS;
				if (bound > N)
					bound -= N;
				for (int k = 1; k <= N; k++) {
					if (k == bound) {
						sum = 1.0;
						if (constraint > MC)
							sum = -1.0;
					} else
						sum = 0.0;
					absSum = Math.Abs(sum);
					row = A.Row(k);
					for (int n = 1; n <= NACTIV; n++) {
						index = IACT[n];
						if (index <= MNNLS) {
							term = WS1[n]*row[index];
						} else {
							index -= MNNLS;
							term = 0.0;
							if (index == k)
								term = WS1[n];
							index -= N;
							if (index == k)
								term = -WS1[n];
						}
						sum -= term;
						absSum += Math.Abs(term);
					}

					test1 = absSum + 0.1*Math.Abs(sum);
					test2 = absSum + 0.2*Math.Abs(sum);
					// Returns true as soon as one component of that remainder is not negligible
					// beside absSum.
					if (test1 > absSum && test2 > test1)
						return true;
				}
			} else {
				for (int k = 1; k <= N; k++) {
					row = A.Row(k);
					sum = row[constraint];
					absSum = Math.Abs(sum);
					for (int n = 1; n <= NACTIV; n++) {
						index = IACT[n];
						if (index <= MNNLS) {
							term = WS1[n]*row[index];
						} else {
							index -= MNNLS;
							term = 0.0;
							if (index == k)
								term = WS1[n];
							index -= N;
							if (index == k)
								term = -WS1[n];
						}
						sum -= term;
						absSum += Math.Abs(term);
					}

					// For a general constraint, only remainders above DELTA are tested.
					if (!(sum <= DELTA)) {
						test1 = absSum + 0.1*Math.Abs(sum);
						test2 = absSum + 0.2*Math.Abs(sum);
						if (test1 > absSum && test2 > test1)
							return true;
					}
				}
			}

			return false;
		}

		/// <summary>
		/// Chooses the active inequality constraint with the smallest ratio
		/// of multiplier to step.
		/// </summary>
		private int QP_CCHOSE(double residual, ref double ratio) {
			// Returns 0 and leaves ratio unchanged when no inequality multiplier can reach zero.
			int IZ = 0;
			// A direction under DELTA times the largest one is rounding left from a dependent normal.
			double small = DELTA*Math.Abs(WS1[1 + CoreImplementations.LinearAlgebra.AbsoluteMaxIndex(NACTIV, WS1.From(1))]);

			for (int I = 1; I <= NACTIV; I++) {
				if (IACT[I] <= MA)
					continue;
				double ALPHA = WS1[I];
				// Only multipliers that decrease along the step can reach zero and are considered;
				// a direction of rounding size counts as zero. Ties keep the earlier index, because
				// the comparison is not strict.
				if (residual*ALPHA >= 0.0 || Math.Abs(ALPHA) <= small)
					continue;
				// The smaller |S/ALPHA| wins. With S = [2, 1], WS1 = [1, 4] and both eligible, the
				// ratios are 2 and 0.25, so index 2 is chosen.
				double DTEMP = S[I]/ALPHA;
				if (IZ == 0 || !(Math.Abs(DTEMP) >= Math.Abs(ratio))) {
					IZ = I;
					ratio = DTEMP;
				}
			}

			return IZ;
		}

		/// <summary>
		/// Builds the constraint matrix and right-hand side, with the equality
		/// constraints first.
		/// </summary>
		private Triple<LinearAlgebra.DenseMatrix, LinearAlgebra.DenseVector, int> QP_GET_A() {
			// Counts output columns: one for a row whose finite bounds are equal, two for a row
			// with two different finite bounds, and one otherwise.
			int equalityCount = 0;
			int inequalityCount = 0;
			for (int i = 0; i < problem.RowCount; i++) {
				double lower = problem.amr[i];
				double upper = problem.ams[i];
				if (Elementary.IsFinite(lower) && Elementary.IsFinite(upper)) {
					if (lower == upper)
						equalityCount++;
					else
						inequalityCount += 2;
				} else
					inequalityCount++;
			}

			problem.Z();
			LinearAlgebra.DenseMatrix constraintMatrix = Matrix.Create(problem.ColumnCount, inequalityCount + equalityCount);
			LinearAlgebra.DenseVector rhs = Vector.Create(inequalityCount + equalityCount);

			// Equalities fill columns 0..MA-1 and inequalities follow. For an equality row and a
			// row with bounds 1 and 3 this gives three columns: the equality, the negated row with
			// rhs 1, and the row with rhs -3.
			inequalityCount = equalityCount;
			equalityCount = 0;
			for (int i = 0; i < problem.RowCount; i++) {
				double lower = problem.amr[i];
				double upper = problem.ams[i];
				if (Elementary.IsFinite(lower) && Elementary.IsFinite(upper) && lower == upper) {
					problem.amv[i].CopyTo(constraintMatrix.GetColumn(equalityCount));
					rhs[equalityCount] = -lower;
					equalityCount++;
				} else {
					if (Elementary.IsFinite(lower)) {
						problem.amv[i].CopyTo(constraintMatrix.GetColumn(inequalityCount));
						constraintMatrix.GetColumn(inequalityCount).MultiplyInPlace(-1.0);
						rhs[inequalityCount] = lower;
						inequalityCount++;
					}
					if (Elementary.IsFinite(upper)) {
						problem.amv[i].CopyTo(constraintMatrix.GetColumn(inequalityCount));
						rhs[inequalityCount] = -upper;
						inequalityCount++;
					}
				}
			}

			// The third value is the equality count that becomes MA.
			return new Triple<LinearAlgebra.DenseMatrix, LinearAlgebra.DenseVector, int>(constraintMatrix, rhs, equalityCount);
		}

		/// <summary>
		/// Selects the most violated constraint.
		/// </summary>
		private int QP_SELECT(out double maxViolation, out double residualValue) {
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			int index = -1;
			maxViolation = 0.0;
			residualValue = 0.0;

			// A general violation is the shortfall scaled by U, the reciprocal of the normal's
			// length. It is taken as absolute for equalities, and is skipped when the residual is
			// lost in rounding beside |b| + Σ|x·a|.
			for (int f = 1; f <= MNNLS; f++) {
				if (U[f] <= 0.0)
					continue;
				double residual = la.DotProduct(N, X.From(1), A.ColumnFrom(1, f)) - B[f];
				double violation = -residual*U[f];
				if (f <= MA)
					violation = Math.Abs(violation);
				if (violation <= maxViolation)
					continue;
				double scale = Math.Abs(B[f]) + AbsDotProduct(N, X.From(1), A.ColumnFrom(1, f));
				double test = scale + Math.Abs(residual);
				if (test <= scale)
					continue;
				scale += 1.5*Math.Abs(residual);
				if (scale <= test)
					continue;
				maxViolation = violation;
				residualValue = residual;
				index = f;
			}

			for (int f = 1; f <= N; f++) {
				if (U[MNNLS + f] <= 0.0)
					continue;
				bool isLower = true;
				// A bound's violation is the plain distance outside it. For LOWER = 0, UPPER = 5
				// and X = 7, the distance is 2, giving constraint MC+f and residual -2.
				double distance = LOWER[f] - X[f];
				if (distance == 0.0)
					continue;
				if (distance < 0.0) {
					distance = X[f] - UPPER[f];
					isLower = false;
				}
				if (distance > maxViolation) {
					maxViolation = distance;
					residualValue = -distance;
					index = f + (isLower ? MNNLS : MC);
				}
			}

			// Returns -1 when no violation exceeds zero.
			return index;
		}

		private double GetPacked(int i, int j) {
			// Index into the packed upper triangle: (1,1)→1, (1,2)→2, (2,2)→3, (1,3)→4.
			return ZI[i + j*(j - 1)/2];
		}

		/// <summary>
		/// Removes an active constraint and restores the triangular form
		/// of the factor using Givens rotations.
		/// </summary>
		private void QP_RMVQ(ref int count, int index, int last) {
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			int bound = IACT[index];
			if (IACT[index] > MC)
				bound -= N;
			// Flipping U back makes the constraint eligible for QP_SELECT again.
			U[bound] = -U[bound];

			Array1D<double> column = RMAT.Column(index);
			// Shifts the later columns left one at a time. Each Givens rotation zeroes the new
			// subdiagonal entry and is applied to the rest of the rows up to column last and to
			// the matching ZMAT columns, so Z and RMAT stay consistent.
			while (index < count) {
				Array1D<double> next = RMAT.Column(index + 1);
				double x1 = next[index];
				double x2 = next[index + 1];
				double h = Elementary.Hypot(x1, x2);
				double cosine = x1/h;
				double sine = x2/h;
				la.Swap(index, next.From(1), column.From(1));
				next[index + 1] = 0.0;
				column[index] = h;
				index++;
				column = next;
				la.Rotate(last + 1 - index, RMAT.RowFrom(index - 1, index), RMAT.RowFrom(index, index), cosine, sine);
				la.Rotate(N, ZMAT.ColumnFrom(1, index - 1), ZMAT.ColumnFrom(1, index), cosine, sine);
				// IACT and S shift left with their columns.
				IACT[index - 1] = IACT[index];
				S[index - 1] = S[index];
			}

			// count is NACTIV itself when called from QP_QL0002.
			count = count - 1;
		}

		/// <summary>
		/// Applies Givens rotations to reduce the trailing part of the new column.
		/// </summary>
		private void QP_ROTATE(int last) {
			LinearAlgebraOperations<double, DoubleComplex> la = CoreImplementations.LinearAlgebra;
			last--;
			// Works from the bottom up, folding RCOL[c] into RCOL[c-1] and rotating the matching
			// ZMAT columns, until only entries through NACTIV+1 remain.
			while (last > NACTIV) {
				int c = last + 1;
				if (RCOL[c] != 0.0) {
					double h = Elementary.Hypot(RCOL[c - 1], RCOL[c]);
					double cosine = RCOL[c - 1]/h;
					double sine = RCOL[c]/h;
					RCOL[c - 1] = h;
					la.Rotate(N, ZMAT.ColumnFrom(1, last), ZMAT.ColumnFrom(1, last + 1), cosine, sine);
				}
				last--;
			}
		}

		public void BB() {
			N = problem.ColumnCount;
			P = problem.QuadraticTerms;
			NMAX = N;
			Array2D<double> storage = P.AsDenseMatrix().Storage;
			// Both views start at index 1 over P's storage.
			R = storage = storage.From(-1, -1);
			C = storage;
			Q = Vector.Create(N, problem.amn, true);
			LINEAR = Q.Storage.AsArray1D().From(-1);
			Triple<LinearAlgebra.DenseMatrix, LinearAlgebra.DenseVector, int> constraints = QP_GET_A();
			MA = constraints.Third;
			MNNLS = constraints.First.ColumnCount;
			MAXCON = MNNLS;
			A = constraints.First.Storage.From(-1, -1);
			B = constraints.Second.Storage.AsArray1D().From(-1);

			LOWER = new Array1D<double>(problem.amo, 0).From(-1);
			UPPER = new Array1D<double>(problem.amp, 0).From(-1);

			LinearAlgebra.DenseVector solution = Vector.Create(N);
			X = solution.Storage.AsArray1D().From(-1);
			SX = Vector.Create(MNNLS + N + N);
			MULT = SX.Storage.AsArray1D().From(-1);

			// Workspace sized for the packed triangle, ZMAT, the vectors and the constraint
			// scales.
			int TOTAL_D = 3*NMAX*(NMAX + 1)/2 + 10*NMAX + 2*MAXCON;
			D = new Array1D<double>(TOTAL_D).From(-1);
			IACTIV = new Array1D<int>(N).From(-1);
			IACTIV[1] = 1;
			NMULT = MNNLS + N + N;
			S = D;
			IACT = IACTIV;
			EPS = 1e-12;
			// A zero last diagonal entry of the Hessian is raised to EPS.
			if (C[NMAX, NMAX] == 0.0)
				C[NMAX, NMAX] = EPS;
			FACTORIZE = false;
			// Because IACTIV[1] was just set to 1, FACTORIZE ends up true here.
			if (IACTIV[1] == 1)
				FACTORIZE = true;
			MAXITN = 40*(MNNLS + N);
			int offset = MAXCON;
			MC = MNNLS + N;
			GRAD = LINEAR;
			DELTA = EPS;
			IFAIL = 0;

			QP_QL0002();
			// Iteration-limit and stall codes become IFAIL 1 and 2. A negative INFO becomes 10
			// minus INFO. Otherwise the multipliers are scattered from S into MULT by constraint
			// number.
			if (INFO == 1 || INFO == 2)
				IFAIL = INFO;
			else if (INFO < 0 && IFAIL == 0)
				IFAIL = 10 - INFO;
			else {
				for (int i = 1; i <= NMULT; i++)
					MULT[i] = 0.0;
				for (int j = 1; j <= NACTIV; j++)
					MULT[IACTIV[j]] = S[j];
			}

			// The cast relies on CreateSolutionReport returning an OptimizationSolutionReport.
			var r = (OptimizationSolutionReport)SolutionReport;
			r.Result = solution;
			r.OptimalValue = ObjectiveValue(solution);
			r.Status = AlgorithmStatus.NoResult;
			r.ModelStatus = OptimizationModelStatus.Unknown;
			switch (IFAIL) {
				case 0:
					// Solution found
					r.Status = AlgorithmStatus.Converged;
					r.ModelStatus = OptimizationModelStatus.Optimal;
					break;
				case 1:
					r.Status = AlgorithmStatus.IterationLimitExceeded;
					break;
				case 2:
					r.Status = AlgorithmStatus.BadFunction;
					r.ModelStatus = OptimizationModelStatus.Invalid;
					break;
				// IFAIL 9, the Hessian failure, keeps NoResult and Unknown.
				default:
					// Infeasible.
					if (IFAIL >= 10) {
						r.Status = AlgorithmStatus.BadFunction;
						r.ModelStatus = OptimizationModelStatus.Infeasible;
					}
					break;
			}
		}

		#region Optimization
		/// <summary>
		/// Creates a <see cref="SolutionReport{T}" /> object
		/// to be used in subsequent iterations of the optimization process.
		/// </summary>
		/// <returns>A <see cref="SolutionReport{T}" /> object to be used in the optimization process.</returns>
		protected override SolutionReport<Vector> CreateSolutionReport() {
			return new OptimizationSolutionReport();
		}

		/// <summary>
		/// Gets the multipliers of the constraints.
		/// </summary>
		public Vector O {
			// Filled by BB through MULT: SX[i-1] holds constraint i's multiplier, with general
			// constraints first, then lower bounds, then upper bounds.
			get { return SX; }
		}

		internal double ObjectiveValue(Vector x) {
			// Adds problem.amm to the linear and half-quadratic terms.
			return this.problem.amm + x.DotProduct(this.Q) + 0.5*x.DotProduct(this.P*x);
		}

		/// <summary>
		/// Performs the next iteration.
		/// </summary>
		protected override void Iterate() {
			// The whole solve runs inside BB, so there is no step-by-step iteration.
			throw new NotSupportedException();
		}

		#endregion

		#region Implementation

		/// <summary>
		/// Lets QP_GET_A return the matrix, right-hand side and equality count together.
		/// </summary>
		private struct Triple<T1, T2, T3> {
			private readonly T1 first;
			private readonly T2 second;
			private readonly T3 third;

			public Triple(T1 first, T2 second, T3 third) {
				this.first = first;
				this.second = second;
				this.third = third;
			}

			public T1 First {
				get { return this.first; }
			}

			public T2 Second {
				get { return this.second; }
			}

			public T3 Third {
				get { return this.third; }
			}
		}

		#endregion
	}
}
