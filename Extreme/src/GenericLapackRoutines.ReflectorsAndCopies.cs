/*
 * Applies, generates and copies Householder-style elementary reflectors, and uses them to reduce a
 * block of columns, for any numeric type A through the generic Operations<A> and Blas kernels. The
 * two-argument doa computes a scaled hypotenuse, which the reflector generator O(n, ref alpha, x,
 * out tau) uses to size beta. The blocked routine O(n, k, nb, a, tau, t, y) calls that generator
 * once per column, folds each new reflector into the triangular factor t and the matrix y, and
 * then calls V to fill the top k rows of y from a. Arrays are modified in place, and entries of a
 * are temporarily overwritten and later restored.
 */
using System;
using Extreme.Mathematics;

#region AuxiliaryRoutines
#region DLARF.f

namespace Extreme { internal partial class GenericLapackRoutines<A> {
    /// <summary>
    /// Applies the reflector I - tau*v*v' to c from the side given, using work as scratch. The
    /// trailing zero entries of v and the matching part of c are trimmed first, so the update only
    /// touches a lastv-by-lastc block.
    /// </summary>
    public static void O(
        Extreme.Mathematics.MatrixOperationSide side,
        int m, int n,
        Extreme.Collections.ArraySlice<A> v,
        A tau,
        Extreme.Collections.Array2D<A> c,
        Extreme.Collections.Array1D<A> work)
    {
        bool applyLeft = false;
        int i = 0, lastv = 0, lastc = 0;
        Extreme.Collections.Array1D<A> vValues = v.AsArray1D();
        int incv = v.Stride;
        bool test;
        applyLeft = (side == MatrixOperationSide.Left);

        lastv = 0;
        lastc = 0;
        // When tau is zero, lastv and lastc stay 0, so neither branch below changes c.
        test = (Extreme.Mathematics.Operations<A>.NotEqualTo.Invoke(tau, Extreme.Mathematics.Operations<A>.Zero));
        if (test) {
            test = ((applyLeft));
            if (test) {
                lastv = m;
            } else {
                lastv = n;
            }
            // i starts at the element that holds v's last logical entry, so the scan below walks v
            // backwards by its stride.
            test = (incv > 0);
            if (test) {
                i = (lastv - 1) * incv;
            } else {
                i = 0;
            }
            // Drops trailing zeros: with m = 5, stride 1 and v = [1, a, b, 0, 0] where b is
            // nonzero, lastv goes 5 → 4 → 3 and stops.
            while (((lastv > 0) && (Extreme.Mathematics.Operations<A>.EqualTo.Invoke(vValues[i], Extreme.Mathematics.Operations<A>.Zero)))) {
                lastv = (lastv - 1);
                i = (i - incv);
            }
            // lastc comes from a helper that is given lastv and c, and it bounds the columns
            // (left) or rows (right) of c that take part in the update.
            test = ((applyLeft));
            if (test) {
                lastc = V(lastv, n, c);
            } else {
                lastc = O(m, lastv, c);
            }
        }
        test = ((applyLeft));
        if (test) {
            test = ((lastv > 0));
            if (test) {
                // work receives the transposed lastv-by-lastc block of c times v, and the rank-one
                // update then subtracts tau*v*work' from that block.
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.Transpose, lastv, lastc, Extreme.Mathematics.Operations<A>.One, c, v, Extreme.Mathematics.Operations<A>.Zero, work);
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.RankUpdate(lastv, lastc, (Extreme.Mathematics.Operations<A>.Negate.Invoke(tau)), v, work, c);
            }
        } else {
            test = ((lastv > 0));
            if (test) {
                // For the right side the roles swap: work receives c times v, and c loses
                // tau*work*v'.
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None, lastc, lastv, Extreme.Mathematics.Operations<A>.One, c, v, Extreme.Mathematics.Operations<A>.Zero, work);
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.RankUpdate(lastc, lastv, (Extreme.Mathematics.Operations<A>.Negate.Invoke(tau)), work, v, c);
            }
        }
    }
}}
#endregion
#region DLAPY2.f

namespace Extreme { internal partial class GenericLapackRoutines<A> {
    /// <summary>
    /// Returns the square root of x² + y² without squaring the larger magnitude. Because z/w is at
    /// most 1, its square cannot overflow.
    /// </summary>
    public static A doa (A x, A y) {
        A result = Extreme.Mathematics.Operations<A>.Zero, w = Extreme.Mathematics.Operations<A>.Zero, xabs = Extreme.Mathematics.Operations<A>.Zero;
        A yabs = Extreme.Mathematics.Operations<A>.Zero, z = Extreme.Mathematics.Operations<A>.Zero;
        xabs = Extreme.Mathematics.Operations<A>.Abs(x);
        yabs = Extreme.Mathematics.Operations<A>.Abs(y);
        w = Extreme.Mathematics.Operations<A>.Max(xabs, yabs);
        z = Extreme.Mathematics.Operations<A>.Min(xabs, yabs);
        // If the smaller magnitude is zero, w is the result, and the division by w is skipped (it
        // would be 0/0 when both inputs are zero).
        if (Extreme.Mathematics.Operations<A>.EqualTo.Invoke(z, Extreme.Mathematics.Operations<A>.Zero)) {
            result = w;
        } else {
            // Example: x = 3, y = 4 gives w = 4, z = 3, (z/w)² = 0.5625, sqrt(1.5625) = 1.25, and
            // the result is 1.25 * 4 = 5.
            result = (Extreme.Mathematics.Operations<A>.Multiply.Invoke(w, (Extreme.Mathematics.Operations<A>.Sqrt(Extreme.Mathematics.Operations<A>.Add.Invoke(Extreme.Mathematics.Operations<A>.One, Extreme.Mathematics.Operations<A>.Pow(Extreme.Mathematics.Operations<A>.Divide.Invoke(z, w), 2))))));
        }
        return result;
    }
}}
#endregion
#region DLARFG.f

namespace Extreme { internal partial class GenericLapackRoutines<A> {
    /// <summary>
    /// Builds a reflector from alpha and the n-1 entries of x. On return tau holds its scale, x is
    /// overwritten with the reflector's trailing entries, and alpha is replaced by beta.
    /// </summary>
    public static void O (
            int n,
            ref A alpha,
            Extreme.Collections.ArraySlice<A> x,
            out A tau)
    {
        tau = Extreme.Mathematics.Operations<A>.Zero;
        int knt;
        A beta = Extreme.Mathematics.Operations<A>.Zero, rsafmn = Extreme.Mathematics.Operations<A>.Zero, safmin = Extreme.Mathematics.Operations<A>.Zero;
        A xnorm = Extreme.Mathematics.Operations<A>.Zero;
        bool test;
        // With one entry or none there is nothing to annihilate, so tau is 0 and alpha and x are
        // left unchanged.
        test = ((n <= 1));
        if (test) {
            tau = (Extreme.Mathematics.Operations<A>.Zero);
        } else {
            xnorm = Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TwoNorm(n - 1, x);
            // If x is already zero, tau stays 0 and alpha and x are left unchanged.
            test = ((Extreme.Mathematics.Operations<A>.NotEqualTo.Invoke(xnorm, Extreme.Mathematics.Operations<A>.Zero)));
            if (!test) {
                tau = (Extreme.Mathematics.Operations<A>.Zero);
            } else {
                // beta's magnitude is the scaled hypotenuse of alpha and the norm of x, and
                // CopySign and Negate fix its sign relative to alpha.
                beta = (Extreme.Mathematics.Operations<A>.Negate.Invoke(Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(doa(alpha, xnorm), alpha)));
                safmin = Extreme.Mathematics.Operations<A>.Divide.Invoke (GenericLapackRoutines<A>.DLAMCH('S'), GenericLapackRoutines<A>.DLAMCH('E'));
                knt = 0;
                // If beta is tiny, x, alpha and beta are all scaled up by 1/safmin until beta
                // reaches safmin. knt counts the rounds so that beta's scale can be undone.
                test = ((Extreme.Mathematics.Operations<A>.LessThan.Invoke(Extreme.Mathematics.Operations<A>.Abs(beta), safmin)));
                if (test) {
                    rsafmn = Extreme.Mathematics.Operations<A>.Divide.Invoke(Extreme.Mathematics.Operations<A>.One, safmin);
                    do {
                        knt = (knt + 1);
                        Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(n - 1, rsafmn, x);
                        beta = (Extreme.Mathematics.Operations<A>.Multiply.Invoke(beta, rsafmn));
                        alpha = (Extreme.Mathematics.Operations<A>.Multiply.Invoke(alpha, rsafmn));
                        test = ((Extreme.Mathematics.Operations<A>.LessThan.Invoke(Extreme.Mathematics.Operations<A>.Abs(beta), safmin)));
                    } while (test);
                    // The norm and beta are recomputed from the rescaled data rather than
                    // multiplied up, so they reflect the scaled values exactly.
                    xnorm = Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TwoNorm(n - 1, x);
                    beta = (Extreme.Mathematics.Operations<A>.Negate.Invoke(Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.CopySign(doa(alpha, xnorm), alpha)));
                }
                // Example: alpha = 3 and beta = -5 give tau = (-5 - 3) / -5 = 1.6. In the rescaled
                // case the common factor cancels in this ratio.
                tau = (Extreme.Mathematics.Operations<A>.Divide.Invoke(
                    Extreme.Mathematics.Operations<A>.Subtract.Invoke(beta, alpha),
                    beta));
                // Continuing the example, x is divided by 3 - (-5) = 8. Because x and alpha were
                // scaled by the same factor, the resulting vector is unaffected by the rescaling.
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(n - 1, Extreme.Mathematics.Operations<A>.Divide.Invoke(Extreme.Mathematics.Operations<A>.One, Extreme.Mathematics.Operations<A>.Subtract.Invoke (alpha, beta)), x);
                // Multiplying by safmin once per rescaling round restores beta to its original
                // magnitude.
                for (int j = 0; j < knt; ++j)
                {
                    beta = (Extreme.Mathematics.Operations<A>.Multiply.Invoke(beta, safmin));
                }
                // alpha returns beta, the value the leading entry takes after the reflector is
                // applied.
                alpha = (beta);

            }
        }
    }
}}
#endregion
#region DLACPY.f

namespace Extreme { internal partial class GenericLapackRoutines<A> {
    /// <summary>
    /// Walks the first n columns of a and b and hands ArrayKernels.O a row range chosen by uplo.
    /// Upper gives the first min(j+1, m) rows of column j, Lower gives rows j onward, and any other
    /// value gives all m rows.
    /// </summary>
    public static void V(
            Extreme.Mathematics.MatrixTriangle uplo,
            int m, int n,
            Extreme.Collections.Array2D<A> a,
            Extreme.Collections.Array2D<A> b) {
        int j;
        Extreme.Collections.Array1D<A> bColumn, aColumn;
        bool test;
        test = ((uplo == MatrixTriangle.Upper));
        if (test) {
            j = 0;
            while (j < n) {
                bColumn = b.Column(j);           
                aColumn = a.Column(j);
                // Math.Min caps the count at m when there are more columns than rows.
                ArrayKernels.O(
                    Math.Min(j+1, m),
                    aColumn, bColumn);
                j = (j + 1);
            }
        } else {
            test = ((uplo == MatrixTriangle.Lower));
            if (test) {
                j = 0;
                while (j < n) {
                    
                    bColumn = b.Column(j);
                    aColumn = a.Column(j);
                    // From(j) starts both column slices at the diagonal row, so m - j entries are
                    // covered.
                    ArrayKernels.O(
                        m - j,
                        aColumn.From(j), bColumn.From(j));

                    j = (j + 1);
                }
            } else {
                j = 0;
                while (j < n) {
                    
                    bColumn = b.Column(j);
                    aColumn = a.Column(j);
                    ArrayKernels.O(
                        m,
                        aColumn, bColumn);

                    j = (j + 1);
                }
            }
        }
    }
}}
#endregion
#endregion
#region DLAHR2.f

namespace Extreme { internal partial class GenericLapackRoutines<A> {
    /// <summary>
    /// Processes nb columns of a starting below row k. Column i gets a reflector whose scale goes
    /// to tau[i], while t builds an upper triangular factor and y accumulates products of a with
    /// the reflectors. n &lt;= 1 leaves everything untouched.
    /// </summary>
    public static void O (
        int n, int k, int nb,
        Extreme.Collections.Array2D<A> a,
        Extreme.Collections.Array1D<A> tau,
        Extreme.Collections.Array2D<A> t,
        Extreme.Collections.Array2D<A> y)
    {
        int  i;
        A ei = Extreme.Mathematics.Operations<A>.Zero;
        bool test = false;
        test = ((n <= 1));
        if (test) {
        } else {
            i = 0;
            while (i < nb) {
                // The first column has no earlier reflectors to apply, so the update is skipped
                // when i is 0.
                test = ((i + 1 <= 1));
                if (!test) {                    
                    // Subtracts y's first i columns, weighted by row k+i-1 of a, from column i.
                    // That row still carries the One written into column i-1 in the previous
                    // iteration.
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                    Extreme.Mathematics.TransposeOperation.None, n - k,
                        i,
                    Extreme.Mathematics.Operations<A>.Negate.Invoke(Extreme.Mathematics.Operations<A>.One), y.From(k, 0), a.Row(k + i - 1),
                      Extreme.Mathematics.Operations<A>.One, a.ColumnFrom(k, i));
                    // Column nb-1 of t serves as scratch. Column nb-1 is only written as t's own
                    // column in the last iteration, after that iteration's scratch use is
                    // finished.
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(
                            i, a.ColumnFrom(k, i), t.Column(nb - 1));
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(
                        Extreme.Mathematics.MatrixTriangle.Lower,
                        Extreme.Mathematics.TransposeOperation.Transpose, Extreme.Mathematics.MatrixDiagonal.UnitDiagonal,
                        i, a.From(k, 0), t.Column(nb - 1));                
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                        Extreme.Mathematics.TransposeOperation.Transpose, n - k - i,
                        i,
                        Extreme.Mathematics.Operations<A>.One, a.From(k + i, 0), a.ColumnFrom(k + i, i),
                      Extreme.Mathematics.Operations<A>.One, t.Column(nb - 1));
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(
                        Extreme.Mathematics.MatrixTriangle.Upper,
                        Extreme.Mathematics.TransposeOperation.Transpose, Extreme.Mathematics.MatrixDiagonal.NonUnitDiagonal,
                        i, t, t.Column(nb - 1));                
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                        Extreme.Mathematics.TransposeOperation.None, n - k - i,
                        i,
                        Extreme.Mathematics.Operations<A>.Negate.Invoke(Extreme.Mathematics.Operations<A>.One),
                        a.From(k + i, 0), t.Column(nb - 1),
                      Extreme.Mathematics.Operations<A>.One, a.ColumnFrom(k + i, i));            
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(
                        Extreme.Mathematics.MatrixTriangle.Lower,
                        Extreme.Mathematics.TransposeOperation.None, Extreme.Mathematics.MatrixDiagonal.UnitDiagonal,
                        i,  a.From(k, 0), t.Column(nb - 1));
                    Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(i,
                        Extreme.Mathematics.Operations<A>.Negate.Invoke(Extreme.Mathematics.Operations<A>.One),
                        t.Column(nb - 1), a.ColumnFrom(k, i));
                        
                    // Puts back the value saved from the previous column now that its unit entry
                    // is no longer needed in this iteration.
                    a[k + i - 1, i - 1] = ei;
                }
                // Generates the reflector for the part of column i from row k+i, with alpha stored
                // in place in a. Math.Min keeps x's start inside the matrix when k+i is the last
                // row.
                O(n - k - i, 
                        ref a.Values[a.GetIndex (k + i, i)],
                        a.ColumnFrom(Math.Min(k + i + 2, n)-1, i),
                        out tau.Values[tau.GetIndex(i)]);
                // The new beta is saved in ei and replaced by One, so the column can act as a
                // reflector vector with a unit leading entry in the products below.
                ei = a[k + i, i];
                a[k + i, i] = Extreme.Mathematics.Operations<A>.One;                

                // Forms y's column i from a's columns after i times the new reflector. The
                // following steps then correct it by earlier terms and scale it by tau[i].
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                        Extreme.Mathematics.TransposeOperation.None, n - k,
                        n - k - i,
                      Extreme.Mathematics.Operations<A>.One, a.From(k, i + 1), a.ColumnFrom(k + i, i),
                      Extreme.Mathematics.Operations<A>.Zero, y.ColumnFrom(k, i));
                // Computes the i inner products of earlier columns with the reflector into t's
                // column i. That column is then corrected by y, scaled by -tau[i] and multiplied
                // by t's leading triangle, and its diagonal is set to tau[i].
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                    Extreme.Mathematics.TransposeOperation.Transpose,
                    n - k - i,
                    i,
                    Extreme.Mathematics.Operations<A>.One, a.From(k + i, 0), a.ColumnFrom(k + i, i),
                    Extreme.Mathematics.Operations<A>.Zero, t.Column(i));
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                        Extreme.Mathematics.TransposeOperation.None, n - k,
                        i,
                        Extreme.Mathematics.Operations<A>.Negate.Invoke(Extreme.Mathematics.Operations<A>.One),
                        y.From(k, 0), t.Column(i),
                      Extreme.Mathematics.Operations<A>.One, y.ColumnFrom(k, i));
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(n - k,
                        tau[i], y.ColumnFrom(k, i));
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(i,
                        Extreme.Mathematics.Operations<A>.Negate.Invoke(tau[i]), t.Column(i));
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(
                    Extreme.Mathematics.MatrixTriangle.Upper,
                    Extreme.Mathematics.TransposeOperation.None, Extreme.Mathematics.MatrixDiagonal.NonUnitDiagonal,
                    i, t, t.Column(i));
                t[i, i] = tau[i];
                i = (i + 1);
            }
            // After the loop the last column's beta still waits in ei and is restored here.
            a[k + nb - 1, nb - 1] = ei;
            // V's general branch is given every row of the k-by-nb block of a starting at column
            // 1, along with y, for the top rows of y.
            V(
                    MatrixTriangle.Both, k, nb,
                    a.From(0, 1), y);
            // The top k rows of y are then multiplied from the right by the unit lower triangle of
            // a from row k, plus a product with a's trailing rows when any exist below k+nb.
            // Finally they are multiplied from the right by the upper triangular factor t.
            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(
            Extreme.Mathematics.MatrixOperationSide.Right,
              MatrixTriangle.Lower, TransposeOperation.None, MatrixDiagonal.UnitDiagonal,
                k, nb,
              Extreme.Mathematics.Operations<A>.One, a.From(k, 0), y);
            test = ((n > k + nb));
            if(test) Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(
                    TransposeOperation.None, TransposeOperation.None, k, nb,
                    n - k - nb,
                  Extreme.Mathematics.Operations<A>.One, a.From(0, nb + 1), a.From(k + nb, 0),
                  Extreme.Mathematics.Operations<A>.One, y);
            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.TriangularMultiplyInPlace(
            Extreme.Mathematics.MatrixOperationSide.Right,
              MatrixTriangle.Upper, TransposeOperation.None, MatrixDiagonal.NonUnitDiagonal,
                k, nb,
              Extreme.Mathematics.Operations<A>.One, t, y);
        }
    }
}}
#endregion
