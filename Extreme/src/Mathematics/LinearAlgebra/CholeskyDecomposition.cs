/*
 * Factors a symmetric positive definite matrix as L times its transpose and uses that factor to
 * solve systems and to compute inverses, determinants, condition estimates and rank. TryDecompose
 * does the work once and marks it Done. Decompose wraps it and throws when a negative pivot shows
 * the matrix is not positive definite. Each public operation reaches Decompose before it uses the
 * factor. Each solve permutes the right-hand side, runs forward and backward substitution with L,
 * then undoes the permutation. The dense path sets an identity permutation, and a derived class
 * can assign a different one.
 */
using System;
using System.Collections.ObjectModel;

namespace Extreme.Mathematics.LinearAlgebra {
    public abstract class CholeskyDecomposition : Decomposition {
        private Permutation permutation;
        private Matrix lowerFactor;
        private Matrix upperFactor;
        /// <summary>
        /// Filled on the first read of Factors, so later reads return the same collection.
        /// </summary>
        private ReadOnlyCollection<Matrix> factors;

        protected CholeskyDecomposition(Matrix matrix, bool overwrite)
            : base(matrix, overwrite) {
        }

        public sealed override void Decompose() {
            if (!TryDecompose())
                throw new MatrixNotPositiveDefiniteException();
        }

        /// <summary>
        /// Left-looking column Cholesky: column j of work, from the diagonal down, is reduced by
        /// L[j,k] times column k for each earlier k, then divided by the square root of its
        /// diagonal. It returns false before Done is set when a pivot is negative. Example:
        /// [[4,2],[2,5]] gives column 0 = [4,2]/2 = [2,1], then column 1 = 5 − 1·1 = 4, scaled by
        /// 1/2, so L = [[2,0],[1,2]].
        /// </summary>
        public virtual bool TryDecompose() {
            if (Done)
                return true;

            double norm = BaseMatrix.OneNorm();

            var work = BaseMatrix;
            // Without Overwrite the factor is built in a copy, so BaseMatrix keeps its values.
            if (!Overwrite)
                work = work.Clone();

            int n = work.RowCount;

            // Loop over the columns
            for (int j = 0; j < n; j++) {
                var w = work.GetColumn(j, j, n - 1, 1);
                for (int k = 0; k < j; k++) {
                    var Ljk = work[j, k];
                    w.AddScaledInPlace(-Ljk, work.GetColumn(k, j, n - 1, 1));
                }

                // d is the reduced diagonal entry, the square of the coming L[j,j].
                double d = w[0];
                if (d < 0.0)
                    // Not positive definite
                    return false;
                double s = Math.Sqrt(d);
                // A zero pivot leaves the column unscaled and flags the decomposition singular
                // instead of dividing by zero; Solve and GetInverse then throw.
                if (s > 0.0)
                    w.MultiplyInPlace(1.0 / s);
                else
                    SetSingular();
            }

            // Copy the result into a triangular matrix
            LowerTriangularFactor = TriangularMatrix.ExtractLowerTriangle(work.AsDenseMatrix());
            // The upper factor is the transpose of the lower one, and the identity permutation
            // lets the shared Solve code run unchanged.
            UpperTriangularFactor = lowerFactor.Transpose();
            Permutation = new Permutation(BaseMatrix.RowCount);

            Done = true;
            return true;
        }

        public Matrix UpperTriangularFactor {
            get {
                Decompose();
                return upperFactor;
            }
            protected set {
                upperFactor = value;
            }
        }

        public Matrix LowerTriangularFactor {
            get {
                Decompose();
                return lowerFactor;
            }
            protected set {
                lowerFactor = value;
            }
        }

        public Permutation Permutation {
            get {
                // Once a permutation has been assigned, it is returned without calling Decompose.
                if (permutation == null)
                    Decompose();
                return permutation;
            }
            protected set {
                permutation = value;
            }
        }

        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite) {
            if (rightHandSide == null)
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            var rhs = rightHandSide;
            if (!overwrite)
                rhs = (DenseVector)rhs.Clone();

            // Apply permutation
            rhs.Permute(Permutation, false);
            var l = LowerTriangularFactor;
            // Solve the system using forward and backward substitution
            l.Solve(rhs, true);
            l.SolveTranspose(rhs, true);
            // Restore vector
            rhs.Permute(Permutation, true);

            return rhs;
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite) {
            if (rightHandSide == null)
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Column);

            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            var rhs = rightHandSide;
            if (!overwrite)
                rhs = rhs.ToDenseMatrix();

            // Apply permutation
            rhs.PermuteRows(Permutation);
            var l = LowerTriangularFactor;
            // Solve the system using forward and backward substitution
            l.Solve(rhs, true);
            l.SolveTranspose(rhs, true);
            // Restore matrix
            rhs.PermuteRows(Permutation.GetInverse());

            return rhs;
        }

        /// <summary>
        /// A symmetric matrix equals its transpose, so the transposed system has the same solution.
        /// </summary>
        public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite) {
            return Solve(rightHandSide, overwrite);
        }

        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite) {
            return Solve(rightHandSide, overwrite);
        }

        public override double GetDeterminant() {
            // det(A) = det(L)·det(Lᵀ) = det(L)²; with L = [[2,0],[1,2]], det(L) = 4 and det(A) =
            // 16. Reading LowerTriangularFactor triggers Decompose.
            double det = LowerTriangularFactor.GetDeterminant();
            return det * det;
        }

        public override Matrix GetInverse(bool overwrite) {
            Decompose();

            if (IsSingular())
                throw new MatrixSingularException();

            // A⁻¹ = (L⁻¹)ᵀ L⁻¹, so only the triangular factor is inverted and the result is
            // assembled as a symmetric outer product.
            Matrix L = LowerTriangularFactor.GetInverse(overwrite);

            return SymmetricMatrix.FromOuterProduct(L);
        }

        public override double EstimateConditionNumber() {
            Decompose();
            // Because A = L Lᵀ, the estimate for L is squared.
            return Math.Pow(LowerTriangularFactor.EstimateConditionNumber(), 2);
        }

        public override int Rank(double tolerance) {
            Decompose();

            // A negative tolerance selects the default: double-precision machine epsilon times the
            // larger dimension times the one-norm; a 3×3 matrix with norm 10 gives about 6.7e-15.
            if (tolerance < 0.0)
                tolerance = 2.2204460492503131e-16 * Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount) * BaseMatrix.OneNorm();

            var d0 = LowerTriangularFactor.GetDiagonal(0);

            int rank = 0;
            for (int i = 0; i < d0.Length; i++) {
                // The diagonal of L holds the square roots of the pivots. Zero pivots stay 0 and
                // are never counted.
                if (Math.Abs(d0[i]) > tolerance)
                    rank++;
            }

            return rank;
        }

        public override ReadOnlyCollection<Matrix> Factors {
            get {
                Decompose();

                if (factors == null) {
                    // Builds a fresh transpose rather than reusing UpperTriangularFactor.
                    var list = new Matrix[] { LowerTriangularFactor, LowerTriangularFactor.Transpose() };
                    factors = new ReadOnlyCollection<Matrix>(list);
                }

                return factors;
            }
        }
    }
}
