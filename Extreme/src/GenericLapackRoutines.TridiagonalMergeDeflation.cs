namespace Extreme {
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;

    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Merges two solved halves (sizes n1 and n-n1) into one rank-one update, deflating columns
        /// whose z entry is negligible or that a rotation can merge; eigenCount returns the number
        /// of non-deflated eigenvalues, and info is negative for a bad argument.
        /// </summary>
        public static void O(out int eigenCount, int n, int n1, Array1D<A> d, Array2D<A> q, Array1D<int> indexQ, ref A rho, Array1D<A> z, Array1D<A> lambda, Array1D<A> weights, Array1D<A> q2, Array1D<int> index, Array1D<int> indexC, Array1D<int> indexP, Array1D<int> columnType, out int info)
        {
            eigenCount = 0;
            info = 0;
            var columnTotals = new Array1D<int>(4);
            var partialSums = new Array1D<int>(4);
            int type = 0;
            int i = 0;
            int zMax = 0;
            int iq1 = 0;
            int iq2 = 0;
            int j = 0;
            int dMax = 0;
            int js = 0;
            int k2 = 0;
            int secondStart = 0;
            int n2 = 0;
            int nj = 0;
            int pj = 0;
            A cosine = Operations<A>.Zero;
            A eps = Operations<A>.Zero;
            A sine = Operations<A>.Zero;
            A temp = Operations<A>.Zero;
            A tau = Operations<A>.Zero;
            A tol = Operations<A>.Zero;
            int ldq = q.LeadingDimension;
            info = 0;
            if (!(n >= 0)) {
                info =  -2;
            } else if (!(ldq >= Math.Max(1, n))) {
                info =  -6;
            } else if (!(Math.Min(1, n / 2) <= n1 && !(n / 2 < n1))) {
                info =  -3;
            }
            if (!(info == 0)) {
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLAED2", -info);
                return;
            }
            if (n == 0) {
                return;
            }
            n2 = n - n1;
            secondStart = n1;
            // Negating the second half of z makes rho non-negative without changing the product
            // rho*z*z'.
            if (Operations<A>.LessThan.Invoke(rho, Operations<A>.Zero)) {
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(
                    n2, Operations<A>.Negate.Invoke(Operations<A>.One), z.From(secondStart));
            }
            // Scaling z by 1/sqrt(2) and rho by 2 leaves rho*z*z' unchanged and gives z unit norm
            // when both halves carried unit-norm pieces.
            temp = Operations<A>.Divide.Invoke(Operations<A>.One, Operations<A>.Sqrt(Operations<A>.FromInt32.Invoke(2)));
            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(n, temp, z);
            rho = Operations<A>.Abs(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), rho));
            // indexQ is 1-based and local to each half, so second-half entries are shifted by n1
            // to address the combined d.
            for (i = secondStart; i < n; ++i) {
                indexQ[i] = indexQ[i] + n1;
            }
            for (i = 0; i < n; ++i) {
                lambda[i] = d[indexQ[i] - 1];
            }
            // Merges the two already-sorted halves of lambda into one ascending permutation held
            // in indexC.
            GenericLapackRoutines<A>.DLAMRG(n1, n2, lambda, 1, 1, indexC);
            for (i = 0; i < n; ++i) {
                index[i] = indexQ[indexC[i] - 1];
            }
            zMax = Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, z);
            dMax = Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(n, d);
            eps = GenericLapackRoutines<A>.DLAMCH('E');
            // The tolerance is 8*eps times the largest magnitude in d or z; values of rho*|z| at
            // or below it count as zero.
            tol = Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(8), eps), Operations<A>.Max(Operations<A>.Abs(d[dMax]), Operations<A>.Abs(z[zMax])));
            // When even the largest rho*|z| is negligible, every eigenvalue deflates, so q and d
            // are simply reordered into ascending order and the routine returns with eigenCount 0.
            if (Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Multiply.Invoke(rho, Operations<A>.Abs(z[zMax])), tol)) {
                eigenCount = 0;
                iq2 = 0;
                for (j = 0; j < n; ++j) {
                    i = index[j] - 1;
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n, q.Column(i), q2.From(iq2));
                    lambda[j] = d[i];
                    iq2 += n;
                }
                GenericLapackRoutines<A>.V(Extreme.Mathematics.MatrixTriangle.Both, n, n, q2.AsArray2DFrom(0, n), q);
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n, lambda, d);
                return;
            }
            // Column types: 1 means nonzero only in the top half, 2 mixed, 3 only in the bottom
            // half, 4 deflated. The halves start as types 1 and 3.
            ArrayKernels.O<int>(n1, 1, columnType);
            ArrayKernels.O<int>(n - secondStart, 3, columnType.From(secondStart));
            eigenCount = 0;
            k2 = n;
            bool allDeflated = false;
            // Deflated columns fill indexP from the end backwards. This loop stops at the first
            // surviving column, which becomes the pending column pj.
            for (j = 0; j < n; ++j) {
                nj = index[j] - 1;
                if (Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Multiply.Invoke(rho, Operations<A>.Abs(z[nj])), tol)) {
                    --k2;
                    columnType[nj] = 4;
                    indexP[k2] = nj + 1;
                    if (j + 1 == n) {
                        allDeflated = true;
                        break;
                    }
                } else {
                    pj = nj;
                    break;
                }
            }
            if (!allDeflated) {
                while (true) {
                    // j is advanced before the bound check, so at j == n index[n] is read once
                    // before the loop exits; index must therefore be able to hold that extra
                    // element.
                    ++j;
                    nj = index[j] - 1;
                    if (j + 1 > n) {
                        break;
                    }
                    if (Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Multiply.Invoke(rho, Operations<A>.Abs(z[nj])), tol)) {
                        --k2;
                        columnType[nj] = 4;
                        indexP[k2] = nj + 1;
                        continue;
                    }
                    sine = z[pj];
                    cosine = z[nj];
                    // Sets up a Givens rotation that would zero z[pj] and fold its weight into
                    // z[nj], with tau as the combined length.
                    tau = GenericLapackRoutines<A>.doa(cosine, sine);
                    temp = Operations<A>.Subtract.Invoke(d[nj], d[pj]);
                    cosine = Operations<A>.Divide.Invoke(cosine, tau);
                    sine = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(sine, tau));
                    // The rotation is applied only when the off-diagonal term it would create,
                    // |(d[nj]-d[pj])*c*s|, is within tol, meaning the two values are close enough
                    // to merge. Otherwise pj is kept as a surviving eigenvalue.
                    if (!Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Abs(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(temp, cosine), sine)), tol)) {
                        eigenCount = eigenCount + 1;
                        lambda[eigenCount - 1] = d[pj];
                        weights[eigenCount - 1] = z[pj];
                        indexP[eigenCount - 1] = pj + 1;
                        pj = nj;
                        continue;
                    }
                    z[nj] = tau;
                    z[pj] = Operations<A>.Zero;
                    // A rotation that mixes a top-half column with a bottom-half column produces a
                    // column that is nonzero in both halves.
                    if (columnType[nj] != columnType[pj]) {
                        columnType[nj] = 2;
                    }
                    columnType[pj] = 4;
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Rotate(n, q.Column(
                        pj), q.Column(nj), cosine, sine);
                    // Rotates the diagonal pair. The deflated value moves to d[pj], and d[nj]
                    // carries on as the new pending value.
                    temp = Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(d[pj], Operations<A>.Pow(cosine, 2)), Operations<A>.Multiply.Invoke(d[nj], Operations<A>.Pow(sine, 2)));
                    d[nj] = Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(d[pj], Operations<A>.Pow(sine, 2)), Operations<A>.Multiply.Invoke(d[nj], Operations<A>.Pow(cosine, 2)));
                    d[pj] = temp;
                    --k2;
                    i = 0;
                    // Insertion step that keeps the deflated tail of indexP in ascending order of
                    // d after the newly deflated value is added.
                    while (k2 + i + 2 <= n && Operations<A>.LessThan.Invoke(d[pj], d[indexP[k2 + i + 1] - 1])) {
                        indexP[k2 + i] = indexP[k2 + i + 1];
                        indexP[k2 + i + 1] = pj + 1;
                        ++i;
                    }
                    indexP[k2 + i] = pj + 1;
                    pj = nj;
                }
            }
            // Records the last pending column, which is always a survivor at this point.
            eigenCount = eigenCount + 1;
            lambda[eigenCount - 1] = d[pj];
            weights[eigenCount - 1] = z[pj];
            indexP[eigenCount - 1] = pj + 1;
            ArrayKernels.O<int>(4, 0, columnTotals);
            for (j = 0; j < n; ++j) {
                type = columnType[j] - 1;
                columnTotals[type] = columnTotals[type] + 1;
            }
            // 1-based start offsets for each type group. For example, totals (2,1,3,4) give starts
            // 1, 3, 4, 7.
            partialSums[0] = 1;
            partialSums[1] = columnTotals[0] + 1;
            partialSums[2] = partialSums[1] + columnTotals[1];
            partialSums[3] = partialSums[2] + columnTotals[2];
            eigenCount = n - columnTotals[3];
            // Stable bucket sort of indexP by column type. indexC records each column's position
            // within indexP.
            for (j = 0; j < n; ++j) {
                js = indexP[j] - 1;
                type = columnType[js] - 1;
                index[partialSums[type] - 1] = js + 1;
                indexC[partialSums[type] - 1] = j + 1;
                partialSums[type] = partialSums[type] + 1;
            }
            i = 0;
            iq1 = 0;
            // q2 is packed with type-1 and type-2 top parts (n1 rows each) first, then type-2 and
            // type-3 bottom parts (n2 rows each), then full deflated columns (n rows each). The
            // compact layout lets later multiplies skip the known zero blocks.
            iq2 = (columnTotals[0] + columnTotals[1]) * n1;
            for (j = 0; j < columnTotals[0]; ++j) {
                js = index[i] - 1;
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n1, q.Column(js), q2.From(iq1));
                z[i] = d[js];
                i++;
                iq1 += n1;
            }
            for (j = 0; j < columnTotals[1]; ++j) {
                js = index[i] - 1;
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n1, q.Column(js), q2.From(iq1));
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n2, q.ColumnFrom(n1, js), q2.From(iq2));
                z[i] = d[js];
                i++;
                iq1 += n1;
                iq2 += n2;
            }
            for (j = 0; j < columnTotals[2]; ++j) {
                js = index[i] - 1;
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n2, q.ColumnFrom(n1, js), q2.From(iq2));
                z[i] = d[js];
                i++;
                iq2 += n2;
            }
            // iq1 marks where the deflated full columns begin in q2.
            iq1 = iq2;
            for (j = 0; j < columnTotals[3]; ++j) {
                js = index[i] - 1;
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n, q.Column(js), q2.From(iq2));
                iq2 += n;
                z[i] = d[js];
                i++;
            }
            // Deflated eigenvectors and eigenvalues are final, so they are copied into the tail of
            // q and d.
            if (eigenCount < n) {
                GenericLapackRoutines<A>.V(Extreme.Mathematics.MatrixTriangle.Both, n, columnTotals[3], q2.AsArray2DFrom(iq1, n), q.From(0, eigenCount));
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(n - eigenCount, z.From(eigenCount), d.From(eigenCount));
            }
            // Saves the four type counts into columnType for later stages.
            ArrayKernels.O<int>(4, columnTotals, columnType);
        }

        /// <summary>
        /// Closed-form solution of the two-pole secular equation 1 + rho*(z0^2/(d0-x) +
        /// z1^2/(d1-x)) = 0, with d[0] &lt; d[1] required. index selects the root; delta returns
        /// the normalized eigenvector.
        /// </summary>
        public static void O(int index, Array1D<A> d, Array1D<A> z, Array1D<A> delta, A rho, out A lambda)
        {
            lambda = Operations<A>.Zero;
            A linear = Operations<A>.Zero;
            A constant = Operations<A>.Zero;
            A del = Operations<A>.Zero;
            A tau = Operations<A>.Zero;
            A norm = Operations<A>.Zero;
            A w = Operations<A>.Zero;
            del = Operations<A>.Subtract.Invoke(d[1], d[0]);
            if (index == 1) {
                // The sign of w, the secular function at the midpoint of the two poles, shows
                // which pole root 1 lies nearer to. tau is then measured from that pole to limit
                // cancellation.
                w = Operations<A>.Add.Invoke(Operations<A>.One, Operations<A>.Divide.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), rho), Operations<A>.Subtract.Invoke(Operations<A>.Multiply.Invoke(z[1],z[1]), Operations<A>.Multiply.Invoke(z[0],z[0]))), del));
                if (Operations<A>.GreaterThan.Invoke(w, Operations<A>.Zero)) {
                    linear = Operations<A>.Add.Invoke(del, Operations<A>.Multiply.Invoke(rho, Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(z[0],z[0]), Operations<A>.Multiply.Invoke(z[1],z[1]))));
                    constant = Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(rho, z[0]), z[0]), del);
                    // A rationalized quadratic root is used in place of the textbook formula to
                    // avoid subtracting two nearly equal values.
                    tau = Operations<A>.Divide.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), constant), Operations<A>.Add.Invoke(linear, Operations<A>.Sqrt(Operations<A>.Abs(Operations<A>.Subtract.Invoke(Operations<A>.Multiply.Invoke(linear,linear), Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(4), constant))))));
                    lambda = Operations<A>.Add.Invoke(d[0], tau);
                    delta[0] = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(z[0], tau));
                    delta[1] = Operations<A>.Divide.Invoke(z[1], Operations<A>.Subtract.Invoke(del, tau));
                }
                else {
                    linear = Operations<A>.Add.Invoke(Operations<A>.Negate.Invoke(del), Operations<A>.Multiply.Invoke(rho, Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(z[0],z[0]), Operations<A>.Multiply.Invoke(z[1],z[1]))));
                    constant = Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(rho, z[1]), z[1]), del);
                    if (Operations<A>.GreaterThan.Invoke(linear, Operations<A>.Zero)) {
                        tau = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), constant), Operations<A>.Add.Invoke(linear, Operations<A>.Sqrt(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(linear,linear), Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(4), constant))))));
                    }
                    else {
                        tau = Operations<A>.Divide.Invoke(Operations<A>.Subtract.Invoke(linear, Operations<A>.Sqrt(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(linear,linear), Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(4), constant)))), Operations<A>.FromInt32.Invoke(2));
                    }
                    lambda = Operations<A>.Add.Invoke(d[1], tau);
                    delta[0] = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(z[0], Operations<A>.Add.Invoke(del, tau)));
                    delta[1] = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(z[1], tau));
                }
                norm = Operations<A>.Sqrt(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(delta[0],delta[0]), Operations<A>.Multiply.Invoke(delta[1],delta[1])));
                delta[0] = Operations<A>.Divide.Invoke(delta[0], norm);
                delta[1] = Operations<A>.Divide.Invoke(delta[1], norm);
            }
            else {
                // The second root lies above d[1], so tau is the offset from d[1], and the branch
                // on sign(linear) again picks the form that avoids cancellation.
                linear = Operations<A>.Add.Invoke(Operations<A>.Negate.Invoke(del), Operations<A>.Multiply.Invoke(rho, Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(z[0],z[0]), Operations<A>.Multiply.Invoke(z[1],z[1]))));
                constant = Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(rho, z[1]), z[1]), del);
                if (Operations<A>.GreaterThan.Invoke(linear, Operations<A>.Zero)) {
                    tau = Operations<A>.Divide.Invoke(Operations<A>.Add.Invoke(linear, Operations<A>.Sqrt(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(linear,linear), Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(4), constant)))), Operations<A>.FromInt32.Invoke(2));
                }
                else {
                    tau = Operations<A>.Divide.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), constant), Operations<A>.Add.Invoke(Operations<A>.Negate.Invoke(linear), Operations<A>.Sqrt(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(linear,linear), Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(4), constant)))));
                }
                lambda = Operations<A>.Add.Invoke(d[1], tau);
                delta[0] = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(z[0], Operations<A>.Add.Invoke(del, tau)));
                delta[1] = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(z[1], tau));
                norm = Operations<A>.Sqrt(Operations<A>.Add.Invoke(Operations<A>.Multiply.Invoke(delta[0],delta[0]), Operations<A>.Multiply.Invoke(delta[1],delta[1])));
                delta[0] = Operations<A>.Divide.Invoke(delta[0], norm);
                delta[1] = Operations<A>.Divide.Invoke(delta[1], norm);
            }
        }
    }
}
