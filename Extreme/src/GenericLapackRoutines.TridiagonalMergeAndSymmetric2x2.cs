using Extreme.Mathematics;
using Extreme.Collections;
using System;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        public static void O(int n, int tlvls, int curlvl, int curpbm, Array1D<int> prmptr, Array1D<int> perm,
            Array1D<int> givptr, Array2D<int> givcol, Array2D<A> givnum,
            Array1D<A> q, Array1D<int> qptr, Array1D<A> z, Array1D<A> ztemp, out int info)
        {
            info = 0;
            // test the input parameters.

            info = 0;
            if (n < 0)
                info = -1;
            if (info != 0)
            {
                Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLAEDA", -info);
                return;
            }

            // quick return if possible

            if (n == 0) return;

            // calculate and copy the z-vector for the sub-problem.

            int mid, curr, ptr, bsiz1, bsiz2, psiz1, psiz2, zptr1, level, k;
            mid = n / 2;
            ptr = 1;
            // qptr is indexed zero-based, so curr is found by offsetting into the tree and
            // subtracting 2. With curpbm = 1 and curlvl = 2 this gives 1 + 4 + 2 - 2 = 5.
            curr = ptr + curpbm * (int)Elementary.Pow(2.0, curlvl) + (int)Elementary.Pow(2.0, curlvl - 1) - 2;
            // Each qptr difference is the square of a stored block's order, because a block's size
            // is recorded as k². The square root recovers the order. The 0.5 absorbs a root that
            // falls slightly below the integer. A difference of 16 gives order 4.
            bsiz1 = Operations<A>.ToInt32(Operations<A>.Add(Operations<A>.FromDouble(0.5), Operations<A>.Sqrt(Operations<A>.FromInt32(qptr[curr + 1] - qptr[curr]))));
            bsiz2 = Operations<A>.ToInt32(Operations<A>.Add(Operations<A>.FromDouble(0.5), Operations<A>.Sqrt(Operations<A>.FromInt32(qptr[curr + 2] - qptr[curr + 1]))));
            // Positions of z outside the two blocks are set to zero.
            ArrayKernels.O(mid - bsiz1, Operations<A>.Zero, z);
            // This starts at the last entry of the first block's first column and steps by bsiz1,
            // which picks out that block's last row. The next copy starts at the second block's
            // first entry and takes its first row.
            Mathematics.Generic.CoreImplementations<A>.Blas.Copy(bsiz1, q.From(qptr[curr] + bsiz1 - 2, bsiz1), z.From(mid - bsiz1));
            Mathematics.Generic.CoreImplementations<A>.Blas.Copy(bsiz2, q.From(qptr[curr + 1] - 1, bsiz2), z.From(mid));
            ArrayKernels.O(n - mid - bsiz2, Operations<A>.Zero, z.From(mid + bsiz2));


            // loop thru remaining levels 1 -> curlvl.


            ptr = (int)Elementary.Pow(2.0, tlvls) + 1;
            for (level = 0; level <= curlvl - 2; level++)
            {
                // compute the z-vector of the level-th updating soln.

                curr = ptr + curpbm * (int)Elementary.Pow(2.0, curlvl - level - 1)
                    + (int)Elementary.Pow(2.0, curlvl - level - 2) - 2;
                psiz1 = prmptr[curr + 1] - prmptr[curr];
                psiz2 = prmptr[curr + 2] - prmptr[curr + 1];
                zptr1 = mid - psiz1;
                // givptr, givcol and perm are 1-based, which explains the -1 and -2 offsets. The
                // rotations are applied before the permutation is gathered.
                for (k = givptr[curr] - 1; k <= givptr[curr + 1] - 2; k++)
                {
                    Mathematics.Generic.CoreImplementations<A>.Blas.Rotate(1, z.From(zptr1 + givcol[0, k] - 1), z.From(zptr1 + givcol[1, k] - 1), givnum[0, k], givnum[1, k]);
                }
                for (k = givptr[curr + 1] - 1; k <= givptr[curr + 2] - 2; k++)
                {
                    Mathematics.Generic.CoreImplementations<A>.Blas.Rotate(1, z.From(mid + givcol[0, k] - 1), z.From(mid + givcol[1, k] - 1), givnum[0, k], givnum[1, k]);
                }

                // copy the new arrays into ztemp where the z-vector
                // will be used.

                psiz1 = prmptr[curr + 1] - prmptr[curr];
                psiz2 = prmptr[curr + 2] - prmptr[curr + 1];
                // k starts at -1 to undo the 1-based values of prmptr. ztemp gathers z in permuted
                // order.
                for (k = -1; k <= psiz1 - 2; k++)
                {
                    ztemp[k + 1] = z[zptr1 + perm[prmptr[curr] + k] - 1];
                }
                for (k = -1; k <= psiz2 - 2; k++)
                {
                    ztemp[psiz1 + k + 1] = z[mid + perm[prmptr[curr + 1] + k] - 1];
                }

                // compute updated z-vector.

                bsiz1 = Operations<A>.ToInt32(Operations<A>.Add(Operations<A>.FromDouble(0.5), Operations<A>.Sqrt(Operations<A>.FromInt32(qptr[curr + 1] - qptr[curr]))));
                bsiz2 = Operations<A>.ToInt32(Operations<A>.Add(Operations<A>.FromDouble(0.5), Operations<A>.Sqrt(Operations<A>.FromInt32(qptr[curr + 2] - qptr[curr + 1]))));

                // Only the leading bsiz1 entries are multiplied by the transposed block. The
                // remaining psiz1 - bsiz1 entries are copied through unchanged.
                if (bsiz1 > 0)
                    Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                        bsiz1, bsiz1, Operations<A>.One, q.AsArray2DFrom(qptr[curr] - 1, bsiz1), ztemp.From(0), Operations<A>.Zero, z.From(zptr1));
                Mathematics.Generic.CoreImplementations<A>.Blas.Copy(psiz1 - bsiz1, ztemp.From(bsiz1), z.From(zptr1 + bsiz1));
                if (bsiz2 > 0)
                    Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.Transpose,
                         bsiz2, bsiz2, Operations<A>.One, q.AsArray2DFrom(qptr[curr + 1] - 1, bsiz2), ztemp.From(psiz1), Operations<A>.Zero, z.From(mid));
                Mathematics.Generic.CoreImplementations<A>.Blas.Copy(psiz2 - bsiz2, ztemp.From(psiz1 + bsiz2), z.From(mid + bsiz2));
                // This moves ptr to the next level's segment, which is 2^(tlvls - level - 1)
                // entries long.
                ptr = ptr + (int)Elementary.Pow(2.0, tlvls - level - 1);
            }
        }

        // DLAED7 computes the updated eigensystem of a diagonal
        // matrix after a rank one modification.
        public static void O(int icompq, int n, int qsiz, int tlvls, int curlvl, int curpbm, Array1D<A> d, Array2D<A> q, Array1D<int> indxq, A rho,
            int cutpnt, Array1D<A> qstore, Array1D<int> qptr, Array1D<int> prmptr, Array1D<int> perm, Array1D<int> givptr, Array2D<int> givcol,
            Array2D<A> givnum, Array1D<A> work, Array1D<int> iwork, out int info)
        {
            info = 0;
            // test the input parameters.
            info = 0;
            if (icompq < 0 || icompq > 1)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (icompq == 1 && qsiz < n)
                info = -4;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -9;
            else if (Math.Min(1, n) > cutpnt || n < cutpnt)
                info = -12;

            if (info != 0)
            {
                Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLAED7", -info);
                return;
            }

            // quick return if possible

            if (n == 0) return;

            int ldq2, iz, idlmda, iw, iq2, iS, indx, indxc, coltyp, indxp, ptr, curr, k, n1, n2, i;

            if (icompq == 1)
                ldq2 = qsiz;
            else
                ldq2 = n;
            // work holds z, dlamda, w, q2 (n·ldq2 entries) and s, in that order. For n = 4 and
            // ldq2 = 4 the offsets are 0, 4, 8, 12 and 28.
            iz = 0;
            idlmda = iz + n;
            iw = idlmda + n;
            iq2 = iw + n;
            iS = iq2 + n * ldq2;
            // iwork holds indx (n + 1 entries), indxc, coltyp and indxp.
            indx = 0;
            indxc = indx + n + 1;
            coltyp = indxc + n;
            indxp = coltyp + (n - 1);

            // This walks ptr past every level above curlvl, using the same segment sizes as the
            // z-vector routine.
            ptr = (int)Elementary.Pow(2.0, tlvls) + 1;
            for (i = 0; i <= curlvl - 2; i++)
            {
                ptr = ptr + (int)Elementary.Pow(2.0, tlvls - i - 1);
            }

            curr = ptr + curpbm - 1;
            // The merge z vector goes into work from iz, and work from iz + n serves as scratch.
            GenericLapackRoutines<A>.O(n, tlvls, curlvl, curpbm, prmptr, perm, givptr, givcol, givnum,
                qstore, qptr, work.From(iz), work.From(iz + n), out info);
            // At the deepest level the pointers start at 1, as nothing has been stored before this
            // subproblem.
            if (curlvl == tlvls)
            {
                qptr[curr] = 1;
                prmptr[curr] = 1;
                givptr[curr] = 1;
            }

            GenericLapackRoutines<A>.O(icompq, out k, n, qsiz, d, q, indxq, ref rho, cutpnt, work.From(iz), work.From(idlmda),
                work.AsArray2DFrom(iq2, ldq2), work.From(iw), perm.From(prmptr[curr] - 1),
                out givptr.Values[givptr.GetIndex(curr + 1)], givcol.From(0, givptr[curr] - 1),
                givnum.From(0, givptr[curr] - 1), iwork.From(indxp), iwork.From(indx), out info);
            // This subproblem's permutation occupies n entries of perm.
            prmptr[curr + 1] = prmptr[curr] + n;
            // givptr[curr + 1] is shifted by this subproblem's start, so the next subproblem's
            // rotations follow on.
            givptr[curr + 1] = givptr[curr + 1] + givptr[curr];
            if (k != 0)
            {
                GenericLapackRoutines<A>.DLAED9(k, 1, k, n, d, work.AsArray2DFrom(iS, k), rho, work.From(idlmda), work.From(iw),
                    qstore.AsArray2DFrom(qptr[curr] - 1, k), out info);
                // On failure the method returns before qptr and indxq are updated.
                if (info != 0) return;
                if (icompq == 1)
                    Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                        TransposeOperation.None, TransposeOperation.None, qsiz, k, k,
                        Operations<A>.One, work.AsArray2DFrom(iq2, ldq2), qstore.AsArray2DFrom(qptr[curr] - 1, k), Operations<A>.Zero, q);

                // This reserves k² entries of qstore for the k-by-k block stored at qptr[curr].
                qptr[curr + 1] = qptr[curr] + (int)Elementary.Pow(k, 2);
                n1 = k;
                n2 = n - k;
                GenericLapackRoutines<A>.DLAMRG(n1, n2, d, 1, -1, indxq);
            }
            else
            {
                // When k is zero nothing is added to qstore and indxq becomes the identity order.
                qptr[curr + 1] = qptr[curr];
                for (i = 0; i < n; i++)
                {
                    indxq[i] = i + 1;
                }
            }
        }

        /// <summary>
        /// This returns the eigenvalues of the symmetric 2×2 matrix [a b; b c]. rt1 has the larger
        /// absolute value.
        /// </summary>
        public static void Z(A a, A b, A c, out A rt1, out A rt2)
        {
            rt1 = Operations<A>.Zero;
            rt2 = Operations<A>.Zero;

            A ab, df, sm, adf, tb, acmx, acmn, rt;
            sm = Operations<A>.Add(a, c);
            df = Operations<A>.Subtract(a, c);
            adf = Operations<A>.Abs(df);
            tb = Operations<A>.Add(b, b);
            ab = Operations<A>.Abs(tb);

            if (
                Operations<A>.GreaterThan(Operations<A>.Abs(a), Operations<A>.Abs(c)))
            {
                acmx = a;
                acmn = c;
            }
            else
            {
                acmx = c;
                acmn = a;
            }

            // compute roots of the equation

            if (Operations<A>.GreaterThan(adf, ab))
            {
                // This forms the square root of adf² + ab² by scaling with the larger term, so
                // that squaring cannot overflow.
                rt = Operations<A>.Multiply(adf, Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.One, Operations<A>.Pow(Operations<A>.Divide(ab, adf), 2))));

            }
            else if (Operations<A>.LessThan(adf, ab))
            {
                rt = Operations<A>.Multiply(ab, Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.One, Operations<A>.Pow(Operations<A>.Divide(adf, ab), 2))));
            }
            else
            {
                // Here adf equals ab, so the root is ab·√2. It is zero when both are zero.
                rt = Operations<A>.Multiply(ab, Operations<A>.Sqrt(Operations<A>.FromInt32(2)));
            }

            if (Operations<A>.LessThan(sm, Operations<A>.Zero))
            {
                rt1 = Operations<A>.Multiply(Operations<A>.FromDouble(0.5), Operations<A>.Subtract(sm, rt));
                // rt2 is taken as the determinant over rt1 rather than as (sm - rt)/2, which
                // avoids cancellation. The order of the operations limits overflow. For a = 2, b =
                // 1, c = 2 this gives rt1 = 3 and rt2 = 4/3 - 1/3 = 1.
                rt2 = Operations<A>.Subtract(Operations<A>.Multiply(Operations<A>.Divide(acmx, rt1), acmn), Operations<A>.Multiply(Operations<A>.Divide(b, rt1), b));

            }
            else if (Operations<A>.GreaterThan(sm, Operations<A>.Zero))
            {
                rt1 = Operations<A>.Multiply(Operations<A>.FromDouble(0.5), Operations<A>.Add(sm, rt));
                rt2 = Operations<A>.Subtract(Operations<A>.Multiply(Operations<A>.Divide(acmx, rt1), acmn), Operations<A>.Multiply(Operations<A>.Divide(b, rt1), b));
            }
            else
            {
                // When the trace is zero the eigenvalues are ±rt/2.
                rt1 = Operations<A>.Multiply(Operations<A>.FromDouble(0.5), rt);
                rt2 = Operations<A>.Negate(Operations<A>.Multiply(Operations<A>.FromDouble(0.5), rt));
            }
        }

        /// <summary>
        /// This returns the same eigenvalues as Z, together with (cs1, sn1), the unit eigenvector
        /// for rt1.
        /// </summary>
        public static void AB(A a, A b, A c, out A rt1, out A rt2, out A cs1, out A sn1)
        {
            rt1 = Operations<A>.Zero;
            rt2 = Operations<A>.Zero;
            cs1 = Operations<A>.Zero;
            sn1 = Operations<A>.Zero;

            int sgn1 = 0;
            int sgn2 = 0;
            A ab = Operations<A>.Zero;
            A acmn = Operations<A>.Zero;
            A acmx = Operations<A>.Zero;
            A acs = Operations<A>.Zero;
            A adf = Operations<A>.Zero;
            A cs = Operations<A>.Zero;
            A ct = Operations<A>.Zero;
            A df = Operations<A>.Zero;
            A rt = Operations<A>.Zero;
            A sm = Operations<A>.Zero;
            A tb = Operations<A>.Zero;
            A tn = Operations<A>.Zero;
            sm = Operations<A>.Add(a, c);
            df = Operations<A>.Subtract(a, c);
            adf = Operations<A>.Abs(df);
            tb = Operations<A>.Add(b, b);
            ab = Operations<A>.Abs(tb);

            if (Operations<A>.GreaterThan(Operations<A>.Abs(a), Operations<A>.Abs(c)))
            {
                acmx = a;
                acmn = c;
            }
            else
            {
                acmx = c;
                acmn = a;
            }

            if (Operations<A>.GreaterThan(adf, ab))
                rt = Operations<A>.Multiply(adf, Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.One, Operations<A>.Pow(Operations<A>.Divide(ab, adf), 2))));
            else if (Operations<A>.LessThan(adf, ab))
                rt = Operations<A>.Multiply(ab, Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.One, Operations<A>.Pow(Operations<A>.Divide(adf, ab), 2))));
            else
                rt = Operations<A>.Multiply(ab, Operations<A>.Sqrt(Operations<A>.FromInt32(2)));
            if (Operations<A>.LessThan(sm, Operations<A>.Zero))
            {
                rt1 = Operations<A>.Multiply(Operations<A>.FromDouble(0.5), Operations<A>.Subtract(sm, rt));
                sgn1 = -1;
                rt2 = Operations<A>.Subtract(Operations<A>.Multiply(Operations<A>.Divide(acmx, rt1), acmn), Operations<A>.Multiply(Operations<A>.Divide(b, rt1), b));
            }
            else if (Operations<A>.GreaterThan(sm, Operations<A>.Zero))
            {
                rt1 = Operations<A>.Multiply(Operations<A>.FromDouble(0.5), Operations<A>.Add(sm, rt));
                sgn1 = 1;
                rt2 = Operations<A>.Subtract(Operations<A>.Multiply(Operations<A>.Divide(acmx, rt1), acmn), Operations<A>.Multiply(Operations<A>.Divide(b, rt1), b));
            }
            else
            {
                rt1 = Operations<A>.Multiply(Operations<A>.FromDouble(0.5), rt);
                rt2 = Operations<A>.Negate(Operations<A>.Multiply(Operations<A>.FromDouble(0.5), rt));
                sgn1 = 1;
            }
            // cs is given the same sign as df so that df and rt add without cancellation.
            if (Operations<A>.GreaterThanOrEqual(df, Operations<A>.Zero))
            {
                cs = Operations<A>.Add(df, rt);
                sgn2 = 1;
            }
            else
            {
                cs = Operations<A>.Subtract(df, rt);
                sgn2 = -1;
            }
            acs = Operations<A>.Abs(cs);
            // The code divides by whichever of |cs| and |tb| is larger, which keeps the ratio at
            // most 1.
            if (Operations<A>.GreaterThan(acs, ab))
            {
                ct = Operations<A>.Negate(Operations<A>.Divide(tb, cs));
                sn1 = Operations<A>.Divide(Operations<A>.One, Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.One, Operations<A>.Multiply(ct, ct))));
                cs1 = Operations<A>.Multiply(ct, sn1);
            }
            else
            {
                // b is zero here, so the matrix is already diagonal and the vector is (1, 0).
                if (Operations<A>.EqualTo(ab, Operations<A>.Zero))
                {
                    cs1 = Operations<A>.One;
                    sn1 = Operations<A>.Zero;

                }
                else
                {
                    tn = Operations<A>.Negate(Operations<A>.Divide(cs, tb));
                    cs1 = Operations<A>.Divide(Operations<A>.One, Operations<A>.Sqrt(Operations<A>.Add(Operations<A>.One, Operations<A>.Multiply(tn, tn))));
                    sn1 = Operations<A>.Multiply(tn, cs1);
                }

            }
            // When the two signs agree, the vector just computed belongs to rt2. Rotating it a
            // quarter turn gives the vector for rt1. For a = 2, b = 1, c = 2, (1, -1)/√2 becomes
            // (1, 1)/√2, which pairs with rt1 = 3.
            if (sgn1 == sgn2)
            {
                tn = cs1;
                cs1 = Operations<A>.Negate(sn1);
                sn1 = tn;
            }
        }
    }
}
