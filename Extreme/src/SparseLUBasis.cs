/*
 * Basis representation for the revised simplex method, made of a sparse LU factorization of the
 * basis columns and an eta file of product-form updates. Factorize builds the basis matrix from
 * the basic variables' columns, decomposes it, and resets the eta file and the update budget.
 * Update appends one eta column per basis change until the budget is used up. Ftran solves with
 * the basis through L, U and then the etas oldest to newest. Btran applies the etas newest to
 * oldest, then the transposed triangular solves. The singularity counter shrinks the update budget
 * after each singular factorization or repair.
 */
namespace Extreme {

    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;
    using Extreme.Mathematics.Optimization;

    class SparseLUBasis : SimplexBasis {
        /// <summary>
        /// Integer average of L plus U nonzeros per column; Ftran uses it to choose its solve
        /// method.
        /// </summary>
        int averageNumberOfNonZerosPerColumn;
        SparseSingularLUDecomposition basisMatrixLU;
        SparseCompressedColumnMatrix basisMatrix;
        EtaFile E;
        /// <summary>
        /// Counts singular factorizations and slack repairs. It is never reset, and the update
        /// limit is divided by 1 + min(10, counter).
        /// </summary>
        int singularityCounter;
        double etaTolerance = 1.0;

        /// <summary>
        /// Lazily allocated dense scratch vector of row length, shared by Ftran and Btran; it must
        /// be all zeros between calls.
        /// </summary>
        DenseVector luU;
        int[] P;

        public SparseLUBasis(RevisedSimplex linearProgram) : base(linearProgram) {
            luU = null;
            P = new int[linearProgram.get_RowCount()];
        }

        public override void CopyFrom(SimplexBasis oldBasis) {
            base.CopyFrom(oldBasis);

            P = new int[oldBasis.get_RowCount()];
        }

        public override bool get_IsSingular() {
            if (basisMatrixLU == null)
                throw new InvalidOperationException();
            return basisMatrixLU.IsSingular();
        }

        /// <summary>
        /// Each repair takes away a further share limit/(1+counter) of the update budget. For
        /// example, with a limit of 60 and a counter that rises to 1, 30 is removed, leaving 30.
        /// </summary>
        public override void RepairWithSlacks() {
            base.RepairWithSlacks();
            singularityCounter++;
            // decrease memlimit by additional columns
            int imSparse = get_UpdateLimit() / (1 + singularityCounter);
            int etaCount = get_UpdateCount();
            set_UpdateLimit(get_UpdateLimit() - imSparse);
            LowerUpdateLimit(etaCount + imSparse);
        }

        public override int Z() {
            return basisMatrixLU.get_MinimumOrderedSize();
        }

        /// <summary>
        /// Returns true without appending once the update count reaches the limit. Otherwise it
        /// stores the column as an eta and returns false.
        /// </summary>
        public override bool Update(int failedColumnInA, Vector a) {
            CountUpdate();
            if (get_UpdateCount() >= get_UpdateLimit())
                return true;

            // generate a sparse column and add it
            SparseVector newColE = a as SparseVector;
            if (a is SparseVector == false)
                newColE = a.ToSparseVector();

            E.Append(newColE, failedColumnInA);
            return false;
        }

        /// <summary>
        /// Two passes: the first counts the nonzeros of every basic column so the sparse matrix is
        /// allocated at its exact size, and the second fills column j with basic variable j's
        /// column.
        /// </summary>
        SparseCompressedColumnMatrix BuildBasisMatrix() {
            int m = ama.get_RowCount();
            int k = 0, j = 0;
            while (j < m) {
                k += ama.brd[GetBasicVariable(j)].NonzeroCount;
                j++;
            }

            SparseCompressedColumnMatrix T = Matrix.CreateSparse(m, m, k);
            T.BeginFill();
            j = 0;
            while (j < m) {
                T.SetColumnEntries(j, ama.brd[GetBasicVariable(j)] as ISparseVector<double>);
                j++;
            }
            return T;
        }

        /// <summary>
        /// Must run before get_IsSingular, Ftran or Btran. If the factor is singular, the
        /// transposed U, update limit and eta reset are not set up again.
        /// </summary>
        protected override void Factorize() {
            // REFACTORIZE
            var sparseBasis = BuildBasisMatrix();
            basisMatrixLU = (SparseSingularLUDecomposition)sparseBasis.GetLUDecomposition(true);

            // Integer division: an average below 3 nonzeros per column sets the minimum ordered
            // size to 10 before decomposing.
            if (sparseBasis.NonzeroCount / sparseBasis.ColumnCount < 3)
                basisMatrixLU.set_MinimumOrderedSize(10);

            basisMatrixLU.Decompose(etaTolerance);

            PermutePositions(basisMatrixLU.ColumnPermutation);

            int numLZ = ((SparseMatrix)basisMatrixLU.LowerTriangularFactor).NonzeroCount + ((SparseMatrix)basisMatrixLU.UpperTriangularFactor).NonzeroCount;
            averageNumberOfNonZerosPerColumn = numLZ / basisMatrixLU.BaseMatrix.ColumnCount;

            // On a singular factor, the transpose and eta setup are skipped and only the counter
            // grows. Callers must check get_IsSingular before solving.
            if (basisMatrixLU.IsSingular()) {
                singularityCounter++;
                return;
            }

            // Btran solves with this transposed U factor.
            basisMatrix = (SparseCompressedColumnMatrix)basisMatrixLU.UpperTriangularFactor.Transpose();

            // Maximum number of exact nonzeros to be put into the eta file,
            // determines at which point linear programming will factorize
            // the basis anew.            

            int basisDimension = ama.get_RowCount();
            // Budget = min(alj + m/alk, 1800) / (1 + min(10, counter)). For example, a base of 100
            // with counter 1 gives 50. The eta file is sized for two more columns than that.
            set_UpdateLimit(Math.Min(LinearProgram.alj + basisDimension / LinearProgram.alk, 1800) / (1 + Math.Min(10, singularityCounter)));
            if (E == null)
                E = new EtaFile(get_UpdateLimit() + 2, (double)sparseBasis.NonzeroCount / (double)sparseBasis.ColumnCount);
            else
                E.Clear();

            ResetUpdateCount();
        }

        private DenseVector dqa() {
            if (luU == null)
                luU = Vector.Create(ama.get_RowCount());
            return luU;
        }

        /// <summary>
        /// Solves with the basis for A, writing the result into U. Dense U is used directly;
        /// otherwise the shared scratch vector holds the work.
        /// </summary>
        public override void Ftran(Vector A, Vector U) {
            SparseVector U2 = U as SparseVector;
            DenseVector denseu = U as DenseVector;
            int method = 0;

            bool useTriangularSolve;
            // SolveSparse is used only for a sparse A where nnz(A) + 5·avg < 0.2·length and avg <
            // 15. For length 1000 and nnz 50, avg 10 gives 100 < 200, so the sparse path is taken,
            // while avg 20 goes to the triangular solves.
            if (A.IsSparse && A.NonzeroCount + 5 * averageNumberOfNonZerosPerColumn < 0.2 * A.Length)
                useTriangularSolve = averageNumberOfNonZerosPerColumn >= 15;
            else
                useTriangularSolve = true;

            // Apply mixture of forward substitution and lower-triangular forward substitution to obtain U from A.               
            if (!useTriangularSolve) {
                // SolveSparse zeroes only a dense U that was passed in. The scratch vector must
                // already be zero, which the clearing loop below keeps.
                if (denseu == null)
                    denseu = dqa();
                else
                    denseu.SetValue(0);
                method = basisMatrixLU.SolveSparse(A as ISparseVector<double>, denseu.StorageArray, P);
            }
            else {
                if (denseu == null)
                    denseu = dqa();

                // Copy A to U while permuting rows
                var tmp = A.CopyTo(denseu);
                // The dense path permutes the rows of A, then solves L and U in turn on the same
                // vector.
                denseu.Permute(basisMatrixLU.RowPermutation, false);

                // get result of forward substitution
                basisMatrixLU.LowerTriangularFactor.Solve(denseu, true);

                // solve using UF
                var utmp = basisMatrixLU.UpperTriangularFactor.Solve(denseu, true);
            }

            // Apply eta-file transformations to obtain U
            double[] x = denseu.StorageArray;

            // Apply eta-file transformations from oldest to newest.
            E.Apply(x);

            // When the work happened in U itself, the solution is already in place.
            if (object.ReferenceEquals(denseu, U))
                return;

            // Copy into U while assigning points that are near to zero to zero.
            if (U2 != null) {
                U2.SetValue(0);
                // Each nonzero is moved out and the scratch entry zeroed, keeping it clean for the
                // next call. Magnitudes below 1e-14 are dropped.
                for (int i = 0; i < x.Length; i++) {
                    double X = x[i];

                    if (X == 0)
                        continue;
                    x[i] = 0;
                    if (Math.Abs(X) >= 1e-14)
                        U2.AppendEntry(X, i);
                }
            }
            else {
                var tmp = denseu.CopyTo(U);
            }
        }

        /// <summary>
        /// Solves with the transposed basis: the etas are applied newest to oldest, then the
        /// transposes of U and L, then the inverse row permutation. The result goes into V2.
        /// </summary>
        public override void Btran(Vector V, Vector V2) {
            DenseVector v = V2 as DenseVector;
            // Scatters V into the scratch vector, which relies on it being all zeros.
            if (object.ReferenceEquals(v, null)) {
                v = dqa();
                foreach (var entry in V.NonzeroComponents) {
                    v.SetValue(entry.Value, entry.Index);
                }
            }

            double[] x = v.StorageArray;

            // Apply the updating operator
            E.ApplyTransposed(x);

            // Solve the two triangular systems to apply the inverse of the basis matrix.
            DenseVector z = basisMatrix.Solve(v, true);
            DenseVector d = basisMatrixLU.LowerTriangularFactor.SolveTranspose(v, true);

            // Apply the reverse row permutation
            var E2 = V2 as SparseVector;
            if (!object.ReferenceEquals(E2, null)) {
                // Nonzeros are scattered through the inverse permutation and the scratch vector is
                // zeroed behind them. Magnitudes of 1e-14 or less are dropped.
                Permutation P = basisMatrixLU.RowPermutation.GetInverse();
                var tmp = E2.SetToZero();
                for (int i = 0; i < x.Length; i++) {
                    double p = x[i];
                    if (p == 0) continue;
                    x[i] = 0;
                    if (Math.Abs(p) > 1e-14)
                        E2.AppendEntry(p, P[i]);
                }
                // The permutation scatters the entries out of index order.
                E2.Sort();
            }
            else
                v.Permute(basisMatrixLU.RowPermutation, true);
        }

        /// <summary>
        /// Column-packed eta storage: column k occupies etaValues and etaIndices from C[k] up to
        /// C[k+1], and R[k] is its pivot row. C[0] stays 0, so Clear only resets the count.
        /// </summary>
        class EtaFile {
            double[] etaValues;
            int[] etaIndices;
            int[] R;
            int[] C;
            int numberOfColumns;

            /// <summary>
            /// The value arrays start at capacity·(2 + average nonzeros) and grow on demand. R and
            /// C hold one entry per allowed column.
            /// </summary>
            public EtaFile(int basisDimension, double avgNonZerosPerLInvColumn) {
                int r = (int)(basisDimension * (2 + avgNonZerosPerLInvColumn)); //2 +is safe m is row count
                etaValues = new double[r];
                etaIndices = new int[r];
                R = new int[basisDimension];
                C = new int[basisDimension];
            }

            public void Clear() {
                numberOfColumns = 0;
            }

            /// <summary>
            /// Appends the eta column for x with pivot p: the pivot entry becomes 1/x_p − 1 and
            /// every other entry −x_i/x_p. For example, x_p = 2 and x_i = 4 give −0.5 and −2. x_p
            /// must be nonzero.
            /// </summary>
            public void Append(SparseVector x, int pivotIndex) {
                int len = C[numberOfColumns];
                int num = x.NonzeroCount;
                if (len + num > etaValues.Length)
                {
                    Array.Resize<double>(ref etaValues, Math.Max(len + num, 2 * etaValues.Length));
                    Array.Resize<int>(ref etaIndices, Math.Max(len + num, 2 * etaValues.Length));
                }

                SparseArray<double> pos = ((ISparseVector<double>)x).GetStoredEntries();
                Array.Copy(pos.Indexes, pos.Beg, etaIndices, len, num);
                Array.Copy(pos.Values, pos.Beg, etaValues, len, num);
                int last = len + num;
                double pivot = 1.0 / x[pivotIndex];
                for (int i = len; i < last; i++) {
                    if (etaIndices[i] == pivotIndex)
                        etaValues[i] = pivot - 1;
                    else
                        etaValues[i] *= -pivot;
                }

                R[numberOfColumns] = pivotIndex;

                numberOfColumns++;
                // Closes the column by storing its end, which is also where the next column
                // begins.
                C[numberOfColumns] = len + num;
            }


            /// <summary>
            /// For each column, it reads w = v[pivot] once and adds w·d to the column's rows. With
            /// v_p = 6 and the example column, v_p becomes 6 − 3 = 3 = 6/2 and v_i drops by 12,
            /// which is the inverse of that eta's elementary matrix.
            /// </summary>
            public void Apply(double[] v) {
                double[] d = etaValues;
                int[] c = etaIndices;
                int[] r = R;
                int[] b = C;

                int n = numberOfColumns;
                int j = 0;

                for (int j1 = 0; j1 < n; j1++) {
                    double w = v[r[j1]];
                    int nextend = b[j1 + 1];
                    while (j < nextend) {
                        v[c[j]] += w * d[j];
                        j++;
                    }
                }
            }

            /// <summary>
            /// Walks the columns from newest to oldest and adds each column's dot product with w
            /// into its pivot entry. This applies each eta's transpose in the reverse order of
            /// Apply.
            /// </summary>
            public void ApplyTransposed(double[] w) {
                int next = C[numberOfColumns];
                int j = numberOfColumns - 1;

                while (j >= 0) {
                    int pos = R[j];
                    int ba = next;
                    next = C[j];
                    double f = 0;
                    while (--ba >= next)
                        f += w[etaIndices[ba]] * etaValues[ba];
                    w[pos] += f;
                    j--;
                }
            }
        }
    }
}
