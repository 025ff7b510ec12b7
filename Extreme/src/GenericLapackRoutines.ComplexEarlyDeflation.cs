using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme {
    internal partial class GenericLapackRoutines<A> {
        /// <summary>
        /// Drives a multishift QR sweep over the active block of rows and columns ilo..ihi of upper
        /// Hessenberg h, with the window deflation in V. Eigenvalues land in eigenvalues; info &gt;
        /// 0 means rows above info did not converge. lwork == -1 only reports the optimal workspace
        /// size in work[0].
        /// </summary>
        public static void O(bool computeSchur, bool computeVectors, int n, int ilo, int ihi, Array2D<Complex<A>> h,
Array1D<Complex<A>> eigenvalues, int iloz, int ihiz, Array2D<Complex<A>> z, Array1D<Complex<A>> work, int lwork, out int info) {
            info = 0;
            Complex<A> aa = Complex<A>.Zero;
            Complex<A> bb = Complex<A>.Zero;
            Complex<A> cc = Complex<A>.Zero;
            Complex<A> dd = Complex<A>.Zero;
            Complex<A> det = Complex<A>.Zero;
            Complex<A> rootDiscriminant = Complex<A>.Zero;
            Complex<A> swap = Complex<A>.Zero;
            Complex<A> halfTrace = Complex<A>.Zero;
            A scale = Operations<A>.Zero;
            int index = 0;
            int smallInfo = 0;
            int iteration = 0;
            int maxIterations = 0;
            int row = 0;
            int kacc22 = 0;
            int bottom = 0;
            int kdu = 0;
            int ks = 0;
            int kt = 0;
            int top = 0;
            int ku = 0;
            int kv = 0;
            int kwh = 0;
            int kwtop = 0;
            int kwv = 0;
            int deflatedCount = 0;
            int shiftCount = 0;
            int optimalWork = 0;
            int decrease = 0;
            int noDeflationCount = 0;
            int nh = 0;
            int nho = 0;
            int nibble = 0;
            int nmin = 0;
            int ns = 0;
            int nsmax = 0;
            int nsr = 0;
            int nve = 0;
            int nw = 0;
            int nwmax = 0;
            int nwr = 0;
            int nwUpperBound = 0;
            bool sorted = false;
            bool finished = false;
            string jbcmpz = new string(' ', 2);
            Array2D<Complex<A>> dummy = new Array2D<Complex<A>>(1, 1);
            if (abn == null) abn = Cabs1;
            System.Func<Complex<A>, A> cabs1 = abn;
            info = 0;
            if (n == 0) {
                work[0] = Complex<A>.One;
                return;
            }
            // Small matrices skip the multishift path and go to the overload with no workspace;
            // optimalWork stays 1 so a size query still returns 1.
            if (n <= 11) {
                optimalWork = 1;
                if (lwork != -1) {
                    ZLAHQR(computeSchur, computeVectors, n, ilo, ihi, h, eigenvalues, iloz, ihiz, z, out info);
                }
            } else {
                info = 0;
                if (computeSchur) {
                    jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 0, 'S');
                } else {
                    jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 0, 'E');
                }
                if (computeVectors) {
                    jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 1, 'V');
                } else {
                    jbcmpz = ManagedLapack.ReplaceCharacter(jbcmpz, 1, 'N');
                }
                // Every tuning value comes from Z by an integer selector; the two-character jbcmpz
                // encodes the job (Schur or eigenvalues only, vectors or none) for that lookup.
                nwr = Ilaenv(13, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                nwr = System.Math.Max(2, nwr);
                // Window size is kept at least 2 but no more than the active block and (n-1)/3,
                // because the workspace slices cut from h below need about three windows of rows.
                // For example, n = 40 caps it at 13.
                nwr = System.Math.Min(ihi - ilo + 1, System.Math.Min((n - 1) / 3, nwr));
                nsr = Ilaenv(15, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                nsr = System.Math.Min(nsr, System.Math.Min((n + 6) / 9, ihi - ilo));
                // Shift counts must be even and at least 2; for example nsr = 7 becomes 6.
                nsr = System.Math.Max(2, nsr - nsr % 2);
                // Workspace query for a window of nwr + 1, the largest size the window-growing
                // step below can reach.
                ZLAQR2(computeSchur, computeVectors, n, ilo, ihi, nwr + 1, h, iloz, ihiz, z, out shiftCount, out deflatedCount,
eigenvalues, h, n, h, n, h, work, -1);
                // Room for 3*nsr/2 entries is also reserved.
                optimalWork = System.Math.Max(3 * nsr / 2, Operations<A>.ToInt32(work[0].Re));
                if (lwork == -1) {
                    work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork), Operations<A>.FromInt32(0));
                    return;
                }
                nmin = Ilaenv(12, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                nmin = System.Math.Max(11, nmin);
                nibble = Ilaenv(14, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                nibble = System.Math.Max(0, nibble);
                kacc22 = Ilaenv(16, "ZLAQR4", jbcmpz, n, ilo, ihi, lwork);
                kacc22 = System.Math.Max(0, kacc22);
                kacc22 = System.Math.Min(2, kacc22);
                // Caps based on lwork keep the chosen window and shift counts inside the workspace
                // the caller actually passed.
                nwmax = System.Math.Min((n - 1) / 3, lwork / 2);
                nw = nwmax;
                nsmax = System.Math.Min((n + 6) / 9, 2 * lwork / 3);
                nsmax -= nsmax % 2;
                noDeflationCount = 1;
                // Allows 30 sweeps per row of the active block, with at least 10 rows counted; for
                // example ihi - ilo + 1 = 50 gives 1500 iterations.
                maxIterations = System.Math.Max(30, 12) * System.Math.Max(10, ihi - ilo + 1);
                bottom = ihi - 1;
                for (iteration = 0; iteration < maxIterations; iteration++) {
                    if (bottom + 1 < ilo) {
                        finished = true;
                        break;
                    }
                    // Search upward for a zero subdiagonal; the block from top to bottom is then
                    // unreduced and is processed alone. A row of -1 would make h[row, row - 1]
                    // index out of range, so ilo is assumed to be at least 1 here.
                    for (row = bottom; row >= ilo; row--) {
                        if (h[row, row - 1] == Complex<A>.Zero) break;
                    }
                    top = row + 1;
                    nh = bottom - top + 2;
                    nwUpperBound = System.Math.Min(nh, nwmax);
                    // While deflation keeps happening, the recommended window is used. After 5
                    // sweeps with no deflation the window doubles, capped by nwUpperBound.
                    if (noDeflationCount < 5) {
                        nw = System.Math.Min(nwUpperBound, nwr);
                    } else {
                        nw = System.Math.Min(nwUpperBound, 2 * nw);
                    }
                    if (nw < nwmax) {
                        // A window that would leave one row uncovered is widened to the whole
                        // block. Otherwise it grows by one when that moves its top edge off the
                        // larger of two subdiagonals.
                        if (nw >= nh - 1) {
                            nw = nh;
                        } else {
                            kwtop = bottom - nw + 1;
                            if (Operations<A>.GreaterThan(cabs1(h[kwtop, kwtop - 1]), cabs1(h[kwtop - 1, kwtop - 2]))) nw = nw + 1;
                        }
                    }
                    // After the window reaches its cap with no deflation, decrease grows by one
                    // each sweep to shrink it, and resets to 0 before the window would fall below
                    // 2.
                    if (noDeflationCount < 5) {
                        decrease = -1;
                    } else if (decrease >= 0 || nw >= nwUpperBound) {
                        decrease = decrease + 1;
                        if (nw - decrease < 2) decrease = 0;
                        nw = nw - decrease;
                    }
                    // Scratch space is carved from h itself: the bottom nw rows, with columns from
                    // 0 and from kt, and the rows from kwv on. These parts lie outside the active
                    // block.
                    kv = n - nw;
                    kt = nw;
                    nho = n - nw - kt - 1;
                    kwv = nw + 1;
                    nve = n - nw - kwv;
                    ZLAQR2(computeSchur, computeVectors, n, top, bottom + 1, nw, h, iloz, ihiz, z, out shiftCount, out deflatedCount,
eigenvalues, h.From(kv, 0), nho, h.From(kv, kt), nve, h.From(kwv, 0), work, lwork);
                    // Deflated eigenvalues leave the bottom of the block; the undeflated window
                    // eigenvalues just above the new bottom become the candidate shifts.
                    bottom = bottom - deflatedCount;
                    ks = bottom - shiftCount + 1;
                    // A QR sweep runs when nothing deflated, or when too few deflated (at most
                    // nibble percent of the window) while the block is still larger than the
                    // small-matrix size.
                    if (deflatedCount == 0 || (100 * deflatedCount <= nw * nibble && bottom - top + 2 > System.Math.Min(nmin, nwmax))) {
                        ns = System.Math.Min(nsmax, System.Math.Min(nsr, System.Math.Max(2, bottom - top + 1)));
                        ns = ns - ns % 2;
                        // Every sixth sweep with no deflation uses exceptional shifts, each
                        // diagonal entry plus 0.75 times its subdiagonal size, used in equal
                        // pairs, to break stagnation.
                        if (noDeflationCount % 6 == 0) {
                            ks = bottom - ns + 1;
                            for (index = bottom; index >= ks + 1; index -= 2) {
                                eigenvalues[index] = Operations<Complex<A>>.Add(h[index, index], (Complex<A>)Operations<A>.Multiply(Operations<A>.FromDouble(0.75), cabs1(h[index, index - 1])));
                                eigenvalues[index - 1] = eigenvalues[index];
                            }
                        } else {
                            // If the window gave fewer than ns/2 shifts, ns new ones come from the
                            // eigenvalues of the trailing ns-by-ns block, copied into scratch rows
                            // at kt. Eigenvalues that failed to converge are skipped by moving ks
                            // down by smallInfo.
                            if (bottom - ks < ns / 2) {
                                ks = bottom - ns + 1;
                                kt = n - ns;
                                O(MatrixTriangle.Both, ns, ns, h.From(ks, ks), h.From(kt, 0));
                                ZLAHQR(false, false, ns, 1, ns, h.From(kt, 0), eigenvalues.From(ks), 1, 1, dummy, out smallInfo);
                                ks = ks + smallInfo;
                                // If that also fails, the two eigenvalues of the trailing 2-by-2
                                // block are used. Scaling by the sum of entry sizes keeps the
                                // products from overflowing.
                                if (ks >= bottom) {
                                    scale = Operations<A>.Add(Operations<A>.Add(Operations<A>.Add(cabs1(h[bottom - 1, bottom - 1]),
cabs1(h[bottom, bottom - 1])), cabs1(h[bottom - 1, bottom])), cabs1(h[bottom, bottom]));
                                    aa = Operations<Complex<A>>.Divide(h[bottom - 1, bottom - 1], (Complex<A>)scale);
                                    cc = Operations<Complex<A>>.Divide(h[bottom, bottom - 1], (Complex<A>)scale);
                                    bb = Operations<Complex<A>>.Divide(h[bottom - 1, bottom], (Complex<A>)scale);
                                    dd = Operations<Complex<A>>.Divide(h[bottom, bottom], (Complex<A>)scale);
                                    halfTrace = Operations<Complex<A>>.Divide(Operations<Complex<A>>.Add(aa, dd),
(Complex<A>)Operations<A>.FromInt32(2));
                                    det = Operations<Complex<A>>.Subtract(Operations<Complex<A>>.Multiply(Operations<Complex<A>>.Subtract(aa, halfTrace), Operations<Complex<A>>.Subtract(dd, halfTrace)), Operations<Complex<A>>.Multiply(bb, cc));
                                    rootDiscriminant = Complex<A>.Sqrt(Operations<Complex<A>>.Negate(det));
                                    eigenvalues[bottom - 1] = Operations<Complex<A>>.Multiply(Operations<Complex<A>>.Add(halfTrace, rootDiscriminant),
(Complex<A>)scale);
                                    eigenvalues[bottom] = Operations<Complex<A>>.Multiply(Operations<Complex<A>>.Subtract(halfTrace, rootDiscriminant),
(Complex<A>)scale);
                                    ks = bottom - 1;
                                }
                            }
                            // Sort the shifts by decreasing size with a bubble sort that stops
                            // early once a pass makes no swap.
                            if (bottom - ks + 1 > ns) {
                                sorted = false;
                                for (row = bottom; row >= ks + 1; row--) {
                                    if (sorted) break;
                                    sorted = true;
                                    for (index = ks; index < row; index++) {
                                        if (Operations<A>.LessThan(cabs1(eigenvalues[index]), cabs1(eigenvalues[index + 1]))) {
                                            sorted = false;
                                            swap = eigenvalues[index];
                                            eigenvalues[index] = eigenvalues[index + 1];
                                            eigenvalues[index + 1] = swap;
                                        }
                                    }
                                }
                            }
                        }
                        // With only two shifts, both take the one nearer h[bottom, bottom], so the
                        // sweep uses a double copy of that shift.
                        if (bottom - ks + 1 == 2) {
                            if (Operations<A>.LessThan(cabs1(Operations<Complex<A>>.Subtract(eigenvalues[bottom], h[bottom, bottom])), cabs1(Operations<Complex<A>>.Subtract(eigenvalues[bottom - 1], h[bottom, bottom])))) {
                                eigenvalues[bottom - 1] = eigenvalues[bottom];
                            } else {
                                eigenvalues[bottom] = eigenvalues[bottom - 1];
                            }
                        }
                        // The shift count is cut to the even number that was actually found.
                        ns = System.Math.Min(ns, bottom - ks + 1);
                        ns = ns - ns % 2;
                        ks = bottom - ns + 1;
                        // Each small bulge takes 3 rows. kdu = 3*ns - 3 sizes the scratch blocks
                        // cut from the bottom rows of h for the sweep's accumulated transforms.
                        kdu = 3 * ns - 3;
                        ku = n - kdu;
                        kwh = kdu;
                        nho = n - kdu - kdu + -3;
                        kwv = kdu + 3;
                        nve = n - kdu - kwv;
                        ZLAQR5(computeSchur, computeVectors, kacc22, n, top, bottom + 1, ns, eigenvalues.From(ks), h, iloz, ihiz, z, work.AsArray2DFrom(0, 3), h.From(ku, 0),
nve, h.From(kwv, 0), nho, h.From(ku, kwh));
                    }
                    if (deflatedCount > 0) {
                        noDeflationCount = 1;
                    } else {
                        noDeflationCount = noDeflationCount + 1;
                    }
                }
                // If the loop ran out of iterations, rows up to bottom (counted from 1) did not
                // converge.
                if (!finished) info = bottom + 1;
            }
            work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork), Operations<A>.FromInt32(0));
        }
        /// <summary>
        /// Runs early deflation on the trailing jw-by-jw window of the block from top to bottom.
        /// deflatedCount gets the eigenvalues that converged; shiftCount gets the undeflated
        /// eigenvalues, kept in shifts for the next sweep. v, t and wv are caller scratch with nh
        /// and nv as block widths.
        /// </summary>
        public static void V(bool computeSchur, bool computeVectors, int n, int top, int bottom, int windowSize, Array2D<Complex<A>> h, int iloz, int ihiz,
Array2D<Complex<A>> z, out int shiftCount, out int deflatedCount, Array1D<Complex<A>> shifts, Array2D<Complex<A>> v, int nh, Array2D<Complex<A>> t,
int nv, Array2D<Complex<A>> wv, Array1D<Complex<A>> work, int lwork) {
            shiftCount = 0;
            deflatedCount = 0;
            Complex<A> alpha = Complex<A>.Zero;
            Complex<A> s = Complex<A>.Zero;
            Complex<A> tau = Complex<A>.Zero;
            A foo = Operations<A>.Zero;
            A safeMax = Operations<A>.Zero;
            A safeMin = Operations<A>.Zero;
            A smallNum = Operations<A>.Zero;
            A ulp = Operations<A>.Zero;
            int index = 0;
            int ifst = 0;
            int ilst = 0;
            int info = 0;
            int infoQR = 0;
            int j = 0;
            int jw = 0;
            int kcol = 0;
            int kln = 0;
            int knt = 0;
            int krow = 0;
            int kwtop = 0;
            int ltop = 0;
            int lwk1 = 0;
            int lwk2 = 0;
            int lwk3 = 0;
            int optimalWork = 0;
            int nmin = 0;
            int ldh = h.LeadingDimension;
            int ldv = v.LeadingDimension;
            int ldt = t.LeadingDimension;
            if (abo == null) abo = Cabs1;
            System.Func<Complex<A>, A> cabs1 = abo;
            // Workspace needed: the Hessenberg reduction or the apply of its reflectors (each plus
            // jw), or the QR of the window, whichever is largest.
            jw = System.Math.Min(windowSize, bottom - top + 1);
            if (jw <= 2) {
                optimalWork = 1;
            } else {
                ZGEHRD(jw, 1, jw - 1, t, work, work, -1, out info);
                lwk1 = Operations<A>.ToInt32(work[0].Re);
                DORMHR(MatrixOperationSide.Right, TransposeOperation.None, jw, jw, 1, jw - 1, t, work, v, work, -1, out info);
                lwk2 = Operations<A>.ToInt32(work[0].Re);
                O(true, true, jw, 1, jw, t, shifts, 1, jw, v, work, -1, out infoQR);
                lwk3 = Operations<A>.ToInt32(work[0].Re);
                optimalWork = System.Math.Max(jw + System.Math.Max(lwk1, lwk2), lwk3);
            }
            if (lwork == -1) {
                work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork), Operations<A>.FromInt32(0));
                return;
            }
            shiftCount = 0;
            deflatedCount = 0;
            work[0] = Complex<A>.One;
            if (top > bottom) return;
            if (windowSize < 1) return;
            safeMin = DLAMCH('S');
            safeMax = Operations<A>.Divide(Operations<A>.One, safeMin);
            Ignore(ref safeMin, ref safeMax);
            ulp = DLAMCH('P');
            // Any value smaller than smallNum is treated as negligible, even when ulp times the
            // entry underflows.
            smallNum = Operations<A>.Multiply(safeMin, Operations<A>.Divide(Operations<A>.FromInt32(n), ulp));
            jw = System.Math.Min(windowSize, bottom - top + 1);
            kwtop = bottom - jw;
            // s is the spike, the single subdiagonal entry that ties the window to the rest of the
            // matrix; it is zero when the window begins at top.
            if (kwtop + 1 == top) {
                s = Complex<A>.Zero;
            } else {
                s = h[kwtop, kwtop - 1];
            }
            // A 1-by-1 window deflates exactly when its spike is negligible.
            if (bottom == kwtop + 1) {
                shifts[kwtop] = h[kwtop, kwtop];
                shiftCount = 1;
                deflatedCount = 0;
                if (Operations<A>.LessThanOrEqual(cabs1(s), Operations<A>.Max(smallNum, Operations<A>.Multiply(ulp,
cabs1(h[kwtop, kwtop]))))) {
                    shiftCount = 0;
                    deflatedCount = 1;
                    if (kwtop + 1 > top) {
                        h[kwtop, kwtop - 1] = Complex<A>.Zero;
                    }
                }
                work[0] = Complex<A>.One;
                return;
            }
            // The window is copied into t with its subdiagonal and reduced to Schur form. v
            // collects the Schur vectors, starting from the identity.
            O(MatrixTriangle.Upper, jw, jw, h.From(kwtop, kwtop), t);
            CoreImplementations<A>.Blas.Copy(jw - 1, h.VectorFrom(kwtop + 1, kwtop, ldh + 1), t.VectorFrom(1, 0, ldt + 1));
            O(MatrixTriangle.Both, jw, jw, Complex<A>.Zero, Complex<A>.One, v);
            nmin = Ilaenv(12, "ZLAQR3", "SV", jw, 1, jw, lwork);
            if (jw > nmin) {
                O(true, true, jw, 1, jw, t, shifts.From(kwtop), 1, jw, v, work, lwork, out infoQR);
            } else {
                ZLAHQR(true, true, jw, 1, jw, t, shifts.From(kwtop), 1, jw, v, out infoQR);
            }
            shiftCount = jw;
            // Working from the bottom of t, an eigenvalue deflates if its spike entry s*v[0,k] is
            // negligible. Otherwise it is moved by a swap to the top of the undeflated group at
            // ilst. Rows below infoQR did not converge and are not tested.
            ilst = infoQR + 1;
            for (knt = infoQR + 1; knt <= jw; knt++) {
                foo = cabs1(t[shiftCount - 1, shiftCount - 1]);
                if (Operations<A>.EqualTo(foo, Operations<A>.Zero)) {
                    foo = cabs1(s);
                }
                if (Operations<A>.LessThanOrEqual(Operations<A>.Multiply(cabs1(s), cabs1(v[0, shiftCount - 1])),
Operations<A>.Max(smallNum, Operations<A>.Multiply(ulp, foo)))) {
                    shiftCount = shiftCount - 1;
                } else {
                    ifst = shiftCount - 1;
                    O('V', jw, t, v, ifst + 1, ilst, out info);
                    ilst = ilst + 1;
                }
            }
            // With every eigenvalue deflated, the spike is dropped and H needs no Hessenberg
            // repair.
            if (shiftCount == 0) s = Complex<A>.Zero;
            if (shiftCount < jw) {
                // The undeflated eigenvalues are sorted by decreasing size, so the largest ones
                // are taken first as shifts.
                for (index = infoQR; index < shiftCount; index++) {
                    ifst = index;
                    for (j = index + 1; j < shiftCount; j++) {
                        if (Operations<A>.GreaterThan(cabs1(t[j, j]), cabs1(t[ifst, ifst]))) {
                            ifst = j;
                        }
                    }
                    ilst = index + 1;
                    if (ifst + 1 != ilst) {
                        O('V', jw, t, v, ifst + 1, ilst, out info);
                    }
                }
            }
            for (index = infoQR; index < jw; index++) {
                shifts[kwtop + index] = t[index, index];
            }
            // Write back only when something deflated or the spike is zero; otherwise h is left
            // untouched.
            if (shiftCount < jw || s == Complex<A>.Zero) {
                // A Householder reflector made from the conjugated spike vector zeroes all but its
                // first entry. t is then reduced to Hessenberg form again so the window is again
                // Hessenberg.
                if (shiftCount > 1 && s != Complex<A>.Zero) {
                    CoreImplementations<A>.Blas.Copy(shiftCount, v.VectorFrom(0, 0, ldv), (ArraySlice<Complex<A>>)work);
                    for (index = 0; index < shiftCount; index++) {
                        work[index] = Complex<A>.Conjugate(work[index]);
                    }
                    alpha = work[0];
                    V(shiftCount, ref alpha, (ArraySlice<Complex<A>>)work.From(1), out tau);
                    work[0] = Complex<A>.One;
                    O(MatrixTriangle.Lower, jw - 2, jw - 2, Complex<A>.Zero, Complex<A>.Zero, t.From(2, 0));
                    O(MatrixOperationSide.Left, shiftCount, jw, (ArraySlice<Complex<A>>)work, Complex<A>.Conjugate(tau), t, work.From(jw));
                    O(MatrixOperationSide.Right, shiftCount, shiftCount, (ArraySlice<Complex<A>>)work, tau, t, work.From(jw));
                    O(MatrixOperationSide.Right, jw, shiftCount, (ArraySlice<Complex<A>>)work, tau, v, work.From(jw));
                    ZGEHRD(jw, 1, shiftCount, t, work, work.From(jw), lwork - jw, out info);
                }
                if (kwtop + 1 > 1) {
                    // The new subdiagonal entry at the window edge is the spike rotated by the
                    // first entry of v.
                    h[kwtop, kwtop - 1] = Complex<A>.ConjugateMultiply(v[0, 0], s);
                }
                O(MatrixTriangle.Upper, jw, jw, t, h.From(kwtop, kwtop));
                CoreImplementations<A>.Blas.Copy(jw - 1, t.VectorFrom(1, 0, ldt + 1), h.VectorFrom(kwtop + 1, kwtop, ldh + 1));
                if (shiftCount > 1 && s != Complex<A>.Zero) {
                    DORMHR(MatrixOperationSide.Right, TransposeOperation.None, jw, shiftCount, 1, shiftCount, t, work, v, work.From(jw), lwork - jw, out info);
                }
                if (computeSchur) {
                    ltop = 1;
                } else {
                    ltop = top;
                }
                // v is applied from the right to the rows above the window in blocks of nv rows,
                // using wv as the product buffer. With computeSchur these rows begin at the top of
                // the matrix.
                for (krow = ltop - 1; nv > 0 ? krow <= kwtop - 1 : krow >= kwtop - 1; krow += nv) {
                    kln = System.Math.Min(nv, kwtop - krow);
                    CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, kln, jw, jw,
Complex<A>.One, h.From(krow, kwtop), v, Complex<A>.Zero, wv);
                    O(MatrixTriangle.Both, kln, jw, wv, h.From(krow, kwtop));
                }
                if (computeSchur) {
                    // With computeSchur, the conjugate transpose of v is applied to the columns
                    // right of the window in blocks of nh; t now serves as scratch.
                    for (kcol = bottom; nh > 0 ? kcol <= n - 1 : kcol >= n - 1; kcol += nh) {
                        kln = System.Math.Min(nh, n - kcol);
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose,
TransposeOperation.None, jw, kln, jw, Complex<A>.One, v, h.From(kwtop, kcol), Complex<A>.Zero, t);
                        O(MatrixTriangle.Both, jw, kln, t, h.From(kwtop, kcol));
                    }
                }
                if (computeVectors) {
                    for (krow = iloz - 1; nv > 0 ? krow <= ihiz - 1 : krow >= ihiz - 1; krow += nv) {
                        kln = System.Math.Min(nv, ihiz - krow);
                        CoreImplementations<A>.Blas.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, kln, jw, jw,
Complex<A>.One, z.From(krow, kwtop), v, Complex<A>.Zero, wv);
                        O(MatrixTriangle.Both, kln, jw, wv, z.From(krow, kwtop));
                    }
                }
            }
            // infoQR counts window eigenvalues the QR did not converge on; they are left out of
            // the returned shift count.
            deflatedCount = jw - shiftCount;
            shiftCount = shiftCount - infoQR;
            work[0] = new Complex<A>(Operations<A>.FromInt32(optimalWork), Operations<A>.FromInt32(0));
        }
    }
}
