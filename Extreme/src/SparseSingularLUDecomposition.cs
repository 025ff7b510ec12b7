/*
 * Factors a sparse matrix into sparse lower and upper triangular factors with row and column
 * permutations, then uses those factors to solve systems whose right-hand side is sparse.
 * TryDecompose runs lazily and only once per instance, guarded by Done: it reuses or clones the
 * base matrix, chooses a column ordering and lets the compressed-column matrix produce L, U, the
 * row permutation p and the column permutation q. Each solve path ends in SolveSparse with work
 * arrays, which factors on first use, scatters the right-hand side through the row permutation and
 * then runs sparse triangular solves with L followed by U.
 */
using System;
using System.Collections.Generic;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics;

namespace Extreme
{
    /// <include file='Inc/SparseSingularLUDecomposition.xml' path="SparseSingularLUDecomposition/ClassInfo/*" />
    internal partial class SparseSingularLUDecomposition : LUDecomposition, ISparseSingularLUDecomposition
    {
        #region Private fields

        SparseMatrix matrix;
        Permutation rowInverse;
        Permutation columnPermutation;
        int rank;
        /// <summary>
        /// Default is double machine epsilon; the constructor scales it by the smaller dimension,
        /// so a 3 by 5 matrix gets 3 times epsilon.
        /// </summary>
        double singularitySeparation = 2.220446049250313e-16;
        SparseColumnOrdering columnOrdering = SparseColumnOrdering.MinimumDegreeAtA;
        double pivotingThreshold = 1;

        #endregion

        #region Constructors

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Constructor[@name="SparseMatrix"]/*' />
        public SparseSingularLUDecomposition(SparseMatrix matrix, bool overwriteMatrix)
            : base(matrix, overwriteMatrix)
        {
            // The base constructor has already received the argument, so this check runs after it.
            if (object.ReferenceEquals(null, matrix))
                throw new ArgumentNullException("matrix");

            singularitySeparation = 2.220446049250313e-16 * Math.Min(matrix.RowCount, matrix.ColumnCount);
        }

        #endregion

        #region Public properties

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Property[@name="ColumnOrdering"]/*' />
        internal SparseColumnOrdering ColumnOrdering
        {
            get
            {
                return columnOrdering;
            }
            set
            {
                columnOrdering = value;
            }
        }

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Property[@name="PivotingThreshold"]/*' />
        internal double PivotingThreshold
        {
            get
            {
                return pivotingThreshold;
            }
            set
            {
                pivotingThreshold = value;
            }
        }

        #endregion

        /// <inheritdoc/>
        public override void Decompose()
        {
            // The stored pivoting threshold is passed on as the threshold argument of the overload
            // below.
            Decompose(pivotingThreshold);
        }

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Method[@name="Decompose(Double)"]/*' />
        public void Decompose(double singularityThreshold)
        {
            // The return value is ignored; once Done is set, further calls change nothing.
            if (TryDecompose(singularityThreshold))
            {
            }
        }

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Property[@name="Rank"]/*' />
        internal int Rank
        {
            get
            {
                return rank;
            }
        }

        bool TryDecompose(double threshold)
        {
            // Returning false here makes repeated calls cheap and keeps the factors from the first
            // call.
            if (Done)
                return false;

            if (object.ReferenceEquals(null, matrix))
            {
                // The caller's matrix is factored in place only when it is already sparse and
                // overwriting was allowed; otherwise a clone is factored.
                if (BaseMatrix is SparseMatrix && this.Overwrite)
                    matrix = (SparseMatrix)BaseMatrix;
                else matrix = (SparseMatrix)BaseMatrix.Clone();
            }

            var matrix2 = matrix as SparseCompressedColumnMatrix;
            if (!object.ReferenceEquals(matrix2, null))
            {
                Permutation p = null;
                Permutation q = null;
                switch (columnOrdering)
                {
                    case SparseColumnOrdering.MinimumDegreeAtA:
                        // Minimum-degree ordering is computed only when there are at least
                        // minimumOrderedSize columns; smaller matrices get a plain Permutation of
                        // their column count.
                        q = matrix2.ColumnCount >= minimumOrderedSize ? matrix2.GetColumnOrdering() : new Permutation(matrix2.ColumnCount);
                        break;
                    default:
                        q = new Permutation(matrix2.ColumnCount);
                        break;
                }

                // ... then perform the decomposition.
                SparseCompressedColumnMatrix L;
                SparseCompressedColumnMatrix U;
                // A negative k marks the matrix singular and encodes its rank as -1 - k, so k = -4
                // gives rank 3; for k of zero or more, rank is not assigned here.
                int k = matrix2.Decompose(threshold, q, out L, out U, out p);
                if (k < 0)
                {
                    SetSingular();
                    rank = -1 - k;
                }

                // Inverses are stored alongside the permutations handed to the base class.
                if (!object.ReferenceEquals(null, p))
                    rowInverse = p.GetInverse();
                if (!object.ReferenceEquals(null, q))
                    columnPermutation = q.GetInverse();
                LowerTriangularFactor = L;
                UpperTriangularFactor = U;
                RowPermutation = p;
                ColumnPermutation = q;
            }
            else throw new NotSupportedException();

            Done = true;
            return true;
        }

        #region ISparseSingularLUDecomposition Members
        public DenseVector Solve(SparseVector rightHandSide)
        {
            DenseVector result = Vector.Create(rightHandSide.Length);
            SolveSparse((ISparseVector<double>)rightHandSide, result);
            return result;
        }
        DenseVector ISparseSingularLUDecomposition.Solve(SparseVector rightHandSide, DenseVector solution)
        {
            // SolveSparse writes only positions reached by the right-hand side pattern, so old
            // values must be cleared first.
            solution.SetToZero();
            var solverIndex = SolveSparse((ISparseVector<double>)rightHandSide, solution);
            // Applies the inverse of ColumnPermutation in place, so entries end up indexed by the
            // matrix's own columns.
            ColumnPermutation.ApplyInverse((IList<double>)solution);
            return solution;
        }

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Method[@name="SolveSparse(SparseVector,SparseVector)"]/*' />
        internal SparseVector SolveSparse(ISparseVector<double> rightHandSide, SparseVector solution)
        {
            // Scratch arrays have one slot per row; after the call the first count entries of
            // xIndices name the positions filled in xStorage.
            double[] xStorage = new double[((Vector)rightHandSide).Length];
            int[] xIndices = new int[xStorage.Length];
            var count = SolveSparse(rightHandSide, xStorage, xIndices);
            // Sorting lets AppendEntry receive the stored entries in ascending index order.
            Array.Sort(xIndices, 0, count);
            solution.Resize(count);
            var solutionMemory = solution.SetValue(0);
            for (int i = 0; i < count; i++)
            {
                var ii = xIndices[i];
                solution.AppendEntry(xStorage[ii], ii);
            }
            return solution;
        }

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Method[@name="SolveSparse(ISparseVector)"]/*' />
        internal int SolveSparse(ISparseVector<double> rightHandSide, DenseVector solution)
        {
            int[] xIndices = new int[solution.Length];
            return SolveSparse(rightHandSide, solution.StorageArray, xIndices);
        }

        /// <include file='Inc/SparseSingularLUDecomposition.xml' path='SparseSingularLUDecomposition/Method[@name="SolveSparse(ISparseVector,Double[],Int32[])"]/*' />
        internal int SolveSparse(ISparseVector<double> rightHandSide, double[] solution, int[] indices)
        {
            // Factors on first use with threshold 1; later calls return immediately because Done
            // is set.
            TryDecompose(1);
            if (IsSingular())
                throw new MatrixSingularException();

            // Permute the RHS into the solution array in the correct order
            var rhsMem = rightHandSide.GetStoredEntries();
            double[] data = rhsMem.Values;
            int rhsStart = rhsMem.Beg;
            int rhsCount = rhsMem.Size;
            for (int i = 0; i < rhsCount; i++)
            {
                // An entry at original row r goes to position RowPermutation[r]; if
                // RowPermutation[2] is 0, the value from row 2 lands in solution[0], and index 0
                // joins the pattern.
                indices[i] = RowPermutation[rhsMem.Indexes[rhsStart + i]];
                solution[indices[i]] = data[rhsStart + i];
            }

            // Forward solve Lx = b
            var L = (SparseCompressedColumnMatrix)LowerTriangularFactor;
            var U = (SparseCompressedColumnMatrix)UpperTriangularFactor;

            // Each triangular solve takes the current pattern size and returns the new one, so U
            // works on the pattern produced by L.
            var top = L.SolveSparse(rhsCount, indices, solution);
            top = U.SolveSparse(top, indices, solution);
            return top;
        }
        #endregion
    }
}
