/*
 * Computes three complex double-precision matrix kernels in managed code, all in place: a
 * Hermitian matrix product into C (ZHEMM), a triangular matrix product into B (ZTRMM) and a
 * triangular solve that overwrites B (ZTRSM). Each method first checks its arguments in a fixed
 * order and reports only the first failure by a numeric code. It then returns early for empty
 * sizes and handles alpha zero without reading A. Finally it branches on side, triangle and
 * transpose to a loop nest that walks Array2D columns through MathHelpers vector kernels. The loop
 * directions are chosen so that every entry of B or C is read in its original form before it is
 * overwritten, and only the triangle of A named by triangle is read.
 */
using System;
using System.Linq;
using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.Implementation;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    /// <summary>
    /// Provides managed implementations of matrix operations.
    /// </summary>
    public partial class ManagedLinearAlgebraOperations :
        LinearAlgebraOperations<double, DoubleComplex>,
        ILinearAlgebraOperations<double>, ILinearAlgebraOperations<DoubleComplex>,
        IImplementation, IParallelized
        {

        #region Symmetrix matrix operations

        /// <summary>
        /// Performs the Hermitian matrix-matrix operation
        /// <c>C := alpha*A*B + beta*C</c> or <c>C := alpha*B*A + beta*C</c>.
        /// </summary>
        /// <param name="side">Indicates how <c>A</c> is to be used.</param>
        /// <param name="triangle">Indicates whether the strictly lower or upper
        /// triangular part of <c>A</c> is used.</param>
        /// <param name="m">The number of rows of matrix <c>C</c>.</param>
        /// <param name="n">The number of columns of matrix <c>C</c>.
        /// It must be at least zero.</param>
        /// <param name="alpha">Specifies the scalar <c>alpha</c>.</param>
        /// <param name="a">The matrix <c>A</c>.</param>
        /// <param name="b">The matrix <c>B</c>.</param>
        /// <param name="beta">Specifies the scalar <c>beta</c>.</param>
        /// <param name="c">The matrix <c>C</c>.</param>
        public override void HermitianMultiplyAndAddInPlace(
            MatrixOperationSide side, MatrixTriangle triangle, 
            int m, int n, DoubleComplex alpha, Array2D<DoubleComplex> a, 
            Array2D<DoubleComplex> b,
            DoubleComplex beta, Array2D<DoubleComplex> c)
        {
            DoubleComplex temp1, temp2;
            // nroww is the order of the square matrix A, which is m when A multiplies from the
            // left and n from the right; it sets the lower bound for A's leading dimension.
            int  i, j, k, ka, nroww;
            bool upper;

            int LeadingDimensionA = a.LeadingDimension;
            int LeadingDimensionB = b.LeadingDimension;
            int LeadingDimensionC = c.LeadingDimension;

            if (side == MatrixOperationSide.Left)
                nroww = m;
            else
                nroww = n;

            // Any triangle value other than Upper is treated as Lower in the loops below, so the
            // check on the next lines is what rejects other values.
            upper = triangle == MatrixTriangle.Upper;

            // Test the input parameters.

            ka = 0;
            // The codes number the arguments as the routine named in the error call does, where
            // each leading dimension counts as an argument: 1 side, 2 triangle, 3 m, 4 n, 7 A, 9
            // B, 12 C. Only the first failing check sets ka, so later problems go unreported.
            if ((side != MatrixOperationSide.Left) && (side != MatrixOperationSide.Right))
                ka = 1;
            else if ((!upper) && (triangle != MatrixTriangle.Lower))
                ka = 2;
            else if (m < 0)
                ka = 3;
            else if (n < 0)
                ka = 4;
            else if (LeadingDimensionA < Math.Max(1, nroww))
                ka = 7;
            else if (LeadingDimensionB < Math.Max(1, m))
                ka = 9;
            else if (LeadingDimensionC < Math.Max(1, m))
                ka = 12;

            if (ka != 0)
            {
                ManagedLapack.ThrowLapackError("ZHEMM ", ka);
                // This return is reached only if the error call comes back, and it leaves C
                // untouched.
                return;
            }

            // Quick return if possible.

            if ((m == 0) || (n == 0) ||
                ((alpha == DoubleComplex.Zero) && (beta == DoubleComplex.One)))
                return;

            // And when  alpha.eq.zero.

            if (alpha == DoubleComplex.Zero)
            {
                // This point is reached with alpha zero and beta not one, because alpha zero with
                // beta one leaves C as it is and returns above. Neither A nor B is read here.
                if (beta == DoubleComplex.Zero)
                {
                    // Writing zeros instead of multiplying by beta keeps any NaN or infinity
                    // already in C out of the result.
                    for (j = 0; j < n; j++)
                    {
                        MathHelpers.Fill(m, DoubleComplex.Zero, c.Column(j));
                    }
                }
                else
                {
                    for (j = 0; j < n; j++)
                    {
                        MathHelpers.Multiply(m, beta, c.Column(j));
                    }
                }

                return;
            }

            // Start the operations.

            if (side == MatrixOperationSide.Left)
            {
                // Form  C := alpha*A*B + beta*C.

                if (upper)
                {
                    // Computing C := alpha*A*B + beta*C from the upper triangle works column by
                    // column. The stored column i above the diagonal serves twice: as A[k,i] for
                    // the scatter into C, and conjugated as A[i,k] for the row sum.
                    for (j = 0; j < n; j++)
                    {
                        var colB = b.Column(j);
                        var colC = c.Column(j);
                        // Ascending i is required. At step i the code adds into C[k,j] for k < i,
                        // and those entries were already scaled by beta at their own earlier step.
                        // If the order were reversed, beta would later scale contributions that
                        // had already been added.
                        for (i = 0; i < m; i++)
                        {
                            var colA = a.Column(i);
                            // temp1 is alpha*B[i,j]. It is the factor that column i of A
                            // contributes to every row of column j of C.
                            temp1 = alpha * colB[i];
                            temp2 = DoubleComplex.Zero;
                            for (k = 0; k < i; k++)
                            {
                                DoubleComplex valuea = colA[k];
                                // Adds the contribution of A[k,i]*alpha*B[i,j] to a row above i.
                                colC[k] += temp1 * valuea;
                                // temp2 collects the conjugated products of A[k,i] with B[k,j] for
                                // k < i, which is row i of the Hermitian A left of its diagonal
                                // times B.
                                temp2 += DoubleComplex.ConjugateMultiply(
                                    valuea, colB[k]);
                            }

                            // When beta is zero, C[i,j] is overwritten without being read, so old
                            // contents, including NaN, do not leak into the result.
                            if (beta == DoubleComplex.Zero)
                            {
                                // Only the real part of the diagonal is used, since a Hermitian
                                // diagonal is real. Example with alpha 1 and beta 0, where
                                // a[0,0]=1, a[0,1]=i, a[1,1]=2 and the B column is [1,1]. At i=0,
                                // C0=1. At i=1, C0 becomes 1+i, temp2 is -i and C1 is 2-i. This
                                // matches [[1,i],[-i,2]] times [1,1].
                                colC[i] = temp1 * a[i, i].Re;
                                colC[i] += alpha * temp2;
                            }
                            else
                            {
                                colC[i] = beta * colC[i];
                                colC[i] += temp1 * a[i, i].Re;
                                colC[i] += alpha * temp2;
                            }
                        }
                    }
                }
                else
                {
                    // The lower-triangle case mirrors the upper one, with column i below the
                    // diagonal used as A[k,i] and, conjugated, as A[i,k].
                    for (j = 0; j < n; j++)
                    {
                        var colB = b.Column(j);
                        var colC = c.Column(j);
                        // Descending i is required here. The scatter goes into rows k > i, which
                        // were already beta-scaled at their own, earlier steps.
                        for (i = m - 1; i >= 0; i--)
                        {
                            var colA = a.Column(i);
                            temp1 = alpha * colB[i];
                            temp2 = DoubleComplex.Zero;
                            for (k = i + 1; k < m; k++)
                            {
                                DoubleComplex valuea = colA[k];
                                colC[k] += temp1 * valuea;
                                temp2 += DoubleComplex.ConjugateMultiply(valuea, colB[k]);
                            }

                            // The beta-zero branch avoids reading C[i,j], as in the upper case.
                            if (beta == DoubleComplex.Zero)
                                colC[i] = temp1 * a[i, i].Re + alpha * temp2;
                            else
                                colC[i] = beta * colC[i] + temp1 * a[i, i].Re + alpha * temp2;
                        }
                    }
                }
            }
            else
            {
                // Form  C := alpha*B*A + beta*C.

                for (j = 0; j < n; j++)
                {
                    // Each column j of C depends only on B and column j of A, so columns are
                    // independent and their order does not matter. This only holds if C and B are
                    // not the same storage.
                    var colC = c.Column(j);
                    var colB = b.Column(j);
                    var colAj = a.Column(j);
                    var rowAj = a.Row(j);
                    // This is the diagonal term alpha*Re(A[j,j]), which starts column j of C as
                    // that factor times column j of B, plus beta*C when beta is nonzero.
                    DoubleComplex tmp = 
                        alpha * a[j, j].Re;
                    if (beta == DoubleComplex.Zero)
                    {
                        for (i = 0; i < m; i++)
                            colC[i] = tmp * colB[i];
                    }
                    else
                    {
                        for (i = 0; i < m; i++)
                            colC[i] = beta * colC[i] + tmp * colB[i];
                    }
                    // These are the terms for k < j, which need A[k,j]. In the upper case it is
                    // stored at a[k,j]. In the lower case it is the conjugate of the stored
                    // a[j,k], taken from row j.
                    for (k = 0; k < j; k++)
                    {
                        // Despite its name, colA holds the single entry a[k,j].
                        var colA = colAj[k];
                        var colB2 = b.Column(k);
                        if (upper)
                            tmp = alpha * colA;
                        else
                            tmp = DoubleComplex.ConjugateMultiply(rowAj[k], alpha);
                        // Adds tmp times column k of B into column j of C.
                        MathHelpers.Add(m, colC, tmp, colB2);
                    }
                    // These are the terms for k > j. In the upper case A[k,j] is the conjugate of
                    // the stored a[j,k]; in the lower case it is stored at a[k,j].
                    for (k = j + 1; k < n; k++)
                    {
                        var colB2 = b.Column(k);
                        if (upper)
                            tmp = DoubleComplex.ConjugateMultiply(rowAj[k], alpha);
                        else
                            tmp = alpha * colAj[k];
                        MathHelpers.Add(m, colC, tmp, colB2);
                    }
                }
            }
        }

        #endregion

        #region Triangular matrix operations

        /// <summary>
        /// Performs one of the matrix-matrix operations
        /// <c>B := alpha*op(A)*B</c> or <c>B := alpha*B*op(A)</c>.
        /// </summary>
        /// <param name="side">Indicates whether the matrix A is multiplied
        /// on the right side of <c>B</c> or the left side. If it is so, the
        /// equation becomes <c>B := alpha*op(A)*B</c>.
        /// Otherwise the equation becomes <c>B := alpha*B*op(A)</c>.</param>
        /// <param name="transA">Determines the form of <c>op(A)</c>.</param>
        /// <param name="diag">Indicates whether the matrix <c>A</c> is unit triangular. 
        /// With UnitDiagonal, <c>A</c> is unit triangular. 
        /// With NonUnitDiagonal, the diagonal entries of <c>A</c> are taken as they are.
        /// </param>
        /// <param name="triangle">Indicates whether the strictly lower or upper
        /// triangular part of <c>A</c> is used.</param>
        /// <param name="m">The number of rows of matrix <c>B</c>.
        /// It must be at least zero.</param>
        /// <param name="n">The number of columns of matrix <c>B</c>.
        /// It must be at least zero.</param>
        /// <param name="alpha">The scalar <c>alpha</c>.</param>
        /// <param name="a">The matrix <c>A</c>.</param>
        /// <param name="b">The matrix <c>B</c>.</param>
        public override void TriangularMultiplyInPlace(
            MatrixOperationSide side, MatrixTriangle triangle, 
            TransposeOperation transA, MatrixDiagonal diag, 
            int m, int n, DoubleComplex alpha, 
            Array2D<DoubleComplex> a, Array2D<DoubleComplex> b)
        {
            DoubleComplex temp;
            int j, i, k, ka;
            bool lside, noconj, nounit, upper;

            int LeadingDimensionA = a.LeadingDimension;
            int LeadingDimensionB = b.LeadingDimension;

            // Test the input parameters.

            lside = side == MatrixOperationSide.Left;
            // nroww is the order of A: m when A is on the left, n when it is on the right.
            int nroww;
            if (lside)
                nroww = m;
            else
                nroww = n;
            // noconj is true only for plain Transpose. For ConjugateTranspose it stays false, and
            // the transposed branches then conjugate A. With None it is not consulted.
            noconj = transA == TransposeOperation.Transpose;
            nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            upper = triangle == MatrixTriangle.Upper;

            // Codes follow the argument numbering of the routine named in the error call: 1 side,
            // 2 triangle, 3 transA, 4 diag, 5 m, 6 n, 9 A, 11 B. Only the first failure is
            // reported.
            ka = 0;
            if ((!lside) && (side != MatrixOperationSide.Right))
                ka = 1;
            else if ((!upper) && (triangle != MatrixTriangle.Lower))
                ka = 2;
            else if ((transA != TransposeOperation.None) &&
                     (transA != TransposeOperation.Transpose) &&
                     (transA != TransposeOperation.ConjugateTranspose))
                ka = 3;
            else if ((diag != MatrixDiagonal.UnitDiagonal) &&
                     (diag != MatrixDiagonal.NonUnitDiagonal))
                ka = 4;
            else if (m < 0)
                ka = 5;
            else if (n < 0)
                ka = 6;
            else if (LeadingDimensionA < Math.Max(1, nroww))
                ka = 9;
            else if (LeadingDimensionB < Math.Max(1, m))
                ka = 11;

            if (ka != 0)
            {
                XERBLA("ZTRMM ", ka);
                return;
            }

            // Quick return if possible.

            if ((m == 0) || (n == 0))
                return;

            // And when alpha == 0

            if (alpha == DoubleComplex.Zero)
            {
                // With alpha zero the product is zero whatever A holds, so B is cleared without
                // reading A.
                for (j = 0; j < n; j++)
                {
                    MathHelpers.Fill(m, DoubleComplex.Zero, b.Column(j));
                }
                return;
            }

            // Start the operations.

            if (lside)
            {
                // Form  B := alpha*A*B.
                if (transA == TransposeOperation.None)
                {
                    if (upper)
                    {
                        // The upper A*B case builds B[i,j] = alpha times the sum over k >= i of
                        // A[i,k]*B[k,j]. k ascends, so row k is still original when read, because
                        // only rows above k have been changed so far.
                        for (j = 0; j < n; j++)
                        {
                            for (k = 0; k < m; k++)
                            {
                                // A zero B[k,j] adds nothing, and its slot correctly stays zero,
                                // so the column update is skipped.
                                if (b[k, j] != DoubleComplex.Zero)
                                {
                                    temp = alpha * b[k, j];
                                    // Adds alpha*B[k,j] times the first k entries of column k of A
                                    // into rows 0..k-1 of column j. Example with alpha 1,
                                    // A=[[2,3],[0,4]] and B column [1,1]: k=0 sets B0 to 2, and
                                    // k=1 adds 3 to B0, giving 5, then sets B1 to 4. This yields
                                    // [5,4].
                                    MathHelpers.Add(k, b.Column(j), temp, a.Column(k));
                                    if (nounit)
                                        temp *= a[k, k];
                                    // The diagonal factor is applied after the scatter, so the
                                    // scatter uses alpha*B[k,j] without a[k,k]. With a unit
                                    // diagonal, a[k,k] is never read.
                                    b[k, j] = temp;
                                }
                            }
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            // For lower A, new row i uses rows k <= i. Descending k keeps row k
                            // original until it is read, and the rows below it receive the
                            // contributions.
                            for (k = m - 1; k >= 0; k--)
                            {
                                if (b[k, j] != DoubleComplex.Zero)
                                {
                                    temp = alpha * b[k, j];
                                    b[k, j] = temp;

                                    if (nounit)
                                        b[k, j] *= a[k, k];
                                    // temp still holds alpha*B[k,j] without the diagonal factor
                                    // when it is scattered into rows k+1..m-1 of column j. It uses
                                    // the part of column k of A below the diagonal.
                                    MathHelpers.Add(m - k - 1, b.ColumnFrom(k + 1, j),
                                        temp, a.ColumnFrom(k + 1, k));
                                }
                            }
                        }
                    }

                }
                else
                {
                    // Form  B := alpha*A'*B   or   B := alpha*conjg( A' )*B.
                    if (upper)
                    {
                        for (j = 0; j < n; j++)
                        {
                            // With upper A transposed, new row i uses A[k,i] for k <= i, meaning
                            // column i down to the diagonal. Descending i leaves rows 0..i-1
                            // unchanged when they are read.
                            for (i = m - 1; i >= 0; i--)
                            {
                                temp = b[i, j];
                                if (noconj)
                                {
                                    if (nounit)
                                        temp *= a[i, i];
                                    // This is the dot product of the first i entries of column i
                                    // of A with the first i entries of column j of B.
                                    temp += MathHelpers.Multiply(i, a.Column(i), b.Column(j));
                                }
                                else
                                {
                                    // For ConjugateTranspose, both the diagonal factor and the
                                    // column entries of A enter conjugated.
                                    if (nounit)
                                        temp = DoubleComplex.ConjugateMultiply(a[i, i], temp);
                                    temp += MathHelpers.ConjugateMultiply(i, a.Column(i), b.Column(j));
                                }
                                // Alpha is applied once to the finished sum.
                                b[i, j] = alpha * temp;
                            }
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            // With lower A transposed, new row i uses the part of column i of A
                            // below the diagonal. Ascending i keeps rows below i original until
                            // they are read.
                            for (i = 0; i < m; i++)
                            {
                                temp = b[i, j];
                                if (noconj)
                                {
                                    if (nounit)
                                        temp *= a[i, i];
                                    temp += MathHelpers.Multiply(m - i - 1, a.ColumnFrom(i + 1, i),
                                        b.ColumnFrom(i + 1, j));
                                }
                                else
                                {
                                    if (nounit)
                                        temp = DoubleComplex.ConjugateMultiply(a[i, i], temp);
                                    temp += MathHelpers.ConjugateMultiply(m - i - 1, a.ColumnFrom(i + 1, i),
                                        b.ColumnFrom(i + 1, j));
                                }
                                b[i, j] = alpha * temp;
                            }
                        }
                    }
                }
            }
            else
            {
                // Form  B := alpha*B*A.

                if (transA == TransposeOperation.None)
                {
                    if (upper)
                    {
                        // For B*A with upper A, new column j is alpha times the sum over k <= j of
                        // A[k,j]*B[:,k]. Descending j keeps the columns k < j original when they
                        // are added.
                        for (j = n - 1; j >= 0; j--)
                        {
                            temp = alpha;
                            if (nounit)
                                temp *= a[j, j];
                            // Column j is first scaled by alpha, or by alpha*a[j,j] for a non-unit
                            // diagonal. The off-diagonal terms are added afterwards.
                            MathHelpers.Multiply(m, temp, b.Column(j));
                            for (k = 0; k < j; k++)
                            {
                                // Zero entries of A are skipped, since they contribute nothing.
                                if (a[k, j] != DoubleComplex.Zero)
                                {
                                    temp = alpha * a[k, j];
                                    MathHelpers.Add(m, b.Column(j), temp, b.Column(k));
                                }
                            }

                        }
                    }
                    else
                    {
                        // For lower A, column j uses columns k > j. Ascending j keeps them
                        // unmodified until used.
                        for (j = 0; j < n; j++)
                        {
                            temp = alpha;
                            if (nounit)
                                temp *= a[j, j];
                            MathHelpers.Multiply(m, temp, b.Column(j));
                            for (k = j + 1; k < n; k++)
                            {
                                if (a[k, j] != DoubleComplex.Zero)
                                {
                                    temp = alpha * a[k, j];
                                    MathHelpers.Add(m, b.Column(j), temp, b.Column(k));
                                }
                            }

                        }
                    }
                }
                else
                {
                    // Form  B := alpha*B*A'.

                    if (upper)
                    {
                        // For B*A' with upper A, new column j sums A[j,k]*B[:,k] over k >= j. At
                        // step k, column k is still original and is scattered into the earlier
                        // columns j < k. Only then is column k scaled, so the scaling lands after
                        // all of its uses.
                        for (k = 0; k < n; k++)
                        {
                            for (j = 0; j < k; j++)
                            {
                                // The entries a[j,k] with j < k are column k of A above the
                                // diagonal, conjugated when transA is ConjugateTranspose.
                                if (a[j, k] != DoubleComplex.Zero)
                                {
                                    if (noconj)
                                        temp = alpha * a[j, k];
                                    else
                                        temp = DoubleComplex.ConjugateMultiply(a[j, k], alpha);
                                    MathHelpers.Add(m, b.Column(j), temp, b.Column(k));
                                }
                            }
                            // The final factor for column k is alpha times the diagonal entry,
                            // which is conjugated for ConjugateTranspose and omitted for a unit
                            // diagonal.
                            temp = alpha;
                            if (nounit)
                            {
                                if (noconj)
                                    temp *= a[k, k];
                                else
                                    temp = DoubleComplex.ConjugateMultiply(a[k, k], temp);
                            }
                            // Scaling is skipped when the factor is exactly one, for example with
                            // alpha one and a unit diagonal.
                            if (temp != DoubleComplex.One)
                                MathHelpers.Multiply(m, temp, b.Column(k));

                        }
                    }
                    else
                    {
                        // This mirrors the upper case. k descends so that the later columns j > k
                        // that receive column k have already been scaled at their own steps.
                        for (k = n - 1; k >= 0; k--)
                        {
                            for (j = k + 1; j < n; j++)
                            {
                                if (a[j, k] != DoubleComplex.Zero)
                                {
                                    if (noconj)
                                        temp = alpha * a[j, k];
                                    else
                                        temp = DoubleComplex.ConjugateMultiply(a[j, k], alpha);
                                    // Here a[j,k] with j > k is column k of A below the diagonal.
                                    MathHelpers.Add(m, b.Column(j), temp, b.Column(k));
                                }
                            }
                            temp = alpha;
                            if (nounit)
                            {
                                if (noconj)
                                    temp *= a[k, k];
                                else
                                    temp = DoubleComplex.ConjugateMultiply(a[k, k], temp);
                            }
                            if (temp != DoubleComplex.One)
                                MathHelpers.Multiply(m, temp, b.Column(k));

                        }
                    }
                }
            }
        }

        /// <summary>
        /// Solves a system of linear equations <c>op(A)*X = alpha*B</c> or
        ///  <c>X*op(A) = alpha*B</c>.
        /// </summary>
        /// <param name="side">Indicates whether the matrix A is on the left hand
        /// side of <c>X</c> or on the right side.
        /// If it is on the left, the system of equations is <c>op(A)*X = alpha*B</c>.
        /// If it is on the right, the system of equations is <c>X*op(A) = alpha*B</c>.
        /// </param>
        /// <param name="triangle">Indicates whether the strictly lower or upper
        /// triangular part of <c>A</c> is used.</param>
        /// <param name="transA">Determines the form of <c>op(A)</c>.</param>
        /// <param name="diag">Indicates whether the matrix <c>A</c> is unit triangular. 
        /// With <c>UnitDiagonal</c>, <c>A</c> is unit triangular. 
        /// With <c>NonUnitDiagonal</c>, the diagonal entries of <c>A</c> are taken as they are.
        /// </param>
        /// <param name="m">The number of rows of matrix <c>B</c>.
        /// It must be at least zero.</param>
        /// <param name="n">The number of columns of matrix <c>B</c>.
        /// It must be at least zero.</param>
        /// <param name="alpha">Specifies the scalar <c>alpha</c>.</param>
        /// <param name="a">The matrix <c>A</c>.</param>
        /// <param name="b">The matrix <c>B</c>.</param>
        public override void TriangularSolveInPlace(
            MatrixOperationSide side, MatrixTriangle triangle, TransposeOperation transA,
            MatrixDiagonal diag, int m, int n, 
            DoubleComplex alpha, Array2D<DoubleComplex> a, Array2D<DoubleComplex> b)
        {
            DoubleComplex temp;
            int j, i, k, ka;
            bool lside, noconj, nounit, upper;
            int nroww;

            int LeadingDimensionA = a.LeadingDimension;
            int LeadingDimensionB = b.LeadingDimension;

            // Test the input parameters.

            lside = side == MatrixOperationSide.Left;
            if (lside)
                nroww = m;
            else
                nroww = n;
            // noconj is true only for Transpose. ConjugateTranspose conjugates A in the transposed
            // branches, and None never reads it.
            noconj = transA == TransposeOperation.Transpose;
            nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            upper = triangle == MatrixTriangle.Upper;

            // Codes follow the argument numbering of the routine named in the error call, the same
            // scheme as in the multiply: 1 side, 2 triangle, 3 transA, 4 diag, 5 m, 6 n, 9 A, 11
            // B.
            ka = 0;
            if ((!lside) && (side != MatrixOperationSide.Right))
                ka = 1;
            else if ((!upper) && (triangle != MatrixTriangle.Lower))
                ka = 2;
            else if ((transA != TransposeOperation.None) &&
                     (transA != TransposeOperation.Transpose) &&
                     (transA != TransposeOperation.ConjugateTranspose))
                ka = 3;
            else if ((diag != MatrixDiagonal.UnitDiagonal) &&
                     (diag != MatrixDiagonal.NonUnitDiagonal))
                ka = 4;
            else if (m < 0)
                ka = 5;
            else if (n < 0)
                ka = 6;
            else if (LeadingDimensionA < Math.Max(1, nroww))
                ka = 9;
            else if (LeadingDimensionB < Math.Max(1, m))
                ka = 11;

            if (ka != 0)
            {
                XERBLA("ZTRSM ", ka);
                return;
            }

            // Quick return if possible.

            if ((m == 0) || (n == 0))
                return;

            // And when alpha == 0.

            if (alpha == DoubleComplex.Zero)
            {
                // With alpha zero the solution is zero, so B is cleared without reading A. A
                // singular A goes unnoticed in this case.
                for (j = 0; j < n; j++)
                {
                    var colB = b.Column(j);
                    MathHelpers.Fill(m, DoubleComplex.Zero, colB);
                }
                return;
            }

            // Start the operations.

            if (lside)
            {
                // Form  B := alpha*inv( A )*B.

                if (transA == TransposeOperation.None)
                {
                    if (upper)
                    {
                        // Back substitution runs on each column. The column is first scaled by
                        // alpha, then each x_k is found from the bottom up and removed from the
                        // rows above it. For a non-unit diagonal every a[k,k] is a divisor, so it
                        // must be nonzero.
                        for (j = 0; j < n; j++)
                        {
                            var colB = b.Column(j);
                            if (alpha != DoubleComplex.One)
                                MathHelpers.Multiply(m, alpha, colB);
                            // Example with A=[[2,3],[0,4]], B column [5,4] and alpha 1. k=1 gives
                            // 4/4=1 and B0 becomes 5-3=2. k=0 gives 2/2=1. The result [1,1] undoes
                            // the multiply example.
                            for (k = m - 1; k >= 0; k--)
                            {
                                var colA = a.Column(k);
                                // A zero x_k would subtract nothing, so both the division and the
                                // update are skipped.
                                if (colB[k] != DoubleComplex.Zero)
                                {
                                    if (nounit)
                                        colB[k] /= a[k, k];
                                    // The argument -colB[k] is taken after the division, so the
                                    // solved x_k is what is removed from rows 0..k-1.
                                    MathHelpers.Add(k, colB, -colB[k], colA);
                                }
                            }
                        }
                    }
                    else
                    {
                        // This is forward substitution for lower A. Rows above k are final, and
                        // x_k is removed from rows k+1..m-1 using column k below the diagonal.
                        for (j = 0; j < n; j++)
                        {
                            var colB = b.Column(j);
                            if (alpha != DoubleComplex.One)
                                MathHelpers.Multiply(m, alpha, colB);
                            for (k = 0; k < m; k++)
                            {
                                var colA = a.Column(k);
                                if (colB[k] != DoubleComplex.Zero)
                                {
                                    if (nounit)
                                        colB[k] /= a[k, k];
                                    var b1 = colB.From(k + 1);
                                    var a1 = colA.From(k + 1);
                                    MathHelpers.Add(m - k - 1, b1, -colB[k], a1);
                                }
                            }
                        }
                    }
                }
                else
                {
                    // Form  B := alpha*inv( A' )*B   or   B := alpha*inv( conjg( A' ) )*B.

                    if (upper)
                    {
                        // This is forward substitution with A' for upper A. Row i of A' is column
                        // i of A above the diagonal, and rows 0..i-1 of the column already hold
                        // solved values.
                        for (j = 0; j < n; j++)
                        {
                            var colB = b.Column(j);
                            for (i = 0; i < m; i++)
                            {
                                // Alpha is applied to each entry just before it is solved, instead
                                // of scaling the whole column first. Each entry is read only once.
                                temp = alpha * colB[i];
                                if (noconj)
                                {
                                    temp -= MathHelpers.Multiply(i, a.Column(i), colB);
                                    if (nounit)
                                        temp /= a[i, i];
                                }
                                else
                                {

                                    temp -= MathHelpers.ConjugateMultiply(i, a.Column(i), colB);
                                    // For ConjugateTranspose, the divisor is the conjugate of the
                                    // diagonal entry, matching the conjugated dot product above.
                                    if (nounit)
                                        temp /= DoubleComplex.Conjugate(a[i, i]);
                                }
                                colB[i] = temp;
                            }
                        }
                    }
                    else
                    {
                        for (j = 0; j < n; j++)
                        {
                            var colB = b.Column(j);
                            // This is back substitution with A' for lower A. Row i of A' is column
                            // i of A below the diagonal, and rows i+1..m-1 are already solved.
                            for (i = m - 1; i >= 0; i--)
                            {
                                var colA = a.Column(i);
                                var b1 = colB.From(i + 1);
                                var a1 = colA.From(i + 1);
                                temp = alpha * colB[i];
                                if (noconj)
                                {
                                    temp -= MathHelpers.Multiply(m - i - 1, a1, b1);
                                    if (nounit)
                                        temp /= a[i, i];
                                }
                                else
                                {
                                    temp -= MathHelpers.ConjugateMultiply(m - i - 1, a1, b1);
                                    if (nounit)
                                        temp /= DoubleComplex.Conjugate(a[i, i]);
                                }
                                colB[i] = temp;
                            }

                        }
                    }
                }
            }
            else
            {
                // Form  B := alpha*B*inv( A ).

                if (transA == TransposeOperation.None)
                {
                    if (upper)
                    {
                        // X*A = alpha*B with upper A is solved column by column from the left.
                        // Column j is alpha*B[:,j], minus A[k,j]*X[:,k] for each solved k < j,
                        // divided by a[j,j].
                        for (j = 0; j < n; j++)
                        {
                            var colA = a.Column(j);
                            var colB = b.Column(j);
                            if (alpha != DoubleComplex.One)
                                MathHelpers.Multiply(m, alpha, colB);
                            for (k = 0; k < j; k++)
                            {
                                var colBk = b.Column(k);
                                // Despite its name, colAj is the single entry a[k,j].
                                var colAj = colA[k];
                                if (colAj != DoubleComplex.Zero)
                                {
                                    MathHelpers.Add(m, colB, -colAj, colBk);
                                }
                            }
                            if (nounit)
                            {
                                // The reciprocal is computed once, and the column is then
                                // multiplied by it instead of divided entry by entry.
                                temp = DoubleComplex.One / a[j, j];
                                MathHelpers.Multiply(m, temp, colB);
                            }
                        }
                    }
                    else
                    {
                        // For lower A, column j depends on the columns k > j, so the columns are
                        // solved from the right.
                        for (j = n - 1; j >= 0; j--)
                        {
                            var colA = a.Column(j);
                            var colB = b.Column(j);
                            if (alpha != DoubleComplex.One)
                                MathHelpers.Multiply(m, alpha, colB);
                            for (k = j + 1; k < n; k++)
                            {
                                var colBk = b.Column(k);
                                var colAj = colA[k];
                                if (colAj != DoubleComplex.Zero)
                                {
                                    MathHelpers.Add(m, colB, -colAj, colBk);
                                }
                            }
                            if (nounit)
                            {
                                temp = DoubleComplex.One / a[j, j];
                                MathHelpers.Multiply(m, temp, colB);
                            }
                        }
                    }
                }
                else
                {
                    // Form  B := alpha*B*inv( A' )   or   B := alpha*B*inv( conjg( A') ).

                    if (upper)
                    {
                        // X*A' = alpha*B with upper A is solved from the last column down. Each
                        // column is divided by its diagonal entry first, then removed from the
                        // earlier columns, and only then scaled by alpha. The earlier columns
                        // therefore receive updates that carry no alpha, and they are scaled by
                        // alpha after their own solve.
                        for (k = n - 1; k >= 0; k--)
                        {
                            var colB = b.Column(k);
                            // rowA is column k of A, which is row k of A'. rowA[j] is a[j,k] for j
                            // < k.
                            var rowA = a.Column(k);
                            if (nounit)
                            {
                                if (noconj)
                                    temp = DoubleComplex.One / a[k, k];
                                else
                                    temp = DoubleComplex.One / DoubleComplex.Conjugate(a[k, k]);
                                MathHelpers.Multiply(m, temp, colB);
                            }
                            for (j = 0; j < k; j++)
                            {
                                var colBj = b.Column(j);
                                if (rowA[j] != DoubleComplex.Zero)
                                {
                                    if (noconj)
                                        temp = rowA[j];
                                    else
                                        temp = DoubleComplex.Conjugate(rowA[j]);
                                    // Column k is already divided by its diagonal, so this
                                    // subtracts a[j,k], conjugated for ConjugateTranspose, times
                                    // the solved column from column j.
                                    MathHelpers.Add(m, colBj, -temp, colB);
                                }
                            }
                            if (alpha != DoubleComplex.One)
                                MathHelpers.Multiply(m, alpha, colB);
                        }
                    }
                    else
                    {
                        // For lower A, the columns are solved from the first, and each is removed
                        // from the later columns j > k using a[j,k] below the diagonal.
                        for (k = 0; k < n; k++)
                        {
                            var colB = b.Column(k);
                            var rowA = a.Column(k);
                            if (nounit)
                            {
                                if (noconj)
                                    temp = DoubleComplex.One / a[k, k];
                                else
                                    temp = DoubleComplex.One / DoubleComplex.Conjugate(a[k, k]);
                                MathHelpers.Multiply(m, temp, colB);
                            }
                            for (j = k + 1; j < n; j++)
                            {
                                var colBj = b.Column(j);
                                if (rowA[j] != DoubleComplex.Zero)
                                {
                                    if (noconj)
                                        temp = rowA[j];
                                    else
                                        temp = DoubleComplex.Conjugate(rowA[j]);
                                    MathHelpers.Add(m, colBj, -temp, colB);
                                }
                            }
                            // Alpha is applied only after column k has been used in all updates.
                            // That keeps the pending columns consistent, since none of them has
                            // been scaled yet.
                            if (alpha != DoubleComplex.One)
                                MathHelpers.Multiply(m, alpha, colB);
                        }
                    }
                }
            }
        }

        #endregion

    }
}
