/*
 * Computes sparse matrix–vector and matrix–matrix products, and sparse triangular solves, for
 * Double and DoubleComplex data. The sparse matrix comes as values a, row indices aRows and
 * per-column offsets: column j's entries sit at a[aPointerB[j]] up to a[aPointerE[j] - 1]. Every
 * public entry point checks the sparseBlas field, which SetCoreProvider fills. When that field is
 * set, the whole call goes to it; otherwise the managed code here runs. Products handle beta on
 * the output, stop when alpha is zero, and switch on the matrix structure to helpers that add the
 * alpha-weighted terms. Solves copy the right-hand side into the output and substitute in place;
 * the matrix form runs the vector form once per column.
 */
using Extreme.Mathematics;
using Extreme.Collections;
using Extreme.Mathematics.Implementation;
using System;
using System.Reflection;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    /// <summary>
    /// Provides managed, platform-independent implementations of sparse matrix operations.
    /// </summary>
    public class ManagedSparseLinearAlgebraOperations : SparseLinearAlgebraOperations
    {
        /// <summary>
        /// Optional external kernel set, shared by every public method of both element types. When
        /// it is non-null, each public product or solve hands its arguments straight to it and
        /// returns, and nothing below runs for that call. When it is null, the managed helpers in
        /// this class do the work.
        /// </summary>
        private Extreme.Mathematics.Implementation.SparseLinearAlgebraOperations<Double, DoubleComplex> sparseBlas;

        /// <summary>
        /// Gets the name of the specific implementation.
        /// </summary>
        /// <value>The name.</value>
        public override String Name
        {
            get { return "Managed implementation"; }
        }

        /// <summary>
        /// Gets the platform for which this provider is optimized.
        /// </summary>
        /// <value>The platform.</value>
        public override ProcessorArchitecture Platform
        {
            // ProcessorArchitecture.MSIL marks an assembly or component as processor-neutral,
            // which fits code that runs as managed IL.
            get
            {
                return ProcessorArchitecture.MSIL;
            }
        }

        /// <summary>
        /// Installs the external sparse kernels that later calls delegate to. Until this runs,
        /// sparseBlas keeps its default null and every operation uses the managed paths.
        /// </summary>
        internal void SetCoreProvider(CoreProvider provider)
        {
            // A null provider leaves the current kernels in place. A provider whose SparseBlas is
            // itself null resets the field, so later calls go back to the managed code.
            if (!object.ReferenceEquals(provider, null))
                this.sparseBlas = provider.SparseBlas;
        }

        /// <summary>
        /// Performs sparse matrix-matrix multiplication with in-place addition, accepting flexible sparsity storage.
        /// </summary>
        /// <exception cref="ArgumentNullException">Any array is <c>null</c>.</exception>
        public override void MultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int k, Double alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Double beta, Array2D<Double> c)
        {
            // With m or n zero, C has no entries. With alpha 0 and beta 1, C = 0*op(A)*B + 1*C
            // leaves C unchanged. Both return before the null checks in
            // ManagedMultiplyAndAddInPlace, so null arrays do not throw in these cases.
            if (m == 0 || n == 0 || (alpha == 0.0 && beta == 1.0))
                return;
            // The external kernels get the raw arguments; only the managed branch validates them.
            if (this.sparseBlas != null)
                this.sparseBlas.MultiplyAndAddInPlace(transA, m, n, k, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
            else
                ManagedMultiplyAndAddInPlace(transA, m, n, k, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
        }

        /// <summary>
        /// Computes C = beta*C + alpha*op(A)*B, where A is in the column-offset format and B and C
        /// are dense n-column arrays. It is static, so callers can reach it without an instance or
        /// provider. Beta is applied to the whole of C here, once. Each structure helper then only
        /// adds alpha-scaled rows of B into rows of C.
        /// </summary>
        internal static void ManagedMultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int k, Double alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Double beta, Array2D<Double> c)
        {
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            if (object.ReferenceEquals(aRows, null))
                throw new ArgumentNullException("aRows");
            if (object.ReferenceEquals(aPointerB, null))
                throw new ArgumentNullException("aPointerB");
            if (object.ReferenceEquals(aPointerE, null))
                throw new ArgumentNullException("aPointerE");
            if (object.ReferenceEquals(b, null))
                throw new ArgumentNullException("b");
            if (object.ReferenceEquals(c, null))
                throw new ArgumentNullException("c");

            // When A is used as stored, op(A)*B has m rows; when A is transposed it has k rows.
            // For example, with m = 3, k = 5 and transA transposed, 5 entries of each column of C
            // are scaled.
            int resultRows = (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate) ? m : k;
            // Scaling every column before any addition is what lets the helpers accumulate without
            // knowing beta. Moving this after the dispatch would scale the freshly added products
            // as well.
            for (int column = 0; column < n; column++)
                CoreImplementations.LinearAlgebra.MultiplyInPlace(resultRows, beta, (ArraySlice<Double>)c.Column(column));

            // Once beta is applied, a zero alpha adds nothing, so the structure switch is skipped.
            if (alpha == 0.0)
                return;

            switch (structure)
            {
                case MatrixStructure.General:
                    MultiplyGeneral(transA, m, n, k, alpha, a, aRows, aPointerB, aPointerE, b, beta, c);
                    return;
                // Both triangular structures go by storageTriangle, not by the structure value.
                // Upper storage walks each column from the top, and lower storage walks it from
                // the bottom.
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplyUpper(transA, m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplyLower(transA, m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    return;
                // Symmetric and Hermitian share the mirrored helpers. Each stored off-diagonal
                // entry is used for both of its positions.
                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplySymmetricUpper(m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplySymmetricLower(m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    return;
                case MatrixStructure.Diagonal:
                    // The diagonal of an m-by-k matrix has min(m, k) entries. For example, m = 3
                    // and k = 5 give 3 rows that can receive a diagonal product.
                    int diagonalLength = Math.Min(m, k);
                    // Only the exact UnitDiagonal value takes this branch. Here alpha times the
                    // first diagonalLength entries of each column of B is added into the same
                    // column of C, and the stored values are not read.
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                    {
                        for (int column = 0; column < n; column++)
                            CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(diagonalLength, alpha, (ArraySlice<Double>)b.Column(column), (ArraySlice<Double>)c.Column(column));
                    }
                    else
                    {
                        for (int row = 0; row < diagonalLength; row++)
                        {
                            int index;
                            // The search looks among column row's stored row indices for the index
                            // equal to row, which is the diagonal entry. It needs those indices
                            // sorted ascending. A column with no stored diagonal adds nothing to
                            // that row of C.
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[row], aPointerE[row] - aPointerB[row], row, out index))
                                CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha * a[index], b.Row(row), c.Row(row));
                        }
                    }
                    return;
                // Structures other than the ones handled above raise NotSupportedException, after
                // C has already been scaled by beta.
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Each stored entry a[index] sits at row aRows[index], column column. Without a transpose,
        /// it adds a[index]*alpha times row column of B into row aRows[index] of C. With a
        /// transpose, the roles swap: row aRows[index] of B goes into row column of C. For example,
        /// an entry 3 at (1, 0) with alpha 2 adds 6 times B row 0 into C row 1, or 6 times B row 1
        /// into C row 0 when transposed.
        /// </summary>
        private static void MultiplyGeneral(TransposeOperation transA, int m, int n, int k, Double alpha, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Double beta, Array2D<Double> c)
        {
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int column = 0; column < k; column++)
                    for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(aRows[index]));
            }
            else
            {
                for (int column = 0; column < k; column++)
                    for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(aRows[index]), c.Row(column));
            }
        }

        /// <summary>
        /// Product with an upper-stored triangle. Each column is walked top-down, and the walk
        /// stops at the first row past the diagonal, so any stored entries further down are never
        /// read. This requires row indices sorted ascending within each column.
        /// </summary>
        private static void MultiplyUpper(TransposeOperation transA, int m, int n, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Double beta, Array2D<Double> c)
        {
            // Any transA other than None or Conjugate counts as a transpose.
            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            // Any value other than NonUnitDiagonal is treated as unit here, unlike the diagonal
            // case of the caller, which tests for UnitDiagonal exactly.
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    // With a unit diagonal, the stored diagonal is excluded (row >= column stops
                    // the walk); otherwise it is included (row > column stops it). For example, a
                    // column 2 with rows {0, 2, 3} uses rows 0 and 2 in the non-unit case, but
                    // only row 0 in the unit case.
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    if (!transposed)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    else
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                // The implied unit diagonal entry contributes alpha times row column of B to row
                // column of C, whether or not A is transposed.
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Mirror of MultiplyUpper for a lower-stored triangle. Each column is walked from its last
        /// stored entry upward and stops at the first row above the diagonal, so rows must again be
        /// sorted ascending.
        /// </summary>
        private static void MultiplyLower(TransposeOperation transA, int m, int n, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Double beta, Array2D<Double> c)
        {
            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    // Rows below the diagonal are used, and the diagonal itself only when it is
                    // not unit. For example, a column 1 with rows {0, 1, 4} uses rows 4 and 1 in
                    // the non-unit case, and only row 4 in the unit case.
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    if (!transposed)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    else
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Symmetric product from upper storage. Each stored entry (row, column) above the diagonal
        /// also stands for (column, row), so it contributes twice; diagonal entries contribute
        /// once.
        /// </summary>
        private static void MultiplySymmetricUpper(int m, int n, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Double beta, Array2D<Double> c)
        {
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    // The mirrored term is skipped on the diagonal, so a diagonal entry is not
                    // counted twice. For example, an entry 5 at (0, 2) adds 5α times B row 2 into
                    // C row 0 and 5α times B row 0 into C row 2.
                    if (row < column)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Symmetric product from lower storage. It walks each column bottom-up, stops above the
        /// diagonal, and mirrors each strictly lower entry into row column of C.
        /// </summary>
        private static void MultiplySymmetricLower(int m, int n, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Double beta, Array2D<Double> c)
        {
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    if (row > column)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Solves a system of linear equations <c>op(A)*X = B</c> or <c>X*op(A) = B</c> for sparse matrix <c>A</c> and for matrices <c>X</c> and <c>B</c> with flexible sparsity storage.
        /// </summary>
        public override void TriangularSolve(TransposeOperation transA, int m, int n, Double alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<Double> b, Array2D<Double> c)
        {
            // Column i of b is the right-hand side for column i of c. Each column goes through the
            // vector overload, which repeats the provider check and the copy on every call.
            for (int i = 0; i < n; i++)
                TriangularSolve(transA, m, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, (ArraySlice<Double>)b.Column(i), (ArraySlice<Double>)c.Column(i));
        }

        /// <summary>
        /// Performs sparse matrix-vector multiplication of sparse matrix <c>A</c> and dense vector <c>x</c> with in-place addition.
        /// </summary>
        /// <exception cref="ArgumentNullException">Any array is <c>null</c>.</exception>
        public override void MultiplyAndAddInPlace(TransposeOperation transA, int m, int k, Double alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> x, Double beta, ArraySlice<Double> y)
        {
            // Here the arguments are validated before the provider check and before the empty-size
            // exit. So a null array throws even when m or k is zero, unlike the matrix form.
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            if (object.ReferenceEquals(aRows, null))
                throw new ArgumentNullException("aRows");
            if (object.ReferenceEquals(aPointerB, null))
                throw new ArgumentNullException("aPointerB");
            if (object.ReferenceEquals(aPointerE, null))
                throw new ArgumentNullException("aPointerE");
            if (object.ReferenceEquals(x, null))
                throw new ArgumentNullException("x");
            if (object.ReferenceEquals(y, null))
                throw new ArgumentNullException("y");

            // A set provider receives the call before any managed early exit or scaling.
            if (this.sparseBlas != null)
            {
                this.sparseBlas.MultiplyAndAddInPlace(transA, m, k, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                return;
            }

            // An empty operand, or alpha 0 with beta 1, leaves y unchanged.
            if (m == 0 || k == 0 || (alpha == 0.0 && beta == 1.0))
                return;

            // With alpha zero only beta matters. Beta 0 and other values besides 1 take separate
            // calls on the first m entries, and beta 1 leaves y as it is.
            if (alpha == 0.0)
            {
                if (beta == 0.0)
                    ArrayKernels.O<Double>(m, 0.0, y);
                else if (beta != 1.0)
                    ArrayKernels.O(m, beta, y);
                return;
            }

            // Each vector helper below applies beta to y itself before adding, unlike the matrix
            // helpers.
            switch (structure)
            {
                case MatrixStructure.General:
                    this.MultiplyGeneral(transA, m, k, alpha, a, aRows, aPointerB, aPointerE, x, beta, y);
                    return;
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplyUpper(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplyLower(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    return;
                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplySymmetricUpper(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplySymmetricLower(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    return;
                case MatrixStructure.Diagonal:
                    // In the diagonal case, all of y is scaled by beta first: m entries, or k when A
                    // is transposed. The additions below then accumulate into the already-scaled
                    // values, and only the first min(m, k) lie on the diagonal.
                    ArrayKernels.O(transA.IsTransposed() ? k : m, beta, y);
                    // With a unit diagonal the stored values are not read, and only min(m, k)
                    // entries of x and y take part.
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                        ArrayKernels.V(Math.Min(m, k), y, alpha, x);
                    else
                    {
                        // Column i is searched for row index i to find the stored diagonal. A
                        // column without one adds nothing, so y[i] keeps only its beta-scaled
                        // value.
                        for (int i = 0; i < k; i++)
                        {
                            int index;
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[i], aPointerE[i] - aPointerB[i], i, out index))
                                y[i] += alpha * a[index] * x[i];
                        }
                    }
                    return;
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Without a transpose this is a column-wise scatter: each column's alpha*x[column] is
        /// spread into the y rows named by aRows. With a transpose it is a gather: y[column]
        /// becomes the dot product of column column with x. Example: aPointerB {0, 2}, aPointerE
        /// {2, 3}, aRows {0, 1, 1}, a {2, 3, 4}, x {1, 1}, alpha 1, beta 0. Without a transpose
        /// this gives y {2, 7}, and with one it gives y {5, 4}.
        /// </summary>
        private void MultiplyGeneral(TransposeOperation transA, int m, int k, Double alpha, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> x, Double beta, ArraySlice<Double> y)
        {
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                // Beta has to be applied to all m entries before the scatter, because each y entry
                // can receive terms from many columns.
                if (beta == 0.0)
                {
                    for (int i = 0; i < m; i++)
                        y[i] = 0.0;
                }
                else if (beta != 1.0)
                {
                    for (int i = 0; i < m; i++)
                        y[i] = y[i] * beta;
                }
                if (alpha == 0.0)
                    return;
                for (int column = 0; column < k; column++)
                {
                    // alpha*x[column] is shared by every entry of the column, so it is computed
                    // once per column instead of once per entry.
                    Double scaled = alpha * x[column];
                    for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                        y[aRows[index]] += a[index] * scaled;
                }
            }
            else
            {
                // In the transposed form each y[column] is written exactly once, so beta is folded
                // into that single write. This touches k entries, not m.
                if (alpha == 0.0)
                {
                    for (int column = 0; column < k; column++)
                        y[column] = y[column] * beta;
                }
                else
                {
                    for (int column = 0; column < k; column++)
                    {
                        Double sum = 0.0;
                        for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                            sum += a[index] * x[aRows[index]];
                        // The product is the full row of op(A) times x. For column 0 in the
                        // example above, sum = 2*1 + 3*1 = 5, and y[0] = beta*y[0] + 5*alpha.
                        y[column] = beta * y[column] + alpha * sum;
                    }
                }
            }
        }

        /// <summary>
        /// Vector product with an upper-stored triangle. It first applies beta to the first m
        /// entries of y, then walks each column top-down until the row passes the diagonal, as the
        /// matrix form does.
        /// </summary>
        private void MultiplyUpper(TransposeOperation transA, int m, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> x, Double beta, ArraySlice<Double> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = 0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }
            if (alpha == 0.0)
                return;

            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    // Stops at the first row past the diagonal, or at the diagonal itself when the
                    // diagonal is unit. It relies on ascending row order within each column.
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    if (!transposed)
                        y[row] += a[index] * alpha * x[column];
                    else
                        y[column] += a[index] * alpha * x[row];
                }
                // The unit diagonal adds alpha*x[column] to y[column] in both the plain and the
                // transposed forms.
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Vector product with a lower-stored triangle. It applies beta, then walks each column
        /// from its last entry upward until the row rises above the diagonal.
        /// </summary>
        private void MultiplyLower(TransposeOperation transA, int m, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> x, Double beta, ArraySlice<Double> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = 0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }

            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    // For example, a column 1 with rows {0, 1, 4} uses rows 4 and 1 when the
                    // diagonal is not unit, and only row 4 when it is.
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    if (!transposed)
                        y[row] += a[index] * alpha * x[column];
                    else
                        y[column] += a[index] * alpha * x[row];
                }
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Symmetric vector product from upper storage. Beta is applied to the first m entries,
        /// then each stored upper entry updates both of its mirrored positions.
        /// </summary>
        private void MultiplySymmetricUpper(int m, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> x, Double beta, ArraySlice<Double> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = 0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }

            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    // An entry at (row, column) adds a*alpha*x[column] to y[row]. When row <
                    // column it also adds a*alpha*x[row] to y[column]. For example, an entry 5 at
                    // (0, 2) with alpha 1 adds 5*x[2] to y[0] and 5*x[0] to y[2].
                    y[row] += a[index] * alpha * x[column];
                    if (row < column)
                        y[column] += a[index] * alpha * x[row];
                }
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Symmetric vector product from lower storage. Each column is walked bottom-up, and
        /// entries below the diagonal are also mirrored into y[column].
        /// </summary>
        private void MultiplySymmetricLower(int m, int k, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> x, Double beta, ArraySlice<Double> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = 0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }

            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    y[row] += a[index] * alpha * x[column];
                    if (row > column)
                        y[column] += a[index] * alpha * x[row];
                }
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Solves a system of linear equations <c>op(A)*x = y</c> or <c>x*op(A) = y</c> for sparse matrix <c>A</c> and for vectors <c>x</c> and <c>y</c> with flexible sparsity storage.
        /// </summary>
        public override void TriangularSolve(TransposeOperation transA, int m, Double alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> x, ArraySlice<Double> y)
        {
            // A set provider solves the whole system itself, including copying the right-hand
            // side.
            if (this.sparseBlas != null)
            {
                this.sparseBlas.TriangularSolve(transA, m, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, y);
                return;
            }

            // Unless x and y compare equal, the right-hand side is copied into y. Every solver
            // below then overwrites y in place with the solution.
            if (x != y)
                CoreImplementations.LinearAlgebra.Copy(m, x, y);

            // With offset 0 and stride 1, element i of the slice is element i of its Values array.
            // This lets the specialised solvers index the raw array directly; any other layout
            // uses the slice-indexed solvers.
            if (y.Offset == 0 && y.Stride == 1)
            {
                // Upper storage uses one routine for both transpose cases. Lower storage picks one
                // of four loops by transpose and diagonal kind.
                if (storageTriangle == MatrixTriangle.Upper)
                    this.SolveUpperSkippingZeros(transA, m, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, y.Values);
                else if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
                {
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        this.SolveLowerNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                    else
                        this.SolveLowerUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                }
                else
                {
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        this.SolveLowerTransposedNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                    else
                        this.SolveLowerTransposedUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                }
            }
            else
            {
                // The strided path supports the same cases through the indexer, so y can be a row
                // or a sub-range of a larger array.
                if (storageTriangle == MatrixTriangle.Upper)
                    this.SolveUpper(transA, m, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, y);
                else
                    this.SolveLower(transA, m, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, y);
            }
        }

        /// <summary>
        /// Substitution for an upper-stored triangle, indexing y through its slice. In both
        /// branches, the last stored entry of each column is treated as the diagonal: it divides
        /// when the diagonal is not unit, and it is never subtracted.
        /// </summary>
        private void SolveUpper(TransposeOperation transA, int m, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> y)
        {
            bool nonUnitDiagonal = matrixDiagonal == MatrixDiagonal.NonUnitDiagonal;
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                // Back substitution works from the last column, because column j's value is final
                // once all columns to its right are done. Example with U = [[2, 1], [0, 4]] and y
                // {4, 8}: y1 = 8/4 = 2, then y0 = (4 - 2*1)/2 = 1.
                for (int column = m - 1; column >= 0; column--)
                {
                    Double value = y[column];
                    int index = aPointerE[column] - 1;
                    if (nonUnitDiagonal)
                        value = y[column] = value / a[index];
                    // Pre-decrementing index skips the diagonal at aPointerE - 1 and subtracts
                    // only the entries above it.
                    while (index > aPointerB[column])
                    {
                        index--;
                        y[aRows[index]] -= value * a[index];
                    }
                }
            }
            else
            {
                // The transpose of an upper triangle is lower, so columns go in ascending order.
                // The entries above the diagonal are rows already solved, and they are gathered
                // into the current value.
                for (int column = 0; column < m; column++)
                {
                    Double value = y[column];
                    int diagonal = aPointerE[column] - 1;
                    for (int index = diagonal - 1; index >= aPointerB[column]; index--)
                        value -= y[aRows[index]] * a[index];
                    if (nonUnitDiagonal)
                        value /= a[diagonal];
                    y[column] = value;
                }
            }
        }

        /// <summary>
        /// Substitution for a lower-stored triangle through the slice indexer. When the diagonal is
        /// not unit, the first stored entry of each column is the divisor and the rest are
        /// subtracted. When it is unit, every stored entry is subtracted.
        /// </summary>
        private void SolveLower(TransposeOperation transA, int m, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<Double> y)
        {
            bool nonUnitDiagonal = matrixDiagonal == MatrixDiagonal.NonUnitDiagonal;
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                // Forward substitution: y[column] is final before it is used to update the rows
                // below it. Example with L = [[2, 0], [4, 1]] and y {2, 6}: y0 = 1, y1 = 6 - 4 =
                // 2.
                for (int column = 0; column < m; column++)
                {
                    Double value = y[column];
                    int index = aPointerB[column];
                    if (nonUnitDiagonal)
                        value = y[column] = value / a[index++];
                    for (; index < aPointerE[column]; index++)
                        y[aRows[index]] -= value * a[index];
                }
            }
            else
            {
                // The divisor is kept outside the loop, but it is only written and read when the
                // diagonal is not unit.
                Double diagonal = 0.0;
                // The transpose of a lower triangle is upper, so columns run from last to first.
                // Each one gathers the already-solved rows below it.
                for (int column = m - 1; column >= 0; column--)
                {
                    Double value = y[column];
                    int start = aPointerB[column];
                    if (nonUnitDiagonal)
                        diagonal = a[start++];
                    for (int index = start; index < aPointerE[column]; index++)
                        value -= y[aRows[index]] * a[index];
                    if (nonUnitDiagonal)
                        value /= diagonal;
                    y[column] = value;
                }
            }
        }

        /// <summary>
        /// Upper-storage solver on the raw array, used when y has offset 0 and stride 1. In the
        /// plain case a column whose current value is zero is skipped entirely: a zero value would
        /// stay zero after division and would subtract nothing from the rows above.
        /// </summary>
        private void SolveUpperSkippingZeros(TransposeOperation transA, int m, Double alpha, MatrixDiagonal matrixDiagonal, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Double[] y)
        {
            bool nonUnitDiagonal = matrixDiagonal == MatrixDiagonal.NonUnitDiagonal;
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int column = m - 1; column >= 0; column--)
                {
                    int end = aPointerE[column];
                    if (y[column] != 0.0)
                    {
                        // Only in the non-unit case is end moved back to exclude the diagonal and
                        // divide by it. With a unit diagonal, every stored entry of the column is
                        // subtracted.
                        if (nonUnitDiagonal)
                            y[column] /= a[--end];
                        Double value = y[column];
                        for (int index = aPointerB[column]; index < end; index++)
                            y[aRows[index]] -= value * a[index];
                    }
                }
            }
            else
            {
                // The transposed form gathers the entries above the diagonal in ascending storage
                // order. In both diagonal kinds the last stored entry is left out of the sum and
                // used only as the divisor when the diagonal is not unit.
                for (int column = 0; column < m; column++)
                {
                    Double value = y[column];
                    int diagonal = aPointerE[column] - 1;
                    for (int index = aPointerB[column]; index < diagonal; index++)
                        value -= y[aRows[index]] * a[index];
                    if (nonUnitDiagonal)
                        value /= a[diagonal];
                    y[column] = value;
                }
            }
        }

        /// <summary>
        /// Forward substitution on the raw array, with the first stored entry of each column as its
        /// diagonal. A zero value skips the column, because the rows below would receive no update.
        /// Example with L = [[2, 0], [4, 1]] and y {2, 6}: y0 = 2/2 = 1, y1 = 6 - 1*4 = 2, then y1
        /// = 2/1 = 2.
        /// </summary>
        private void SolveLowerNonUnit(int m, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Double[] y)
        {
            for (int column = 0; column < m; column++)
            {
                Double value = y[column];
                if (value != 0.0)
                {
                    int end = aPointerE[column];
                    int index = aPointerB[column];
                    y[column] = value = value / a[index++];
                    for (; index < end; index++)
                        y[aRows[index]] -= value * a[index];
                }
            }
        }

        /// <summary>
        /// Unit forward substitution: y[column] is already final, so its value only updates the
        /// rows named by aRows. No stored entry is treated as a diagonal, so the column is expected
        /// to hold only the entries below the diagonal.
        /// </summary>
        private void SolveLowerUnit(int m, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Double[] y)
        {
            for (int column = 0; column < m; column++)
            {
                Double value = y[column];
                if (value != 0.0)
                {
                    int end = aPointerE[column];
                    for (int index = aPointerB[column]; index < end; index++)
                        y[aRows[index]] -= value * a[index];
                }
            }
        }

        /// <summary>
        /// Solves with the transpose of a lower triangle by running columns from last to first.
        /// Each one subtracts the already-solved lower rows and divides by the first stored entry.
        /// Example with L = [[2, 0], [4, 1]] and y {10, 2}: y1 = 2/1 = 2, then y0 = (10 - 2*4)/2 =
        /// 1.
        /// </summary>
        private void SolveLowerTransposedNonUnit(int m, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Double[] y)
        {
            for (int column = m - 1; column >= 0; column--)
            {
                Double value = y[column];
                int index = aPointerB[column];
                Double diagonal = a[index++];
                int end = aPointerE[column];
                for (; index < end; index++)
                    value -= y[aRows[index]] * a[index];
                y[column] = value / diagonal;
            }
        }

        /// <summary>
        /// Unit form of the transposed lower solve: every stored entry of the column is subtracted,
        /// and there is no division.
        /// </summary>
        private void SolveLowerTransposedUnit(int m, Double[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Double[] y)
        {
            for (int column = m - 1; column >= 0; column--)
            {
                Double value = y[column];
                int end = aPointerE[column];
                for (int index = aPointerB[column]; index < end; index++)
                    value -= y[aRows[index]] * a[index];
                y[column] = value;
            }
        }

        /// <summary>
        /// Performs sparse matrix-matrix multiplication with in-place addition, accepting flexible sparsity storage.
        /// </summary>
        /// <exception cref="ArgumentNullException">Any array is <c>null</c>.</exception>
        public override void MultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int k, DoubleComplex alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            // p is true only for a non-empty C on which the call has an effect. For example, m = 0
            // or alpha 0 with beta 1 gives false, and the method returns before any validation or
            // delegation.
            bool p;
            if (m != 0 && n != 0)
                p = alpha != 0.0 || beta != 1.0;
            else
                p = false;
            if (!p)
                return;
            if (this.sparseBlas != null)
                this.sparseBlas.MultiplyAndAddInPlace(transA, m, n, k, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
            else
                ManagedMultiplyAndAddInPlace(transA, m, n, k, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
        }

        /// <summary>
        /// Complex counterpart of the real managed product, with the same contract. It validates,
        /// applies beta to all n columns of C, returns on zero alpha, then adds the alpha-scaled
        /// contributions through a structure helper.
        /// </summary>
        internal static void ManagedMultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int k, DoubleComplex alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            if (object.ReferenceEquals(aRows, null))
                throw new ArgumentNullException("aRows");
            if (object.ReferenceEquals(aPointerB, null))
                throw new ArgumentNullException("aPointerB");
            if (object.ReferenceEquals(aPointerE, null))
                throw new ArgumentNullException("aPointerE");
            if (object.ReferenceEquals(b, null))
                throw new ArgumentNullException("b");
            if (object.ReferenceEquals(c, null))
                throw new ArgumentNullException("c");

            // Rows per column of C: m for plain or conjugate A, k otherwise.
            int resultRows = (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate) ? m : k;
            for (int column = 0; column < n; column++)
                CoreImplementations.LinearAlgebra.MultiplyInPlace(resultRows, beta, (ArraySlice<DoubleComplex>)c.Column(column));

            // The complex alpha compares against the real 0.0, so only an alpha with both parts
            // zero skips the additions.
            if (alpha == 0.0)
                return;

            switch (structure)
            {
                case MatrixStructure.General:
                    MultiplyGeneral(transA, m, n, k, alpha, a, aRows, aPointerB, aPointerE, b, beta, c);
                    return;
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplyUpper(transA, m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplyLower(transA, m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    return;
                case MatrixStructure.Symmetric:
                // Hermitian takes the same mirrored helpers as Symmetric: each stored entry is
                // reused unchanged for its mirrored position.
                case MatrixStructure.Hermitian:
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplySymmetricUpper(m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplySymmetricLower(m, n, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, b, beta, c);
                    return;
                case MatrixStructure.Diagonal:
                    int diagonalLength = Math.Min(m, k);
                    // With the exact UnitDiagonal value, the stored values are ignored and each of
                    // the n columns of B adds alpha times its first min(m, k) entries into C.
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                    {
                        for (int column = 0; column < n; column++)
                            CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(diagonalLength, alpha, (ArraySlice<DoubleComplex>)b.Column(column), (ArraySlice<DoubleComplex>)c.Column(column));
                    }
                    else
                    {
                        for (int row = 0; row < diagonalLength; row++)
                        {
                            int index;
                            // A binary search of column row's sorted row indices finds the stored
                            // diagonal. A row without one keeps only its beta-scaled value.
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[row], aPointerE[row] - aPointerB[row], row, out index))
                                CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha * a[index], b.Row(row), c.Row(row));
                        }
                    }
                    return;
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Complex scatter of B rows into C rows, one per stored entry, with the same orientation
        /// rules as the real MultiplyGeneral. Values are multiplied as stored, for plain and
        /// conjugate transA alike.
        /// </summary>
        private static void MultiplyGeneral(TransposeOperation transA, int m, int n, int k, DoubleComplex alpha, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int column = 0; column < k; column++)
                    for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(aRows[index]));
            }
            else
            {
                for (int column = 0; column < k; column++)
                    for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(aRows[index]), c.Row(column));
            }
        }

        /// <summary>
        /// Complex upper-triangle product. The top-down walk stops past the diagonal, or at it when
        /// the diagonal is unit, and the unit diagonal adds alpha times B row column.
        /// </summary>
        private static void MultiplyUpper(TransposeOperation transA, int m, int n, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    // This relies on ascending row order: a column 2 with rows {0, 2, 3} uses rows
                    // 0 and 2, or only row 0 when the diagonal is unit.
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    if (!transposed)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    else
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Complex lower-triangle product, walking each column from its last stored entry upward
        /// until the row rises above the diagonal.
        /// </summary>
        private static void MultiplyLower(TransposeOperation transA, int m, int n, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    if (!transposed)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    else
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Complex symmetric product from upper storage. Each strictly upper entry updates both C
        /// row row and C row column, and a diagonal entry updates its row once.
        /// </summary>
        private static void MultiplySymmetricUpper(int m, int n, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    if (row < column)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Complex symmetric product from lower storage. Each strictly lower entry is mirrored, and
        /// the bottom-up walk stops above the diagonal.
        /// </summary>
        private static void MultiplySymmetricLower(int m, int n, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(column), c.Row(row));
                    if (row > column)
                        CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, a[index] * alpha, b.Row(row), c.Row(column));
                }
                if (unitDiagonal)
                    CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(n, alpha, b.Row(column), c.Row(column));
            }
        }

        /// <summary>
        /// Solves a system of linear equations <c>op(A)*X = B</c> or <c>X*op(A) = B</c> for sparse matrix <c>A</c> and for matrices <c>X</c> and <c>B</c> with flexible sparsity storage.
        /// </summary>
        public override void TriangularSolve(TransposeOperation transA, int m, int n, DoubleComplex alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<DoubleComplex> b, Array2D<DoubleComplex> c)
        {
            // Each column of b is solved into the matching column of c through the complex vector
            // solve, one call per column.
            for (int i = 0; i < n; i++)
                TriangularSolve(transA, m, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, (ArraySlice<DoubleComplex>)b.Column(i), (ArraySlice<DoubleComplex>)c.Column(i));
        }

        /// <summary>
        /// Performs sparse matrix-vector multiplication of sparse matrix <c>A</c> and dense vector <c>x</c> with in-place addition.
        /// </summary>
        /// <exception cref="ArgumentNullException">Any array is <c>null</c>.</exception>
        public override void MultiplyAndAddInPlace(TransposeOperation transA, int m, int k, DoubleComplex alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            // As in the real vector form, validation comes before the provider check and the early
            // exits, so nulls throw even for empty sizes.
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            if (object.ReferenceEquals(aRows, null))
                throw new ArgumentNullException("aRows");
            if (object.ReferenceEquals(aPointerB, null))
                throw new ArgumentNullException("aPointerB");
            if (object.ReferenceEquals(aPointerE, null))
                throw new ArgumentNullException("aPointerE");
            if (object.ReferenceEquals(x, null))
                throw new ArgumentNullException("x");
            if (object.ReferenceEquals(y, null))
                throw new ArgumentNullException("y");

            // A set provider receives the call before any managed scaling.
            if (this.sparseBlas != null)
            {
                this.sparseBlas.MultiplyAndAddInPlace(transA, m, k, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                return;
            }

            if (m == 0 || k == 0 || (alpha == 0.0 && beta == 1.0))
                return;

            // With zero alpha only the first m entries of y are touched: cleared for beta 0,
            // scaled for any beta other than 1, and left alone for beta 1.
            if (alpha == 0.0)
            {
                if (beta == 0.0)
                {
                    for (int i = 0; i < m; i++)
                        y[i] = (DoubleComplex)0.0;
                }
                else if (beta != 1.0)
                {
                    for (int i = 0; i < m; i++)
                        y[i] = y[i] * beta;
                }
                return;
            }

            // The complex helpers apply beta themselves before adding, just as the real ones do.
            switch (structure)
            {
                case MatrixStructure.General:
                    this.MultiplyGeneral(transA, m, k, alpha, a, aRows, aPointerB, aPointerE, x, beta, y);
                    return;
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplyUpper(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplyLower(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    return;
                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplySymmetricUpper(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplySymmetricLower(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    return;
                case MatrixStructure.Diagonal:
                    // Beta is folded into each update of the first min(m, k) entries, the length of
                    // the diagonal. The rest of y, m entries in all or k when A is transposed, is
                    // only scaled.
                    for (int i = Math.Min(m, k); i < (transA.IsTransposed() ? k : m); i++)
                        y[i] = beta * y[i];
                    // With the exact UnitDiagonal value, each diagonal position gets beta*y[i] +
                    // alpha*x[i] in a single write.
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                    {
                        for (int i = 0; i < Math.Min(m, k); i++)
                            y[i] = beta * y[i] + alpha * x[i];
                    }
                    else
                    {
                        for (int i = 0; i < Math.Min(m, k); i++)
                        {
                            // Beta is applied before the search, so a column without a stored
                            // diagonal still has its y entry scaled.
                            y[i] = beta * y[i];
                            int index;
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[i], aPointerE[i] - aPointerB[i], i, out index))
                                y[i] += alpha * a[index] * x[i];
                        }
                    }
                    return;
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Complex scatter or gather, the same as the real vector MultiplyGeneral: the plain form
        /// scales m entries and scatters alpha*x[column] down each column. The transposed form
        /// writes each of k entries once, as beta*y + alpha times the column's dot product with x.
        /// </summary>
        private void MultiplyGeneral(TransposeOperation transA, int m, int k, DoubleComplex alpha, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (beta == 0.0)
                {
                    for (int i = 0; i < m; i++)
                        y[i] = (DoubleComplex)0.0;
                }
                else if (beta != 1.0)
                {
                    for (int i = 0; i < m; i++)
                        y[i] = y[i] * beta;
                }
                if (alpha == 0.0)
                    return;
                for (int column = 0; column < k; column++)
                {
                    // The shared factor alpha*x[column] is formed once and reused for every stored
                    // entry in the column.
                    DoubleComplex scaled = alpha * x[column];
                    for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                        y[aRows[index]] += a[index] * scaled;
                }
            }
            else
            {
                if (alpha == 0.0)
                {
                    for (int column = 0; column < k; column++)
                        y[column] = y[column] * beta;
                }
                else
                {
                    for (int column = 0; column < k; column++)
                    {
                        DoubleComplex sum = (DoubleComplex)0.0;
                        for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                            sum += a[index] * x[aRows[index]];
                        // The gathered sum covers only stored entries. An empty column leaves
                        // y[column] = beta*y[column].
                        y[column] = beta * y[column] + alpha * sum;
                    }
                }
            }
        }

        /// <summary>
        /// Complex vector product with an upper triangle. Beta is applied to m entries, the product
        /// stops on zero alpha, and the top-down walk stops past the diagonal.
        /// </summary>
        private void MultiplyUpper(TransposeOperation transA, int m, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = (DoubleComplex)0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }
            if (alpha == 0.0)
                return;

            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    if (!transposed)
                        y[row] += a[index] * alpha * x[column];
                    else
                        y[column] += a[index] * alpha * x[row];
                }
                // The implied unit diagonal adds alpha*x[column] to y[column].
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Complex vector product with a lower triangle, walking each column from its last entry
        /// upward after beta is applied to m entries.
        /// </summary>
        private void MultiplyLower(TransposeOperation transA, int m, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = (DoubleComplex)0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }

            bool transposed = transA != TransposeOperation.None && transA != TransposeOperation.Conjugate;
            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    if (!transposed)
                        y[row] += a[index] * alpha * x[column];
                    else
                        y[column] += a[index] * alpha * x[row];
                }
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Complex symmetric vector product from upper storage. A stored (row, column) entry adds
        /// to y[row], and also to y[column] when row &lt; column.
        /// </summary>
        private void MultiplySymmetricUpper(int m, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = (DoubleComplex)0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }

            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerB[column]; index < aPointerE[column]; index++)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row >= column : row > column)
                        break;
                    y[row] += a[index] * alpha * x[column];
                    if (row < column)
                        y[column] += a[index] * alpha * x[row];
                }
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Complex symmetric vector product from lower storage. Strictly lower entries add to both
        /// y[row] and y[column].
        /// </summary>
        private void MultiplySymmetricLower(int m, int k, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> x, DoubleComplex beta, ArraySlice<DoubleComplex> y)
        {
            if (beta == 0.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = (DoubleComplex)0.0;
            }
            else if (beta != 1.0)
            {
                for (int i = 0; i < m; i++)
                    y[i] = y[i] * beta;
            }

            bool unitDiagonal = matrixDiagonal != MatrixDiagonal.NonUnitDiagonal;
            for (int column = 0; column < k; column++)
            {
                for (int index = aPointerE[column] - 1; index >= aPointerB[column]; index--)
                {
                    int row = aRows[index];
                    if (unitDiagonal ? row <= column : row < column)
                        break;
                    y[row] += a[index] * alpha * x[column];
                    if (row > column)
                        y[column] += a[index] * alpha * x[row];
                }
                if (unitDiagonal)
                    y[column] += alpha * x[column];
            }
        }

        /// <summary>
        /// Solves a system of linear equations <c>op(A)*x = y</c> or <c>x*op(A) = y</c> for sparse matrix <c>A</c> and for vectors <c>x</c> and <c>y</c> with flexible sparsity storage.
        /// </summary>
        public override void TriangularSolve(TransposeOperation transA, int m, DoubleComplex alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> x, ArraySlice<DoubleComplex> y)
        {
            // A set provider performs the complex solve entirely, copy included.
            if (this.sparseBlas != null)
            {
                this.sparseBlas.TriangularSolve(transA, m, alpha, structure, storageTriangle, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, y);
                return;
            }

            // The solve counts as already in place only when x and y are the same object with the
            // same offset and stride. Otherwise the first m entries of x are copied into y.
            bool sameVector = object.ReferenceEquals(x, y) && x.Offset == y.Offset && x.Stride == y.Stride;
            if (!sameVector)
                CoreImplementations.LinearAlgebra.Copy(m, x, y);

            // On the contiguous path, the upper routine takes the slice itself, while the lower
            // routines take its Values array.
            if (y.Offset == 0 && y.Stride == 1)
            {
                if (storageTriangle == MatrixTriangle.Upper)
                    this.SolveUpperSkippingZeros(transA, m, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, y);
                else if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
                {
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        this.SolveLowerNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                    else
                        this.SolveLowerUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                }
                else
                {
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        this.SolveLowerTransposedNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                    else
                        this.SolveLowerTransposedUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                }
            }
            else
            {
                if (storageTriangle == MatrixTriangle.Upper)
                    this.SolveUpper(transA, m, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, y);
                else
                    this.SolveLower(transA, m, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, y);
            }
        }

        /// <summary>
        /// Complex upper solve through the slice indexer. The last stored entry of each column
        /// serves as the diagonal: it divides in the non-unit case and is never subtracted. Plain
        /// calls back-substitute from the last column, and transposed calls run forward.
        /// </summary>
        private void SolveUpper(TransposeOperation transA, int m, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> y)
        {
            bool nonUnitDiagonal = matrixDiagonal == MatrixDiagonal.NonUnitDiagonal;
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int column = m - 1; column >= 0; column--)
                {
                    DoubleComplex value = y[column];
                    int index = aPointerE[column] - 1;
                    if (nonUnitDiagonal)
                        value = y[column] = value / a[index];
                    while (index > aPointerB[column])
                    {
                        index--;
                        y[aRows[index]] -= value * a[index];
                    }
                }
            }
            else
            {
                for (int column = 0; column < m; column++)
                {
                    DoubleComplex value = y[column];
                    int diagonal = aPointerE[column] - 1;
                    for (int index = diagonal - 1; index >= aPointerB[column]; index--)
                        value -= y[aRows[index]] * a[index];
                    if (nonUnitDiagonal)
                        value /= a[diagonal];
                    y[column] = value;
                }
            }
        }

        /// <summary>
        /// Complex lower solve through the slice indexer. The first stored entry is the divisor
        /// when the diagonal is not unit. Plain calls go forward, and transposed calls go backward,
        /// gathering already-solved lower rows.
        /// </summary>
        private void SolveLower(TransposeOperation transA, int m, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> y)
        {
            bool nonUnitDiagonal = matrixDiagonal == MatrixDiagonal.NonUnitDiagonal;
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int column = 0; column < m; column++)
                {
                    DoubleComplex value = y[column];
                    int index = aPointerB[column];
                    if (nonUnitDiagonal)
                        value = y[column] = value / a[index++];
                    for (; index < aPointerE[column]; index++)
                        y[aRows[index]] -= value * a[index];
                }
            }
            else
            {
                // Only read and written when the diagonal is not unit; it holds the current
                // column's first stored entry.
                DoubleComplex diagonal = (DoubleComplex)0.0;
                for (int column = m - 1; column >= 0; column--)
                {
                    DoubleComplex value = y[column];
                    int start = aPointerB[column];
                    if (nonUnitDiagonal)
                        diagonal = a[start++];
                    for (int index = start; index < aPointerE[column]; index++)
                        value -= y[aRows[index]] * a[index];
                    if (nonUnitDiagonal)
                        value /= diagonal;
                    y[column] = value;
                }
            }
        }

        /// <summary>
        /// Complex upper solve on a contiguous slice. In the plain case a zero current value skips
        /// its column, and only the non-unit case drops the last entry as the divisor. The
        /// transposed case gathers the upper entries and never subtracts the last one.
        /// </summary>
        private void SolveUpperSkippingZeros(TransposeOperation transA, int m, DoubleComplex alpha, MatrixDiagonal matrixDiagonal, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<DoubleComplex> y)
        {
            bool nonUnitDiagonal = matrixDiagonal == MatrixDiagonal.NonUnitDiagonal;
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int column = m - 1; column >= 0; column--)
                {
                    int end = aPointerE[column];
                    if (y[column] != 0.0)
                    {
                        if (nonUnitDiagonal)
                            y[column] /= a[--end];
                        DoubleComplex value = y[column];
                        for (int index = aPointerB[column]; index < end; index++)
                            y[aRows[index]] -= value * a[index];
                    }
                }
            }
            else
            {
                for (int column = 0; column < m; column++)
                {
                    DoubleComplex value = y[column];
                    int diagonal = aPointerE[column] - 1;
                    for (int index = aPointerB[column]; index < diagonal; index++)
                        value -= y[aRows[index]] * a[index];
                    if (nonUnitDiagonal)
                        value /= a[diagonal];
                    y[column] = value;
                }
            }
        }

        /// <summary>
        /// Complex forward substitution that divides by each column's first stored entry. A column
        /// whose value is zero is skipped, because it would update nothing below it.
        /// </summary>
        private void SolveLowerNonUnit(int m, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, DoubleComplex[] y)
        {
            for (int column = 0; column < m; column++)
            {
                DoubleComplex value = y[column];
                if (value != 0.0)
                {
                    int end = aPointerE[column];
                    int index = aPointerB[column];
                    y[column] = value = value / a[index++];
                    for (; index < end; index++)
                        y[aRows[index]] -= value * a[index];
                }
            }
        }

        /// <summary>
        /// Complex unit forward substitution: y[column] is final as it stands, and every stored
        /// entry in the column updates a row below it.
        /// </summary>
        private void SolveLowerUnit(int m, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, DoubleComplex[] y)
        {
            for (int column = 0; column < m; column++)
            {
                DoubleComplex value = y[column];
                if (value != 0.0)
                {
                    int end = aPointerE[column];
                    for (int index = aPointerB[column]; index < end; index++)
                        y[aRows[index]] -= value * a[index];
                }
            }
        }

        /// <summary>
        /// Complex solve with a lower triangle's transpose, from the last column to the first. It
        /// subtracts the solved lower rows, then divides by the first stored entry.
        /// </summary>
        private void SolveLowerTransposedNonUnit(int m, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, DoubleComplex[] y)
        {
            for (int column = m - 1; column >= 0; column--)
            {
                DoubleComplex value = y[column];
                int index = aPointerB[column];
                DoubleComplex diagonal = a[index++];
                int end = aPointerE[column];
                for (; index < end; index++)
                    value -= y[aRows[index]] * a[index];
                y[column] = value / diagonal;
            }
        }

        /// <summary>
        /// Unit form of the complex transposed lower solve: it subtracts every stored entry and
        /// does no division.
        /// </summary>
        private void SolveLowerTransposedUnit(int m, DoubleComplex[] a, int[] aRows, int[] aPointerB, int[] aPointerE, DoubleComplex[] y)
        {
            for (int column = m - 1; column >= 0; column--)
            {
                DoubleComplex value = y[column];
                int end = aPointerE[column];
                for (int index = aPointerB[column]; index < end; index++)
                    value -= y[aRows[index]] * a[index];
                y[column] = value;
            }
        }
    }
}
