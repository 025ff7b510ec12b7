using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        ///  DLASD7 merges the two sets of singular values of the upper and lower
        ///  subproblems into a single sorted set and deflates the size of the
        ///  problem where singular values are close together or where an entry
        ///  of the Z vector is negligible.
        /// </summary>
        public static void DLASD7
        (
            int icompq, int nl, int nr, int sqre, out int k, Array1D<A> d, Array1D<A> z, Array1D<A> zw,
            Array1D<A> vf, Array1D<A> vfw, Array1D<A> vl, Array1D<A> vlw, A alpha, A beta, Array1D<A> dsigma,
            Array1D<int> idx, Array1D<int> idxp, Array1D<int> idxq, Array1D<int> perm, out int givptr,
            Array2D<int> givcol, int ldgcol, Array2D<A> givnum, int ldgnum, out A c, out A s, out int info
        )
        {
            k = 0;
            givptr = 0;
            c = Operations<A>.Zero;
            s = Operations<A>.Zero;
            info = 0;
            int i;
            int j;
            int jp;
            int jprev = 0;
            int k2;
            int idxi;
            int idxj;
            int nlp1Index;
            int nlp2;
            bool allDeflated = false;
            A eps;
            A tol;
            A hlftol;
            A tau;
            A z1;
            int last = nl + nr;
            int mLast = last + sqre;
            if (icompq < 0 || icompq > 1) info = -1;
            else if (nl < 1) info = -2;
            else if (nr < 1) info = -3;
            else if (sqre < 0 || sqre > 1) info = -4;
            else if (ldgcol < last + 1) info = -22;
            else if (ldgnum < last + 1) info = -24;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD7", -info);
                return;
            }
            nlp1Index = nl;
            nlp2 = nl + 2;
            if (icompq == 1) givptr = 0;
            z1 = Operations<A>.Multiply.Invoke(alpha, vl[nlp1Index]);
            vl[nlp1Index] = Operations<A>.Zero;
            tau = vf[nlp1Index];
            for (i = nl - 1; i >= 0; i--)
            {
                z[i + 1] = Operations<A>.Multiply.Invoke(alpha, vl[i]);
                vl[i] = Operations<A>.Zero;
                vf[i + 1] = vf[i];
                d[i + 1] = d[i];
                idxq[i + 1] = idxq[i] + 1;
            }
            vf[0] = tau;
            for (i = nlp2 - 1; i <= mLast; i++)
            {
                z[i] = Operations<A>.Multiply.Invoke(beta, vf[i]);
                vf[i] = Operations<A>.Zero;
            }
            for (i = nlp2 - 1; i <= last; i++)
            {
                idxq[i] = idxq[i] + nlp1Index + 1;
            }
            for (i = 1; i <= last; i++)
            {
                dsigma[i] = d[idxq[i] - 1];
                zw[i] = z[idxq[i] - 1];
                vfw[i] = vf[idxq[i] - 1];
                vlw[i] = vl[idxq[i] - 1];
            }
            // Sort the entries 1..last into one ascending list; each half is already ascending, so
            // only a merge of the two runs of nl and nr entries is needed.
            DLAMRG(nl, nr, dsigma.From(1), 1, 1, idx.From(1));
            for (i = 1; i <= last; i++)
            {
                j = idx[i];
                d[i] = dsigma[j];
                z[i] = zw[j];
                vf[i] = vfw[j];
                vl[i] = vlw[j];
            }
            eps = DLAMCH('E');
            tol = Operations<A>.Max(Operations<A>.Abs(alpha), Operations<A>.Abs(beta));
            // Deflation tolerance: 64 * eps * max(|alpha|, |beta|, largest d). With alpha=1,
            // beta=0.5 and d[last]=2 it is 128*eps.
            tol = Operations<A>.Multiply.Invoke(
                Operations<A>.Multiply.Invoke(
                    Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(8), Operations<A>.FromInt32.Invoke(8)),
                    eps),
                Operations<A>.Max(Operations<A>.Abs(d[last]), tol));
            k = 1;
            k2 = last + 1;
            // Leading entries with negligible z go to the back of idxp (k2 counts down from
            // last+1). The first entry with a significant z becomes jprev, the candidate for the
            // next kept slot.
            for (j = 1; j <= last; j++)
            {
                if (Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Abs(z[j]), tol))
                {
                    k2--;
                    idxp[k2] = j + 1;
                    if (j == last)
                    {
                        // Every z entry is negligible, so nothing is kept and k stays 1.
                        allDeflated = true;
                        break;
                    }
                }
                else
                {
                    jprev = j;
                    break;
                }
            }
            if (!allDeflated)
            {
                // From here each entry is either dropped for a small z, merged into jprev when its
                // d is within tol, or it confirms jprev as kept and becomes the new candidate.
                for (j = jprev + 1; j <= last; j++)
                {
                    if (Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Abs(z[j]), tol))
                    {
                        k2--;
                        idxp[k2] = j + 1;
                    }
                    else if (Operations<A>.LessThanOrEqual.Invoke(
                        Operations<A>.Abs(Operations<A>.Subtract.Invoke(d[j], d[jprev])), tol))
                    {
                        s = z[jprev];
                        c = z[j];
                        tau = doa(c, s);
                        z[j] = tau;
                        z[jprev] = Operations<A>.Zero;
                        c = Operations<A>.Divide.Invoke(c, tau);
                        // s is negated, so this pair must be applied in the same sign convention
                        // wherever the rotation is replayed later.
                        s = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(s, tau));
                        if (icompq == 1)
                        {
                            givptr = givptr + 1;
                            // Record the rotation in the caller's original numbering. Positions at
                            // or before the appended row are shifted down by one to undo the
                            // earlier shift.
                            idxi = idxq[idx[jprev]];
                            idxj = idxq[idx[j]];
                            if (idxi <= nlp1Index + 1) idxi--;
                            if (idxj <= nlp1Index + 1) idxj--;
                            givcol[givptr - 1, 1] = idxi;
                            givcol[givptr - 1, 0] = idxj;
                            givnum[givptr - 1, 1] = c;
                            givnum[givptr - 1, 0] = s;
                        }
                        CoreImplementations<A>.Blas.Rotate(1, vf.From(jprev), vf.From(j), c, s);
                        CoreImplementations<A>.Blas.Rotate(1, vl.From(jprev), vl.From(j), c, s);
                        k2--;
                        // The zeroed jprev is deflated into the back of idxp, and j takes over as
                        // the candidate.
                        idxp[k2] = jprev + 1;
                        jprev = j;
                    }
                    else
                    {
                        k = k + 1;
                        zw[k - 1] = z[jprev];
                        dsigma[k - 1] = d[jprev];
                        idxp[k - 1] = jprev + 1;
                        jprev = j;
                    }
                }
                // Flush the final candidate, which is kept even when the loop ends on a rotation.
                k = k + 1;
                zw[k - 1] = z[jprev];
                dsigma[k - 1] = d[jprev];
                idxp[k - 1] = jprev + 1;
            }
            // Apply idxp: kept entries come first in 1..k-1, deflated ones fill k..last. dsigma
            // now holds the d values in that order.
            for (j = 1; j <= last; j++)
            {
                jp = idxp[j] - 1;
                dsigma[j] = d[jp];
                vfw[j] = vf[jp];
                vlw[j] = vl[jp];
            }
            if (icompq == 1)
            {
                for (j = 1; j <= last; j++)
                {
                    jp = idxp[j] - 1;
                    // perm maps each output position back to the caller's original index, using
                    // the same shift by one as givcol.
                    perm[j] = idxq[idx[jp]];
                    if (perm[j] <= nlp1Index + 1) perm[j]--;
                }
            }
            // Deflated singular values are final as they stand and go straight back into d.
            CoreImplementations<A>.Blas.Copy(last - k + 1, dsigma.From(k), d.From(k));
            dsigma[0] = Operations<A>.Zero;
            hlftol = Operations<A>.Divide.Invoke(tol, Operations<A>.FromInt32.Invoke(2));
            // Clamp a near-zero first pole to tol/2. This keeps the secular equation solver from
            // dividing by a zero gap.
            if (Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Abs(dsigma[1]), hlftol)) dsigma[1] = hlftol;
            // With sqre=1 there is an extra column. It is rotated into the first row so z[0]
            // combines z1 and z[mLast], and its vector entries are combined the same way.
            if (mLast > last)
            {
                z[0] = doa(z1, z[mLast]);
                // If the combined z[0] is negligible, use the identity rotation and clamp z[0] to
                // tol so it stays nonzero.
                if (Operations<A>.LessThanOrEqual.Invoke(z[0], tol))
                {
                    c = Operations<A>.One;
                    s = Operations<A>.Zero;
                    z[0] = tol;
                }
                else
                {
                    c = Operations<A>.Divide.Invoke(z1, z[0]);
                    s = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(z[mLast], z[0]));
                }
                CoreImplementations<A>.Blas.Rotate(1, vf.From(mLast), vf.From(0), c, s);
                CoreImplementations<A>.Blas.Rotate(1, vl.From(mLast), vl.From(0), c, s);
            }
            else
            {
                if (Operations<A>.LessThanOrEqual.Invoke(Operations<A>.Abs(z1), tol)) z[0] = tol; else z[0] = z1;
            }
            // Only the k-1 kept z values are copied back. Past k, z is left as it was.
            CoreImplementations<A>.Blas.Copy(k - 1, zw.From(1), z.From(1));
            CoreImplementations<A>.Blas.Copy(last, vfw.From(1), vf.From(1));
            CoreImplementations<A>.Blas.Copy(last, vlw.From(1), vl.From(1));
        }

        /// <summary>
        ///  DLASD8 finds the square roots of the roots of the secular equation,
        ///  as defined by the values in DSIGMA and Z. It makes the appropriate
        ///  calls to DLASD4, and stores, for each  element in D, the distance
        ///  to the closest root, in DSIGMA.
        /// </summary>
        public static void DLASD8
        (
            int icompq, int k, Array1D<A> d, Array1D<A> z, Array1D<A> vf, Array1D<A> vl, Array1D<A> difl,
            Array2D<A> difr, Array1D<A> dsigma, Array1D<A> work, out int info
        )
        {
            info = 0;
            int i;
            int j;
            int iwk1;
            int iwk2;
            int iwk3;
            int iwk2i;
            int iwk3i;
            A diflj;
            A difrj = Operations<A>.Zero;
            A dj;
            A dsigj;
            A dsigjp = Operations<A>.Zero;
            A rho;
            A temp;
            int lddifr = difr.LeadingDimension;
            if (icompq < 0 || icompq > 1) info = -1;
            else if (k < 1) info = -2;
            else if (lddifr < k) info = -9;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD8", -info);
                return;
            }
            if (k == 1)
            {
                // A single remaining value: the singular value is |z[0]| with unit weights, and
                // the solver is not needed.
                d[0] = Operations<A>.Abs(z[0]);
                difl[0] = d[0];
                if (icompq == 1)
                {
                    difl[1] = Operations<A>.One;
                    difr[0, 1] = Operations<A>.One;
                }
                return;
            }
            // This recomputes each dsigma as (x+x)-x, where V(a,b) presumably adds its arguments.
            // The aim is to round the poles to values whose differences are computed exactly, so
            // that the later products keep their accuracy.
            for (i = 0; i < k; i++)
            {
                dsigma[i] = Operations<A>.Subtract.Invoke(Add(dsigma[i], dsigma[i]), dsigma[i]);
            }
            iwk1 = 0;
            iwk2 = iwk1 + k;
            iwk3 = iwk2 + k;
            iwk2i = iwk2;
            iwk3i = iwk3;
            // Normalise z to unit length so that rho, the squared norm, is the weight of the
            // rank-one term.
            rho = CoreImplementations<A>.Blas.TwoNorm(k, z);
            O('G', 0, 0, rho, Operations<A>.One, k, 1, z.AsArray2DFrom(0, k), out info);
            rho = Operations<A>.Multiply.Invoke(rho, rho);
            // work[iwk3..iwk3+k) starts at all ones. It gathers the product formula used to
            // recompute z.
            O(MatrixTriangle.Both, k, 1, Operations<A>.One, Operations<A>.One, work.AsArray2DFrom(iwk3, k));
            for (j = 0; j < k; j++)
            {
                // Solve for the j-th root. The solver returns the distances dsigma[i]-root in
                // work[iwk1..] and the sums dsigma[i]+root in work[iwk2..], and writes the root
                // itself into d[j].
                DLASD4(k, j + 1, dsigma, z, work.From(iwk1), rho, out d.Values[d.GetIndex(j)], work.From(iwk2), out info);
                if (info != 0)
                {
                    CoreImplementations<A>.Blas.XERBLA("DLASD4", -info);
                    return;
                }
                work[iwk3i + j] = Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(work[iwk3i + j],
                    work[j]), work[iwk2i + j]);
                // difl and difr hold the signed gaps from root j to its own pole and to the next
                // pole. These later replace the catastrophic subtraction of nearby values.
                difl[j] = Operations<A>.Negate.Invoke(work[j]);
                difr[j, 0] = Operations<A>.Negate.Invoke(work[j + 1]);
                for (i = 0; i < j; i++)
                {
                    work[iwk3i + i] = Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(
                        Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(work[iwk3i + i], work[i]),
                        work[iwk2i + i]), Operations<A>.Subtract.Invoke(dsigma[i], dsigma[j])),
                        Operations<A>.Add.Invoke(dsigma[i], dsigma[j]));
                }
                for (i = j + 1; i < k; i++)
                {
                    work[iwk3i + i] = Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(
                        Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(work[iwk3i + i], work[i]),
                        work[iwk2i + i]), Operations<A>.Subtract.Invoke(dsigma[i], dsigma[j])),
                        Operations<A>.Add.Invoke(dsigma[i], dsigma[j]));
                }
            }
            for (i = 0; i < k; i++)
            {
                // Recompute z from the accumulated product, keeping the sign of the original z.
                // This makes z consistent with the computed roots, so the vectors built below are
                // numerically orthogonal.
                z[i] = ManagedLapack.CopySign(Operations<A>.Sqrt(Operations<A>.Abs(work[iwk3i + i])), z[i]);
            }
            // For each root, build the normalised secular vector. Its denominators are rewritten
            // through difl/difr so that no nearly equal numbers are subtracted.
            for (j = 0; j < k; j++)
            {
                diflj = difl[j];
                dj = d[j];
                dsigj = Operations<A>.Negate.Invoke(dsigma[j]);
                // The next pole and gap exist only below the last root. For j=k-1 the i>j loop is
                // empty, so stale values are never read.
                if (j + 1 < k)
                {
                    difrj = Operations<A>.Negate.Invoke(difr[j, 0]);
                    dsigjp = Operations<A>.Negate.Invoke(dsigma[j + 1]);
                }
                work[j] = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(z[j], diflj),
                    Operations<A>.Add.Invoke(dsigma[j], dj)));
                for (i = 0; i < j; i++)
                {
                    work[i] = Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(z[i],
                        Operations<A>.Subtract.Invoke(Add(dsigma[i], dsigj), diflj)), Operations<A>.Add.Invoke(dsigma[i], dj));
                }
                for (i = j + 1; i < k; i++)
                {
                    work[i] = Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(z[i],
                        Operations<A>.Add.Invoke(Add(dsigma[i], dsigjp), difrj)), Operations<A>.Add.Invoke(dsigma[i], dj));
                }
                temp = CoreImplementations<A>.Blas.TwoNorm(k, work);
                work[iwk2i + j] = Operations<A>.Divide.Invoke(CoreImplementations<A>.Blas.DotProduct(k, work, vf), temp);
                work[iwk3i + j] = Operations<A>.Divide.Invoke(CoreImplementations<A>.Blas.DotProduct(k, work, vl), temp);
                if (icompq == 1) difr[j, 1] = temp;
            }
            // Apply the updated first and last components after all roots are done, because the
            // loop above still reads the old vf and vl.
            CoreImplementations<A>.Blas.Copy(k, work.From(iwk2), vf);
            CoreImplementations<A>.Blas.Copy(k, work.From(iwk3), vl);
        }

        /// <summary>
        ///  DLASD6 computes the singular values of an updated upper bidiagonal
        ///  matrix obtained by merging two smaller ones, by appending a row.
        ///  The problem is scaled, deflated (DLASD7), the secular equation is
        ///  solved (DLASD8), and the singular values are scaled back and sorted.
        /// </summary>
        public static void DLASD6
        (
            int icompq, int nl, int nr, int sqre, Array1D<A> d, Array1D<A> vf, Array1D<A> vl, ref A alpha, ref A beta,
            Array1D<int> idxq, Array1D<int> perm, out int givptr, Array2D<int> givcol, int ldgcol, Array2D<A> givnum,
            int ldgnum, Array2D<A> poles, Array1D<A> difl, Array1D<A> difr, Array1D<A> z, out int k, out A c,
            out A s, Array1D<A> work, Array1D<int> iwork, out int info
        )
        {
            givptr = 0;
            k = 0;
            c = Operations<A>.Zero;
            s = Operations<A>.Zero;
            info = 0;
            int i;
            int isigma;
            int iw;
            int ivfw;
            int ivlw;
            int idx;
            int idxc;
            int idxp;
            int n1;
            int n2;
            A orgnrm;
            int n = nl + nr + 1;
            int m = n + sqre;
            if (icompq < 0 || icompq > 1) info = -1;
            else if (nl < 1) info = -2;
            else if (nr < 1) info = -3;
            else if (sqre < 0 || sqre > 1) info = -4;
            else if (ldgcol < n) info = -14;
            else if (ldgnum < n) info = -16;
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD6", -info);
                return;
            }
            // Real workspace layout: sigma (n), then w, vfw and vlw (m each). Integer layout: idx,
            // then idxc from n+1, then idxp.
            isigma = 0;
            iw = isigma + n;
            ivfw = iw + m;
            ivlw = ivfw + m;
            idx = 0;
            idxc = idx + n + 1;
            idxp = idxc + n - 1;
            // The scale is the largest of |alpha|, |beta| and all |d|. d[nl] is zeroed first
            // because that slot is the new row's placeholder and must not affect the scale.
            orgnrm = Operations<A>.Max(Operations<A>.Abs(alpha), Operations<A>.Abs(beta));
            d[nl] = Operations<A>.Zero;
            for (i = 0; i < n; i++)
            {
                if (Operations<A>.GreaterThan.Invoke(Operations<A>.Abs(d[i]), orgnrm)) orgnrm = Operations<A>.Abs(d[i]);
            }
            // Work in scaled form so the secular equation runs on values of magnitude at most 1.
            // The same factor is undone after the solve.
            O('G', 0, 0, orgnrm, Operations<A>.One, n, 1, d.AsArray2DFrom(0, n), out info);
            alpha = Operations<A>.Divide.Invoke(alpha, orgnrm);
            beta = Operations<A>.Divide.Invoke(beta, orgnrm);
            DLASD7
            (
                icompq, nl, nr, sqre, out k, d, z, work.From(iw), vf, work.From(ivfw), vl, work.From(ivlw),
                alpha, beta, work.From(isigma), iwork.From(idx), iwork.From(idxp), idxq, perm, out givptr,
                givcol, ldgcol, givnum, ldgnum, out c, out s, out info
            );
            DLASD8(icompq, k, d, z, vf, vl, difl, difr.AsArray2DFrom(0, ldgnum), work.From(isigma),
                work.From(iw), out info);
            if (info != 0)
            {
                CoreImplementations<A>.Blas.XERBLA("DLASD8", -info);
                return;
            }
            if (icompq == 1)
            {
                CoreImplementations<A>.Blas.Copy(k, d, poles.Column(0));
                CoreImplementations<A>.Blas.Copy(k, work.From(isigma), poles.Column(1));
            }
            // Undo the scaling on all n values, both the k computed ones and the deflated tail.
            O('G', 0, 0, Operations<A>.One, orgnrm, n, 1, d.AsArray2DFrom(0, n), out info);
            n1 = k;
            n2 = n - k;
            // The computed values 0..k-1 and the deflated values k..n-1 are each sorted, so
            // merging them fills idxq with the permutation that sorts the whole d.
            DLAMRG(n1, n2, d, 1, -1, idxq);
        }
    }
}
