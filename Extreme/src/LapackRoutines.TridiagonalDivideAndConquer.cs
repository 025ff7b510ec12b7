using System;
using Extreme.Collections;
using Extreme.Mathematics;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
    /// <summary>
    /// The real divide and conquer for symmetric tridiagonal eigenproblems: DSTEDC and, from
    /// GenericLapackRoutines' generic forms, DLAED0, DLAED2 and DLAED7, with DLAED1, DLAED3 and DLAED8.
    /// </summary>
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DSTEDC: all eigenvalues and, with compz 'I' (eigenvectors of the tridiagonal matrix)
        /// or 'V' (eigenvectors of the matrix reduced to tridiagonal form, z holding the
        /// reduction on entry), the eigenvectors of the symmetric tridiagonal matrix (d, e) by
        /// divide and conquer; compz 'N' gives eigenvalues only (DSTERF). Blocks of at most 25
        /// rows are solved by DSTEQR. lwork or liwork -1 only returns the workspace sizes in
        /// work[0] and iwork[0].
        /// </summary>
        public static void DSTEDC(char compz, int n, Array1D<double> d, Array1D<double> e, Array2D<double> z,
            Array1D<double> work, int lwork, Array1D<int> iwork, int liwork, out int info)
        {
            info = 0;
            bool lquery = lwork == -1 || liwork == -1;
            int icompz = compz == 'N' ? 0 : compz == 'V' ? 1 : compz == 'I' ? 2 : -1;
            int ldz = z.LeadingDimension;
            int lwmin = 1, liwmin = 1, smlsiz = 0;
            if (icompz < 0)
                info = -1;
            else if (n < 0)
                info = -2;
            else if (ldz < 1 || (icompz > 0 && ldz < Math.Max(1, n)))
                info = -6;
            if (info == 0)
            {
                // Workspace requirements.
                smlsiz = Ilaenv(9, "DSTEDC", " ", 0, 0, 0, 0);
                if (n <= 1 || icompz == 0)
                {
                    liwmin = 1;
                    lwmin = 1;
                }
                else if (n <= smlsiz)
                {
                    liwmin = 1;
                    lwmin = 2 * (n - 1);
                }
                else
                {
                    int lgn = (int)(Math.Log(n) / Math.Log(2.0));
                    if ((1 << lgn) < n) lgn++;
                    if ((1 << lgn) < n) lgn++;
                    if (icompz == 1)
                    {
                        lwmin = 1 + 3 * n + 2 * n * lgn + 4 * n * n;
                        liwmin = 6 + 6 * n + 5 * n * lgn;
                    }
                    else
                    {
                        lwmin = 1 + 4 * n + n * n;
                        liwmin = 3 + 5 * n;
                    }
                }
                work[0] = lwmin;
                iwork[0] = liwmin;
                if (lwork < lwmin && !lquery)
                    info = -8;
                else if (liwork < liwmin && !lquery)
                    info = -10;
            }
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DSTEDC", -info);
                return;
            }
            if (lquery) return;

            if (n == 0) return;
            if (n == 1)
            {
                if (icompz != 0) z[0, 0] = 1.0;
                return;
            }

            if (icompz == 0)
            {
                // Eigenvalues only: DSTERF.
                DSTERF(n, d, e, out info);
            }
            else if (n <= smlsiz)
            {
                // Below the divide size, another solver.
                V(compz, n, d, e, z, work, out info);
            }
            else
            {
                // With compz 'V' the incoming z is kept elsewhere for later use.
                int storez = icompz == 1 ? 1 + n * n : 1;
                if (icompz == 2)
                    O(MatrixTriangle.Both, n, n, 0.0, 1.0, z);

                double orgnrm = DLANST(MatrixNorm.Maximum, n, d, e);
                if (orgnrm == 0.0) goto Done;
                double eps = DLAMCH('E');

                // Split at negligible off-diagonal entries; start and finish are one-based.
                int start = 1;
                while (start <= n)
                {
                    int finish = start;
                    while (finish < n)
                    {
                        double tiny = eps * Math.Sqrt(Math.Abs(d[finish - 1])) * Math.Sqrt(Math.Abs(d[finish]));
                        if (Math.Abs(e[finish - 1]) > tiny)
                            finish++;
                        else
                            break;
                    }

                    // The subproblem from start to finish.
                    int m = finish - start + 1;
                    if (m == 1)
                    {
                        start = finish + 1;
                        continue;
                    }
                    if (m > smlsiz)
                    {
                        // Scale.
                        orgnrm = DLANST(MatrixNorm.Maximum, m, d.From(start - 1), e.From(start - 1));
                        O('G', 0, 0, orgnrm, 1.0, m, 1, d.AsArray2DFrom(start - 1, m), out info);
                        O('G', 0, 0, orgnrm, 1.0, m - 1, 1, e.AsArray2DFrom(start - 1, m - 1), out info);
                        int strtrw = icompz == 1 ? 1 : start;
                        DLAED0(icompz, n, m, d.From(start - 1), e.From(start - 1), z.From(strtrw - 1, start - 1),
                            work.AsArray2DFrom(0, n), n, work.From(storez - 1), iwork, out info);
                        if (info != 0)
                        {
                            info = (info / (m + 1) + start - 1) * (n + 1) + info % (m + 1) + start - 1;
                            goto Done;
                        }
                        // Scale back.
                        O('G', 0, 0, 1.0, orgnrm, m, 1, d.AsArray2DFrom(start - 1, m), out info);
                    }
                    else
                    {
                        if (icompz == 1)
                        {
                            // DSTEQR does not update a z wider than d, so the subproblem is solved
                            // in the workspace and multiplied back into z.
                            V('I', m, d.From(start - 1), e.From(start - 1), work.AsArray2DFrom(0, m), work.From(m * m), out info);
                            V(MatrixTriangle.Both, n, m, z.From(0, start - 1), work.AsArray2DFrom(storez - 1, n));
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None,
                                TransposeOperation.None, n, m, m, 1.0, work.AsArray2DFrom(storez - 1, n), work.AsArray2DFrom(0, m),
                                0.0, z.From(0, start - 1));
                        }
                        else if (icompz == 2)
                            V('I', m, d.From(start - 1), e.From(start - 1), z.From(start - 1, start - 1), work, out info);
                        else
                            DSTERF(m, d.From(start - 1), e.From(start - 1), out info);
                        if (info != 0)
                        {
                            info = start * (n + 1) + finish;
                            goto Done;
                        }
                    }
                    start = finish + 1;
                }

                // Selection sort, which keeps the eigenvector swaps few.
                for (int ii = 2; ii <= n; ii++)
                {
                    int i = ii - 1;
                    int k = i;
                    double p = d[i - 1];
                    for (int j = ii; j <= n; j++)
                    {
                        if (d[j - 1] < p)
                        {
                            k = j;
                            p = d[j - 1];
                        }
                    }
                    if (k != i)
                    {
                        d[k - 1] = d[i - 1];
                        d[i - 1] = p;
                        Extreme.Mathematics.CoreImplementations.LinearAlgebra.Swap(n, z.Column(i - 1), z.Column(k - 1));
                    }
                }
            }

        Done:
            work[0] = lwmin;
            iwork[0] = liwmin;
        }

        /// <summary>
        /// DLAED1: merges two solved halves (cut at cutpnt) of the tridiagonal problem of order n
        /// in the divide and conquer with eigenvectors of the tridiagonal matrix: forms the z
        /// vector from the last row of q1 and the first row of q2, deflates (DLAED2), solves
        /// the secular equation and updates q (DLAED3), and returns in indxq the permutation
        /// that sorts d. work and iwork are scratch.
        /// </summary>
        public static void DLAED1(int n, Array1D<double> d, Array2D<double> q, Array1D<int> indxq, double rho, int cutpnt,
            Array1D<double> work, Array1D<int> iwork, out int info)
        {
            info = 0;
            if (n < 0)
                info = -1;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -4;
            else if (Math.Min(1, n / 2) > cutpnt || (n / 2) < cutpnt)
                info = -7;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAED1", -info);
                return;
            }
            if (n == 0) return;

            // Offsets of the arrays DLAED2 and DLAED3 use in work and iwork.
            int iz = 0;
            int idlmda = iz + n;
            int iw = idlmda + n;
            int iq2 = iw + n;
            int indx = 0;
            int indxc = indx + n;
            int coltyp = indxc + n;
            int indxp = coltyp + n;

            // The z vector: the last row of q1 and the first row of q2.
            for (int j = 0; j < cutpnt; j++)
                work[iz + j] = q[cutpnt - 1, j];
            for (int j = cutpnt; j < n; j++)
                work[iz + j] = q[cutpnt, j];

            // Deflate eigenvalues.
            DLAED2(out int k, n, cutpnt, d, q, indxq, ref rho, work.From(iz), work.From(idlmda), work.From(iw), work.From(iq2),
                iwork.From(indx), iwork.From(indxc), iwork.From(indxp), iwork.From(coltyp), out info);
            if (info != 0) return;

            // Solve the secular equation.
            if (k != 0)
            {
                int iS = (iwork[coltyp] + iwork[coltyp + 1]) * cutpnt + (iwork[coltyp + 1] + iwork[coltyp + 2]) * (n - cutpnt) + iq2;
                DLAED3(k, n, cutpnt, d, q, rho, work.From(idlmda), work.From(iq2), iwork.From(indxc), iwork.From(coltyp),
                    work.From(iw), work.From(iS), out info);
                if (info != 0) return;

                // The permutation that sorts d.
                DLAMRG(k, n - k, d, 1, -1, indxq);
            }
            else
            {
                for (int i = 0; i < n; i++)
                    indxq[i] = i + 1;
            }
        }

        /// <summary>
        /// DLAED3: the k roots of the secular equation with poles dlamda, weights w and rho,
        /// returned in d, and the eigenvectors of the merged problem: the new vectors of the
        /// rank-one modified diagonal matrix (with w recomputed from the roots so that they stay
        /// orthogonal) multiplied into the deflated blocks of q2 (DLAED2's layout, ctot counting
        /// its column types, indx its order). s is scratch.
        /// </summary>
        public static void DLAED3(int k, int n, int n1, Array1D<double> d, Array2D<double> q, double rho, Array1D<double> dlamda,
            Array1D<double> q2, Array1D<int> indx, Array1D<int> ctot, Array1D<double> w, Array1D<double> s, out int info)
        {
            info = 0;
            if (k < 0)
                info = -1;
            else if (n < k)
                info = -2;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -6;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAED3", -info);
                return;
            }
            if (k == 0) return;

            for (int j = 1; j <= k; j++)
            {
                DLAED4(k, j, dlamda, w, q.Column(j - 1), rho, out double root, out info);
                d[j - 1] = root;
                // If the zero finder fails, the computation is terminated.
                if (info != 0) return;
            }

            if (k == 2)
            {
                for (int j = 0; j < k; j++)
                {
                    w[0] = q[0, j];
                    w[1] = q[1, j];
                    q[0, j] = w[indx[0] - 1];
                    q[1, j] = w[indx[1] - 1];
                }
            }
            else if (k != 1)
            {
                // The updated w; s keeps the old weights for their signs.
                for (int i = 0; i < k; i++)
                {
                    s[i] = w[i];
                    w[i] = q[i, i];
                }
                for (int j = 0; j < k; j++)
                {
                    for (int i = 0; i < j; i++)
                        w[i] = w[i] * (q[i, j] / (dlamda[i] - dlamda[j]));
                    for (int i = j + 1; i < k; i++)
                        w[i] = w[i] * (q[i, j] / (dlamda[i] - dlamda[j]));
                }
                for (int i = 0; i < k; i++)
                    w[i] = CopySign(Math.Sqrt(-w[i]), s[i]);

                // Eigenvectors of the modified rank-one modification.
                for (int j = 0; j < k; j++)
                {
                    double sumsq = 0.0;
                    for (int i = 0; i < k; i++)
                    {
                        s[i] = w[i] / q[i, j];
                        sumsq += s[i] * s[i];
                    }
                    double temp = Math.Sqrt(sumsq);
                    for (int i = 0; i < k; i++)
                        q[i, j] = s[indx[i] - 1] / temp;
                }
            }

            // The updated eigenvectors.
            int n2 = n - n1;
            int n12 = ctot[0] + ctot[1];
            int n23 = ctot[1] + ctot[2];
            var ops = Extreme.Mathematics.CoreImplementations.LinearAlgebra;

            V(MatrixTriangle.Both, n23, k, q.From(ctot[0], 0), s.AsArray2DFrom(0, Math.Max(1, n23)));
            int iq2 = n1 * n12;
            if (n23 != 0)
                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n2, k, n23, 1.0,
                    q2.AsArray2DFrom(iq2, Math.Max(1, n2)), s.AsArray2DFrom(0, n23), 0.0, q.From(n1, 0));
            else
                O(MatrixTriangle.Both, n2, k, 0.0, 0.0, q.From(n1, 0));

            V(MatrixTriangle.Both, n12, k, q, s.AsArray2DFrom(0, Math.Max(1, n12)));
            if (n12 != 0)
                ops.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, n1, k, n12, 1.0,
                    q2.AsArray2DFrom(0, Math.Max(1, n1)), s.AsArray2DFrom(0, n12), 0.0, q);
            else
                O(MatrixTriangle.Both, n1, k, 0.0, 0.0, q);
        }

        /// <summary>
        /// DLAED8: ZLAED8 for DLAED7: sorts the two halves of the merge and deflates. With
        /// icompq 1 the columns of q (qsiz rows) are permuted and rotated alike through q2;
        /// with icompq 0 only perm, givptr, givcol and givnum record what was done.
        /// </summary>
        public static void DLAED8(int icompq, out int k, int n, int qsiz, Array1D<double> d, Array2D<double> q,
            Array1D<int> indxq, ref double rho, int cutpnt, Array1D<double> z, Array1D<double> dlamda, Array2D<double> q2,
            Array1D<double> w, Array1D<int> perm, out int givptr, Array2D<int> givcol, Array2D<double> givnum,
            Array1D<int> indxp, Array1D<int> indx, out int info)
        {
            k = 0;
            info = 0;
            givptr = 0;
            if (icompq < 0 || icompq > 1)
                info = -1;
            else if (n < 0)
                info = -3;
            else if (icompq == 1 && qsiz < n)
                info = -4;
            else if (q.LeadingDimension < Math.Max(1, n))
                info = -7;
            else if (cutpnt < Math.Min(1, n) || cutpnt > n)
                info = -10;
            else if (q2.LeadingDimension < Math.Max(1, n))
                info = -14;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAED8", -info);
                return;
            }
            if (n == 0) return;

            int n1 = cutpnt;
            int n2 = n - n1;
            if (rho < 0.0)
            {
                for (int j = n1; j < n; j++)
                    z[j] = -z[j];
            }

            // Normalize z so that norm(z) = 1.
            double t = 1.0 / Math.Sqrt(2.0);
            for (int j = 0; j < n; j++)
            {
                indx[j] = j + 1;
                z[j] *= t;
            }
            rho = Math.Abs(2.0 * rho);

            // Sort the eigenvalues into increasing order.
            for (int i = cutpnt; i < n; i++)
                indxq[i] = indxq[i] + cutpnt;
            for (int i = 0; i < n; i++)
            {
                dlamda[i] = d[indxq[i] - 1];
                w[i] = z[indxq[i] - 1];
            }
            DLAMRG(n1, n2, dlamda, 1, 1, indx);
            for (int i = 0; i < n; i++)
            {
                d[i] = dlamda[indx[i] - 1];
                z[i] = w[indx[i] - 1];
            }

            // The allowable deflation tolerance.
            int imax = IndexOfMaxAbs(n, z);
            int jmax = IndexOfMaxAbs(n, d);
            double eps = DLAMCH('E');
            double tol = 8.0 * eps * Math.Abs(d[jmax - 1]);

            // If the rank-one modifier is small enough, only reorganize q so that its columns
            // correspond with the entries of d.
            if (rho * Math.Abs(z[imax - 1]) <= tol)
            {
                k = 0;
                for (int j = 0; j < n; j++)
                {
                    perm[j] = indxq[indx[j] - 1];
                    if (icompq == 1)
                        for (int i = 0; i < qsiz; i++)
                            q2[i, j] = q[i, perm[j] - 1];
                }
                if (icompq == 1)
                    for (int j = 0; j < n; j++)
                        for (int i = 0; i < qsiz; i++)
                            q[i, j] = q2[i, j];
                return;
            }

            // Equal eigenvalues deflate: as each is found, a rotation turns the eigensubspace so
            // that one component of z becomes zero. Indices below are one-based.
            int k2 = n + 1;
            int jlam = 0;
            int jj;
            for (jj = 1; jj <= n; jj++)
            {
                if (rho * Math.Abs(z[jj - 1]) <= tol)
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    indxp[k2 - 1] = jj;
                    if (jj == n) goto Sort;
                }
                else
                {
                    jlam = jj;
                    break;
                }
            }
            while (true)
            {
                jj = jj + 1;
                if (jj > n) break;
                if (rho * Math.Abs(z[jj - 1]) <= tol)
                {
                    // Deflate due to a small z component.
                    k2 = k2 - 1;
                    indxp[k2 - 1] = jj;
                }
                else
                {
                    // Check whether the eigenvalues are close enough to deflate.
                    double s = z[jlam - 1];
                    double c = z[jj - 1];
                    double tau = V(c, s);
                    t = d[jj - 1] - d[jlam - 1];
                    c = c / tau;
                    s = -s / tau;
                    if (Math.Abs(t * c * s) <= tol)
                    {
                        // Deflation is possible.
                        z[jj - 1] = tau;
                        z[jlam - 1] = 0.0;

                        // Record the rotation.
                        givptr = givptr + 1;
                        givcol[0, givptr - 1] = indxq[indx[jlam - 1] - 1];
                        givcol[1, givptr - 1] = indxq[indx[jj - 1] - 1];
                        givnum[0, givptr - 1] = c;
                        givnum[1, givptr - 1] = s;
                        if (icompq == 1)
                            Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(qsiz, q.Column(indxq[indx[jlam - 1] - 1] - 1),
                                q.Column(indxq[indx[jj - 1] - 1] - 1), c, s);
                        t = d[jlam - 1] * c * c + d[jj - 1] * s * s;
                        d[jj - 1] = d[jlam - 1] * s * s + d[jj - 1] * c * c;
                        d[jlam - 1] = t;
                        k2 = k2 - 1;
                        int i = 1;
                        while (true)
                        {
                            if (k2 + i <= n)
                            {
                                if (d[jlam - 1] < d[indxp[k2 + i - 1] - 1])
                                {
                                    indxp[k2 + i - 2] = indxp[k2 + i - 1];
                                    indxp[k2 + i - 1] = jlam;
                                    i = i + 1;
                                    continue;
                                }
                                indxp[k2 + i - 2] = jlam;
                            }
                            else
                                indxp[k2 + i - 2] = jlam;
                            break;
                        }
                        jlam = jj;
                    }
                    else
                    {
                        k = k + 1;
                        w[k - 1] = z[jlam - 1];
                        dlamda[k - 1] = d[jlam - 1];
                        indxp[k - 1] = jlam;
                        jlam = jj;
                    }
                }
            }

            // Record the last eigenvalue.
            k = k + 1;
            w[k - 1] = z[jlam - 1];
            dlamda[k - 1] = d[jlam - 1];
            indxp[k - 1] = jlam;

        Sort:
            // The non-deflated eigenvalues and vectors go into the first k slots of dlamda and q2,
            // the deflated ones into the last n - k.
            for (int j = 0; j < n; j++)
            {
                int jp = indxp[j];
                dlamda[j] = d[jp - 1];
                perm[j] = indxq[indx[jp - 1] - 1];
                if (icompq == 1)
                    for (int i = 0; i < qsiz; i++)
                        q2[i, j] = q[i, perm[j] - 1];
            }

            // The deflated eigenvalues and their vectors go back into the last n - k slots of d
            // and q.
            if (k < n)
            {
                for (int j = k; j < n; j++)
                {
                    d[j] = dlamda[j];
                    if (icompq == 1)
                        for (int i = 0; i < qsiz; i++)
                            q[i, j] = q2[i, j];
                }
            }
        }


        /// <summary>
        /// DLAED0: the divide and conquer driver: tears the matrix into blocks of at most 25 rows,
        /// solves them by DSTEQR and merges them level by level (DLAED1 for icompq 2, DLAED7
        /// otherwise).
        /// </summary>
        public static void DLAED0(int icompq, int qsiz, int n, Array1D<double> d, Array1D<double> e, Array2D<double> q, Array2D<double> qstore,
            int ldqs, Array1D<double> work, Array1D<int> iwork, out int info)
        {
            info = 0;
            int i = 0, blockSize = 0, row = 0, curprb = 0, nextRow = 0, spm2 = 0, msd2 = 0, spm1 = 0, iqptr = 0, iperm = 0, iprmpt = 0,
                iwrem = 0, j = 0, igivcl = 0, igivnm = 0, igivpt = 0, curlvl = 0, lgn = 0, iq = 0, k = 0, curr = 0, smlsiz = 0, lastBlock = 0, tlvls, indxq = 0;
            double temp = 0.0;
            int ldq = q.LeadingDimension;
            info = 0;
            // Negative codes name the offending argument. qsiz is checked only when icompq == 1.
            if (!(icompq >= 0 && !(icompq > 2))) info = -1;
            else if (!(icompq != 1 || !(qsiz < Math.Max(0, n)))) info = -2;
            else if (!(n >= 0)) info = -3;
            else if (!(ldq >= Math.Max(1, n))) info = -7;
            else if (!(ldqs >= Math.Max(1, n))) info = -9;
            if (info != 0)
            {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAED0", -info);
                return;
            }
            // With n=0 there is nothing to compute, and no workspace is touched.
            if (n == 0) return;
            smlsiz = Ilaenv(9, "DLAED0", " ", 0, 0, 0, 0);
            iwork[0] = n;
            lastBlock = 0;
            tlvls = 0;
            // Halve every block size until none exceeds the threshold from Z. Each half is written
            // as ceil then floor to slots 2i+1 and 2i, going downward so no size is overwritten
            // before it is read. For example, n=10 with threshold 4 gives [5,5] and then
            // [2,3,2,3]. tlvls counts the levels.
            while (!(iwork[lastBlock] <= smlsiz))
            {
                for (j = lastBlock; !(j < 0); j--)
                {
                    iwork[(2 * (j + 1)) - 1] = (iwork[j] + 1) / 2;
                    iwork[2 * (j + 1) - 2] = iwork[j] / 2;
                }
                tlvls++;
                lastBlock = (2 * (lastBlock + 1)) - 1;
            }
            // Prefix sums turn the sizes into end offsets. For example, [2,3,2,3] becomes
            // [2,5,7,10], and each entry is also the start of the next block.
            for (j = 1; !(j > lastBlock); j++)
            {
                iwork[j] = iwork[j] + iwork[j - 1];
            }
            spm1 = lastBlock;
            // Tear the matrix at every block boundary by subtracting |e| from both adjacent
            // diagonal entries. This lets the blocks be solved independently and joined later with
            // a rank-one correction. row is the last row of the left block and nextRow is the first
            // row of the right one.
            for (i = 0; !(i >= spm1); i++)
            {
                nextRow = iwork[i];
                row = nextRow - 1;
                d[row] = (d[row] - Math.Abs(e[row]));
                d[nextRow] = (d[nextRow] - Math.Abs(e[row]));
            }
            indxq = (4 * n) + 3;
            if (!(icompq == 2))
            {
                // This is the smallest k with 2^k >= n. Rounding in the log or in the conversion
                // can leave k one short, so up to two increments correct it. For example, n=10
                // gives log2 3.32, so k=3; 2^3=8<10, so k becomes 4.
                temp = (Math.Log(((double)(n))) / Math.Log(((double)(2))));
                lgn = ((int)(temp));
                if (!((int)Elementary.Pow(2D, lgn) >= n)) lgn++;
                if (!((int)Elementary.Pow(2D, lgn) >= n)) lgn++;
                // These are consecutive regions of the integer and real workspaces, used by the
                // merge routine. Their sizes grow with n*k, so iwork and work must be at least that
                // long.
                iprmpt = indxq + n;
                iperm = iprmpt + (n * lgn);
                iqptr = iperm + (n * lgn);
                igivpt = iqptr + n + 2;
                igivcl = igivpt + (n * lgn);
                igivnm = 0;
                iq = igivnm + (2 * n * lgn);
                iwrem = iq + (int)Elementary.Pow(n, 2) + 1;
                // Starting at -1 also sets the slot before the first subproblem, so each region
                // holds one more entry than there are subproblems.
                for (i = -1; !(i > lastBlock); i++)
                {
                    iwork[iprmpt + i + 1] = 1;
                    iwork[igivpt + i + 1] = 1;
                }
                // Stored eigenvector blocks start at offset 1 (1-based), and each later start adds
                // the previous block's size squared.
                iwork[iqptr] = 1;
            }
            curr = 0;
            // Index -1 stands for the first block, which starts at row 0 and has no preceding end
            // offset.
            for (i = -1; !(i >= spm1); i++)
            {
                if (!((i + 1) != 0)) { row = 0; blockSize = iwork[0]; }
                else { row = iwork[i]; blockSize = iwork[i + 1] - row; }
                if (icompq == 2)
                {
                    V('I', blockSize, d.From(row), e.From(row), q.From(row, row), work, out info);
                    // A failure is reported as a positive code, (start+1)*(n+1)+start+size, so the
                    // caller can recover which block failed.
                    if (info != 0) { info = ((row + 1) * (n + 1)) + row + blockSize; return; }
                }
                else
                {
                    V('I', blockSize, d.From(row), e.From(row), work.AsArray2DFrom(iq + iwork[iqptr + curr] - 1, blockSize), work, out info);
                    if (info != 0) { info = ((row + 1) * (n + 1)) + row + blockSize; return; }
                    // With icompq == 1, the block's local eigenvectors are applied to the matching
                    // columns of q, giving full eigenvector columns in qstore.
                    if (icompq == 1) Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, qsiz, blockSize, blockSize, 1.0,
                        q.From(0, row), work.AsArray2DFrom(iq + iwork[iqptr + curr] - 1, blockSize), 0.0, qstore.From(0, row));
                    iwork[iqptr + curr + 1] = iwork[iqptr + curr] + (int)Elementary.Pow(blockSize, 2);
                    curr++;
                }
                k = 1;
                // Within each block, the permutation entries restart at 1. The merge step reads
                // them as local indices.
                for (j = row; !(j >= iwork[i + 1]); j++)
                {
                    iwork[indxq + j] = k;
                    k = k + 1;
                }
            }
            curlvl = 1;
            // Each pass merges adjacent pairs of blocks, roughly halving their number until a
            // single block remains. curlvl is the current level, and curprb counts the merges within
            // it.
            while (!(lastBlock + 1 <= 1))
            {
                spm2 = lastBlock + -1;
                for (i = -1; !(i >= spm2); i = i + 2)
                {
                    if (!((i + 1) != 0))
                    {
                        row = 0;
                        blockSize = iwork[1];
                        msd2 = iwork[0];
                        curprb = 0;
                    }
                    else
                    {
                        row = iwork[i];
                        blockSize = iwork[i + 2] - row;
                        // The split point is taken as half of the combined size. The first pair,
                        // however, uses its exact left size, iwork[0].
                        msd2 = blockSize / 2;
                        curprb = curprb + 1;
                    }
                    // e at the split point is the coupling that was removed by tearing, and it
                    // is passed back as the rank-one weight.
                    if (icompq == 2) DLAED1(blockSize, d.From(row), q.From(row, row), iwork.From(indxq + row), e[row + msd2 - 1], msd2, work, iwork.From(lastBlock + 1), out info);
                    else O(icompq, blockSize, qsiz, tlvls, curlvl, curprb, d.From(row), qstore.From(0, row), iwork.From(indxq + row), e[row + msd2 - 1], msd2, work.From(iq), iwork.From(iqptr), iwork.From(iprmpt),
                        iwork.From(iperm), iwork.From(igivpt), iwork.AsArray2DFrom(igivcl, 2), work.AsArray2DFrom(igivnm, 2), work.From(iwrem), iwork.From(lastBlock + 1), out info);
                    if (info != 0) { info = ((row + 1) * (n + 1)) + row + blockSize; return; }
                    // The merged block ends where the right block ended. Its entry is compacted
                    // into slot (i+1)/2, so the next level sees a list half as long.
                    iwork[(i + 1) / 2] = iwork[i + 2];
                }
                lastBlock = ((lastBlock + 1) / 2) - 1;
                curlvl = curlvl + 1;
            }
            // The merged eigenvalues come in permuted order. Each branch gathers them through the
            // 1-based permutation into work and then copies them back to d.
            if (icompq == 1)
            {
                for (i = 0; !(i >= n); i++)
                {
                    j = iwork[indxq + i] - 1;
                    work[i] = d[j];
                    // The reordered eigenvector columns move from qstore back into q.
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(qsiz, (ArraySlice<double>)qstore.Column(j), (ArraySlice<double>)q.Column(i));
                }
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n, (ArraySlice<double>)work, (ArraySlice<double>)d);
            }
            else if (icompq == 2)
            {
                for (i = 0; !(i >= n); i++)
                {
                    j = iwork[indxq + i] - 1;
                    work[i] = d[j];
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n, (ArraySlice<double>)q.Column(j), (ArraySlice<double>)work.From(n * (i + 1)));
                }
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n, (ArraySlice<double>)work, (ArraySlice<double>)d);
                // The reordered eigenvectors were staged in work starting after the first n
                // entries. They are copied back into q here.
                V(MatrixTriangle.Both, n, n, work.AsArray2DFrom(n, n), q);
            }
            else
            {
                for (i = 0; !(i >= n); i++)
                {
                    j = iwork[indxq + i] - 1;
                    work[i] = d[j];
                }
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n, (ArraySlice<double>)work, (ArraySlice<double>)d);
            }
        }

        /// <summary>
        /// DLAED2: merges two solved halves (sizes n1 and n-n1) into one rank-one update, deflating columns
        /// whose z entry is negligible or that a rotation can merge; eigenCount returns the number
        /// of non-deflated eigenvalues, and info is negative for a bad argument.
        /// </summary>
        public static void DLAED2(out int eigenCount, int n, int n1, Array1D<double> d, Array2D<double> q, Array1D<int> indexQ, ref double rho, Array1D<double> z, Array1D<double> lambda, Array1D<double> weights, Array1D<double> q2, Array1D<int> index, Array1D<int> indexC, Array1D<int> indexP, Array1D<int> columnType, out int info)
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
            double cosine = 0.0;
            double eps = 0.0;
            double sine = 0.0;
            double temp = 0.0;
            double tau = 0.0;
            double tol = 0.0;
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAED2", -info);
                return;
            }
            if (n == 0) {
                return;
            }
            n2 = n - n1;
            secondStart = n1;
            // Negating the second half of z makes rho non-negative without changing the product
            // rho*z*z'.
            if ((rho < 0.0)) {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(
                    n2, (-1.0), z.From(secondStart));
            }
            // Scaling z by 1/sqrt(2) and rho by 2 leaves rho*z*z' unchanged and gives z unit norm
            // when both halves carried unit-norm pieces.
            temp = (1.0 / Math.Sqrt(((double)(2))));
            Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyInPlace(n, temp, z);
            rho = Math.Abs((((double)(2)) * rho));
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
            DLAMRG(n1, n2, lambda, 1, 1, indexC);
            for (i = 0; i < n; ++i) {
                index[i] = indexQ[indexC[i] - 1];
            }
            zMax = Extreme.Mathematics.CoreImplementations.LinearAlgebra.AbsoluteMaxIndex(n, z);
            dMax = Extreme.Mathematics.CoreImplementations.LinearAlgebra.AbsoluteMaxIndex(n, d);
            eps = DLAMCH('E');
            // The tolerance is 8*eps times the largest magnitude in d or z; values of rho*|z| at
            // or below it count as zero.
            tol = ((((double)(8)) * eps) * Math.Max(Math.Abs(d[dMax]), Math.Abs(z[zMax])));
            // When even the largest rho*|z| is negligible, every eigenvalue deflates, so q and d
            // are simply reordered into ascending order and the routine returns with eigenCount 0.
            if (((rho * Math.Abs(z[zMax])) <= tol)) {
                eigenCount = 0;
                iq2 = 0;
                for (j = 0; j < n; ++j) {
                    i = index[j] - 1;
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n, q.Column(i), q2.From(iq2));
                    lambda[j] = d[i];
                    iq2 += n;
                }
                V(Extreme.Mathematics.MatrixTriangle.Both, n, n, q2.AsArray2DFrom(0, n), q);
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n, lambda, d);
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
                if (((rho * Math.Abs(z[nj])) <= tol)) {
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
                    if (((rho * Math.Abs(z[nj])) <= tol)) {
                        --k2;
                        columnType[nj] = 4;
                        indexP[k2] = nj + 1;
                        continue;
                    }
                    sine = z[pj];
                    cosine = z[nj];
                    // Sets up a Givens rotation that would zero z[pj] and fold its weight into
                    // z[nj], with tau as the combined length.
                    tau = V(cosine, sine);
                    temp = (d[nj] - d[pj]);
                    cosine = (cosine / tau);
                    sine = (-(sine / tau));
                    // The rotation is applied only when the off-diagonal term it would create,
                    // |(d[nj]-d[pj])*c*s|, is within tol, meaning the two values are close enough
                    // to merge. Otherwise pj is kept as a surviving eigenvalue.
                    if (!(Math.Abs(((temp * cosine) * sine)) <= tol)) {
                        eigenCount = eigenCount + 1;
                        lambda[eigenCount - 1] = d[pj];
                        weights[eigenCount - 1] = z[pj];
                        indexP[eigenCount - 1] = pj + 1;
                        pj = nj;
                        continue;
                    }
                    z[nj] = tau;
                    z[pj] = 0.0;
                    // A rotation that mixes a top-half column with a bottom-half column produces a
                    // column that is nonzero in both halves.
                    if (columnType[nj] != columnType[pj]) {
                        columnType[nj] = 2;
                    }
                    columnType[pj] = 4;
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.Rotate(n, q.Column(
                        pj), q.Column(nj), cosine, sine);
                    // Rotates the diagonal pair. The deflated value moves to d[pj], and d[nj]
                    // carries on as the new pending value.
                    temp = ((d[pj] * Math.Pow(cosine, 2)) + (d[nj] * Math.Pow(sine, 2)));
                    d[nj] = ((d[pj] * Math.Pow(sine, 2)) + (d[nj] * Math.Pow(cosine, 2)));
                    d[pj] = temp;
                    --k2;
                    i = 0;
                    // Insertion step that keeps the deflated tail of indexP in ascending order of
                    // d after the newly deflated value is added.
                    while (k2 + i + 2 <= n && (d[pj] < d[indexP[k2 + i + 1] - 1])) {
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n1, q.Column(js), q2.From(iq1));
                z[i] = d[js];
                i++;
                iq1 += n1;
            }
            for (j = 0; j < columnTotals[1]; ++j) {
                js = index[i] - 1;
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n1, q.Column(js), q2.From(iq1));
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n2, q.ColumnFrom(n1, js), q2.From(iq2));
                z[i] = d[js];
                i++;
                iq1 += n1;
                iq2 += n2;
            }
            for (j = 0; j < columnTotals[2]; ++j) {
                js = index[i] - 1;
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n2, q.ColumnFrom(n1, js), q2.From(iq2));
                z[i] = d[js];
                i++;
                iq2 += n2;
            }
            // iq1 marks where the deflated full columns begin in q2.
            iq1 = iq2;
            for (j = 0; j < columnTotals[3]; ++j) {
                js = index[i] - 1;
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n, q.Column(js), q2.From(iq2));
                iq2 += n;
                z[i] = d[js];
                i++;
            }
            // Deflated eigenvectors and eigenvalues are final, so they are copied into the tail of
            // q and d.
            if (eigenCount < n) {
                V(Extreme.Mathematics.MatrixTriangle.Both, n, columnTotals[3], q2.AsArray2DFrom(iq1, n), q.From(0, eigenCount));
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.Copy(n - eigenCount, z.From(eigenCount), d.From(eigenCount));
            }
            // Saves the four type counts into columnType for later stages.
            ArrayKernels.O<int>(4, columnTotals, columnType);
        }

        public static void O(int icompq, int n, int qsiz, int tlvls, int curlvl, int curpbm, Array1D<double> d, Array2D<double> q, Array1D<int> indxq, double rho,
            int cutpnt, Array1D<double> qstore, Array1D<int> qptr, Array1D<int> prmptr, Array1D<int> perm, Array1D<int> givptr, Array2D<int> givcol,
            Array2D<double> givnum, Array1D<double> work, Array1D<int> iwork, out int info)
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
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DLAED7", -info);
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
            DLAEDA(n, tlvls, curlvl, curpbm, prmptr, perm, givptr, givcol, givnum,
                qstore, qptr, work.From(iz), work.From(iz + n), out info);
            // At the deepest level the pointers start at 1, as nothing has been stored before this
            // subproblem.
            if (curlvl == tlvls)
            {
                qptr[curr] = 1;
                prmptr[curr] = 1;
                givptr[curr] = 1;
            }

            DLAED8(icompq, out k, n, qsiz, d, q, indxq, ref rho, cutpnt, work.From(iz), work.From(idlmda),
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
                DLAED9(k, 1, k, n, d, work.AsArray2DFrom(iS, k), rho, work.From(idlmda), work.From(iw),
                    qstore.AsArray2DFrom(qptr[curr] - 1, k), out info);
                // On failure the method returns before qptr and indxq are updated.
                if (info != 0) return;
                if (icompq == 1)
                    Extreme.Mathematics.CoreImplementations.LinearAlgebra.MultiplyAndAddInPlace(
                        TransposeOperation.None, TransposeOperation.None, qsiz, k, k,
                        1.0, work.AsArray2DFrom(iq2, ldq2), qstore.AsArray2DFrom(qptr[curr] - 1, k), 0.0, q);

                // This reserves k² entries of qstore for the k-by-k block stored at qptr[curr].
                qptr[curr + 1] = qptr[curr] + (int)Elementary.Pow(k, 2);
                n1 = k;
                n2 = n - k;
                DLAMRG(n1, n2, d, 1, -1, indxq);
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
    }
}
