using System;
using System.Linq;
using System.Reflection;
using System.Security.Permissions;

using Extreme.Collections;
using Extreme.Mathematics.Implementation;
using Extreme.Collections;

namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
    /// <summary>
    /// Contains implementations of linear algebra operations for sparse matrices.
    /// </summary>
    /// <remarks>
    /// <para>This class contains implementations of the functionality specified by the
    /// <see cref="ISparseLinearAlgebraOperations&lt;T&gt;" qualifyHint="true" /> interface in generic code.
    /// </para>
    /// </remarks>
    /// <threadsafety static="true" instance="false" />
    public class GenericSparseLinearAlgebraOperations<T> :
        SparseLinearAlgebraOperations<T, Complex<T>>, ISparseLinearAlgebraOperations<T>
    {
        /// <summary>
        /// Set only through SetCoreProvider. While it is null, every public operation runs the
        /// managed code in this class. Once it is set, most public operations hand their arguments
        /// to it unchanged.
        /// </summary>
        SparseLinearAlgebraOperations<T, Complex<T>> coreOperations;
        /// <summary>
        /// The constructor leaves coreOperations null, so a fresh instance always uses the managed
        /// routines until SetCoreProvider receives a non-null provider.
        /// </summary>
        public GenericSparseLinearAlgebraOperations()
        {
        }

        /// <summary>Gets the name of the implementation of linear algebra operations.</summary>
        /// <value>The name of the linear algebra operations implementation.</value>
        public override string Name
        {
            get
            {
                // This name identifies the managed fallback. It is the implementation in use
                // whenever no core provider has been installed.
                return "Managed implementation";
            }
            
        }

        /// <summary>Gets a value indicating the processor architecture for which these
        /// operations are specialized.</summary>
        /// <value>
        /// One of the <see cref="ProcessorArchitecture"/> values indicating 
        /// the platform for which this implementation is specialized.
        /// </value>
        public override System.Reflection.ProcessorArchitecture Platform
        {
            get
            {
                // MSIL means this implementation is not tied to a processor architecture. It runs
                // wherever the runtime runs.
                return System.Reflection.ProcessorArchitecture.MSIL;
            }
            
        }

        /// <summary>
        /// Sets the core provider.
        /// </summary>
        /// <param name="coreProvider">The core provider.</param>
        internal void SetCoreProvider(CoreProvider<T> coreProvider)
        {
            // A null provider is ignored rather than clearing an earlier one. Once a provider's
            // SparseBlas has been installed, it can only be replaced, never removed, through this
            // method.
            if (!object.ReferenceEquals(coreProvider, null))
                this.coreOperations = coreProvider.SparseBlas;
        }

        /// <summary>Computes <i>C</i> := &#945;<i>B</i> + &#946;<i>C</i> when n is 1, 
        /// and <i>C</i> := &#945;<i>BA</i> + &#946;<i>C</i> when n is not 1, 
        /// where <i>C</i> and <i>B</i> are matrices and <i>&#945;</i> and <i>&#946;</i>
        /// are scalars.</summary>
        /// <param name="transA">A transposition operation applied to A. Use <b>TransposeOperation.None</b> for A, 
        /// <b>TransposeOperation.Transpose</b> for the transpose of A.</param>
        /// <param name="m">Specifies the number of rows of the matrices <i>A</i> and <i>C</i>.
        /// <i>m</i> must be greater than or equal to 0.</param>
        /// <param name="n">Specifies the number of columns of <i>C</i> and <i>B</i>.
        /// <i>n</i> must be greater than or equal to 0.</param>
        /// <param name="k">Specifies the order of the "virtual matrix" <i>A</i>.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>A</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.
        /// <para>The possible values are:</para>
        /// <list type="table">
        /// <listheader><term>Value</term>
        ///     <description>Meaning</description></listheader>
        /// <item><term><b>MatrixStructure.General</b></term>
        ///     <description>No special structure is stored.</description></item>
        /// <item><term><b>MatrixStructure.Symmetric</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be equal to the first one,
        ///     with permuted indices.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Hermitian</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be the matrix conjugate.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.UpperTriangular</b></term>
        ///     <description>The matrix is assumed to be upper triangular and
        ///     the lower triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.LowerTriangular</b></term>
        ///     <description>The matrix is assumed to be lower triangular and
        ///     the upper triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Diagonal</b></term>
        ///     <description>The matrix is assumed to be diagonal and
        ///     only the diagonal is stored.</description></item>
        /// </list>
        /// </param>
        /// <param name="storageTriangle">The triangle of <i>A</i> in which the data is stored. Can be
        /// <see cref="MatrixTriangle.Upper"/> for the upper triangle or 
        /// <see cref="MatrixTriangle.Lower"/> for the lower triangle.
        /// <note>If <paramref name="structure"/> is <b>FullStorage</b>, 
        /// the value of <paramref name="storageTriangle"/> is ignored, and all
        /// of the matrix is assumed to contain data. Specifically, the matrix
        /// is assumed to be square, and the value of <paramref name="m"/> is ignored.</note>
        /// </param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>. 
        /// Specify <see cref="MatrixDiagonal.NonUnitDiagonal"/> if the squared matrix
        /// passed to BLAS functions is non-unit (that is, has a nontrivial diagonal) or 
        /// <see cref="MatrixDiagonal.UnitDiagonal"/> if the squared matrix passed to BLAS functions is unit
        /// (that is, the diagonal consists of ones).
        /// </param>
        /// <param name="a">The non-zero values of matrix <i>A</i>.</param>
        /// <param name="aRows">The row indexes of matrix <i>A</i>.</param>
        /// <param name="aPointerB">The indexes into <paramref name="a"/> where each row begins.</param>
        /// <param name="aPointerE">The indexes into <paramref name="a"/> where each row ends (one past the last index)</param>
        /// <param name="b">Contains the matrix <i>B</i>.</param>
        /// <param name="beta">A scalar value used as a constant factor for <i>B</i>.</param>
        /// <param name="c">Contains the matrix <i>C</i>. On exit, holds the updated 
        /// matrix <i>C</i>.</param>
        public override void MultiplyAndAddInPlace(
            TransposeOperation transA,
            int m,
            int n,
            int k,
            T alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            T[] a, 
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            T beta,
            Array2D<T> c)
        {
            // When m or n is zero, C has no elements. When alpha is zero and beta is one, C would
            // be left exactly as it is. Returning here in either case skips the null checks in
            // MultiplyAndAddInPlaceCore and the call to any core provider.
            if (m == 0 || n == 0 || (Operations<T>.IsZero(alpha) && Operations<T>.IsOne(beta)))
                return;

            // The core provider gets the call before any managed validation runs. Its own rules
            // for null arguments therefore apply when it is installed.
            if (!object.ReferenceEquals(this.coreOperations, null))
                this.coreOperations.MultiplyAndAddInPlace(transA, m, n, k, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, b, beta, c);
            else
                GenericSparseLinearAlgebraOperations<T>.MultiplyAndAddInPlaceCore(transA,
                    m, n, k, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, b, beta, c);
        }
        
        /// <summary>
        /// Shared managed path for C := alpha*op(A)*B + beta*C. A is stored by compressed columns:
        /// the entries of column i sit at indexes aPointerB[i] up to, but not including,
        /// aPointerE[i] in both a and aRows. For example, aPointerB[2] = 5 and aPointerE[2] = 8
        /// means column 2 holds the three entries a[5], a[6] and a[7], with row numbers aRows[5],
        /// aRows[6] and aRows[7]. The method is internal static so that other code can reach it
        /// without an instance.
        /// </summary>
        internal static void MultiplyAndAddInPlaceCore(
            TransposeOperation transA,
            int m,
            int n,
            int k,
            T alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            T beta,
            Array2D<T> c)
        {

            // Validity checking
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            // Every array is checked here, before C is scaled. A null argument therefore throws
            // while C is still unchanged.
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

            // This dense provider performs the row and column updates. Every structure case below
            // relies on it, so it is fetched once.
            ILinearAlgebraOperations<T> implementation = CoreImplementations<T>.LinearAlgebra;

            // C has m rows when A is used as stored and k rows when A is transposed. Only that
            // many leading elements of each column of C are scaled by beta. For example, with m =
            // 4, k = 3 and transA = Transpose, three elements are scaled in each column.
            int bDimension = (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate ? m : k);

            // Scaling by beta happens once, up front, for the whole of C. Every branch below only
            // adds alpha terms, so none of the helpers may apply beta again, even though beta is
            // passed to them.
            for (int j = 0; j < n; j++)
            {
                // All n columns are scaled here, including when alpha is zero. That is why the
                // zero-alpha return below can leave C already holding beta*C.
                implementation.MultiplyInPlace(bDimension, beta, c.Column(j));
            }

            // The zero-alpha return comes after the beta scaling. Moving it above the loop would
            // leave C unscaled whenever beta is not one.
            if (Operations<T>.IsZero(alpha))
                return;

            // MultiplyAndAddInPlaceCore reaches every structure value not listed here at the
            // NotSupportedException below. Adding a new structure therefore needs a new case.
            switch (structure)
            {
                case MatrixStructure.General:
                    // The general product uses every stored entry, so neither storageTriangle nor
                    // matrixDiagonal has any effect on this case.
                    MultiplyGeneral(transA, m, n, k, alpha, a, aRows, aPointerB, aPointerE, b, beta, c);
                    break;
                case MatrixStructure.Diagonal:
                    // A diagonal matrix only has entries where the row and column numbers are
                    // equal, so only min(m, k) of them exist. For m = 5 and k = 3, only columns 0
                    // to 2 can contribute.
                    int dimension = Math.Min(m, k);

                    // A unit diagonal contributes alpha times the identity. B is added column by
                    // column, and nothing is read from a.
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                    {
                        for (int j = 0; j < n; j++)
                        {
                            // Only the first 'dimension' elements of each column are updated,
                            // matching the number of diagonal entries.
                            implementation.MultiplyAndAddInPlace(dimension, alpha, b.Column(j), c.Column(j));
                        }
                    }
                    else
                    {
                        // For a non-unit diagonal, each diagonal position is looked up in its own
                        // stored column. A column without a stored diagonal entry adds nothing.
                        for (int i = 0; i < dimension; i++)
                        {
                            int iptr;
                            // The search runs over column i's row indexes, from aPointerB[i] for
                            // aPointerE[i] - aPointerB[i] entries, and looks for row i. On
                            // success, iptr is used as the index into a for that entry.
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[i], aPointerE[i] - aPointerB[i], i, out iptr))
                                implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(alpha, a[iptr]), b.Row(i), c.Row(i));
                        }
                    }
                    // Control must not fall through into the symmetric case, which would add
                    // contributions a second time.
                    break;
                // Symmetric and Hermitian share one path, and the same stored value a[jptr] is
                // used for both mirrored positions.
                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    // storageTriangle picks the helper that matches how the stored triangle is
                    // ordered within each column.
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplySymmetricUpper(m, n, k, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplySymmetricLower(m, n, k, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, b, beta, c);
                    break;
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    // For triangular matrices the stored triangle decides the loop, not the
                    // structure value. UpperTriangular and LowerTriangular are handled the same
                    // way.
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplyUpper(transA, m, n, k, alpha, matrixDiagonal, a,
                            aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplyLower(transA, m, n, k, alpha, matrixDiagonal, a,
                            aRows, aPointerB, aPointerE, b, beta, c);
                    break;
                default:
                    // Any other structure value throws after C has already been scaled by beta, so
                    // on this error C is not left in its original state.
                    throw new NotSupportedException();
            }

        }

        /// <summary>
        /// Adds alpha*op(A)*B to C, one row of B or C per stored entry. Each entry costs one
        /// length-n row update, so the work grows with the number of stored entries times n.
        /// </summary>
        static void MultiplyGeneral(TransposeOperation transA,
            int m,
            int n,
            int k,
            T alpha,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            T beta,
            Array2D<T> c)
        {
            // Each stored entry turns into one row update of length n through this provider.
            ILinearAlgebraOperations<T> implementation = CoreImplementations<T>.LinearAlgebra;

            // The Conjugate case takes the same path as None. No stored value is conjugated
            // anywhere in this method.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                // The outer index runs over the k compressed columns. For an entry in row j of
                // column i, row i of B is scaled and added into row j of C.
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // The scale factor is formed per entry as a[jptr]*alpha, so B is never
                        // modified. Only C changes.
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));
                    }
                }
            }
            else
            {
                // For op(A) = A transposed, the roles swap. The entry at row j of column i adds
                // row j of B into row i of C, so C must have at least k rows.
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // C rows are indexed by the column number i here. This matches bDimension
                        // = k in the beta scaling of MultiplyAndAddInPlaceCore.
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                    }
                }

            }
        }

        /// <summary>
        /// Upper-triangle product. Within each column, row indexes are expected in ascending order,
        /// so the loop can stop at the first row below the diagonal. Entries after that point are
        /// never read.
        /// </summary>
        static void MultiplyUpper(TransposeOperation transA,
            int m,
            int n,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            T beta,
            Array2D<T> c)
        {
            // One dense provider serves all four combinations of transposition and diagonal type
            // below.
            ILinearAlgebraOperations<T> implementation = CoreImplementations<T>.LinearAlgebra;

            // As in the general product, Conjugate is handled exactly like None.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                // With a non-unit diagonal, the stored diagonal entry (row i equal to column i) is
                // used as a value like any other.
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    // Columns are processed in order, but each column's update only depends on
                    // that column. The order therefore only matters for rounding.
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // With ascending row indexes, the first row greater than i means the
                            // rest of the column lies in the lower triangle. Those entries are
                            // ignored, as the structure requires. For example, in column 2 with
                            // rows {0, 2, 4}, row 4 is never used.
                            if (j > i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));
                        }
                    }
                }
                else
                {
                    // With a unit diagonal, any stored diagonal value is skipped and an implicit
                    // one is used instead.
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // The stop at j equal to i excludes a stored diagonal entry, so its
                            // value can never replace the implied one.
                            if (j >= i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));
                        }

                        // This adds the implicit unit diagonal, alpha times row i of B, once for
                        // every column, whether or not a diagonal entry is stored.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }
            }
            else
            {
                // Transposed form: each entry in upper storage reads row j of B and writes row i
                // of C.
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // The same ascending-order stop applies. Only rows j up to and
                            // including i are used.
                            if (j > i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                        }
                    }
                }
                else
                {
                    // Transposed form with unit diagonal, built like the untransposed case.
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // The stop at j equal to i again leaves a stored diagonal value
                            // unused.
                            if (j >= i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                        }

                        // This adds the implicit diagonal term after the strictly upper entries of
                        // column i.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }

            }
        }

        /// <summary>
        /// Lower-triangle product. Each column is read from its last entry backwards, so with
        /// ascending row indexes the scan can stop at the first row above the diagonal.
        /// </summary>
        static void MultiplyLower(TransposeOperation transA,
            int m,
            int n,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            T beta,
            Array2D<T> c)
        {
            // One dense provider serves every branch below.
            ILinearAlgebraOperations<T> implementation = CoreImplementations<T>.LinearAlgebra;


            // Conjugate follows the None path here as well.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        // The backward scan starts at aPointerE[i] - 1, the last entry of column
                        // i. An empty column has aPointerE[i] equal to aPointerB[i], so its loop
                        // body never runs.
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // When scanning backwards, a row smaller than i marks the start of the
                            // upper part of the column. That part is ignored for lower storage.
                            if (j < i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // With a unit diagonal, the stop also covers j equal to i, so a stored
                            // diagonal value is not used.
                            if (j <= i)
                                break;
                            
                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));
                        }
                        
                        // The implicit unit diagonal is added once per column, after its strictly
                        // lower entries.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }
            }
            else
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        // Transposed lower form: entry (j, i) reads row j of B and adds into row i
                        // of C.
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // Rows above the diagonal end the backward scan.
                            if (j < i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // The stored diagonal is excluded because the unit value is added
                            // below.
                            if (j <= i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                        }

                        // This adds alpha times row i of B into row i of C for the implied
                        // diagonal of ones.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }

            }
        }

        /// <summary>
        /// Symmetric product from upper storage. Each stored off-diagonal entry (j, i) with j &lt;
        /// i stands for both (j, i) and (i, j), so it produces two updates. A diagonal entry
        /// produces only one.
        /// </summary>
        static void MultiplySymmetricUpper(int m,
            int n,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            T beta,
            Array2D<T> c)
        {
            // All updates go through the dense provider, one row at a time.
            ILinearAlgebraOperations<T> implementation = CoreImplementations<T>.LinearAlgebra;

            // The non-unit branch uses the stored diagonal values.
            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // Entries below the diagonal are ignored. Only rows up to and including i
                        // belong to the stored upper triangle.
                        if (j > i)
                            break;

                        // Direct term: entry (j, i) sends row i of B to row j of C.
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));

                        // Mirrored term, only off the diagonal. Without this test, a diagonal
                        // entry would be counted twice. For example, a[jptr] = 3 at j = i = 1 must
                        // add 3*alpha*B[1] once, not 6*alpha*B[1].
                        if (j < i)
                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                    }
                }
            }
            else
            {
                // Unit-diagonal symmetric product: off-diagonal entries count twice, and the
                // diagonal is an implicit one.
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // The stop at j equal to i keeps a stored diagonal value out of the sum.
                        if (j >= i)
                            break;

                        // These two updates are the stored entry and its mirror image. Both use
                        // the same value.
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                    }

                    // This adds the implied diagonal, once per row.
                    implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                }
            }
        }

        /// <summary>
        /// Symmetric product from lower storage, read backwards from the end of each column so the
        /// scan stops once rows fall above the diagonal.
        /// </summary>
        static void MultiplySymmetricLower(int m,
            int n,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            T beta,
            Array2D<T> c)
        {
            // One dense provider handles every row update.
            ILinearAlgebraOperations<T> implementation = CoreImplementations<T>.LinearAlgebra;

            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // A row smaller than i ends the lower part of the column in this backward
                        // scan.
                        if (j < i)
                            break;

                        // Direct term for the entry at row j of column i.
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));

                        // The mirror is applied only for strictly lower entries, so that diagonal
                        // entries count once.
                        if (j > i)
                            implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // With a unit diagonal, a stored diagonal entry stops the scan along with
                        // the upper rows.
                        if (j <= i)
                            break;

                        // Both the stored position and its mirror receive the same scaled value.
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(i), c.Row(j));
                        implementation.MultiplyAndAddInPlace(n, Operations<T>.Multiply(a[jptr], alpha), b.Row(j), c.Row(i));
                    }

                    // This adds the implied unit diagonal after the off-diagonal entries of column
                    // i.
                    implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                }
            }
        }

        /// <summary>Computes <i>y</i> := &#945;<i>Ax</i> + &#946;<i>y</i>, where <i>A</i> is a sparse matrix,
        /// <i>x</i> and <i>y</i> are vectors and <i>&#945;</i> and <i>&#946;</i> are scalars.</summary>
        /// <param name="transA">A transposition operation applied to A.</param>
        /// <param name="m">The length of the vector <i>y</i>.</param>
        /// <param name="k">The number of compressed columns of <i>A</i>.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>A</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.</param>
        /// <param name="storageTriangle">The triangle of <i>A</i> in which the data is stored.</param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>.</param>
        /// <param name="a">The non-zero values of matrix <i>A</i>.</param>
        /// <param name="aRows">The row indexes of matrix <i>A</i>.</param>
        /// <param name="aPointerB">The indexes into <paramref name="a"/> where each row begins.</param>
        /// <param name="aPointerE">The indexes into <paramref name="a"/> where each row ends (one past the last index)</param>
        /// <param name="x">Contains the vector <i>x</i>.</param>
        /// <param name="beta">A scalar value used as a constant factor for <i>y</i>.</param>
        /// <param name="y">Contains the vector <i>y</i>. On exit, holds the updated vector <i>y</i>.</param>
        public override void MultiplyAndAddInPlace(
            TransposeOperation transA,
            int m,
            int k,
            T alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> x,
            T beta,
            ArraySlice<T> y)
        {
            // Validity checking
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            // The null checks run before the core provider is consulted, so both paths reject null
            // arguments in the same way.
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

            // Once a core provider is set, it performs the whole operation, including the handling
            // of zero sizes and zero alpha.
            if (!object.ReferenceEquals(this.coreOperations, null))
            {
                this.coreOperations.MultiplyAndAddInPlace(transA, m, k, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, x, beta, y);
                // This return keeps the managed code below from running a second time on top of
                // the provider's result.
                return;
            }

            // When m or k is zero there is nothing to compute, and y is returned without being
            // scaled by beta. For example, k = 0 with beta = 2 leaves y unchanged.
            if (m == 0 || k == 0)
                return;

            // With alpha zero, the matrix plays no part and only the beta scaling of y remains.
            if (Operations<T>.IsZero(alpha))
            {
                ScaleByBeta(m, beta, y);
                return;
            }

            // Any structure value not listed here reaches the NotSupportedException before y is
            // touched.
            switch (structure)
            {
                case MatrixStructure.General:
                    // The helper scales y by beta itself. No scaling happens before this call.
                    this.MultiplyGeneral(transA, m, k, alpha, a, aRows, aPointerB, aPointerE, x, beta, y);
                    break;
                case MatrixStructure.Diagonal:
                    // The diagonal case scales all of y: m elements, or k when A is transposed.
                    BlasKernels<T>.Scale(transA.IsTransposed() ? k : m, beta, y);
                    // With a unit diagonal, alpha times the first min(m, k) elements of x, the
                    // length of the diagonal, is added to y, and a is not read.
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                        BlasKernels<T>.AddScaled(Math.Min(m, k), y, alpha, x);
                    else
                    {
                        // Each diagonal value is found by searching column i for row i. Columns
                        // without one leave y[i] at its scaled value.
                        for (int i = 0; i < k; i++)
                        {
                            int iptr;
                            // The search covers the entries of column i only, from aPointerB[i]
                            // for aPointerE[i] - aPointerB[i] entries.
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[i], aPointerE[i] - aPointerB[i], i, out iptr))
                                y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, Operations<T>.Multiply(a[iptr], x[i])));
                        }
                    }
                    break;
                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    // Symmetric and Hermitian structures share the same helpers.
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplySymmetricUpper(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplySymmetricLower(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    break;
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    // The storage triangle, not the structure value, selects the triangular
                    // helper.
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplyUpper(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplyLower(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    break;
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Computes y := beta*y on the first 'length' elements. A beta of one leaves y untouched. A
        /// zero beta stores zeros instead of multiplying, so for floating-point T any NaN or
        /// infinity already in y is cleared rather than kept, since 0 times NaN would still be NaN.
        /// </summary>
        static void ScaleByBeta(int length, T beta, ArraySlice<T> y)
        {
            if (Operations<T>.IsZero(beta))
                BlasKernels<T>.Fill(length, Operations<T>.Zero, y);
            else if (!Operations<T>.IsOne(beta))
                BlasKernels<T>.Scale(length, beta, y);
        }

        /// <summary>
        /// Computes y := alpha*op(A)*x + beta*y for a general compressed-column matrix.
        /// </summary>
        void MultiplyGeneral(
            TransposeOperation transA,
            int m,
            int k,
            T alpha,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> x,
            T beta,
            ArraySlice<T> y)
        {
            // Scaling happens first because every loop below only adds to y.
            ScaleByBeta(m, beta, y);

            // Callers have already returned when alpha is zero. This check keeps the helper
            // correct if it is called directly.
            if (Operations<T>.IsZero(alpha))
                return;

            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                // Untransposed form: column i of A, scaled by alpha*x[i], is added to y at the
                // rows listed for that column.
                for (int i = 0; i < k; i++)
                {
                    T factor = Operations<T>.Multiply(alpha, x[i]);
                    // The values and the row indexes of a column share the same offset, so the two
                    // Array1D views built from start stay aligned entry by entry.
                    int start = aPointerB[i];
                    // A column with no entries has length zero and leaves y unchanged.
                    int length = aPointerE[i] - start;
                    ScaleAndAddInPlace(length, factor, new Array1D<T>(a, start), new Array1D<int>(aRows, start), y);
                }
            }
            else
            {
                // Transposed form: y[i] gains alpha times the dot product of column i with x. The
                // result is indexed by column, so y needs k elements.
                for (int i = 0; i < k; i++)
                {
                    int start = aPointerB[i];
                    int length = aPointerE[i] - start;
                    T sum = DotProduct(length, new Array1D<T>(a, start), new Array1D<int>(aRows, start), x);
                    // Alpha is applied once to the finished sum, not to each term.
                    y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, sum));
                }
            }
        }

        /// <summary>
        /// Vector form of the upper-triangle product. It relies on the same ascending row order
        /// within each column as the matrix form.
        /// </summary>
        void MultiplyUpper(
            TransposeOperation transA,
            int m,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> x,
            T beta,
            ArraySlice<T> y)
        {
            // Beta is applied to m elements before any terms are added.
            ScaleByBeta(m, beta, y);

            if (Operations<T>.IsZero(alpha))
                return;

            // Conjugate takes the None path. No conjugation is applied to a.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // A row greater than i ends the upper part of column i, given
                            // ascending row indexes.
                            if (j > i)
                                break;

                            // The entry at row j of column i adds a*alpha*x[i] into y[j].
                            y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[i])));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // With a unit diagonal, a stored diagonal value is never used.
                            if (j >= i)
                                break;

                            y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[i]));
                        }

                        // This adds the implied diagonal term alpha*x[i] for every column, even an
                        // empty one.
                        y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, x[i]));
                    }
                }
            }
            else
            {
                // Transposed form: entry (j, i) contributes a*alpha*x[j] to y[i].
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // The same stop at the first row below the diagonal.
                            if (j > i)
                                break;

                            y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[j]));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // The unit diagonal excludes any stored diagonal value here too.
                            if (j >= i)
                                break;

                            y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[j])));
                        }

                        // This adds the implied diagonal term after the strictly upper entries.
                        y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, x[i]));
                    }
                }
            }
        }

        /// <summary>
        /// Vector form of the lower-triangle product. Each column is scanned backwards so that rows
        /// above the diagonal end the loop.
        /// </summary>
        void MultiplyLower(
            TransposeOperation transA,
            int m,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> x,
            T beta,
            ArraySlice<T> y)
        {
            // Unlike the other vector helpers, this one has no zero-alpha return of its own. It
            // relies on callers having returned earlier when alpha is zero.
            ScaleByBeta(m, beta, y);

            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // In the backward scan, the first row above the diagonal ends the
                            // lower part of column i.
                            if (j < i)
                                break;

                            // The entry at row j of column i adds a*alpha*x[i] into y[j].
                            y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[i])));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // The stop at j equal to i excludes a stored diagonal entry, because
                            // the unit value is added below.
                            if (j <= i)
                                break;

                            y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[i]));
                        }

                        // This adds the implicit diagonal term alpha*x[i].
                        y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, x[i]));
                    }
                }
            }
            else
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        // Transposed lower form, also scanned backwards.
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // Rows above the diagonal are ignored.
                            if (j < i)
                                break;

                            // Entry (j, i) adds a*alpha*x[j] into y[i].
                            y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[j]));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // A stored diagonal entry is skipped under a unit diagonal.
                            if (j <= i)
                                break;

                            y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[j])));
                        }

                        // This adds the implied diagonal term once per i.
                        y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, x[i]));
                    }
                }
            }
        }

        /// <summary>
        /// Vector symmetric product from upper storage. Off-diagonal entries update both y[j] and
        /// y[i]. Diagonal entries update y[i] once.
        /// </summary>
        void MultiplySymmetricUpper(
            int m,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> x,
            T beta,
            ArraySlice<T> y)
        {
            // Beta scaling comes first so that both mirrored updates simply accumulate into y.
            ScaleByBeta(m, beta, y);

            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // Entries below the diagonal are not part of the stored upper triangle.
                        if (j > i)
                            break;

                        // Direct term: y[j] += a*alpha*x[i].
                        y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[i]));

                        // Mirror term, only when j < i. For j equal to i, this would double the
                        // diagonal contribution.
                        if (j < i)
                            y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[j]));
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // The unit diagonal excludes any stored diagonal value.
                        if (j >= i)
                            break;

                        // The stored value and its mirror are applied with the same coefficient.
                        y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[j])));
                        y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[i])));
                    }

                    // This adds the implicit diagonal term alpha*x[i].
                    y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, x[i]));
                }
            }
        }

        /// <summary>
        /// Vector symmetric product from lower storage, scanned backwards per column.
        /// </summary>
        void MultiplySymmetricLower(
            int m,
            int k,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> x,
            T beta,
            ArraySlice<T> y)
        {
            // Beta is applied before accumulating.
            ScaleByBeta(m, beta, y);

            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // Rows above the diagonal end the backward scan.
                        if (j < i)
                            break;

                        // Direct term for the entry at row j of column i.
                        y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[i]));

                        // Mirror term only off the diagonal, so a diagonal entry counts once.
                        if (j > i)
                            y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(Operations<T>.Multiply(a[jptr], alpha), x[j]));
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // Under a unit diagonal, a stored diagonal entry stops the scan together
                        // with the upper rows.
                        if (j <= i)
                            break;

                        // Both the stored position and its mirror are added.
                        y[j] = Operations<T>.Add(y[j], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[i])));
                        y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(a[jptr], Operations<T>.Multiply(alpha, x[j])));
                    }

                    // This adds the implicit unit diagonal term.
                    y[i] = Operations<T>.Add(y[i], Operations<T>.Multiply(alpha, x[i]));
                }
            }
        }

        /// <summary>Solves a triangular system <i>Ax</i> = <i>b</i> for a matrix <i>A</i> and
        /// <i>n</i>-vector <i>b</i>.</summary>
        /// <param name="transA">A transposition operation applied to A. Use <b>TransposeOperation.None</b> for A, 
        /// <b>TransposeOperation.Transpose</b> for the transpose of A.</param>
        /// <param name="m">Specifies the number of rows of the matrices <i>A</i> and <i>C</i>.
        /// <i>m</i> must be greater than or equal to 0.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>b</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.
        /// <para>The possible values are:</para>
        /// <list type="table">
        /// <listheader><term>Value</term>
        ///     <description>Meaning</description></listheader>
        /// <item><term><b>MatrixStructure.General</b></term>
        ///     <description>No special structure is stored.</description></item>
        /// <item><term><b>MatrixStructure.Symmetric</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be equal to the first one,
        ///     with permuted indices.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Hermitian</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be the matrix conjugate.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.UpperTriangular</b></term>
        ///     <description>The matrix is assumed to be upper triangular and
        ///     the lower triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.LowerTriangular</b></term>
        ///     <description>The matrix is assumed to be lower triangular and
        ///     the upper triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Diagonal</b></term>
        ///     <description>The matrix is assumed to be diagonal and
        ///     only the diagonal is stored.</description></item>
        /// </list>
        /// </param>
        /// <param name="storageTriangle">Specifies the storage mode of the triangle specified by <paramref name="structure"/>.
        /// The possible values are:
        /// <list type="table">
        /// <listheader><term>Value</term>
        ///     <description>Meaning</description></listheader>
        /// <item><term><b>MatrixTriangle.Lower</b></term>
        ///     <description>Only the lower triangle of the matrix is stored.</description></item>
        /// <item><term><b>MatrixTriangle.Upper</b></term>
        ///     <description>Only the upper triangle of the matrix is stored.</description></item>
        /// </list>
        /// </param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>. 
        /// Specify <see cref="MatrixDiagonal.NonUnitDiagonal"/> if the squared matrix
        /// passed to BLAS functions is non-unit (that is, has a nontrivial diagonal) or 
        /// <see cref="MatrixDiagonal.UnitDiagonal"/> if the squared matrix passed to BLAS functions is unit
        /// (that is, the diagonal consists of ones).
        /// </param>
        /// <param name="a">Contains the triangular matrix <i>A</i>.</param>
        /// <param name="x">An array of length <paramref name="m"/> containing the input vector <i>x</i>
        /// (the right-hand side of the equation).</param>
        /// <param name="y">An array of length <paramref name="m"/> containing the output vector <i>y</i>.</param>
        public override void TriangularSolve(
            TransposeOperation transA,
            int m,
            T alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> x,
            ArraySlice<T> y)
        {

            // With a core provider set, it solves the system directly from x into y, and none of
            // the managed copying below happens.
            if (!object.ReferenceEquals(this.coreOperations, null))
                this.coreOperations.TriangularSolve(transA, m, alpha, 
                    structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, x, y);
            else
            {
                // Fetched only for the copy of x into y. The solve itself is done by the routines
                // below.
                ILinearAlgebraOperations<T> implementation = CoreImplementations<T>.LinearAlgebra;

                // First store y = x if x and y are different and copy y = x if x != y and y is a slice.
                // The reason why we use y = x is that we can then operate on y.
                if (!object.ReferenceEquals(x, y) || x.Offset != y.Offset || x.Stride != y.Stride)
                    implementation.Copy(m, x, y);

                // A zero offset and unit stride mean element i of y is Values[i]. Only then may
                // the routines that index y.Values directly be used. Any other layout goes through
                // the slice-indexed routines.
                if (y.Offset == 0 && y.Stride == 1)
                {
                    // Upper storage keeps its slice-based routine even on this fast path.
                    if (storageTriangle == MatrixTriangle.Upper)
                        SolveUpperContiguous(transA, m, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, y);
                    else
                    {
                        // Conjugate is solved like None. The stored values are not conjugated.
                        if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
                        {
                            // These lower solvers index the raw array, so they depend on the
                            // offset and stride checked above.
                            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                                SolveLowerNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                            else
                                SolveLowerUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                        }
                        else
                        {
                            // The transposed lower solvers run from the last unknown to the first.
                            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                                SolveLowerTransposedNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                            else
                                SolveLowerTransposedUnit(m, a, aRows, aPointerB, aPointerE, y.Values);

                        }
                    }
                }
                else
                {
                    // Strided or offset output is solved through slice indexing, one element at a
                    // time.
                    if (storageTriangle == MatrixTriangle.Upper)
                        SolveUpper(transA, m, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, y);
                    else
                        SolveLower(transA, m, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, y);
                }
            }

        }

        /// <summary>
        /// Solves an upper-triangular system in place in y. The diagonal of column i is taken to be
        /// its last stored entry, at aPointerE[i] - 1. Each column therefore needs its diagonal
        /// stored last and must not be empty. The alpha argument is not used.
        /// </summary>
        void SolveUpper(
            TransposeOperation transA,
            int m,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> y)
        {
            // Untransposed: backward substitution over the columns from last to first. Each solved
            // y[i] is then removed from the rows above it.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int i = m - 1; i >= 0; i--)
                {
                    // y[i] is final once every later column has been processed, which the
                    // descending order ensures.
                    T yi = y[i];
                    // This points at the last entry of the column, expected to hold the diagonal.
                    int kk = aPointerE[i] - 1;

                    // Only a non-unit diagonal divides. With a unit diagonal, the last entry is
                    // still passed over by the loop below.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        y[i] = yi = Operations<T>.Divide(yi, a[kk]);

                    // The pre-decrement visits every entry before the last one, from the end
                    // towards aPointerB[i]. For a column holding entries at 4, 5 and 6, the loop
                    // visits 5, then 4.
                    while (kk > aPointerB[i])
                    {
                        int j = aRows[--kk];

                        // This subtracts the solved unknown's contribution from the row j it
                        // touches above the diagonal.
                        y[j] = Operations<T>.Subtract(y[j], Operations<T>.Multiply(yi, a[kk]));
                    }
                }
            }
            else
            {
                // Transposed: forward substitution. Column i of A is row i of the transpose, so
                // y[i] is formed as a dot product with the already-solved y[j], j < i.
                for (int i = 0; i < m; i++)
                {
                    T yi = y[i];
                    
                    // Solve row of L'
                    int tt;
                    // tt keeps the position of the diagonal entry for the division after the loop.
                    int kk = tt = aPointerE[i] - 1;

                    // The loop reads every entry before the diagonal. Those rows are all smaller
                    // than i, so their y values are already final.
                    while (kk > aPointerB[i])
                    {
                        int j = aRows[--kk];

                        yi = Operations<T>.Subtract(yi, Operations<T>.Multiply(y[j], a[kk]));
                    }


                    // Division happens after all other terms have been subtracted, matching row i
                    // of the transposed system.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        yi = Operations<T>.Divide(yi, a[tt]);

                    y[i] = yi;
                }
            }
        }

        /// <summary>
        /// Solves a lower-triangular system in place in y. The diagonal of column i is taken to be
        /// its first stored entry, at aPointerB[i]. The alpha argument is not used.
        /// </summary>
        void SolveLower(
            TransposeOperation transA,
            int m,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> y)
        {
            // Untransposed: forward substitution, columns in ascending order.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int i = 0; i < m; i++)
                {
                    T yi = y[i];
                    // kk starts at the first entry of column i, expected to be the diagonal.
                    int kk = aPointerB[i];
                    

                    // Under a non-unit diagonal, dividing also steps kk past the diagonal. Under a
                    // unit diagonal, kk is not advanced, so the loop below starts from the first
                    // stored entry.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        y[i] = yi = Operations<T>.Divide(yi, a[kk++]);

                    // Every remaining entry of the column pushes the solved y[i] into a later row.
                    while (kk < aPointerE[i])
                    {
                        int j = aRows[kk];

                        y[j] = Operations<T>.Subtract(y[j], Operations<T>.Multiply(yi, a[kk]));
                        kk++;
                    }
                }
            }
            else
            {
                // akk is declared outside the loop. It is only read under a non-unit diagonal,
                // where it is set on every pass.
                T akk = Operations<T>.Zero;

                // Transposed: backward substitution, because row i of the transpose refers to
                // later unknowns, which must already be solved.
                for (int i = m - 1; i >= 0; i--)
                {
                    T yi = y[i];
                    // tt starts at the first entry of column i, which is the diagonal under
                    // non-unit storage.
                    int tt = aPointerB[i];
                    
                    // Solve column of L'
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        akk = a[tt++];

                    // kk starts just after the diagonal under non-unit storage, and at the column
                    // start otherwise.
                    int kk = tt;

                    while (kk < aPointerE[i])
                    {
                        int j = aRows[kk];

                        // y[j] for rows j after i has already been solved, thanks to the
                        // descending loop.
                        yi = Operations<T>.Subtract(yi, Operations<T>.Multiply(y[j], a[kk]));
                        kk++;
                    }


                    // The diagonal division comes last, after the off-diagonal terms have been
                    // removed.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        yi = Operations<T>.Divide(yi, akk);

                    y[i] = yi;
                }
            }
        }

        /// <summary>
        /// Upper solve used on the contiguous path. It reads and writes y through the slice, like
        /// SolveUpper, but stops at an explicit end index and skips zero right-hand sides in the
        /// untransposed form. The alpha argument is not used.
        /// </summary>
        void SolveUpperContiguous(
            TransposeOperation transA,
            int m,
            T alpha,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<T> y)
        {
            // Untransposed: backward substitution, last column first.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int i = m - 1; i >= 0; i--)
                {
                    // tt and j0 start one past the last entry. Under a non-unit diagonal, j0 is
                    // decremented onto the diagonal, which removes it from the loop range.
                    int tt = aPointerE[i];
                    int j0 = tt;
                    T yi = y[i];

                    // A zero y[i] stays zero after division and subtracts nothing from other rows,
                    // so the whole column can be skipped without changing the result.
                    if (Operations<T>.IsZero(yi))
                        continue;

                    // The pre-decrement both selects the diagonal and shortens the range scanned
                    // below.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        y[i] = yi = Operations<T>.Divide(y[i], a[--j0]);

                    // With a unit diagonal, j0 stays at aPointerE[i], so every stored entry of the
                    // column is applied, including any stored in the last position.
                    int kk = aPointerB[i];
                    int k0 = kk;

                    // The entries are applied in ascending storage order. Each one touches a
                    // distinct row only if the column has no duplicate row indexes.
                    while (k0 < j0)
                    {
                        int j = aRows[k0];

                        y[j] = Operations<T>.Subtract(y[j], Operations<T>.Multiply(yi, a[k0]));
                        k0++;
                    }
                }
            }
            else
            {
                // Transposed: forward substitution as in SolveUpper. The diagonal is expected at
                // the last position, aPointerE[i] - 1.
                for (int i = 0; i < m; i++)
                {
                    T yi = y[i];
                    // j0 marks the diagonal position. The loop below stops before it for both
                    // diagonal kinds.
                    int tt = aPointerE[i] - 1;
                    int j0 = tt;

                    int kk = aPointerB[i];
                    int k0 = kk;

                    // Only the entries before the diagonal position are subtracted. Their rows are
                    // all smaller than i and already solved.
                    while (k0 < j0)
                    {
                        int j = aRows[k0];

                        yi = Operations<T>.Subtract(yi, Operations<T>.Multiply(y[j], a[k0]));
                        k0++;
                    }

                    // The divisor is read only for a non-unit diagonal. With a unit diagonal, the
                    // entry at j0 is left unused.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        yi = Operations<T>.Divide(yi, a[j0]);

                    y[i] = yi;
                }
            }
        }

        /// <summary>
        /// Forward substitution for lower storage on the raw array. The diagonal is expected first
        /// in each column and must be non-zero, because every column with a non-zero y[i] divides
        /// by it.
        /// </summary>
        void SolveLowerNonUnit(
            int m,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            T[] y)
        {
            // Columns in ascending order, so y[i] is final before it is used.
            for (int i = 0; i < m; i++)
            {
                T yi = y[i];

                // A zero unknown stays zero after division and contributes nothing to later rows.
                // Skipping it also means its column is never read.
                if (Operations<T>.IsZero(yi))
                    continue;

                int ie = aPointerE[i];
                int ii = aPointerB[i];
                // The post-increment moves ii past the diagonal, so the loop starts at the first
                // strictly lower entry.
                T akk = a[ii++];

                // y[i] is stored before the loop, because later rows depend on the solved value,
                // not the right-hand side.
                y[i] = yi = Operations<T>.Divide(yi, akk);

                // Each entry below the diagonal removes y[i] times the matrix value from the row
                // it names.
                for (int jptr = ii; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    y[j] = Operations<T>.Subtract(y[j], Operations<T>.Multiply(yi, a[jptr]));
                }
            }
        }

        /// <summary>
        /// Forward substitution for lower storage with an implicit unit diagonal. Every stored
        /// entry of the column, from aPointerB[i], is applied as an off-diagonal term. This solver
        /// therefore expects no diagonal to be stored in the column.
        /// </summary>
        void SolveLowerUnit(
            int m,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            T[] y)
        {
            for (int i = 0; i < m; i++)
            {
                T yi = y[i];

                // With a unit diagonal, a zero unknown changes nothing, so the column is skipped.
                if (Operations<T>.IsZero(yi))
                    continue;

                int ie = aPointerE[i];

                // The loop starts at aPointerB[i] rather than one past it, which is the difference
                // from the non-unit version.
                for (int jptr = aPointerB[i]; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    y[j] = Operations<T>.Subtract(y[j], Operations<T>.Multiply(yi, a[jptr]));
                }
            }
        }

        /// <summary>
        /// Backward substitution for the transposed lower system on the raw array. The diagonal is
        /// expected first in each column.
        /// </summary>
        void SolveLowerTransposedNonUnit(
            int m,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            T[] y)
        {
            // Last unknown first, because row i of the transpose refers to later unknowns.
            for (int i = m - 1; i >= 0; i--)
            {
                T yi = y[i];
                
                int ib = aPointerB[i];
                // This reads the diagonal value from the first entry of the column. An empty
                // column would make this read an entry belonging to another column.
                T akk = a[ib];
                int ie = aPointerE[i];

                // The loop starts one past the diagonal, so only strictly lower entries are
                // subtracted.
                for (int jptr = ib + 1; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    yi = Operations<T>.Subtract(yi, Operations<T>.Multiply(y[j], a[jptr]));
                }

                // Division by the diagonal finishes unknown i. A zero diagonal value gives
                // whatever Divide returns for zero.
                y[i] = Operations<T>.Divide(yi, akk);

            }
        }

        /// <summary>
        /// Backward substitution for the transposed lower system with an implicit unit diagonal.
        /// Every stored entry is treated as off-diagonal, the same convention as SolveLowerUnit.
        /// </summary>
        void SolveLowerTransposedUnit(
            int m,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            T[] y)
        {
            for (int i = m - 1; i >= 0; i--)
            {
                T yi = y[i];

                int ib = aPointerB[i];
                int ie = aPointerE[i];

                // All entries from aPointerB[i] are used. A stored diagonal value would therefore
                // be subtracted as though it were an off-diagonal term.
                for (int jptr = ib; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    yi = Operations<T>.Subtract(yi, Operations<T>.Multiply(y[j], a[jptr]));
                }

                // No division is needed, because the diagonal is taken to be one.
                y[i] = yi;
            }
        }

        /// <summary>Computes <i>C</i> := &#945;<i>B</i> + &#946;<i>C</i> when n is 1, 
        /// and <i>C</i> := &#945;<i>BA</i> + &#946;<i>C</i> when n is not 1, 
        /// where <i>C</i> and <i>B</i> are matrices and <i>&#945;</i> and <i>&#946;</i>
        /// are scalars.</summary>
        /// <param name="transA">A transposition operation applied to A. Use <b>TransposeOperation.None</b> for A, 
        /// <b>TransposeOperation.Transpose</b> for the transpose of A.</param>
        /// <param name="m">Specifies the number of rows of the matrices <i>A</i> and <i>C</i>.
        /// <i>m</i> must be greater than or equal to 0.</param>
        /// <param name="n">Specifies the number of columns of <i>C</i> and <i>B</i>.
        /// <i>n</i> must be greater than or equal to 0.</param>
        /// <param name="k">Specifies the order of the "virtual matrix" <i>A</i>.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>A</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.
        /// <para>The possible values are:</para>
        /// <list type="table">
        /// <listheader><term>Value</term>
        ///     <description>Meaning</description></listheader>
        /// <item><term><b>MatrixStructure.General</b></term>
        ///     <description>No special structure is stored.</description></item>
        /// <item><term><b>MatrixStructure.Symmetric</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be equal to the first one,
        ///     with permuted indices.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Hermitian</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be the matrix conjugate.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.UpperTriangular</b></term>
        ///     <description>The matrix is assumed to be upper triangular and
        ///     the lower triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.LowerTriangular</b></term>
        ///     <description>The matrix is assumed to be lower triangular and
        ///     the upper triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Diagonal</b></term>
        ///     <description>The matrix is assumed to be diagonal and
        ///     only the diagonal is stored.</description></item>
        /// </list>
        /// </param>
        /// <param name="storageTriangle">The triangle of <i>A</i> in which the data is stored. Can be
        /// <see cref="MatrixTriangle.Upper"/> for the upper triangle or 
        /// <see cref="MatrixTriangle.Lower"/> for the lower triangle.
        /// <note>If <paramref name="structure"/> is <b>FullStorage</b>, 
        /// the value of <paramref name="storageTriangle"/> is ignored, and all
        /// of the matrix is assumed to contain data. Specifically, the matrix
        /// is assumed to be square, and the value of <paramref name="m"/> is ignored.</note>
        /// </param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>. 
        /// Specify <see cref="MatrixDiagonal.NonUnitDiagonal"/> if the squared matrix
        /// passed to BLAS functions is non-unit (that is, has a nontrivial diagonal) or 
        /// <see cref="MatrixDiagonal.UnitDiagonal"/> if the squared matrix passed to BLAS functions is unit
        /// (that is, the diagonal consists of ones).
        /// </param>
        /// <param name="a">The non-zero values of matrix <i>A</i>.</param>
        /// <param name="aRows">The row indexes of matrix <i>A</i>.</param>
        /// <param name="aPointerB">The indexes into <paramref name="a"/> where each row begins.</param>
        /// <param name="aPointerE">The indexes into <paramref name="a"/> where each row ends (one past the last index)</param>
        /// <param name="b">Contains the matrix <i>B</i>.</param>
        /// <param name="beta">A scalar value used as a constant factor for <i>B</i>.</param>
        /// <param name="c">Contains the matrix <i>C</i>. On exit, holds the updated 
        /// matrix <i>C</i>.</param>
        public override void MultiplyAndAddInPlace(
            TransposeOperation transA,
            int m,
            int n,
            int k,
            Complex<T> alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Complex<T> beta,
            Array2D<Complex<T>> c)
        {
            // Complex counterpart of the real matrix overload: the same early return when m or n
            // is zero, or when alpha is zero and beta is one.
            if (m == 0 || n == 0 || (Operations<Complex<T>>.IsZero(alpha) && Operations<Complex<T>>.IsOne(beta)))
                return;

            // When no core provider is set, the call is routed to the complex
            // MultiplyAndAddInPlaceCore overload, chosen by overload resolution on the Complex<T>
            // arguments.
            if (!object.ReferenceEquals(this.coreOperations, null))
                this.coreOperations.MultiplyAndAddInPlace(transA, m, n, k, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, b, beta, c);
            else
                GenericSparseLinearAlgebraOperations<T>.MultiplyAndAddInPlaceCore(transA,
                    m, n, k, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, b, beta, c);
        }
        
        /// <summary>
        /// Complex version of the shared matrix product path. It has the same compressed-column
        /// layout and the same order of steps: validate, scale C by beta, then add the alpha terms.
        /// </summary>
        internal static void MultiplyAndAddInPlaceCore(
            TransposeOperation transA,
            int m,
            int n,
            int k,
            Complex<T> alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Complex<T> beta,
            Array2D<Complex<T>> c)
        {

            // Validity checking
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            // All null checks finish before C is modified.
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

            // The complex dense provider performs every row and column update below.
            ILinearAlgebraOperations<Complex<T>> implementation = CoreImplementations<Complex<T>>.LinearAlgebra;

            // As in the real version, the number of rows scaled is m for A and k for its
            // transpose.
            int bDimension = (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate ? m : k);

            // C is scaled by beta here, once. The helpers add only the alpha terms.
            for (int j = 0; j < n; j++)
            {
                implementation.MultiplyInPlace(bDimension, beta, c.Column(j));
            }

            // The zero-alpha return must stay after the beta scaling, or C would keep its old
            // values.
            if (Operations<Complex<T>>.IsZero(alpha))
                return;

            // The structure dispatch mirrors the real overload. Unlisted values throw after C has
            // been scaled.
            switch (structure)
            {
                case MatrixStructure.General:
                    // The general product ignores storageTriangle and matrixDiagonal.
                    MultiplyGeneral(transA, m, n, k, alpha, a, aRows, aPointerB, aPointerE, b, beta, c);
                    break;
                case MatrixStructure.Diagonal:
                    // Only min(m, k) diagonal positions exist in an m by k matrix.
                    int dimension = Math.Min(m, k);

                    // With a unit diagonal, alpha times B is added column by column, and a is not
                    // read.
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                    {
                        for (int j = 0; j < n; j++)
                        {
                            implementation.MultiplyAndAddInPlace(dimension, alpha, b.Column(j), c.Column(j));
                        }
                    }
                    else
                    {
                        // Each diagonal value is searched for in its own column. A missing one
                        // contributes nothing.
                        for (int i = 0; i < dimension; i++)
                        {
                            int iptr;
                            // The search covers the entries of column i only.
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[i], aPointerE[i] - aPointerB[i], i, out iptr))
                                implementation.MultiplyAndAddInPlace(n, alpha* a[iptr], b.Row(i), c.Row(i));
                        }
                    }
                    break;
                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    // Symmetric and Hermitian share one path. Mirrored entries reuse the same
                    // stored value.
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplySymmetricUpper(m, n, k, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplySymmetricLower(m, n, k, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, b, beta, c);
                    break;
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    // The storage triangle picks the triangular helper, whichever of the two
                    // triangular structures was given.
                    if (storageTriangle == MatrixTriangle.Upper)
                        MultiplyUpper(transA, m, n, k, alpha, matrixDiagonal, a,
                            aRows, aPointerB, aPointerE, b, beta, c);
                    else
                        MultiplyLower(transA, m, n, k, alpha, matrixDiagonal, a,
                            aRows, aPointerB, aPointerE, b, beta, c);
                    break;
                default:
                    throw new NotSupportedException();
            }

        }

        /// <summary>
        /// Complex general product: one length-n row update per stored entry.
        /// </summary>
        static void MultiplyGeneral(TransposeOperation transA,
            int m,
            int n,
            int k,
            Complex<T> alpha,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Complex<T> beta,
            Array2D<Complex<T>> c)
        {
            ILinearAlgebraOperations<Complex<T>> implementation = CoreImplementations<Complex<T>>.LinearAlgebra;

            // Conjugate is routed with None, and a[jptr] is used as stored.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // The entry at row j of column i adds alpha times row i of B into row j of
                        // C.
                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // Transposed: row j of B goes into row i of C, so C is indexed by column
                        // number.
                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                    }
                }

            }
        }

        /// <summary>
        /// Complex upper-triangle product, relying on ascending row indexes within each column.
        /// </summary>
        static void MultiplyUpper(TransposeOperation transA,
            int m,
            int n,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Complex<T> beta,
            Array2D<Complex<T>> c)
        {
            // All updates use the complex dense provider.
            ILinearAlgebraOperations<Complex<T>> implementation = CoreImplementations<Complex<T>>.LinearAlgebra;

            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // Rows below the diagonal end the scan of column i.
                            if (j > i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // Under a unit diagonal, a stored diagonal value is excluded.
                            if (j >= i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));
                        }

                        // This adds the implied diagonal: alpha times row i of B into row i of C.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }
            }
            else
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // Transposed form with the same upper-triangle cut-off.
                            if (j > i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // A stored diagonal value is skipped under a unit diagonal.
                            if (j >= i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                        }

                        // This adds the implicit unit diagonal term.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }

            }
        }

        /// <summary>
        /// Complex lower-triangle product, scanning each column from its last entry backwards.
        /// </summary>
        static void MultiplyLower(TransposeOperation transA,
            int m,
            int n,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Complex<T> beta,
            Array2D<Complex<T>> c)
        {
            // All updates use the complex dense provider.
            ILinearAlgebraOperations<Complex<T>> implementation = CoreImplementations<Complex<T>>.LinearAlgebra;


            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // Rows above the diagonal end the backward scan.
                            if (j < i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // The stop at j equal to i keeps a stored diagonal out under a unit
                            // diagonal.
                            if (j <= i)
                                break;
                            
                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));
                        }
                        
                        // This adds the implied unit diagonal.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }
            }
            else
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // Transposed lower form, also scanned backwards.
                            if (j < i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // A stored diagonal entry is excluded under a unit diagonal.
                            if (j <= i)
                                break;

                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                        }

                        // This adds the implicit diagonal term.
                        implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                    }
                }

            }
        }

        /// <summary>
        /// Complex symmetric product from upper storage. Off-diagonal entries are applied at both
        /// positions with the same value, not conjugated.
        /// </summary>
        static void MultiplySymmetricUpper(int m,
            int n,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Complex<T> beta,
            Array2D<Complex<T>> c)
        {
            // All updates use the complex dense provider.
            ILinearAlgebraOperations<Complex<T>> implementation = CoreImplementations<Complex<T>>.LinearAlgebra;

            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // Only rows up to the diagonal belong to the stored upper triangle.
                        if (j > i)
                            break;

                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));

                        // The mirror is applied only off the diagonal, so diagonal entries are
                        // counted once.
                        if (j < i)
                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // Under a unit diagonal, a stored diagonal value is never used.
                        if (j >= i)
                            break;

                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));
                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                    }

                    // This adds the implied unit diagonal once per row.
                    implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                }
            }
        }

        /// <summary>
        /// Complex symmetric product from lower storage, scanned backwards per column.
        /// </summary>
        static void MultiplySymmetricLower(int m,
            int n,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Complex<T> beta,
            Array2D<Complex<T>> c)
        {
            // All updates use the complex dense provider.
            ILinearAlgebraOperations<Complex<T>> implementation = CoreImplementations<Complex<T>>.LinearAlgebra;

            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // Rows above the diagonal end the scan.
                        if (j < i)
                            break;

                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));

                        // The mirror is applied only for strictly lower entries.
                        if (j > i)
                            implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // Under a unit diagonal, the diagonal entry ends the scan too.
                        if (j <= i)
                            break;

                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(i), c.Row(j));
                        implementation.MultiplyAndAddInPlace(n, a[jptr] * alpha, b.Row(j), c.Row(i));
                    }

                    // This adds the implicit unit diagonal term.
                    implementation.MultiplyAndAddInPlace(n, alpha, b.Row(i), c.Row(i));
                }
            }
        }

        /// <summary>Solves a triangular system for each of the <paramref name="n"/> columns
        /// of <paramref name="b"/>, storing the solutions in the columns of <paramref name="c"/>.</summary>
        /// <param name="transA">A transposition operation applied to A.</param>
        /// <param name="m">The order of the matrix <i>A</i>.</param>
        /// <param name="n">The number of right-hand sides.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>b</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.</param>
        /// <param name="storageTriangle">The triangle of <i>A</i> in which the data is stored.</param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>.</param>
        /// <param name="a">Contains the triangular matrix <i>A</i>.</param>
        /// <param name="aRows">The row indexes of matrix <i>A</i>.</param>
        /// <param name="aPointerB">The indexes into <paramref name="a"/> where each row begins.</param>
        /// <param name="aPointerE">The indexes into <paramref name="a"/> where each row ends (one past the last index)</param>
        /// <param name="b">Contains the right-hand sides.</param>
        /// <param name="c">On exit, contains the solutions.</param>
        public override void TriangularSolve(
            TransposeOperation transA,
            int m,
            int n,
            Complex<T> alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<Complex<T>> b,
            Array2D<Complex<T>> c)
        {
            // Each right-hand side is solved independently through the vector overload, so the
            // provider dispatch and copy rules of that overload apply to every column. When n is
            // zero, nothing is done.
            for (int j = 0; j < n; j++)
                TriangularSolve(transA, m, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, b.Column(j), c.Column(j));
        }

        /// <summary>Solves a triangular system for each of the <paramref name="n"/> columns
        /// of <paramref name="b"/>, storing the solutions in the columns of <paramref name="c"/>.</summary>
        /// <param name="transA">A transposition operation applied to A.</param>
        /// <param name="m">The order of the matrix <i>A</i>.</param>
        /// <param name="n">The number of right-hand sides.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>b</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.</param>
        /// <param name="storageTriangle">The triangle of <i>A</i> in which the data is stored.</param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>.</param>
        /// <param name="a">Contains the triangular matrix <i>A</i>.</param>
        /// <param name="aRows">The row indexes of matrix <i>A</i>.</param>
        /// <param name="aPointerB">The indexes into <paramref name="a"/> where each row begins.</param>
        /// <param name="aPointerE">The indexes into <paramref name="a"/> where each row ends (one past the last index)</param>
        /// <param name="b">Contains the right-hand sides.</param>
        /// <param name="c">On exit, contains the solutions.</param>
        public override void TriangularSolve(
            TransposeOperation transA,
            int m,
            int n,
            T alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            T[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Array2D<T> b,
            Array2D<T> c)
        {
            // Real counterpart: each column of b is solved into the matching column of c by the
            // vector overload.
            for (int j = 0; j < n; j++)
                TriangularSolve(transA, m, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, b.Column(j), c.Column(j));
        }

        /// <summary>Computes <i>y</i> := &#945;<i>Ax</i> + &#946;<i>y</i>, where <i>A</i> is a sparse matrix,
        /// <i>x</i> and <i>y</i> are vectors and <i>&#945;</i> and <i>&#946;</i> are scalars.</summary>
        /// <param name="transA">A transposition operation applied to A.</param>
        /// <param name="m">The length of the vector <i>y</i>.</param>
        /// <param name="k">The number of compressed columns of <i>A</i>.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>A</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.</param>
        /// <param name="storageTriangle">The triangle of <i>A</i> in which the data is stored.</param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>.</param>
        /// <param name="a">The non-zero values of matrix <i>A</i>.</param>
        /// <param name="aRows">The row indexes of matrix <i>A</i>.</param>
        /// <param name="aPointerB">The indexes into <paramref name="a"/> where each row begins.</param>
        /// <param name="aPointerE">The indexes into <paramref name="a"/> where each row ends (one past the last index)</param>
        /// <param name="x">Contains the vector <i>x</i>.</param>
        /// <param name="beta">A scalar value used as a constant factor for <i>y</i>.</param>
        /// <param name="y">Contains the vector <i>y</i>. On exit, holds the updated vector <i>y</i>.</param>
        public override void MultiplyAndAddInPlace(
            TransposeOperation transA,
            int m,
            int k,
            Complex<T> alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> x,
            Complex<T> beta,
            ArraySlice<Complex<T>> y)
        {
            // Validity checking
            if (object.ReferenceEquals(a, null))
                throw new ArgumentNullException("a");
            // The null checks run before the core provider is consulted.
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

            // A core provider, when set, performs the whole operation, including any size and
            // alpha handling.
            if (!object.ReferenceEquals(this.coreOperations, null))
            {
                this.coreOperations.MultiplyAndAddInPlace(transA, m, k, alpha, structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, x, beta, y);
                // This return keeps the managed path from running again.
                return;
            }

            // For zero sizes, y is returned without beta scaling.
            if (m == 0 || k == 0)
                return;

            // With alpha zero, only beta*y remains.
            if (alpha.IsZero)
            {
                ScaleByBeta(m, beta, y);
                return;
            }

            // The structure dispatch mirrors the real vector overload.
            switch (structure)
            {
                case MatrixStructure.General:
                    // The general helper handles the beta scaling itself, in a different way for
                    // each transposition.
                    this.MultiplyGeneral(transA, m, k, alpha, a, aRows, aPointerB, aPointerE, x, beta, y);
                    break;
                case MatrixStructure.Diagonal:
                    // The complex diagonal case scales y inline, one element at a time, over the
                    // first min(m, k) elements, the length of the diagonal. The rest of y, m
                    // elements in all or k when A is transposed, is only scaled.
                    for (int i = Math.Min(m, k); i < (transA.IsTransposed() ? k : m); i++)
                        y[i] = beta * y[i];
                    if (matrixDiagonal == MatrixDiagonal.UnitDiagonal)
                    {
                        // Unit diagonal: y[i] = beta*y[i] + alpha*x[i] in a single pass.
                        for (int i = 0; i < Math.Min(m, k); i++)
                            y[i] = beta * y[i] + alpha * x[i];
                    }
                    else
                    {
                        // For a non-unit diagonal, every y[i] is scaled first. The diagonal term
                        // is added only when column i stores row i.
                        for (int i = 0; i < Math.Min(m, k); i++)
                        {
                            // Here beta is multiplied in, even when it is zero. This differs from
                            // ScaleByBeta, which stores zeros.
                            y[i] = beta * y[i];
                            int iptr;
                            // The search covers the entries of column i only.
                            if (ArrayHelpers.BinarySearch(aRows, aPointerB[i], aPointerE[i] - aPointerB[i], i, out iptr))
                                y[i] += alpha * a[iptr] * x[i];
                        }
                    }
                    break;
                case MatrixStructure.Symmetric:
                case MatrixStructure.Hermitian:
                    // Symmetric and Hermitian share the same helpers.
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplySymmetricUpper(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplySymmetricLower(m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    break;
                case MatrixStructure.UpperTriangular:
                case MatrixStructure.LowerTriangular:
                    // The storage triangle selects the helper.
                    if (storageTriangle == MatrixTriangle.Upper)
                        this.MultiplyUpper(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    else
                        this.MultiplyLower(transA, m, k, alpha, matrixDiagonal, a, aRows, aPointerB, aPointerE, x, beta, y);
                    break;
                default:
                    throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Complex beta scaling: a zero beta writes zeros instead of multiplying, so non-finite
        /// parts already in y do not survive. A beta of one leaves y untouched.
        /// </summary>
        static void ScaleByBeta(int length, Complex<T> beta, ArraySlice<Complex<T>> y)
        {
            if (beta.IsZero)
            {
                for (int i = 0; i < length; i++)
                    y[i] = Operations<Complex<T>>.Zero;
            }
            else if (!Operations<Complex<T>>.IsOne(beta))
            {
                for (int i = 0; i < length; i++)
                    y[i] = y[i] * beta;
            }
        }

        /// <summary>
        /// Complex general vector product. Unlike the real version, it applies beta separately in
        /// each transposition branch.
        /// </summary>
        void MultiplyGeneral(
            TransposeOperation transA,
            int m,
            int k,
            Complex<T> alpha,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> x,
            Complex<T> beta,
            ArraySlice<Complex<T>> y)
        {
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                // Untransposed: the first m elements are scaled by beta before the scatter.
                ScaleByBeta(m, beta, y);

                // This return after scaling leaves y = beta*y when alpha is zero.
                if (alpha.IsZero)
                    return;

                for (int i = 0; i < k; i++)
                {
                    // alpha*x[i] is formed once per column and reused for every entry of that
                    // column.
                    Complex<T> factor = alpha * x[i];

                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // The entry at row j of column i adds a*alpha*x[i] into y[j]. Repeated row
                        // indexes in a column simply accumulate.
                        y[j] = y[j] + a[jptr] * factor;
                    }
                }
            }
            else
            {
                // Transposed: y is indexed by column, so k elements are scaled here instead of m.
                if (alpha.IsZero)
                {
                    // For a zero alpha, the first k elements are only multiplied by beta.
                    for (int i = 0; i < k; i++)
                        y[i] = y[i] * beta;
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        // The sum restarts at zero for every column.
                        Complex<T> sum = Operations<Complex<T>>.Zero;

                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // This dot product of column i with x reads x at the listed row
                            // numbers.
                            sum += a[jptr] * x[j];
                        }

                        // Beta and alpha are applied together in one assignment, so y[i] is read
                        // once, before any update.
                        y[i] = beta * y[i] + alpha * sum;
                    }
                }
            }
        }

        /// <summary>
        /// Complex vector upper-triangle product, with ascending row indexes per column.
        /// </summary>
        void MultiplyUpper(
            TransposeOperation transA,
            int m,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> x,
            Complex<T> beta,
            ArraySlice<Complex<T>> y)
        {
            // Beta is applied to m elements first.
            ScaleByBeta(m, beta, y);

            // A zero alpha leaves y = beta*y.
            if (alpha.IsZero)
                return;

            // Conjugate follows the None path, without conjugating a.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // Rows below the diagonal end the scan.
                            if (j > i)
                                break;

                            // Direct term: y[j] += a*alpha*x[i].
                            y[j] = y[j] + a[jptr] * alpha * x[i];
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // Under a unit diagonal, a stored diagonal value is excluded.
                            if (j >= i)
                                break;

                            y[j] = y[j] + a[jptr] * alpha * x[i];
                        }

                        // This adds the implied diagonal term alpha*x[i].
                        y[i] = y[i] + alpha * x[i];
                    }
                }
            }
            else
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // Transposed form, with the same upper cut-off.
                            if (j > i)
                                break;

                            // Entry (j, i) adds a*alpha*x[j] to y[i].
                            y[i] = y[i] + a[jptr] * alpha * x[j];
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                        {
                            int j = aRows[jptr];

                            // The stored diagonal is skipped under a unit diagonal.
                            if (j >= i)
                                break;

                            y[i] = y[i] + a[jptr] * alpha * x[j];
                        }

                        // This adds the implicit diagonal term.
                        y[i] = y[i] + alpha * x[i];
                    }
                }
            }
        }

        /// <summary>
        /// Complex vector lower-triangle product, scanned backwards per column.
        /// </summary>
        void MultiplyLower(
            TransposeOperation transA,
            int m,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> x,
            Complex<T> beta,
            ArraySlice<Complex<T>> y)
        {
            // Beta is applied first. Unlike MultiplyUpper, there is no zero-alpha return here.
            ScaleByBeta(m, beta, y);

            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // Rows above the diagonal end the backward scan.
                            if (j < i)
                                break;

                            // The entry at row j of column i adds into y[j].
                            y[j] = y[j] + a[jptr] * alpha * x[i];
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // A stored diagonal is excluded under a unit diagonal.
                            if (j <= i)
                                break;

                            y[j] = y[j] + a[jptr] * alpha * x[i];
                        }

                        // This adds the implied diagonal term.
                        y[i] = y[i] + alpha * x[i];
                    }
                }
            }
            else
            {
                if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // Transposed lower form, with the same cut-off.
                            if (j < i)
                                break;

                            // Entry (j, i) adds into y[i].
                            y[i] = y[i] + a[jptr] * alpha * x[j];
                        }
                    }
                }
                else
                {
                    for (int i = 0; i < k; i++)
                    {
                        for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                        {
                            int j = aRows[jptr];

                            // The stored diagonal is excluded under a unit diagonal.
                            if (j <= i)
                                break;

                            y[i] = y[i] + a[jptr] * alpha * x[j];
                        }

                        // This adds the implicit diagonal term.
                        y[i] = y[i] + alpha * x[i];
                    }
                }
            }
        }

        /// <summary>
        /// Complex vector symmetric product from upper storage. Mirrored positions use the same
        /// stored value.
        /// </summary>
        void MultiplySymmetricUpper(
            int m,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> x,
            Complex<T> beta,
            ArraySlice<Complex<T>> y)
        {
            // Beta is applied before both mirrored updates accumulate.
            ScaleByBeta(m, beta, y);

            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // Rows below the diagonal are outside the stored triangle.
                        if (j > i)
                            break;

                        // Direct term for the entry at row j of column i.
                        y[j] = y[j] + a[jptr] * alpha * x[i];

                        // The mirror term runs only for j < i, so that the diagonal is counted
                        // once.
                        if (j < i)
                            y[i] += a[jptr] * alpha * x[j];
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerB[i]; jptr < aPointerE[i]; jptr++)
                    {
                        int j = aRows[jptr];

                        // Under a unit diagonal, a stored diagonal value is skipped.
                        if (j >= i)
                            break;

                        // The stored entry and its mirror both contribute, with equal
                        // coefficients.
                        y[i] = y[i] + a[jptr] * alpha * x[j];
                        y[j] = y[j] + a[jptr] * alpha * x[i];
                    }

                    // This adds the implied diagonal term alpha*x[i].
                    y[i] = y[i] + alpha * x[i];
                }
            }
        }

        /// <summary>
        /// Complex vector symmetric product from lower storage, scanned backwards per column.
        /// </summary>
        void MultiplySymmetricLower(
            int m,
            int k,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> x,
            Complex<T> beta,
            ArraySlice<Complex<T>> y)
        {
            // Beta is applied before accumulating.
            ScaleByBeta(m, beta, y);

            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // Rows above the diagonal end the scan.
                        if (j < i)
                            break;

                        // Direct term for the entry at row j of column i.
                        y[j] = y[j] + a[jptr] * alpha * x[i];

                        // The mirror is applied only for strictly lower entries.
                        if (j > i)
                            y[i] += a[jptr] * alpha * x[j];
                    }
                }
            }
            else
            {
                for (int i = 0; i < k; i++)
                {
                    for (int jptr = aPointerE[i] - 1; jptr >= aPointerB[i]; jptr--)
                    {
                        int j = aRows[jptr];

                        // The diagonal entry ends the scan under a unit diagonal.
                        if (j <= i)
                            break;

                        // Both positions receive the same contribution.
                        y[j] = y[j] + a[jptr] * alpha * x[i];
                        y[i] = y[i] + a[jptr] * alpha * x[j];
                    }

                    // This adds the implicit unit diagonal term.
                    y[i] = y[i] + alpha * x[i];
                }
            }
        }

        /// <summary>Solves a triangular system <i>Ax</i> = <i>b</i> for a matrix <i>A</i> and
        /// <i>n</i>-vector <i>b</i>.</summary>
        /// <param name="transA">A transposition operation applied to A. Use <b>TransposeOperation.None</b> for A, 
        /// <b>TransposeOperation.Transpose</b> for the transpose of A.</param>
        /// <param name="m">Specifies the number of rows of the matrices <i>A</i> and <i>C</i>.
        /// <i>m</i> must be greater than or equal to 0.</param>
        /// <param name="alpha">A scalar value used as a constant factor for <i>b</i>.</param>
        /// <param name="structure">Specifies the structure of <i>A</i>.
        /// <para>The possible values are:</para>
        /// <list type="table">
        /// <listheader><term>Value</term>
        ///     <description>Meaning</description></listheader>
        /// <item><term><b>MatrixStructure.General</b></term>
        ///     <description>No special structure is stored.</description></item>
        /// <item><term><b>MatrixStructure.Symmetric</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be equal to the first one,
        ///     with permuted indices.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Hermitian</b></term>
        ///     <description>Only one triangle of the matrix is stored;
        ///     the other triangle is assumed to be the matrix conjugate.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.UpperTriangular</b></term>
        ///     <description>The matrix is assumed to be upper triangular and
        ///     the lower triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.LowerTriangular</b></term>
        ///     <description>The matrix is assumed to be lower triangular and
        ///     the upper triangle is ignored.
        ///     <b>Only valid for square matrices. Not valid for "virtual matrices."</b></description></item>
        /// <item><term><b>MatrixStructure.Diagonal</b></term>
        ///     <description>The matrix is assumed to be diagonal and
        ///     only the diagonal is stored.</description></item>
        /// </list>
        /// </param>
        /// <param name="storageTriangle">Specifies the storage mode of the triangle specified by <paramref name="structure"/>.
        /// The possible values are:
        /// <list type="table">
        /// <listheader><term>Value</term>
        ///     <description>Meaning</description></listheader>
        /// <item><term><b>MatrixTriangle.Lower</b></term>
        ///     <description>Only the lower triangle of the matrix is stored.</description></item>
        /// <item><term><b>MatrixTriangle.Upper</b></term>
        ///     <description>Only the upper triangle of the matrix is stored.</description></item>
        /// </list>
        /// </param>
        /// <param name="matrixDiagonal">The property of the diagonal of <i>A</i>. 
        /// Specify <see cref="MatrixDiagonal.NonUnitDiagonal"/> if the squared matrix
        /// passed to BLAS functions is non-unit (that is, has a nontrivial diagonal) or 
        /// <see cref="MatrixDiagonal.UnitDiagonal"/> if the squared matrix passed to BLAS functions is unit
        /// (that is, the diagonal consists of ones).
        /// </param>
        /// <param name="a">Contains the triangular matrix <i>A</i>.</param>
        /// <param name="x">An array of length <paramref name="m"/> containing the input vector <i>x</i>
        /// (the right-hand side of the equation).</param>
        /// <param name="y">An array of length <paramref name="m"/> containing the output vector <i>y</i>.</param>
        public override void TriangularSolve(
            TransposeOperation transA,
            int m,
            Complex<T> alpha,
            MatrixStructure structure,
            MatrixTriangle storageTriangle,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> x,
            ArraySlice<Complex<T>> y)
        {

            // With a core provider set, the complex solve goes to it, and the copy below is
            // skipped.
            if (!object.ReferenceEquals(this.coreOperations, null))
                this.coreOperations.TriangularSolve(transA, m, alpha, 
                    structure, storageTriangle, matrixDiagonal,
                    a, aRows, aPointerB, aPointerE, x, y);
            else
            {
                // Used only to copy x into y before the in-place solve.
                ILinearAlgebraOperations<Complex<T>> implementation = CoreImplementations<Complex<T>>.LinearAlgebra;

                // First store y = x if x and y are different and copy y = x if x != y and y is a slice.
                // The reason why we use y = x is that we can then operate on y.
                if (!object.ReferenceEquals(x, y) || x.Offset != y.Offset || x.Stride != y.Stride)
                    implementation.Copy(m, x, y);

                // Raw array indexing is valid only when y starts at offset zero with unit stride.
                // Otherwise the slice-based routines are used.
                if (y.Offset == 0 && y.Stride == 1)
                {
                    // Upper storage uses its slice-based routine even on this path.
                    if (storageTriangle == MatrixTriangle.Upper)
                        SolveUpperContiguous(transA, m, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, y);
                    else
                    {
                        // Conjugate is solved like None. The values are not conjugated.
                        if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
                        {
                            // These complex lower solvers index y.Values directly.
                            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                                SolveLowerNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                            else
                                SolveLowerUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                        }
                        else
                        {
                            // The transposed lower solvers run from the last unknown to the first.
                            if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                                SolveLowerTransposedNonUnit(m, a, aRows, aPointerB, aPointerE, y.Values);
                            else
                                SolveLowerTransposedUnit(m, a, aRows, aPointerB, aPointerE, y.Values);

                        }
                    }
                }
                else
                {
                    // Offset or strided output goes through slice indexing.
                    if (storageTriangle == MatrixTriangle.Upper)
                        SolveUpper(transA, m, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, y);
                    else
                        SolveLower(transA, m, alpha, matrixDiagonal,
                            a, aRows, aPointerB, aPointerE, y);
                }
            }
        }

        /// <summary>
        /// Complex upper solve in place in y. The diagonal is expected as the last entry of each
        /// column. The alpha argument is not used.
        /// </summary>
        void SolveUpper(
            TransposeOperation transA,
            int m,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> y)
        {
            // Untransposed: backward substitution, last column first.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int i = m - 1; i >= 0; i--)
                {
                    Complex<T> yi = y[i];
                    // This points at the last entry of column i, expected to be the diagonal.
                    int kk = aPointerE[i] - 1;

                    // The division applies only to a non-unit diagonal. The loop below skips the
                    // last entry in either case.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        y[i] = yi = yi / a[kk];

                    // The pre-decrement visits every entry before the last one, moving backwards.
                    while (kk > aPointerB[i])
                    {
                        int j = aRows[--kk];

                        // This removes the solved unknown from the row it touches.
                        y[j] -= yi * a[kk];
                    }
                }
            }
            else
            {
                // Transposed: forward substitution using unknowns already solved.
                for (int i = 0; i < m; i++)
                {
                    Complex<T> yi = y[i];
                    
                    // Solve row of L'
                    int tt;
                    // tt remembers the diagonal position for the final division.
                    int kk = tt = aPointerE[i] - 1;

                    // Only entries before the diagonal position are used. Their rows are smaller
                    // than i.
                    while (kk > aPointerB[i])
                    {
                        int j = aRows[--kk];

                        yi -= y[j] * a[kk];
                    }


                    // The division comes after all subtractions.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        yi /= a[tt];

                    y[i] = yi;
                }
            }
        }

        /// <summary>
        /// Complex lower solve in place in y. The diagonal is expected as the first entry of each
        /// column. The alpha argument is not used.
        /// </summary>
        void SolveLower(
            TransposeOperation transA,
            int m,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> y)
        {
            // Untransposed: forward substitution.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int i = 0; i < m; i++)
                {
                    Complex<T> yi = y[i];
                    // kk starts at the first entry, expected to be the diagonal.
                    int kk = aPointerB[i];
                    

                    // Dividing also steps past the diagonal. Under a unit diagonal, all entries
                    // are applied.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        y[i] = yi = yi / a[kk++];

                    // The remaining entries push y[i] into later rows.
                    while (kk < aPointerE[i])
                    {
                        int j = aRows[kk];

                        y[j] -= yi * a[kk];
                        kk++;
                    }
                }
            }
            else
            {
                // akk is only read under a non-unit diagonal, where each pass sets it.
                Complex<T> akk = Operations<Complex<T>>.Zero;

                // Transposed: backward substitution, because row i of the transpose needs later
                // unknowns.
                for (int i = m - 1; i >= 0; i--)
                {
                    Complex<T> yi = y[i];
                    // tt begins at the first entry, the diagonal under non-unit storage.
                    int tt = aPointerB[i];
                    
                    // Solve column of L'
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        akk = a[tt++];

                    // kk starts after the diagonal when one was taken, and at the column start
                    // otherwise.
                    int kk = tt;

                    while (kk < aPointerE[i])
                    {
                        int j = aRows[kk];

                        // Every y[j] read here is already solved.
                        yi -= y[j] * a[kk];
                        kk++;
                    }


                    // The diagonal division comes last.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        yi /= akk;

                    y[i] = yi;
                }
            }
        }

        /// <summary>
        /// Complex upper solve used on the contiguous path, through slice indexing. Zero right-hand
        /// sides are skipped in the untransposed form. The alpha argument is not used.
        /// </summary>
        void SolveUpperContiguous(
            TransposeOperation transA,
            int m,
            Complex<T> alpha,
            MatrixDiagonal matrixDiagonal,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            ArraySlice<Complex<T>> y)
        {
            // Untransposed: backward substitution.
            if (transA == TransposeOperation.None || transA == TransposeOperation.Conjugate)
            {
                for (int i = m - 1; i >= 0; i--)
                {
                    // One past the last entry. Under a non-unit diagonal, j0 is then decremented
                    // onto the diagonal.
                    int tt = aPointerE[i];
                    int j0 = tt;
                    Complex<T> yi = y[i];

                    // A zero unknown stays zero and subtracts nothing, so its column is skipped.
                    if (Operations<Complex<T>>.IsZero(yi))
                        continue;

                    // The pre-decrement selects the diagonal and drops it from the range below.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        y[i] = yi = y[i] / a[--j0];

                    // With a unit diagonal, every stored entry of the column is applied as an
                    // off-diagonal term.
                    int kk = aPointerB[i];
                    int k0 = kk;

                    // Entries are applied in storage order, from aPointerB[i] up to j0.
                    while (k0 < j0)
                    {
                        int j = aRows[k0];

                        y[j] -= yi * a[k0];
                        k0++;
                    }
                }
            }
            else
            {
                // Transposed: forward substitution. The diagonal is expected at the last position.
                for (int i = 0; i < m; i++)
                {
                    Complex<T> yi = y[i];
                    // j0 marks the diagonal. The loop stops before it for both diagonal kinds.
                    int tt = aPointerE[i] - 1;
                    int j0 = tt;

                    int kk = aPointerB[i];
                    int k0 = kk;

                    // Only earlier entries are subtracted, and their rows are already solved.
                    while (k0 < j0)
                    {
                        int j = aRows[k0];

                        yi -= y[j] * a[k0];
                        k0++;
                    }

                    // The entry at j0 is read only under a non-unit diagonal.
                    if (matrixDiagonal == MatrixDiagonal.NonUnitDiagonal)
                        yi = yi / a[j0];

                    y[i] = yi;
                }
            }
        }

        /// <summary>
        /// Complex forward substitution on the raw array. The diagonal is expected first in each
        /// column.
        /// </summary>
        void SolveLowerNonUnit(
            int m,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Complex<T>[] y)
        {
            // Ascending order ensures y[i] is final before it is used.
            for (int i = 0; i < m; i++)
            {
                Complex<T> yi = y[i];

                // A zero unknown contributes nothing, so its column is never read.
                if (Operations<Complex<T>>.IsZero(yi))
                    continue;

                int ie = aPointerE[i];
                int ii = aPointerB[i];
                // The post-increment moves past the diagonal to the strictly lower entries.
                Complex<T> akk = a[ii++];

                // The solved value is stored before it is propagated to later rows.
                y[i] = yi = yi / akk;

                for (int jptr = ii; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    // This removes y[i] times the entry from row j.
                    y[j] -= yi * a[jptr];
                }
            }
        }

        /// <summary>
        /// Complex forward substitution with an implicit unit diagonal. Every stored entry is
        /// treated as off-diagonal.
        /// </summary>
        void SolveLowerUnit(
            int m,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Complex<T>[] y)
        {
            for (int i = 0; i < m; i++)
            {
                Complex<T> yi = y[i];

                // A zero unknown leaves all later rows unchanged.
                if (yi.IsZero)
                    continue;

                int ie = aPointerE[i];

                // The loop starts at aPointerB[i], so no entry is taken as the diagonal.
                for (int jptr = aPointerB[i]; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    y[j] -= yi * a[jptr];
                }
            }
        }

        /// <summary>
        /// Complex backward substitution for the transposed lower system. The diagonal is expected
        /// first in each column.
        /// </summary>
        void SolveLowerTransposedNonUnit(
            int m,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Complex<T>[] y)
        {
            // Last unknown first, because row i of the transpose refers to later unknowns.
            for (int i = m - 1; i >= 0; i--)
            {
                Complex<T> yi = y[i];
                
                int ib = aPointerB[i];
                // This reads the diagonal from the first entry of column i.
                Complex<T> akk = a[ib];
                int ie = aPointerE[i];

                // The loop starts one past the diagonal, so only strictly lower entries are
                // subtracted.
                for (int jptr = ib + 1; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    yi -= y[j] * a[jptr];
                }

                // Division by the diagonal finishes unknown i.
                y[i] = yi / akk;

            }
        }

        /// <summary>
        /// Complex backward substitution for the transposed lower system with an implicit unit
        /// diagonal.
        /// </summary>
        void SolveLowerTransposedUnit(
            int m,
            Complex<T>[] a,
            int[] aRows,
            int[] aPointerB,
            int[] aPointerE,
            Complex<T>[] y)
        {
            for (int i = m - 1; i >= 0; i--)
            {
                Complex<T> yi = y[i];

                int ib = aPointerB[i];
                int ie = aPointerE[i];

                // All stored entries from aPointerB[i] are subtracted as off-diagonal terms.
                for (int jptr = ib; jptr < ie; jptr++)
                {
                    int j = aRows[jptr];

                    yi -= y[j] * a[jptr];
                }

                // No division is needed, because the diagonal is taken to be one.
                y[i] = yi;
            }
        }

    }
}
