namespace Extreme
{
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.Implementation;

    /// <summary>
    /// Contains managed implementations of LAPACK routines.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DBDSDC computes the singular value decomposition (SVD) of a real
        /// N-by-N (upper or lower) bidiagonal matrix B:  B = U * S * VT,
        /// using a divide and conquer method, where S is a diagonal matrix
        /// with non-negative diagonal elements (the singular values of B), and
        /// U and VT are orthogonal matrices of left and right singular vectors,
        /// respectively. DBDSDC can be used to compute all singular values,
        /// and optionally, singular vectors or singular vectors in compact form. 
        /// </summary>
        public static void DBDSDC(
            MatrixTriangle a,
            char b,
            int c,
            Array1D<double> e,
            Array1D<double> f,
            Array2D<double> i,
            Array2D<double> k,
            Array1D<double> m,
            Array1D<int> n,
            Array1D<double> p,
            Array1D<int> q,
            out int r)
        {
            // All outputs start cleared so an early return leaves r at 0; r is assigned again
            // below after the locals, which is where validation actually begins.
            r = 0;

            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int diflStart = 0, difrStart = 0, givcolStart = 0, givnumStart = 0, givptrStart = 0, index = 0, cStart = 0, compq = 0, scaleInfo = 0, outer = 0, sStart = 0, uStart = 0, uplo = 0, 
            vtStart = 0, inner = 0, kStart = 0, maxIndex = 0, levelCount = 0, nMinus1 = 0, subSize = 0, permStart = 0, polesStart = 0, qStart = 0, smallSize = 0, smallSizePlusOne = 0, 
            sqre = 0, start = 0, workStart = 0, zStart = 0;
            double cosine = 0, eps = 0, originalNorm = 0, maxValue = 0, radius = 0, sine = 0;
            // Leading dimensions are read once up front; the checks below compare them with c, so
            // a U or VT too short for N rows when full vectors are wanted is rejected with -7 or
            // -9.
            int ldU = i.LeadingDimension;
            int ldVT = k.LeadingDimension;
            r = 0;
            uplo = 0;
            do
            {
                // Any triangle value other than Upper or Lower leaves uplo at 0, which is reported
                // as argument error -1.
                if (a == MatrixTriangle.Upper) uplo = 1;
                if (a == MatrixTriangle.Lower) uplo = 2;
                do
                {
                    // compq selects the output mode: 0 for values only, 1 for the compact form
                    // packed into m and n, 2 for explicit U and VT. Any other character gives -1
                    // and is rejected as error -2.
                    if (b == 'N') compq = 0;
                    else
                        do
                        {
                            if (b == 'P') compq = 1;
                            else
                                do
                                {
                                    if (b == 'I') compq = 2; else compq = -1;
                                } while (false);
                        } while (false);
                } while (false);
                do
                {
                    // Checks run in argument order and stop at the first failure, so r holds the
                    // negated position of the first bad argument only.
                    if (uplo == 0) r = -1;
                    else
                        do
                        {
                            if (compq < 0) r = -2;
                            else
                                do
                                {
                                    if (c < 0) r = -3;
                                    else
                                        do
                                        {
                                            if ((ldU < 1) || ((compq == 2) && (ldU < c))) r = -7;
                                            else
                                                do
                                                {
                                                    if ((ldVT < 1) || ((compq == 2) && (ldVT < c))) r = -9;
                                                } while (false);
                                        } while (false);
                                } while (false);
                        } while (false);
                } while (false);
                do
                {
                    if (r != 0)
                    {
                        // The error hook receives the positive argument position, so -r is passed;
                        // r stays negative for the caller.
                        ops.XERBLA("DBDSDC", -r);
                    }
                    else
                        do
                        {
                            // An empty matrix has no singular values; returning here skips the
                            // block-size query and leaves every array untouched.
                            if (c == 0) return;
                            // smallSize is the largest subproblem size handled directly rather
                            // than by further division; it also sets the stride of the
                            // compact-form storage used below.
                            smallSize = Ilaenv(9, "DBDSDC", " ", 0, 0, 0, 0);
                            do
                            {
                                // A 1-by-1 matrix only needs its sign moved into the singular
                                // vector. CopySign(1, e[0]) carries the sign of e[0], so U or the
                                // compact U entry becomes +1 or -1 and the value becomes |e[0]|.
                                if (c == 1)
                                {
                                    do
                                    {
                                        if (compq == 1)
                                        {
                                            m[0] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(1, e[0]);
                                            // In compact form the VT entry sits smallSize*c
                                            // entries past the U entry, matching the layout used
                                            // for the n > 1 case.
                                            m[smallSize * c] = 1;
                                        }
                                        else
                                            do
                                            {
                                                if (compq == 2)
                                                {
                                                    i[0, 0] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(1, e[0]);
                                                    k[0, 0] = 1;
                                                }
                                            } while (false);
                                    } while (false);
                                    // The absolute value is taken after the sign is recorded
                                    // above; reversing these two steps would always store +1 in U.
                                    e[0] = System.Math.Abs(e[0]);
                                }
                                else
                                    do
                                    {
                                        // The work area starts at 0 and the rotation block at
                                        // column 3; lower bidiagonal input moves both further on
                                        // (to 2c-2 and 5) so the rotations saved below are not
                                        // overwritten.
                                        nMinus1 = c - 1;
                                        workStart = 0;
                                        qStart = 3;
                                        do
                                        {
                                            if (compq == 1)
                                            {
                                                // The compact form keeps a copy of the diagonal and
                                                // off-diagonal, so the input bidiagonal can be
                                                // recovered from m later.
                                                ops.Copy(c, e, m.From(0));
                                                ops.Copy(c - 1, f, m.From(c));
                                            }
                                        } while (false);
                                        do
                                        {
                                            // A lower bidiagonal matrix is made upper by a sweep
                                            // of n-1 Givens rotations applied from the left. Each
                                            // one folds f[index] into the diagonal and pushes a
                                            // fill-in onto the superdiagonal.
                                            if (uplo == 2)
                                            {
                                                qStart = 5;
                                                workStart = ((2 * c) - 2);
                                                for (index = 0; index <= c - 2; index++)
                                                {
                                                    // V returns cosine and sine with radius = sqrt(e^2 +
                                                    // f^2); for example e = 3, f = 4 gives radius 5,
                                                    // cosine 0.6 and sine 0.8.
                                                    V(e[index], f[index], out cosine, out sine, out radius);
                                                    e[index] = radius;
                                                    f[index] = (sine * e[index + 1]);
                                                    // e[index + 1] must be read for f[index] before it
                                                    // is scaled here; swapping the two lines would use
                                                    // the rotated value.
                                                    e[index + 1] = (cosine * e[index + 1]);
                                                    do
                                                    {
                                                        if (compq == 1)
                                                        {
                                                            // In compact form the rotations are kept in columns
                                                            // 2c and 3c of m so the caller can replay them.
                                                            m[index + (2 * c)] = cosine;
                                                            m[index + (3 * c)] = sine;
                                                        }
                                                        else
                                                            do
                                                            {
                                                                if (compq == 2)
                                                                {
                                                                    // For explicit vectors the cosines fill p[0..n-2]
                                                                    // and the negated sines fill p[n-1..], the layout
                                                                    // read by the final rotation step that updates U.
                                                                    p[index] = cosine;
                                                                    p[nMinus1 + index] = -sine;
                                                                }
                                                            } while (false);
                                                    } while (false);
                                                }
                                            }
                                        } while (false);
                                        do
                                        {
                                            // Values only: the whole upper bidiagonal goes to the
                                            // implicit-QR style routine with no vector columns,
                                            // whatever the size.
                                            if (compq == 0)
                                            {
                                                DLASDQ(MatrixTriangle.Upper, 0, c, 0, 0, 0, e, f, k, i, i, p.From(workStart), out r);
                                            }
                                            else
                                                do
                                                {
                                                    // Problems no larger than smallSize are solved
                                                    // directly, without divide and conquer.
                                                    if (c <= smallSize)
                                                    {
                                                        do
                                                        {
                                                            if (compq == 2)
                                                            {
                                                                // U and VT are set to the identity first so that the
                                                                // direct solver builds up the singular vectors by
                                                                // accumulating its rotations into them.
                                                                O(MatrixTriangle.Both, c, c, 0, 1, i);
                                                                O(MatrixTriangle.Both, c, c, 0, 1, k);
                                                                DLASDQ(MatrixTriangle.Upper, 0, c, c, c, 0, e, f, k, i, i, p.From(workStart), out r);
                                                            }
                                                            else
                                                                do
                                                                {
                                                                    if (compq == 1)
                                                                    {
                                                                        // In compact form a small problem stores U and VT as
                                                                        // c-by-c blocks inside m. vtStart is placed c
                                                                        // columns after uStart, and both are shifted by
                                                                        // qStart so they do not overlap the rotation
                                                                        // columns.
                                                                        uStart = 1;
                                                                        vtStart = (uStart + c);
                                                                        O(MatrixTriangle.Both, c, c, 0, 1, m.AsArray2DFrom(uStart + ((qStart - 1) * c) - 1, c));
                                                                        O(MatrixTriangle.Both, c, c, 0, 1, m.AsArray2DFrom(vtStart + ((qStart - 1) * c) - 1, c));
                                                                        DLASDQ(
                                                                            MatrixTriangle.Upper,
                                                                            0,
                                                                            c,
                                                                            c,
                                                                            c,
                                                                            0,
                                                                            e,
                                                                            f,
                                                                            m.AsArray2DFrom(vtStart + ((qStart - 1) * c) - 1, c),
                                                                            m.AsArray2DFrom(uStart + ((qStart - 1) * c) - 1, c),
                                                                            m.AsArray2DFrom(uStart + ((qStart - 1) * c) - 1, c),
                                                                            p.From(workStart),
                                                                            out r);
                                                                    }
                                                                } while (false);
                                                        } while (false);
                                                    }
                                                    else
                                                        do
                                                        {
                                                            do
                                                            {
                                                                if (compq == 2)
                                                                {
                                                                    // Divide and conquer also accumulates into U and VT,
                                                                    // so they need to start as the identity.
                                                                    O(MatrixTriangle.Both, c, c, 0, 1, i);
                                                                    O(MatrixTriangle.Both, c, c, 0, 1, k);
                                                                }
                                                            } while (false);
                                                            // The matrix is scaled to unit max-norm to keep the
                                                            // merge steps in a safe floating-point range. A zero
                                                            // norm means every singular value is 0, and the
                                                            // values are already in e, so the routine returns
                                                            // early.
                                                            originalNorm = DLANST(MatrixNorm.Maximum, c, e, f);
                                                            if (originalNorm == 0) return;
                                                            // The diagonal and off-diagonal are divided by
                                                            // originalNorm here; the diagonal alone is
                                                            // multiplied back after the sort loop's input is
                                                            // ready. Vectors do not depend on the scale.
                                                            O('G', 0, 0, originalNorm, 1, c, 1, e.AsArray2DFrom(0, c), out scaleInfo);
                                                            O('G', 0, 0, originalNorm, 1, nMinus1, 1, f.AsArray2DFrom(0, nMinus1), out scaleInfo);
                                                            // eps is just under the machine epsilon. Entries
                                                            // below it are treated as negligible, both for
                                                            // splitting and for lifting tiny diagonal entries.
                                                            eps = 0.9 * DLAMCH('E');
                                                            // levelCount is the number of halvings needed to
                                                            // reach subproblems of at most smallSize+1. For
                                                            // example c = 100 and smallSize = 25 gives
                                                            // floor(log2(100/26)) + 1 = 1 + 1 = 2.
                                                            levelCount = ((int)(System.Math.Log(Convert.ToDouble(c) / Convert.ToDouble(smallSize + 1)) / System.Math.Log(2))) + 1;
                                                            smallSizePlusOne = (smallSize + 1);
                                                            do
                                                            {
                                                                if (compq == 1)
                                                                {
                                                                    // These offsets lay the compact-form arrays (U, VT,
                                                                    // DIFL, DIFR, Z, C, S, POLES, GIVNUM) out in
                                                                    // consecutive column blocks of m, and the integer
                                                                    // arrays (K, GIVPTR, PERM, GIVCOL) in n. Each block
                                                                    // is c entries per column, so the order of these
                                                                    // sums fixes the layout the caller must decode.
                                                                    uStart = 1;
                                                                    vtStart = (smallSize + 1);
                                                                    diflStart = vtStart + smallSizePlusOne;
                                                                    difrStart = diflStart + levelCount;
                                                                    zStart = difrStart + (levelCount * 2);
                                                                    cStart = zStart + levelCount;
                                                                    sStart = cStart + 1;
                                                                    polesStart = sStart + 1;
                                                                    givnumStart = polesStart + (2 * levelCount);
                                                                    kStart = 1;
                                                                    givptrStart = 2;
                                                                    permStart = 3;
                                                                    givcolStart = permStart + levelCount;
                                                                }
                                                            } while (false);
                                                            // A diagonal entry smaller than eps is replaced by
                                                            // eps with its own sign. This keeps each subproblem
                                                            // nonsingular at a cost below rounding level.
                                                            for (index = 0; index <= c - 1; index++)
                                                            {
                                                                if (System.Math.Abs(e[index]) < eps) e[index] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(eps, e[index]);
                                                            }
                                                            start = 0;
                                                            sqre = 0;
                                                            // The matrix is split wherever an off-diagonal entry
                                                            // is negligible, and each independent block is
                                                            // solved on its own. start marks the first row of
                                                            // the current block.
                                                            for (index = 0; index <= nMinus1 - 1; index++)
                                                            {
                                                                if ((System.Math.Abs(f[index]) < eps) || (index + 1 == nMinus1))
                                                                {
                                                                    // Before the last off-diagonal, a block ends just
                                                                    // after index.
                                                                    if (index + 1 < nMinus1)
                                                                    {
                                                                        subSize = index - start + 1;
                                                                    }
                                                                    else
                                                                        do
                                                                        {
                                                                            // At the last off-diagonal, a significant coupling
                                                                            // pulls the final row into the block, so it runs to
                                                                            // c.
                                                                            if (System.Math.Abs(f[index]) >= eps)
                                                                            {
                                                                                subSize = c - start;
                                                                            }
                                                                            else
                                                                                do
                                                                                {
                                                                                    // When the last coupling is negligible, the final
                                                                                    // row is a 1-by-1 block. It is handled inline like
                                                                                    // the n = 1 case: the sign goes into U and the
                                                                                    // absolute value into e.
                                                                                    subSize = index - start + 1;
                                                                                    do
                                                                                    {
                                                                                        if (compq == 2)
                                                                                        {
                                                                                            i[c - 1, c - 1] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(1, e[c - 1]);
                                                                                            k[c - 1, c - 1] = 1;
                                                                                        }
                                                                                        else
                                                                                            do
                                                                                            {
                                                                                                if (compq == 1)
                                                                                                {
                                                                                                    m[c + ((qStart - 1) * c) - 1] = Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(1, e[c - 1]);
                                                                                                    m[(c + ((smallSize + qStart - 1) * c)) - 1] = 1;
                                                                                                }
                                                                                            } while (false);
                                                                                    } while (false);
                                                                                    e[c - 1] = System.Math.Abs(e[c - 1]);
                                                                                } while (false);
                                                                        } while (false);
                                                                    do
                                                                    {
                                                                        // sqre is always 0 here, so each block is square.
                                                                        // Explicit vectors go to DLASD0 and the compact form to
                                                                        // DLASDA, with every output offset by start so that each
                                                                        // block writes into its own rows and columns.
                                                                        if (compq == 2) DLASD0(subSize, sqre, e.From(start), f.From(start), i.From(start, start), k.From(start, start), smallSize, q, p.From(workStart), out r);
                                                                        else
                                                                            DLASDA(
                                                                                compq,
                                                                                smallSize,
                                                                                subSize,
                                                                                sqre,
                                                                                e.From(start),
                                                                                f.From(start),
                                                                                m.AsArray2DFrom(start + ((uStart + qStart - 2) * c), c),
                                                                                m.AsArray2DFrom(start + ((vtStart + qStart - 2) * c), c),
                                                                                n.From(start + (kStart * c)),
                                                                                m.AsArray2DFrom(start + ((diflStart + qStart - 2) * c), c),
                                                                                m.AsArray2DFrom(start + ((difrStart + qStart - 2) * c), c),
                                                                                m.AsArray2DFrom(start + ((zStart + qStart - 2) * c), c),
                                                                                m.AsArray2DFrom(start + ((polesStart + qStart - 2) * c), c),
                                                                                n.From(start + (givptrStart * c)),
                                                                                n.AsArray2DFrom(start + (givcolStart * c), c),
                                                                                c,
                                                                                n.AsArray2DFrom(start + (permStart * c), c),
                                                                                m.AsArray2DFrom(start + ((givnumStart + qStart - 2) * c), c),
                                                                                m.From(start + ((cStart + qStart - 2) * c)),
                                                                                m.From(start + ((sStart + qStart - 2) * c)),
                                                                                p.From(workStart),
                                                                                q,
                                                                                out r);
                                                                    } while (false);
                                                                    // A failure in any block stops the whole routine,
                                                                    // leaving r set and the values unsorted and
                                                                    // unscaled.
                                                                    if (r != 0) return;
                                                                    // The next block begins right after the split point.
                                                                    start = index + 1;
                                                                }
                                                            }
                                                            // Only the diagonal is scaled back by originalNorm,
                                                            // because the singular values are all that e holds
                                                            // now.
                                                            O('G', 0, 0, 1, originalNorm, c, 1, e.AsArray2DFrom(0, c), out scaleInfo);
                                                        } while (false);
                                                } while (false);
                                            do
                                            {
                                                // Selection sort into decreasing order. For explicit
                                                // vectors the matching U columns and VT rows are
                                                // swapped as well, so that B = U*S*VT still holds.
                                                for (outer = 2; outer <= c; outer++)
                                                {
                                                    index = outer - 2;
                                                    maxIndex = index;
                                                    maxValue = e[index];
                                                    inner = outer - 1;
                                                    while (inner < c)
                                                    {
                                                        if (e[inner] > maxValue)
                                                        {
                                                            maxIndex = inner;
                                                            maxValue = e[inner];
                                                        }
                                                        inner = inner + 1;
                                                    }
                                                    do
                                                    {
                                                        if (maxIndex != index)
                                                        {
                                                            e[maxIndex] = e[index];
                                                            e[index] = maxValue;
                                                            do
                                                            {
                                                                // In compact form, swaps are not applied but
                                                                // recorded as a one-based permutation in n. An
                                                                // unchanged position records its own index plus one.
                                                                if (compq == 1) n[index] = maxIndex + 1;
                                                                else
                                                                    do
                                                                    {
                                                                        if (compq == 2)
                                                                        {
                                                                            ops.Swap(c, i.Column(index), i.Column(maxIndex));
                                                                            ops.Swap(c, k.Row(index), k.Row(maxIndex));
                                                                        }
                                                                    } while (false);
                                                            } while (false);
                                                        }
                                                        else
                                                            do
                                                            {
                                                                if (compq == 1) n[index] = index + 1;
                                                            } while (false);
                                                    } while (false);
                                                }
                                            } while (false);
                                        } while (false);
                                        do
                                        {
                                            if (compq == 1)
                                            {
                                                do
                                                {
                                                    // The last entry of n records whether the input was
                                                    // upper (1) or lower (0), so the caller knows
                                                    // whether the initial rotations must be replayed.
                                                    if (uplo == 1) n[c - 1] = 1; else n[c - 1] = 0;
                                                } while (false);
                                            }
                                        } while (false);
                                        do
                                        {
                                            // For lower input, the rotations saved in p are
                                            // applied to U last. They must come after the sort,
                                            // because the sort has already swapped U columns
                                            // within the rotated basis.
                                            if ((uplo == 2) && (compq == 2)) O(MatrixOperationSide.Left, 'V', 'B', c, c, p.From(0), p.From(c - 1), i);
                                        } while (false);
                                    } while (false);
                            } while (false);
                        } while (false);
                } while (false);
            } while (false);
        }

        /// <summary>
        /// DGECON estimates the reciprocal of the condition number of a general
        /// real matrix A, in either the 1-norm or the infinity-norm, using
        /// the LU factorization computed by DGETRF.
        /// </summary>
        public static void Dgecon(
            MatrixNorm a,
            int b,
            Array2D<double> c,
            double e,
            out double f,
            Array1D<double> i,
            Array1D<int> k,
            out int m)
        {
            // The outputs are cleared so that every return path leaves them defined. f = 0 also
            // stands for an exactly singular or overflow case.
            f = 0;
            m = 0;

            bool oneNorm = false;
            MatrixNorm normType = MatrixNorm.OneNorm;
            int maxIndex = 0, kase = 0, kase1 = 0;
            double estimate = 0, scale = 0, lowerScale = 0, safeMinimum = 0, upperScale = 0;
            Array1D<int> isave = new Array1D<int>(3);
            int ldA = c.LeadingDimension;
            m = 0;
            // Both sides of this test compare against OneNorm. Any other norm except InfinityNorm
            // is rejected with -1.
            oneNorm = (a == MatrixNorm.OneNorm) || (a == MatrixNorm.OneNorm);
            do
            {
                if (!(oneNorm || (a == MatrixNorm.InfinityNorm))) m = -1;
                else do
                    {
                        if (b < 0) m = -2;
                        else do
                            {
                                if (ldA < System.Math.Max(1, b)) m = -4;
                                else do
                                    {
                                        // e is the norm of the original matrix. A negative norm is
                                        // invalid.
                                        if (e < 0) m = -5;
                                    } while (false);
                            } while (false);
                    } while (false);
            } while (false);
            do
            {
                if (m != 0)
                {
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DGECON", -m);
                }
                else
                    do
                    {
                        f = 0;
                        do
                        {
                            // An empty matrix is defined to be perfectly conditioned, with a
                            // reciprocal of 1.
                            if (b == 0)
                            {
                                f = 1;
                            }
                            else
                                do
                                {
                                    // A zero matrix norm leaves the reciprocal condition at 0,
                                    // which means singular.
                                    if (e == 0) return;
                                    safeMinimum = DLAMCH('S');
                                    estimate = 0;
                                    normType = MatrixNorm.OneNorm;
                                    // kase1 is the kase value on which the estimator asks for
                                    // multiplication by inv(A). For the 1-norm that is kase 1; for
                                    // the infinity norm the roles of inv(A) and inv(A') swap.
                                    if (oneNorm) kase1 = 1; else kase1 = 2;
                                    kase = 0;
                                    while (true)
                                    {
                                        // This is reverse communication. The estimator sets kase
                                        // and the vector in i, this loop applies inv(A) or its
                                        // transpose to i, and the estimator is called again until
                                        // kase returns 0.
                                        DLACN2(b, i.From(b), i, k, ref estimate, ref kase, isave);
                                        if (kase == 0) break;
                                        do
                                        {
                                            if (kase == kase1)
                                            {
                                                // inv(A)*x is formed as inv(U)*inv(L)*x, so the unit
                                                // lower solve must come before the upper solve. The
                                                // scaled solves return scale factors to avoid
                                                // overflow.
                                                DLATRS(
                                                    MatrixTriangle.Lower,
                                                    TransposeOperation.None,
                                                    MatrixDiagonal.UnitDiagonal,
                                                    normType,
                                                    b,
                                                    c,
                                                    i,
                                                    out lowerScale,
                                                    i.From(2 * b),
                                                    out m);
                                                DLATRS(
                                                    MatrixTriangle.Upper,
                                                    TransposeOperation.None,
                                                    MatrixDiagonal.NonUnitDiagonal,
                                                    normType,
                                                    b,
                                                    c,
                                                    i,
                                                    out upperScale,
                                                    i.From(3 * b),
                                                    out m);
                                            }
                                            else
                                                do
                                                {
                                                    // The transpose reverses the order:
                                                    // inv(L')*inv(U')*x.
                                                    DLATRS(
                                                        MatrixTriangle.Upper,
                                                        TransposeOperation.Transpose,
                                                        MatrixDiagonal.NonUnitDiagonal,
                                                        normType,
                                                        b,
                                                        c,
                                                        i,
                                                        out upperScale,
                                                        i.From(3 * b),
                                                        out m);
                                                    DLATRS(
                                                        MatrixTriangle.Lower,
                                                        TransposeOperation.Transpose,
                                                        MatrixDiagonal.UnitDiagonal,
                                                        normType,
                                                        b,
                                                        c,
                                                        i,
                                                        out lowerScale,
                                                        i.From(2 * b),
                                                        out m);
                                                } while (false);
                                        } while (false);
                                        scale = (lowerScale * upperScale);
                                        // After the first pass the solver may reuse its column
                                        // norms, but normType is set back to OneNorm here so the
                                        // next call sees the same setting.
                                        normType = MatrixNorm.OneNorm;
                                        do
                                        {
                                            if (scale != 1)
                                            {
                                                maxIndex = Extreme.Mathematics.CoreImplementations.LinearAlgebra.AbsoluteMaxIndex(b, i);
                                                do
                                                {
                                                    // If undoing the scale would overflow, or the scale
                                                    // is zero, the routine stops with f still 0,
                                                    // reporting the matrix as singular to working
                                                    // precision.
                                                    if ((scale < (System.Math.Abs(i[maxIndex]) * safeMinimum)) || (scale == 0)) return;
                                                    // Dividing i by the combined scale restores the true
                                                    // product before it goes back to the estimator.
                                                    DRSCL(b, scale, i);
                                                } while (false);
                                            }
                                        } while (false);
                                    }
                                    do
                                    {
                                        // rcond = 1/(norm(inv(A)) * norm(A)). For example an
                                        // estimate of 50 with e = 4 gives 0.005. A zero estimate
                                        // leaves f at 0.
                                        if (estimate != 0) f = 1 / estimate / e;
                                    } while (false);
                                } while (false);
                        } while (false);
                    } while (false);
            } while (false);
        }

        /// <summary>
        /// DGETF2 computes an LU factorization of a general M-by-N matrix A
        /// using partial pivoting with row interchanges.
        /// 
        /// The factorization has the form
        ///    A = P * L * U
        /// where P is a permutation matrix, L is lower triangular with unit
        /// diagonal elements (lower trapezoidal if m &gt; n), and U is upper
        /// triangular (upper trapezoidal if m &lt; n).
        /// 
        /// This is the right-looking Level 2 BLAS version of the algorithm.
        /// </summary>
        public static void DGETF2(
            int a,
            int b,
            Array2D<double> c,
            Array1D<int> e,
            out int f)
        {
            // f is the info result: a negative value gives the position of a bad argument, and a
            // positive k means U[k,k] is exactly zero (one-based). The factorization still
            // completes in that case.
            f = 0;

            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            double safeMinimum = 0;
            int row = 0;
            int column = 0, pivot = 0;
            int ldA = c.LeadingDimension;
            Array1D<double> columnVector;
            f = 0;
            if (a < 0) f = -1;
            else if (b < 0) f = -2;
            else if (ldA < System.Math.Max(1, a)) f = -4;
            if (f != 0)
            {
                ops.XERBLA("DGETF2", -f);
            }
            else
            {
                // An empty dimension needs no work, and e is not touched.
                if ((a == 0) || (b == 0)) return;
                safeMinimum = DLAMCH('S');
                for (column = 0; column < System.Math.Min(a, b); column++)
                {
                    columnVector = c.Column(column);
                    // The pivot is the largest-magnitude entry on or below the diagonal in this
                    // column, giving partial pivoting. e stores it one-based, as row indices are
                    // stored everywhere here.
                    pivot = column + ops.AbsoluteMaxIndex(a - column, c.ColumnFrom(column, column));
                    e[column] = pivot + 1;
                    if (c[pivot, column] != 0)
                    {
                        // The whole row is swapped, including the L part already computed, so that
                        // L ends up consistent with P.
                        if (pivot != column) ops.Swap(b, c.Row(column), c.Row(pivot));
                        if (column + 1 < a)
                        {
                            // If the pivot is at least the safe minimum, multiplying by its
                            // reciprocal is faster and cannot overflow. Below that, 1/pivot may
                            // overflow, so each entry is divided instead.
                            if (System.Math.Abs(c[column, column]) >= safeMinimum)
                            {
                                ops.MultiplyInPlace(a - column - 1, 1 / c[column, column], c.ColumnFrom(column + 1, column));
                            }
                            else
                            {
                                for (row = 0; row <= a - column - 2; row++)
                                {
                                    columnVector[column + row + 1] = columnVector[column + row + 1] / columnVector[column];
                                }
                            }
                        }
                    }
                    else if (f == 0)
                    {
                        // Only the first zero pivot is recorded. Its column is left unscaled and
                        // elimination continues.
                        f = column + 1;
                    }
                    // The trailing submatrix gets the rank-1 update A22 -= l*u'. The last step has
                    // no trailing block, so it is skipped.
                    if (column + 1 < System.Math.Min(a, b))
                    {
                        ops.RankUpdate(a - column - 1, b - column - 1, -1, c.ColumnFrom(column + 1, column), c.RowFrom(column, column + 1), c.From(column + 1, column + 1));
                    }
                }
            }
        }

        /// <summary>
        /// DGETRF computes an LU factorization of a general M-by-N matrix A
        /// using partial pivoting with row interchanges.
        /// 
        /// The factorization has the form
        ///    A = P * L * U
        /// where P is a permutation matrix, L is lower triangular with unit
        /// diagonal elements (lower trapezoidal if m &gt; n), and U is upper
        /// triangular (upper trapezoidal if m &lt; n).
        /// 
        /// This is the right-looking Level 3 BLAS version of the algorithm.
        /// </summary>
        public static void Dgetrf(
            int a,
            int b,
            Array2D<double> c,
            Array1D<int> e,
            out int f)
        {
            // Same info convention as the unblocked routine. A positive value is the first zero
            // pivot over the whole matrix, not within one block.
            f = 0;

            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            int row = 0;
            int blockInfo = 0;
            int blockStart = 0, blockSize = 0, optimalBlockSize = 0;
            int ldA = c.LeadingDimension;
            f = 0;
            do
            {
                if (a < 0) f = -1;
                else do
                    {
                        if (b < 0) f = -2;
                        else do
                            {
                                if (ldA < System.Math.Max(1, a)) f = -4;
                            } while (false);
                    } while (false);
            } while (false);
            do
            {
                if (f != 0)
                {
                    ops.XERBLA("DGETRF", -f);
                }
                else
                    do
                    {
                        do
                        {
                            if ((a == 0) || (b == 0)) return;
                            // The block size comes from the tuning query. If it is 1 or at least
                            // min(m,n), blocking brings no gain and the unblocked routine does
                            // everything.
                            optimalBlockSize = Ilaenv(1, "DGETRF", " ", a, b, -1, -1);
                            do
                            {
                                if ((optimalBlockSize <= 1) || (optimalBlockSize >= System.Math.Min(a, b)))
                                {
                                    DGETF2(a, b, c, e, out f);
                                }
                                else
                                    do
                                    {
                                        for (blockStart = 0; blockStart <= System.Math.Min(a, b) - 1; blockStart += optimalBlockSize)
                                        {
                                            blockSize = System.Math.Min(System.Math.Min(a, b) - blockStart, optimalBlockSize);
                                            // The panel is factored on all rows from blockStart
                                            // down, so its pivot search covers the full remaining
                                            // column.
                                            DGETF2(a - blockStart, blockSize, c.From(blockStart, blockStart), e.From(blockStart), out blockInfo);
                                            do
                                            {
                                                // Panel info is relative to the panel, so blockStart
                                                // is added to report a global column. Only the first
                                                // singularity is kept.
                                                if ((f == 0) && (blockInfo > 0)) f = blockInfo + blockStart;
                                            } while (false);
                                            for (row = blockStart; row <= System.Math.Min(a, blockStart + blockSize) - 1; row++)
                                            {
                                                // Panel pivots are relative to the panel's first
                                                // row. Adding blockStart makes them global; they
                                                // stay one-based.
                                                e[row] = blockStart + e[row];
                                            }
                                            // The panel's row swaps are applied to the columns to
                                            // its left. The swaps within the panel itself were
                                            // already done by the panel factorization.
                                            O(blockStart, c, blockStart + 1, blockStart + blockSize, e, 1);
                                            do
                                            {
                                                if ((blockStart + blockSize) < b)
                                                {
                                                    // The same swaps are then applied to the columns to
                                                    // the right, before U12 is solved for. These two
                                                    // steps must stay in this order.
                                                    O(b - blockStart - blockSize, c.From(0, blockStart + blockSize), blockStart + 1, blockStart + blockSize, e, 1);
                                                    // This solves L11*U12 = A12 to give this block row
                                                    // of U.
                                                    ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, blockSize, b - blockStart - blockSize, 1, c.From(blockStart, blockStart), c.From(blockStart, blockStart + blockSize));
                                                    do
                                                    {
                                                        if ((blockStart + blockSize) < a)
                                                        {
                                                            // The trailing update A22 -= L21*U12 leaves the rest
                                                            // of the matrix ready for the next panel.
                                                            ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, a - blockStart - blockSize, b - blockStart - blockSize, blockSize, -1, c.From(blockStart + blockSize, blockStart), c.From(blockStart, blockStart + blockSize), 1, c.From(blockStart + blockSize, blockStart + blockSize));
                                                        }
                                                    } while (false);
                                                }
                                            } while (false);
                                        }
                                    } while (false);
                            } while (false);
                        } while (false);
                    } while (false);
            } while (false);
        }

        /// <summary>
        /// DGETRS solves a system of linear equations
        ///    A * X = B  or  A' * X = B
        /// with a general N-by-N matrix A using the LU factorization computed
        /// by DGETRF.
        /// </summary>
        public static void Dgetrs(
            TransposeOperation a,
            int b,
            int c,
            Array2D<double> e,
            Array1D<int> f,
            Array2D<double> i,
            out int k)
        {
            // i is the info result: a negative value gives the position of the first bad argument,
            // otherwise it stays 0.
            k = 0;

            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool notTransposed = false;
            int ldA = e.LeadingDimension;
            int ldB = i.LeadingDimension;
            k = 0;
            notTransposed = a == TransposeOperation.None;
            do
            {
                if (!notTransposed && !(a == TransposeOperation.Transpose) && !(a == TransposeOperation.ConjugateTranspose)) k = -1;
                else do
                    {
                        if (b < 0) k = -2;
                        else do
                            {
                                if (c < 0) k = -3;
                                else do
                                    {
                                        if (ldA < System.Math.Max(1, b)) k = -5;
                                        else do
                                            {
                                                if (ldB < System.Math.Max(1, b)) k = -8;
                                            } while (false);
                                    } while (false);
                            } while (false);
                    } while (false);
            } while (false);
            do
            {
                if (k != 0)
                {
                    ops.XERBLA("DGETRS", -k);
                }
                else
                    do
                    {
                        do
                        {
                            // With no unknowns or no right-hand sides there is nothing to solve,
                            // and B is left as given.
                            if ((b == 0) || (c == 0)) return;
                            do
                            {
                                if (notTransposed)
                                {
                                    // For A*X = B, with A = P*L*U, the row swaps are applied to B
                                    // in forward order, then L and then U are solved.
                                    O(c, i, 1, b, f, 1);
                                    ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, b, c, 1, e, i);
                                    ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal, b, c, 1, e, i);
                                }
                                else
                                    do
                                    {
                                        // For A'*X = B the steps run in reverse: U', then L', then
                                        // the swaps in reverse order (increment -1). The conjugate
                                        // transpose is treated the same way, since the data is
                                        // real.
                                        ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Upper, TransposeOperation.Transpose, MatrixDiagonal.NonUnitDiagonal, b, c, 1, e, i);
                                        ops.TriangularSolveInPlace(MatrixOperationSide.Left, MatrixTriangle.Lower, TransposeOperation.Transpose, MatrixDiagonal.UnitDiagonal, b, c, 1, e, i);
                                        O(c, i, 1, b, f, -1);
                                    } while (false);
                            } while (false);
                        } while (false);
                    } while (false);
            } while (false);
        }

        /// <summary>
        /// DGETRI computes the inverse of a matrix using the LU factorization
        /// computed by DGETRF.
        /// </summary>
        public static void Dgetri(
            int a,
            Array2D<double> b,
            Array1D<int> c,
            Array1D<double> e,
            int f,
            out int i)
        {
            i = 0;

            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool workspaceQuery = false;
            int row = 0, workSize = 0, column = 0, blockWidth = 0, blockColumn = 0, pivot = 0, ldWork = 0, optimalWork = 0, blockSize=0, minBlockSize = 0, lastBlockStart = 0;
            int ldA = b.LeadingDimension;
            i = 0;
            // The work estimate n*blockSize is written to e[0] before validation, so a workspace
            // query (f = -1) returns it without doing any other work.
            blockSize = Ilaenv(1, "DGETRI", " ", a, -1, -1, -1);
            optimalWork = a * blockSize;
            e[0] = optimalWork;
            workspaceQuery = f == -1;
            do
            {
                if (a < 0) i = -1;
                else do
                    {
                        if (ldA < System.Math.Max(1, a)) i = -3;
                        else do
                            {
                                // Work length must be at least max(1,n) unless only a size query
                                // is being made.
                                if ((f < System.Math.Max(1, a)) && !workspaceQuery) i = -6;
                            } while (false);
                    } while (false);
            } while (false);
            do
            {
                if (i != 0)
                {
                    ops.XERBLA("DGETRI", -i);
                }
                else
                    do
                    {
                        do
                        {
                            if (workspaceQuery) return;
                            do
                            {
                                if (a == 0) return;
                                // U is inverted in place first. A singular U (i > 0) returns with
                                // A partly overwritten.
                                Dtrtri(MatrixTriangle.Upper, MatrixDiagonal.NonUnitDiagonal, a, b, out i);
                                do
                                {
                                    if (i > 0) return;
                                    minBlockSize = 2;
                                    ldWork = a;
                                    do
                                    {
                                        // If the workspace cannot hold ldWork*blockSize, the block
                                        // size is cut to what fits. If it falls below the tuned
                                        // minimum, the unblocked path is used.
                                        if ((blockSize > 1) && (blockSize < a))
                                        {
                                            workSize = System.Math.Max(ldWork * blockSize, 1);
                                            do
                                            {
                                                if (f < workSize)
                                                {
                                                    blockSize = f / ldWork;
                                                    minBlockSize = System.Math.Max(2, Ilaenv(2, "DGETRI", " ", a, -1, -1, -1));
                                                }
                                            } while (false);
                                        }
                                        else
                                            workSize = a;
                                    } while (false);
                                    do
                                    {
                                        if ((blockSize < minBlockSize) || (blockSize >= a))
                                        {
                                            // Unblocked path: the system inv(A)*L = inv(U) is
                                            // solved for inv(A) one column at a time, from right
                                            // to left. L's column is copied out to work and zeroed
                                            // in b, because b receives the result.
                                            for (column = a - 2; column >= 0; column--)
                                            {
                                                for (row = column + 1; row <= a - 1; row++)
                                                {
                                                    e[row] = b[row, column];
                                                    b[row, column] = 0;
                                                }
                                                do
                                                {
                                                    if ((column + 1) < a)
                                                        ops.MultiplyAndAddInPlace(TransposeOperation.None, a, a - column - 1, -1, b.From(0, column + 1), e.From(column + 1), 1, b.Column(column));
                                                } while (false);
                                            }
                                        }
                                        else
                                        {
                                            // The last block starts at a multiple of blockSize
                                            // (one-based). For example n = 10 and blockSize = 4
                                            // gives 9, so blocks start at columns 8, 4 and 0
                                            // (zero-based) and the first one handled is 2 wide.
                                            lastBlockStart = ((a - 1) / blockSize * blockSize) + 1;
                                            // The step is negative, so the condition always takes
                                            // the column >= 0 branch and the blocks are walked
                                            // right to left.
                                            for (column = lastBlockStart - 1; -blockSize > 0 ? column <= 0 : column >= 0; column += -blockSize)
                                            {
                                                blockWidth = System.Math.Min(blockSize, a - column);
                                                for (blockColumn = column; blockColumn <= column + blockWidth - 1; blockColumn++)
                                                {
                                                    for (row = blockColumn + 1; row <= a - 1; row++)
                                                    {
                                                        // The strict lower part of this block column of L is
                                                        // moved into work with stride ldWork, and zeroed in
                                                        // b, before it is used as the right-hand side.
                                                        e[row + ((blockColumn - column) * ldWork)] = b[row, blockColumn];
                                                        b[row, blockColumn] = 0;
                                                    }
                                                }
                                                do
                                                {
                                                    if ((column + blockWidth) < a)
                                                        ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, a, blockWidth, a - column - blockWidth, -1, b.From(0, column + blockWidth), e.AsArray2DFrom(column + blockWidth, ldWork), 1, b.From(0, column));
                                                } while (false);
                                                // The block's own unit lower triangle is solved from
                                                // the right, after the contribution of the later
                                                // blocks has been subtracted above.
                                                ops.TriangularSolveInPlace(MatrixOperationSide.Right, MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal, a, blockWidth, 1, e.AsArray2DFrom(column, ldWork), b.From(0, column));
                                            }
                                        }
                                    } while (false);
                                    // inv(A) = inv(U)*inv(L)*P, so the pivots are applied as
                                    // column swaps in reverse order. The last pivot is skipped,
                                    // since it can only refer to itself.
                                    for (column = a - 2; column >= 0; column--)
                                    {
                                        pivot = c[column] - 1;
                                        do
                                        {
                                            if (pivot != column) ops.Swap(a, b.Column(column), b.Column(pivot));
                                        } while (false);
                                    }
                                    // e[0] reports the work size that this call actually planned
                                    // for.
                                    e[0] = workSize;
                                } while (false);
                            } while (false);
                        } while (false);
                    } while (false);
            } while (false);
        }

        /// <summary>
        /// DGEBAK forms the right or left eigenvectors of a real general matrix
        /// by backward transformation on the computed eigenvectors of the
        /// balanced matrix.
        /// </summary>
        public static void DGEBAK(
            char a,
            MatrixOperationSide b,
            int c,
            int e,
            int f,
            Array1D<double> i,
            int k,
            Array2D<double> m,
            out int n)
        {
            // n is the info result: a negative value gives the position of the first bad argument.
            n = 0;

            LinearAlgebraOperations<double, DoubleComplex> ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            bool leftSide = false;
            bool rightSide = false;
            int row = 0, index = 0, pivot = 0;
            double scale = 0;
            int ldV = m.LeadingDimension;
            rightSide = b == MatrixOperationSide.Right;
            leftSide = b == MatrixOperationSide.Left;
            n = 0;
            do
            {
                if (!((a == 'N') || (a == 'P') || (a == 'S') || (a == 'B'))) n = -1;
                else do
                    {
                        if (!rightSide && !leftSide) n = -2;
                        else do
                            {
                                if (c < 0) n = -3;
                                else do
                                    {
                                        // e and f are the one-based row range left by balancing.
                                        // They need 1 <= e <= f <= c. For c = 0, e must still be
                                        // 1, and f may be 0.
                                        if ((e < 1) || (e > System.Math.Max(1, c))) n = -4;
                                        else do
                                            {
                                                if ((f < System.Math.Min(e, c)) || (f > c)) n = -5;
                                                else do
                                                    {
                                                        if (k < 0) n = -7;
                                                        else do
                                                            {
                                                                if (ldV < System.Math.Max(1, c)) n = -9;
                                                            } while (false);
                                                    } while (false);
                                            } while (false);
                                    } while (false);
                            } while (false);
                    } while (false);
            } while (false);
            do
            {
                if (n != 0)
                {
                    ops.XERBLA("DGEBAK", -n);
                }
                else
                    do
                    {
                        do
                        {
                            if (c == 0) return;
                            do
                            {
                                // With no eigenvector columns, or with job 'N', nothing is
                                // transformed.
                                if (k == 0) return;
                                do
                                {
                                    if (a == 'N') return;
                                    do
                                    {
                                        // If the balanced range is a single row (e == f), scaling
                                        // is skipped, though the permutation part still runs.
                                        if (e == f)
                                        {
                                        }
                                        else
                                            do
                                            {
                                                do
                                                {
                                                    if ((a == 'S') || (a == 'B'))
                                                    {
                                                        do
                                                        {
                                                            if (rightSide)
                                                            {
                                                                // Right eigenvectors are transformed by D*V, so each
                                                                // row is multiplied by its scale factor. Left
                                                                // eigenvectors use inv(D), the reciprocal.
                                                                for (row = e - 1; row <= f - 1; row++)
                                                                {
                                                                    scale = i[row];
                                                                    ops.MultiplyInPlace(k, scale, m.Row(row));
                                                                }
                                                            }
                                                        } while (false);
                                                        do
                                                        {
                                                            if (leftSide)
                                                            {
                                                                for (row = e - 1; row <= f - 1; row++)
                                                                {
                                                                    scale = (1) / i[row];
                                                                    ops.MultiplyInPlace(k, scale, m.Row(row));
                                                                }
                                                            }
                                                        } while (false);
                                                    }
                                                } while (false);
                                            } while (false);
                                    } while (false);
                                    do
                                    {
                                        if ((a == 'P') || (a == 'B'))
                                        {
                                            do
                                            {
                                                if (rightSide)
                                                {
                                                    // Rows outside the range e..f were permuted during
                                                    // balancing and are swapped back here. Rows inside
                                                    // the range are skipped, because i holds scale
                                                    // factors for them, not pivots.
                                                    for (index = 0; index <= c - 1; index++)
                                                    {
                                                        row = index;
                                                        do
                                                        {
                                                            if ((row + 1 >= e) && (row < f))
                                                            {
                                                            }
                                                            else
                                                                do
                                                                {
                                                                    // Rows above the range are visited from e-2 down to
                                                                    // 0, undoing the balancing swaps in reverse order.
                                                                    // Rows below the range are visited upward from f.
                                                                    if (row + 1 < e) row = e - index - 2;
                                                                    // Outside the balanced range, i holds one-based row
                                                                    // indices stored as doubles, so the value is
                                                                    // truncated to an int and shifted to zero-based.
                                                                    pivot = (int)i[row] - 1;
                                                                    do
                                                                    {
                                                                        if (pivot != row) ops.Swap(k, m.Row(row), m.Row(pivot));
                                                                    } while (false);
                                                                } while (false);
                                                        } while (false);
                                                    }
                                                }
                                            } while (false);
                                            do
                                            {
                                                if (leftSide)
                                                {
                                                    for (index = 0; index <= c - 1; index++)
                                                    {
                                                        row = index;
                                                        do
                                                        {
                                                            if ((row + 1 >= e) && (row < f))
                                                            {
                                                            }
                                                            else
                                                                do
                                                                {
                                                                    if (row + 1 < e) row = e - index - 2;
                                                                    pivot = (int)i[row] - 1;
                                                                    do
                                                                    {
                                                                        if (pivot != row) ops.Swap(k, m.Row(row), m.Row(pivot));
                                                                    } while (false);
                                                                } while (false);
                                                        } while (false);
                                                    }
                                                }
                                            } while (false);
                                        }
                                    } while (false);
                                } while (false);
                            } while (false);
                        } while (false);
                    } while (false);
            } while (false);
        }
    }
}
