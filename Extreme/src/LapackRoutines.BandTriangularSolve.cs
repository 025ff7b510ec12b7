using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// DLATBS: solves the triangular band system A * x = s * b or A' * x = s * b, A n by n
        /// with kd off-diagonals stored in ab (upper: A(i,j) in ab[kd + i - j, j]; lower: in
        /// ab[i - j, j]), with the scale factor s (out scale) chosen no larger than one so that x
        /// does not overflow. x holds b on entry and the solution on exit. cnorm holds the 1-norms
        /// of the off-diagonal parts of the columns: computed here when normin is
        /// MatrixNorm.OneNorm (as ZLATBS), else given. A zero pivot gives a solution of
        /// A * x = 0 with scale = 0.
        /// </summary>
        public static void DLATBS(MatrixTriangle uplo, TransposeOperation trans, MatrixDiagonal diag, MatrixNorm normin, int n, int kd, Array2D<double> ab, Array1D<double> x, out double scale, Array1D<double> cnorm, out int info)
        {
            var LinearAlgebra = Mathematics.CoreImplementations.LinearAlgebra;
            scale = 0.0;
            info = 0;
            bool upper = uplo == MatrixTriangle.Upper;
            bool notran = trans == TransposeOperation.None;
            bool nounit = diag == MatrixDiagonal.NonUnitDiagonal;
            if (!(upper || uplo == MatrixTriangle.Lower)) info = -1;
            else if (!(notran || trans == TransposeOperation.Transpose || trans == TransposeOperation.ConjugateTranspose)) info = -2;
            else if (!(nounit || diag == MatrixDiagonal.UnitDiagonal)) info = -3;
            else if (n < 0) info = -5;
            else if (kd < 0) info = -6;
            if (info != 0)
            {
                LinearAlgebra.XERBLA("DLATBS", -info);
                return;
            }
            if (n == 0) return;

            double smlnum = DLAMCH('S') / DLAMCH('P');
            double bignum = 1.0 / smlnum;
            scale = 1.0;
            int maind = upper ? kd : 0;

            if (normin == MatrixNorm.OneNorm)
            {
                // The 1-norm of each column without its diagonal.
                for (int j = 0; j < n; j++)
                {
                    double sum = 0.0;
                    if (upper)
                    {
                        int jlen = Math.Min(kd, j);
                        for (int i = 0; i < jlen; i++) sum += Math.Abs(ab[kd - jlen + i, j]);
                    }
                    else
                    {
                        int jlen = Math.Min(kd, n - 1 - j);
                        for (int i = 1; i <= jlen; i++) sum += Math.Abs(ab[i, j]);
                    }
                    cnorm[j] = sum;
                }
            }

            // Scale the column norms by tscal if their largest entry exceeds bignum.
            double tmax = 0.0;
            for (int j = 0; j < n; j++) tmax = Math.Max(tmax, cnorm[j]);
            double tscal;
            if (tmax <= bignum)
                tscal = 1.0;
            else
            {
                tscal = 1.0 / (smlnum * tmax);
                for (int j = 0; j < n; j++) cnorm[j] *= tscal;
            }

            // A bound on the solution from the growth of the entries.
            double xmax = 0.0;
            for (int j = 0; j < n; j++) xmax = Math.Max(xmax, Math.Abs(x[j]));
            double xbnd = xmax;
            double grow;
            int jfirst, jlast, jinc;
            if (notran)
            {
                if (upper) { jfirst = n - 1; jlast = -1; jinc = -1; }
                else { jfirst = 0; jlast = n; jinc = 1; }
            }
            else
            {
                if (upper) { jfirst = 0; jlast = n; jinc = 1; }
                else { jfirst = n - 1; jlast = -1; jinc = -1; }
            }
            if (tscal != 1.0)
                grow = 0.0;
            else if (notran)
            {
                if (nounit)
                {
                    grow = 1.0 / Math.Max(xbnd, smlnum);
                    xbnd = grow;
                    bool stopped = false;
                    for (int j = jfirst; j != jlast; j += jinc)
                    {
                        if (grow <= smlnum) { stopped = true; break; }
                        double tjj = Math.Abs(ab[maind, j]);
                        xbnd = Math.Min(xbnd, Math.Min(1.0, tjj) * grow);
                        grow = tjj + cnorm[j] >= smlnum ? grow * (tjj / (tjj + cnorm[j])) : 0.0;
                    }
                    if (!stopped) grow = xbnd;
                }
                else
                {
                    grow = Math.Min(1.0, 1.0 / Math.Max(xbnd, smlnum));
                    for (int j = jfirst; j != jlast; j += jinc)
                    {
                        if (grow <= smlnum) break;
                        grow *= 1.0 / (1.0 + cnorm[j]);
                    }
                }
            }
            else
            {
                if (nounit)
                {
                    grow = 1.0 / Math.Max(xbnd, smlnum);
                    xbnd = grow;
                    bool stopped = false;
                    for (int j = jfirst; j != jlast; j += jinc)
                    {
                        if (grow <= smlnum) { stopped = true; break; }
                        double xj = 1.0 + cnorm[j];
                        grow = Math.Min(grow, xbnd / xj);
                        double tjj = Math.Abs(ab[maind, j]);
                        if (xj > tjj) xbnd *= tjj / xj;
                    }
                    if (!stopped) grow = Math.Min(grow, xbnd);
                }
                else
                {
                    grow = Math.Min(1.0, 1.0 / Math.Max(xbnd, smlnum));
                    for (int j = jfirst; j != jlast; j += jinc)
                    {
                        if (grow <= smlnum) break;
                        grow /= 1.0 + cnorm[j];
                    }
                }
            }

            if (grow * tscal > smlnum)
            {
                // No overflow can occur: the plain band triangular solve.
                LinearAlgebra.BandTriangularSolveInPlace(uplo, trans, diag, n, kd, ab, x);
            }
            else
            {
                if (xmax > bignum)
                {
                    scale = bignum / xmax;
                    for (int i = 0; i < n; i++) x[i] *= scale;
                    xmax = bignum;
                }
                for (int j = jfirst; j != jlast; j += jinc)
                {
                    if (notran)
                    {
                        // Solve A * x = b one entry at a time, from the last row up (upper).
                        double xj = Math.Abs(x[j]);
                        double tjjs = nounit ? ab[maind, j] * tscal : tscal;
                        if (nounit || tscal != 1.0)
                            DivideByPivot(n, x, j, tjjs, smlnum, bignum, cnorm[j], true, ref scale, ref xmax);
                        xj = Math.Abs(x[j]);
                        if (xj > 1.0)
                        {
                            double rec = 1.0 / xj;
                            if (cnorm[j] > (bignum - xmax) * rec)
                            {
                                rec *= 0.5;
                                for (int i = 0; i < n; i++) x[i] *= rec;
                                scale *= rec;
                            }
                        }
                        else if (xj * cnorm[j] > bignum - xmax)
                        {
                            for (int i = 0; i < n; i++) x[i] *= 0.5;
                            scale *= 0.5;
                        }
                        double factor = -x[j] * tscal;
                        xmax = 0.0;
                        if (upper)
                        {
                            int jlen = Math.Min(kd, j);
                            for (int i = 0; i < jlen; i++) x[j - jlen + i] += factor * ab[kd - jlen + i, j];
                            for (int i = 0; i < j; i++) xmax = Math.Max(xmax, Math.Abs(x[i]));
                        }
                        else
                        {
                            int jlen = Math.Min(kd, n - 1 - j);
                            for (int i = 1; i <= jlen; i++) x[j + i] += factor * ab[i, j];
                            for (int i = j + 1; i < n; i++) xmax = Math.Max(xmax, Math.Abs(x[i]));
                        }
                    }
                    else
                    {
                        // Solve A' * x = b one entry at a time.
                        double xj = Math.Abs(x[j]);
                        double uscal = tscal;
                        double rec = 1.0 / Math.Max(xmax, 1.0);
                        double tjjs = nounit ? ab[maind, j] * tscal : tscal;
                        if (cnorm[j] > (bignum - xj) * rec)
                        {
                            rec *= 0.5;
                            double tjj = Math.Abs(tjjs);
                            if (tjj > 1.0)
                            {
                                rec = Math.Min(1.0, rec * tjj);
                                uscal /= tjjs;
                            }
                            if (rec < 1.0)
                            {
                                for (int i = 0; i < n; i++) x[i] *= rec;
                                scale *= rec;
                                xmax *= rec;
                            }
                        }
                        double sumj = 0.0;
                        if (upper)
                        {
                            int jlen = Math.Min(kd, j);
                            for (int i = 0; i < jlen; i++) sumj += ab[kd - jlen + i, j] * uscal * x[j - jlen + i];
                        }
                        else
                        {
                            int jlen = Math.Min(kd, n - 1 - j);
                            for (int i = 1; i <= jlen; i++) sumj += ab[i, j] * uscal * x[j + i];
                        }
                        if (uscal == tscal)
                        {
                            x[j] -= sumj;
                            if (nounit || tscal != 1.0)
                                DivideByPivot(n, x, j, tjjs, smlnum, bignum, cnorm[j], false, ref scale, ref xmax);
                        }
                        else
                        {
                            x[j] = x[j] / tjjs - sumj;
                        }
                        xmax = Math.Max(xmax, Math.Abs(x[j]));
                    }
                }
                scale /= tscal;
            }

            if (tscal != 1.0)
                for (int j = 0; j < n; j++) cnorm[j] *= 1.0 / tscal;
        }

        /// <summary>
        /// The pivot step of DLATBS: x[j] := x[j] / tjjs, first scaling x (and scale, xmax) down
        /// where the quotient would overflow; a zero pivot makes x the unit vector e(j) with
        /// scale = 0. In the non-transposed solve (columnNorm true) the reduction also allows
        /// for the column norm cnorm(j).
        /// </summary>
        private static void DivideByPivot(int n, Array1D<double> x, int j, double tjjs, double smlnum, double bignum, double cnormj, bool columnNorm, ref double scale, ref double xmax)
        {
            double xj = Math.Abs(x[j]);
            double tjj = Math.Abs(tjjs);
            if (tjj > smlnum)
            {
                if (tjj < 1.0 && xj > tjj * bignum)
                {
                    double rec = 1.0 / xj;
                    for (int i = 0; i < n; i++) x[i] *= rec;
                    scale *= rec;
                    xmax *= rec;
                }
                x[j] /= tjjs;
            }
            else if (tjj > 0.0)
            {
                if (xj > tjj * bignum)
                {
                    double rec = tjj * bignum / xj;
                    if (columnNorm && cnormj > 1.0) rec /= cnormj;
                    for (int i = 0; i < n; i++) x[i] *= rec;
                    scale *= rec;
                    xmax *= rec;
                }
                x[j] /= tjjs;
            }
            else
            {
                for (int i = 0; i < n; i++) x[i] = 0.0;
                x[j] = 1.0;
                scale = 0.0;
                xmax = 0.0;
            }
        }
    }
}
