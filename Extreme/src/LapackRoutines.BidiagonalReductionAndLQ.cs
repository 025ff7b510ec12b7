namespace Extreme {
    internal partial class LapackRoutines {
        //C  =====================================================================
        /// <summary>
        /// DGEQP3 computes a QR factorization with column pivoting of a
        ///  matrix A:  A*P = Q*R  using Level 3 BLAS.
        /// </summary>
        public static void Dgeqp3(int m, int n, Extreme.Collections.Array2D<double> a,
            Extreme.Collections.Array1D<int> jpvt, Extreme.Collections.Array1D<double> tau,
            Extreme.Collections.Array1D<double> work, int lwork, out int info) {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> la = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            //*     .. Local Scalars ..
            bool lquery = false;
            int fjb = 0;
            int iws = 0;
            int j = 0;
            int jb = 0;
            int lwkopt = 0;
            int minmn = 0;
            int minws = 0;
            int na = 0;
            int nb = 0;
            int nbmin = 0;
            int nfxd = 0;
            int nx = 0;
            int sm = 0;
            int sminmn = 0;
            int sn = 0;
            int topbmn = 0;
            int lda = a.LeadingDimension;

            //*
            //*     Test input arguments
            //*     ====================
            //*
            info = 0;
            lquery = lwork == -1;
            if (m < 0) {
                info = -1;
            } else if (n < 0) {
                info = -2;
            } else if (lda < System.Math.Max(1, m)) {
                info = -4;
            }
            if (info == 0) {
                minmn = System.Math.Min(m, n);
                if (minmn == 0) {
                    iws = 1;
                    lwkopt = 1;
                } else {
                    // 3*n+1 is the least workspace accepted. The free-column pass stores partial
                    // norms in work[j] and exact norms in work[n+j], and uses work[2n..] as
                    // scratch for the panel routine.
                    iws = 3 * n + 1;
                    nb = Ilaenv(1, "DGEQRF", " ", m, n, -1, -1);
                    // For example, n = 100 and nb = 32 give 2*100 + 101*32 = 3432, counting the
                    // two norm vectors plus an (n+1)-by-nb panel workspace.
                    lwkopt = 2 * n + (n + 1) * nb;
                }
                // The optimal size is written before the lwork check, so a query with lwork == -1
                // still receives it.
                work[0] = lwkopt;
                if (!(lwork >= iws || lquery)) {
                    info = -8;
                }
            }
            if (info != 0) {
                la.XERBLA("DGEQP3", -info);
                return;
            } else if (lquery) {
                return;
            } else if (minmn == 0) {
                return;
            }
            //*
            //*     Move initial columns up front
            //*
            nfxd = 0;
            for (j = 0; j < n; j++) {
                // A nonzero jpvt entry on input marks the column as fixed, so it is swapped to the
                // front. On output every jpvt entry is overwritten with the one-based original
                // index of the column now in that position.
                if (jpvt[j] != 0) {
                    if (j != nfxd) {
                        la.Swap(
                            m,
                            (Extreme.Collections.ArraySlice<double>)a.Column(j),
                            (Extreme.Collections.ArraySlice<double>)a.Column(nfxd)
                        );
                        // The column swap and the jpvt swap go together: the displaced column's
                        // entry takes slot j, and the fixed column records its one-based origin j
                        // + 1 at nfxd.
                        jpvt[j] = jpvt[nfxd];
                        jpvt[nfxd] = j + 1;
                    } else {
                        jpvt[j] = j + 1;
                    }
                    nfxd = nfxd + 1;
                } else {
                    jpvt[j] = j + 1;
                }
            }
            // After the loop nfxd counts the leading fixed columns; here it becomes the zero-based
            // index of the last fixed column, so -1 means none, and nfxd + 1 is the count used
            // below.
            nfxd = nfxd - 1;
            if ((nfxd + 1) > 0) {

                //*
                //*        Factorize fixed columns
                //*=======================================
                //*
                //*        Compute the QR factorization of fixed columns and update
                //*        remaining columns.
                //*
                na = System.Math.Min(m, nfxd + 1);
                Dgeqrf(m, na, a, tau, work, lwork, out info);
                // work[0] is reported back by the callee, so the final value returned is the
                // largest workspace any stage wanted.
                iws = System.Math.Max(iws, (int)work[0]);
                if (na < n) {
                    // The fixed columns' reflectors are applied to the remaining columns before
                    // any pivoting, so the free columns are factored against the already
                    // transformed trailing block.
                    DORMQR(Extreme.Mathematics.MatrixOperationSide.Left, Extreme.Mathematics.TransposeOperation.Transpose, m, n - na, na, a, tau, a.From(0, na), work, lwork, out info);
                    iws = System.Math.Max(iws, (int)work[0]);
                }

            }
            if ((nfxd + 1) < minmn) {
                //*
                //*        Factorize free columns
                //*=====================================
                sm = m - nfxd - 1;
                sn = n - nfxd - 1;
                sminmn = minmn - nfxd - 1;
                nb = Ilaenv(1, "DGEQRF", " ", sm, sn, -1, -1);
                nbmin = 2;
                nx = 0;
                if (nb > 1 && nb < sminmn) {
                    nx = System.Math.Max(0, Ilaenv(3, "DGEQRF", " ", sm, sn, -1, -1));
                    if (nx < sminmn) {
                        minws = 2 * sn + (sn + 1) * nb;
                        iws = System.Math.Max(iws, minws);
                        if (lwork < minws) {
                            // Not enough workspace for the optimal nb: the largest nb that fits
                            // 2*sn + (sn+1)*nb <= lwork is used. If it drops below nbmin, the
                            // blocked branch below is skipped.
                            nb = (lwork - 2 * sn) / (sn + 1);
                            nbmin = System.Math.Max(2, Ilaenv(2, "DGEQRF", " ", sm, sn, -1, -1));
                        }
                    }
                }
                for (j = nfxd + 1; j < n; j++) {
                    // Norms are taken only over the rows below the fixed block (sm rows), because
                    // the fixed rows are already final. A second copy is kept so later downdates
                    // can detect cancellation.
                    work[j] = la.TwoNorm(sm, (Extreme.Collections.ArraySlice<double>)a.ColumnFrom(nfxd + 1, j));
                    work[n + j] = work[j];
                }
                if (nb >= nbmin && nb < sminmn && nx < sminmn) {
                    j = nfxd + 1;
                    // Blocked panels stop at minmn - nx so that the last nx columns go to the
                    // unblocked routine.
                    topbmn = minmn - nx;
                    while (j < topbmn) {
                        jb = System.Math.Min(nb, topbmn - j);
                        //*                 Factorize NB columns among columns J:N.
                        DLAQPS(m, (n - j), j, jb, out fjb,
                            a.From(0, j),
                            jpvt.From(j),
                            tau.From(j),
                            work.From(j),
                            work.From(n + j),
                            work.From(2 * n),
                            work.AsArray2DFrom(2 * n + jb, (n - j)));
                        // The advance uses fjb, the number of columns actually factored, which can
                        // be fewer than jb. The loop therefore does not simply step by nb.
                        j = j + fjb;
                    }
                } else {
                    j = nfxd + 1;
                }
                if (j < minmn) {
                    DLAQP2(m, (n - j),
                        j,
                        a.From(0, j),
                        jpvt.From(j),
                        tau.From(j),
                        work.From(j),
                        work.From(n + j),
                        work.From(2 * n));
                }
            }
            //*
            //*     Compute optimal work.
            //*
            work[0] = iws;
            return;
            //*
            //*     End of DGEQP3
            //*
        }
        //C  =====================================================================
        /// <summary>
        /// DGEBD2 reduces a real general m by n matrix A to upper or lower
        /// bidiagonal form B by an orthogonal transformation: Q' * A * P = B.
        /// </summary>
        public static void DGEBD2(int m, int n, Extreme.Collections.Array2D<double> a,
            Extreme.Collections.Array1D<double> d, Extreme.Collections.Array1D<double> e,
            Extreme.Collections.Array1D<double> tauq, Extreme.Collections.Array1D<double> taup,
            Extreme.Collections.Array1D<double> work, out int info) {
            info = 0;
            //*     .. Local Scalars ..
            int i = 0;
            //*
            //*     Test the input parameters
            //*
            int lda = a.LeadingDimension;
            info = 0;
            if (m < 0) {
                info = -1;
            } else if (n < 0) {
                info = -2;
            } else if (lda < System.Math.Max(1, m)) {
                info = -4;
            }
            if (info < 0) {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DGEBD2", -info);
                return;
            }
            //*
            if (m >= n) {
                //*
                //*        Reduce to upper bidiagonal form
                //*
                for (i = 0; i < n; i++) {
                    //*
                    //*           Generate elementary reflector H(i) to annihilate A(i+1:m,i)
                    //*
                    int length = m - (i);
                    // The reflector's first element is passed by reference to the diagonal entry,
                    // and the vector part starts one row below. Min(i+2, m) keeps the start in
                    // range on the last row.
                    O(length,
                        ref a.Values[a.GetIndex(i, i)],
                        (Extreme.Collections.ArraySlice<double>)a.ColumnFrom(System.Math.Min(i + 2, m) - 1, i), out tauq.Values[tauq.GetIndex(i)]);
                    d[i] = a[i, i];
                    // The diagonal is set to 1 temporarily so that column i holds the full
                    // Householder vector v with v(1) = 1 when it is applied. It is restored from
                    // d[i] afterwards.
                    a[i, i] = 1.0E+0;
                    //*
                    //*           Apply H(i) to A(i:m,i+1:n) from the left
                    //*
                    if ((i + 1) < n) {
                        DLARF(Extreme.Mathematics.MatrixOperationSide.Left,
                            (m - (i)),
                            ((n - (i)) - 1),
                            (Extreme.Collections.ArraySlice<double>)a.ColumnFrom(i, i),
                            tauq[i], a.From(i, i + 1),
                            work);
                    }
                    a[i, i] = d[i];
                    if ((i + 1) < n) {
                        //*
                        //*              Generate elementary reflector G(i) to annihilate A(i,i+2:n)
                        //*
                        int rowLength = (n - (i)) - 1;
                        O(rowLength,
                            ref a.Values[a.GetIndex(i, i + 1)],
                            a.RowFrom(i, System.Math.Min(i + 3, n) - 1), out taup.Values[taup.GetIndex(i)]);
                        e[i] = a[i, i + 1];
                        a[i, i + 1] = 1.0E+0;
                        //*
                        //*              Apply G(i) to A(i+1:m,i+1:n) from the right
                        //*
                        DLARF(Extreme.Mathematics.MatrixOperationSide.Right,
                            (m - (i)) - 1,
                            (n - (i)) - 1,
                            a.RowFrom(i, i + 1),
                            taup[i], a.From(i + 1, i + 1),
                            work);
                        a[i, i + 1] = e[i];
                    } else {
                        // In the m >= n case there is no superdiagonal for the last column, so its
                        // right reflector is the identity, which a zero tau expresses.
                        taup[i] = 0;
                    }
                }
            } else {
                //*
                //*        Reduce to lower bidiagonal form
                //*
                for (i = 0; i < m; i++) {
                    //*
                    //*           Generate elementary reflector G(i) to annihilate A(i,i+1:n)
                    //*
                    O(
                        (n - (i)),
                        ref a.Values[a.GetIndex(i, i)],
                        a.RowFrom(i, System.Math.Min(i + 2, n) - 1), out taup.Values[taup.GetIndex(i)]);
                    d[i] = a[i, i];
                    a[i, i] = 1.0E+0;
                    //*
                    //*           Apply G(i) to A(i+1:m,i:n) from the right
                    //*
                    if ((i + 1) < m) {
                        DLARF(Extreme.Mathematics.MatrixOperationSide.Right, (m - (i)) - 1,
                            (n - (i)),
                            a.RowFrom(i, i),
                            taup[i],
                            a.From(i + 1, i),
                            work);
                    }
                    a[i, i] = d[i];
                    //*
                    if ((i + 1) < m) {
                        //*
                        //*              Generate elementary reflector H(i) to annihilate A(i+2:m,i)
                        //*
                        int columnLength = m - (i) - 1;
                        O(columnLength,
                            ref a.Values[a.GetIndex(i + 1, i)],
                            (Extreme.Collections.ArraySlice<double>)a.ColumnFrom(System.Math.Min(i + 3, m) - 1, i), out tauq.Values[tauq.GetIndex(i)]);
                        e[i] = a[i + 1, i];
                        a[i + 1, i] = 1.0E+0;
                        //*
                        //*              Apply H(i) to A(i+1:m,i+1:n) from the left
                        //*
                        DLARF(
                            Extreme.Mathematics.MatrixOperationSide.Left,
                            (m - (i)) - 1,
                            ((n - (i)) - 1),
                            (Extreme.Collections.ArraySlice<double>)a.ColumnFrom(i + 1, i),
                            tauq[i], a.From(i + 1, i + 1),
                            work);
                        a[i + 1, i] = e[i];
                    } else {
                        // Likewise in the m < n case, the last row has no subdiagonal, so H(m-1)
                        // is the identity.
                        tauq[i] = 0;
                    }
                }
            }
            //*
            //*     End of DGEBD2
            //*
        }
        //C  =====================================================================
        /// <summary>
        /// DGEBRD reduces a real general m by n matrix A to upper or lower
        /// bidiagonal form B by an orthogonal transformation: Q'* A * P = B.
        ///  If m >= n, B is upper bidiagonal; if m < n, B is lower bidiagonal.
        /// </summary>
        public static void O(int m, int n,
            Extreme.Collections.Array2D<double> a,
            Extreme.Collections.Array1D<double> d, Extreme.Collections.Array1D<double> e,
            Extreme.Collections.Array1D<double> tauq, Extreme.Collections.Array1D<double> taup,
            Extreme.Collections.Array1D<double> work, int lwork, out int info) {
            info = 0;
            Extreme.Mathematics.Implementation.LinearAlgebraOperations<double, Extreme.Mathematics.DoubleComplex> la = Extreme.Mathematics.CoreImplementations.LinearAlgebra;
            //*     .. Local Scalars ..
            bool lquery = false;
            int i = 0;
            int iinfo = 0;
            int j = 0;
            int ldwrkx = 0;
            int ldwrky = 0;
            int lwkopt = 0;
            int minmn = 0;
            int nb = 0;
            int nbmin = 0;
            int nx = 0;
            double ws = 0;
            int lda = a.LeadingDimension;
            info = 0;
            //    Determine the block size.
            nb = System.Math.Max(1, Ilaenv(1, "DGEBRD", " ", m, n, -1, -1));
            // The first ldwrkx*nb entries of work hold X (m by nb) and the rest hold Y (n by nb),
            // which is why the optimal size is (m+n)*nb.
            lwkopt = (m + n) * nb;
            work[0] = lwkopt;
            lquery = lwork == -1;
            if (m < 0) info = -1; else if (n < 0) info = -2;
            else if (lda < System.Math.Max(1, m)) info = -4;
            else if (lwork < System.Math.Max(1, System.Math.Max(m, n)) && !lquery) info = -10;
            if (info < 0) {
                la.XERBLA("DGEBRD", -info);
                return;
            } else if (lquery) return;
            minmn = System.Math.Min(m, n);
            if (minmn == 0) {
                work[0] = 1;
                return;
            }
            ws = System.Math.Max(m, n);
            ldwrkx = m;
            ldwrky = n;
            if (nb > 1 && nb < minmn) {
                //    Set the crossover point NX.
                nx = System.Math.Max(nb, Ilaenv(3, "DGEBRD", " ", m, n, -1, -1));
                //*
                //*       Determine when to switch from blocked to unblocked code.
                //*
                if (nx < minmn) {
                    ws = (m + n) * nb;
                    if (lwork < ws) {
                        //*
                        //*             Not enough work space for the optimal NB, consider using
                        //*             a smaller block size.
                        //*
                        nbmin = Ilaenv(2, "DGEBRD", " ", m, n, -1, -1);
                        if (lwork >= ((m + n) * nbmin)) {
                            // Uses as many columns as fit. For example, m+n = 300 and lwork = 2000
                            // give nb = 6.
                            nb = lwork / (m + n);
                        } else {
                            nb = 1;
                            // Setting nx = minmn means the blocked loop runs zero times and the
                            // whole matrix goes to the unblocked routine.
                            nx = minmn;
                        }
                    }
                }
            } else {
                nx = minmn;
            }
            i = 0;
            // The comparison flips with the sign of nb to mirror a Fortran DO loop with a signed
            // step. Here nb is at least 1, so the first branch always applies.
            while ((nb > 0) ? (i <= minmn - nx - 1) : (i >= minmn - nx - 1)) {
                //*
                // Reduce rows and columns i:i+nb-1 to bidiagonal form and return
                // the matrices X and Y which are needed to update the unreduced
                // part of the matrix.
                DLABRD(m - i, n - i, nb,
                    a.From(i, i),
                    d.From(i),
                    e.From(i),
                    tauq.From(i),
                    taup.From(i), work.AsArray2DFrom(0, ldwrkx),
                    work.AsArray2DFrom(ldwrkx * nb, ldwrky));
                // Update the trailing submatrix A(i+nb:m,i+nb:n), using an update
                // of the form  A := A - V*Y' - X*U'
                la.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None,
                    Extreme.Mathematics.TransposeOperation.Transpose,
                        (m - i) - nb, (n - i) - nb, nb,
                        -1,
                        a.From(i + nb, i),
                        work.AsArray2DFrom(ldwrkx * nb + nb, ldwrky),
                        1, a.From(i + nb, i + nb));
                la.MultiplyAndAddInPlace(Extreme.Mathematics.TransposeOperation.None,
                    Extreme.Mathematics.TransposeOperation.None,
                    (m - i) - nb, (n - i) - nb, nb,
                    -1,
                    work.AsArray2DFrom(nb, ldwrkx),
                    a.From(i, i + nb),
                    1, a.From(i + nb, i + nb));
                // Copy diagonal and off-diagonal elements of B back into A
                if (m >= n) {
                    j = i;
                    while (j < i + nb) {
                        //    A(J,J) <- D(J)
                        //    A(J,J+1) <- E(J)
                        a[j, j] = d[j];
                        a[j, j + 1] = e[j];
                        j++;
                    }
                } else {
                    j = i;
                    while (j < i + nb) {
                        //    A(J,J) <- D(J)
                        //    A(J+1,J) <- E(J)
                        a[j, j] = d[j];
                        a[j + 1, j] = e[j];
                        j++;
                    }
                }
                i += nb;
            }
            // Use unblocked code to reduce the remainder of the matrix.
            DGEBD2(m - i, n - i, a.From(i, i),
                d.From(i),
                e.From(i),
                tauq.From(i),
                taup.From(i), work, out iinfo);
            // The workspace actually used is reported back; it can be smaller than the lwkopt
            // returned by a query.
            work[0] = ws;
            //*
            //*     End of DGEBRD
            //*
        }
        //C  =====================================================================
        /// <summary>
        /// DGELQ2 computes an LQ factorization of a real m by n matrix A:A = L * Q.
        /// </summary>
        public static void DGELQ2(int m, int n, Extreme.Collections.Array2D<double> a, Extreme.Collections.Array1D<double> tau, Extreme.Collections.Array1D<double> work, out int info) {
            info = 0;
            //*     .. Local Scalars ..
            int i = 0;
            int k = 0;
            double aii = 0;
            int lda = a.LeadingDimension;
            info = 0;
            if (m < 0) {
                info = -1;
            } else if (n < 0) {
                info = -2;
            } else if (lda < System.Math.Max(1, m)) {
                info = -4;
            }
            if (info != 0) {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DGELQ2", -info);
                return;
            }
            k = System.Math.Min(m, n);
            for (i = 0; i < k; i++) {
                //*
                //*        Generate elementary reflector H(i) to annihilate A(i, i+1:n)
                //*
                int length = n - (i);
                O(length,
                    ref a.Values[a.GetIndex(i, i)],
                    a.RowFrom(i, System.Math.Min(i + 2, n) - 1), out tau.Values[tau.GetIndex(i)]);
                // The last row has no rows below it to update, so no application is needed there.
                if ((i + 1) < m) {
                    // The diagonal is saved and replaced by 1 so that row i forms the reflector
                    // vector with unit head. The saved value is the L entry restored afterwards.
                    aii = a[i, i];
                    a[i, i] = 1;
                    //*
                    //*           Apply H(i) to A(i+1:m,i:n) from the right
                    //*
                    DLARF(Extreme.Mathematics.MatrixOperationSide.Right, (m - (i)) - 1,
                        n - (i),
                        a.RowFrom(i, i),
                        tau[i],
                        a.From(i + 1, i),
                        work);
                    a[i, i] = aii;
                }
            }
        }
        //C  =====================================================================
        /// <summary>
        /// DGELQF computes an LQ factorization of a real M-by-N matrix A: A = L * Q.
        /// </summary>
        public static void DGELQF(int m, int n, Extreme.Collections.Array2D<double> a, Extreme.Collections.Array1D<double> tau, Extreme.Collections.Array1D<double> work, int lwork, out int info) {
            info = 0;
            //*     .. Local Scalars ..
            bool lquery = false;
            int i = 0;
            int ib = 0;
            int iinfo = 0;
            int iws = 0;
            int k = 0;
            int ldwork = 0;
            int lwkopt = 0;
            int nb = 0;
            int nbmin = 0;
            int nx = 0;
            int lda = a.LeadingDimension;
            info = 0;
            nb = Ilaenv(1, "DGELQF", " ", m, n, -1, -1);
            // The blocked path keeps an ib-by-ib triangular factor in the first columns of an
            // m-row workspace and uses the remainder as scratch, hence m*nb.
            lwkopt = m * nb;
            work[0] = lwkopt;
            lquery = lwork == -1;
            if (m < 0) info = -1;
            else if (n < 0) info = -2;
            else if (lda < System.Math.Max(1, m)) info = -4;
            else if (lwork < System.Math.Max(1, m) && !lquery) info = -7;
            if (info != 0) {
                Extreme.Mathematics.CoreImplementations.LinearAlgebra.XERBLA("DGELQF", -info);
                return;
            } else if (lquery) return;
            k = System.Math.Min(m, n);
            if (k == 0) {
                work[0] = 1;
                return;
            }
            nbmin = 2;
            nx = 0;
            iws = m;
            //	Decide the block size.
            if (nb > 1 && nb < k) {
                nx = System.Math.Max(0, Ilaenv(3, "DGELQF", " ", m, n, -1, -1));
                if (nx < k) {
                    //*
                    //*             Not enough workspace to use optimal NB:  determine the
                    //*             minimum value of NB, and reduce NB or force use of
                    //*             unblocked code.
                    //*
                    ldwork = m;
                    iws = ldwork * nb;
                    if (lwork < iws) {
                        // nb is reduced to the number of m-length columns that fit in lwork. If
                        // that falls below nbmin, the blocked path is abandoned.
                        nb = lwork / ldwork;
                        nbmin = System.Math.Max(2, Ilaenv(2, "DGELQF", " ", m, n, -1, -1));
                    }
                }
            }
            if (nb >= nbmin && nb < k && nx < k) {
                //*
                //*        Use blocked code initially
                //*
                for (i = 0; (nb > 0) ? (i <= k - nx - 1) : (i >= k - nx - 1); i += nb) {
                    ib = System.Math.Min(k - i, nb);
                    //*
                    //*           Compute the LQ factorization of the current block
                    //*           A(i:i+ib-1,i:n)
                    //*
                    DGELQ2(ib,
                        (n - i),
                        a.From(i, i),
                        tau.From(i),
                        work, out iinfo);
                    // The triangular factor is formed and applied only when rows remain below the
                    // current block.
                    if ((i + ib) < m) {
                        //*
                        //*              Form the triangular factor of the block reflector
                        //*              H = H(i) H(i+1) . . . H(i+ib-1)
                        //*
                        DLARFT('F', 'R',
                            (n - i), ib,
                            a.From(i, i),
                            tau.From(i),
                            work.AsArray2DFrom(0, ldwork));
                        //*
                        //*              Apply H to A(i+ib:m,i:n) from the right
                        //*
                        V(Extreme.Mathematics.MatrixOperationSide.Right, Extreme.Mathematics.TransposeOperation.None, 'F', 'R',
                            (m - (i)) - ib,
                            (n - (i)),
                            ib,
                            a.From(i, i),
                            work.AsArray2DFrom(0, ldwork),
                            a.From(i + ib, i),
                            work.AsArray2DFrom(ib, ldwork));
                    }
                }
            } else i = 0;
            // After the blocked loop, i is the first row left unfactored. The last block, of at
            // most nx + nb rows, is factored unblocked.
            if (i < k) {
                //*
                //*        Use unblocked code to factor the last or only block.
                //*
                DGELQ2(m - (i),
                    n - (i),
                    a.From(i, i),
                    tau.From(i),
                    work, out iinfo);
            }
            // The minimum workspace actually required is reported back, not the optimal size set
            // earlier.
            work[0] = iws;
        }
    }
}
