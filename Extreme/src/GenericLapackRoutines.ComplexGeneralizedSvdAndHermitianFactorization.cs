namespace Extreme {
    internal partial class GenericLapackRoutines<A> {
        /// <summary>
        /// Generalized SVD of the complex pair (A, B). The first checks reject bad job flags, sizes
        /// and leading dimensions and report the first bad argument as a negative info, matching
        /// the parameter positions of the ZGGSVD interface. On success rankK and rankL give the
        /// block sizes, alpha and beta hold the generalized values, and intWork records the sort
        /// order.
        /// </summary>
        public static void O(char jobU, char jobV, char jobQ, int rowCountA, int columnCount, int rowCountB, out int rankK, out int rankL, Extreme.Collections.Array2D<Extreme.Mathematics.Complex<A>> matrixA, Extreme.Collections.Array2D<Extreme.Mathematics.Complex<A>> matrixB, Extreme.Collections.Array1D<A> alpha, Extreme.Collections.Array1D<A> beta, Extreme.Collections.Array2D<Extreme.Mathematics.Complex<A>> matrixU, Extreme.Collections.Array2D<Extreme.Mathematics.Complex<A>> matrixV, Extreme.Collections.Array2D<Extreme.Mathematics.Complex<A>> matrixQ, Extreme.Collections.Array1D<Extreme.Mathematics.Complex<A>> work, Extreme.Collections.Array1D<A> realWork, Extreme.Collections.Array1D<int> intWork, out int info) {
            rankK = 0;
            rankL = 0;
            info = 0;
            int cycleCount;
            int leadingDimensionA = matrixA.LeadingDimension;
            int leadingDimensionB = matrixB.LeadingDimension;
            int leadingDimensionU = matrixU.LeadingDimension;
            int leadingDimensionV = matrixV.LeadingDimension;
            int leadingDimensionQ = matrixQ.LeadingDimension;
            bool wantU = jobU == 'U';
            bool wantV = jobV == 'V';
            bool wantQ = jobQ == 'Q';
            if (!wantU && jobU != 'N') info = -1;
            else if (!wantV && jobV != 'N') info = -2;
            else if (!wantQ && jobQ != 'N') info = -3;
            else if (rowCountA < 0) info = -4;
            else if (columnCount < 0) info = -5;
            else if (rowCountB < 0) info = -6;
            else if (leadingDimensionA < System.Math.Max(1, rowCountA)) info = -10;
            else if (leadingDimensionB < System.Math.Max(1, rowCountB)) info = -12;
            else if (leadingDimensionU < 1 || (wantU && leadingDimensionU < rowCountA)) info = -16;
            else if (leadingDimensionV < 1 || (wantV && leadingDimensionV < rowCountB)) info = -18;
            else if (leadingDimensionQ < 1 || (wantQ && leadingDimensionQ < columnCount)) info = -20;
            // A bad argument is reported through the error handler and nothing else is done, so
            // the out values stay at zero.
            if (info != 0) {
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("ZGGSVD", -info);
                return;
            }
            // The one-norms set the rank tolerances. realWork is used here only as scratch, since
            // later steps overwrite it.
            A normA = GenericLapackRoutines<A>.O(Extreme.Mathematics.MatrixNorm.OneNorm, rowCountA, columnCount, matrixA, realWork);
            A normB = GenericLapackRoutines<A>.O(Extreme.Mathematics.MatrixNorm.OneNorm, rowCountB, columnCount, matrixB, realWork);
            A precision = GenericLapackRoutines<A>.DLAMCH('P');
            A safeMinimum = GenericLapackRoutines<A>.DLAMCH('S');
            // Tolerance is max(m, n) * max(norm, safe minimum) * precision. Flooring the norm at
            // the safe minimum keeps a zero matrix from getting a zero tolerance. For example,
            // with m = 4, n = 3, norm 2 and a precision near 1e-16, the tolerance is about 8e-16.
            A toleranceA = Extreme.Mathematics.Operations<A>.Multiply.Invoke(Extreme.Mathematics.Operations<A>.Multiply.Invoke(Extreme.Mathematics.Operations<A>.FromInt32.Invoke(System.Math.Max(rowCountA, columnCount)), Extreme.Mathematics.Operations<A>.Max(normA, safeMinimum)), precision);
            A toleranceB = Extreme.Mathematics.Operations<A>.Multiply.Invoke(Extreme.Mathematics.Operations<A>.Multiply.Invoke(Extreme.Mathematics.Operations<A>.FromInt32.Invoke(System.Math.Max(rowCountB, columnCount)), Extreme.Mathematics.Operations<A>.Max(normB, safeMinimum)), precision);
            // Preprocessing finds rankK and rankL and reduces A and B to triangular form. It uses
            // work from offset columnCount on as a second scratch area.
            GenericLapackRoutines<A>.ZGGSVP(jobU, jobV, jobQ, rowCountA, rowCountB, columnCount, matrixA, matrixB, toleranceA, toleranceB, out rankK, out rankL, matrixU, matrixV, matrixQ, intWork, realWork, work, work.From(columnCount), out info);
            // The Jacobi-type step computes alpha and beta from the reduced triangles. Its info
            // replaces the one from preprocessing.
            GenericLapackRoutines<A>.ZTGSJA(jobU, jobV, jobQ, rowCountA, rowCountB, columnCount, rankK, rankL, matrixA, matrixB, toleranceA, toleranceB, alpha, beta, matrixU, matrixV, matrixQ, work, out cycleCount, out info);
            // The sort below runs on a copy of alpha, so alpha itself stays in its computed order.
            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Copy(columnCount, (Extreme.Collections.ArraySlice<A>)alpha, (Extreme.Collections.ArraySlice<A>)realWork);
            // Only entries rankK to rankK + bound - 1 are sorted, where bound = min(rankL, m -
            // rankK). intWork outside that range is never written here.
            int bound = System.Math.Min(rankL, rowCountA - rankK);
            for (int i = 0; i < bound; i++) {
                // maxIndex is 1-based relative to rankK, so intWork receives 1-based absolute
                // positions.
                int maxIndex = i + 1;
                A maxValue = realWork[rankK + i];
                for (int j = i + 2; j <= bound; j++) {
                    A value = realWork[rankK + j - 1];
                    if (Extreme.Mathematics.Operations<A>.GreaterThan.Invoke(value, maxValue)) {
                        maxIndex = j;
                        maxValue = value;
                    }
                }
                // This is a selection sort in decreasing order. intWork[rankK + i] records which
                // 1-based position was swapped into place i. Replaying these swaps in order
                // reproduces the sorted order.
                if (maxIndex != i + 1) {
                    realWork[rankK + maxIndex - 1] = realWork[rankK + i];
                    realWork[rankK + i] = maxValue;
                    intWork[rankK + i] = rankK + maxIndex;
                } else intWork[rankK + i] = rankK + i + 1;
            }
        }
        /// <summary>
        /// Unblocked Bunch–Kaufman factorization of a Hermitian matrix, using 1x1 and 2x2 pivots. A
        /// positive info is the 1-based column of the first exactly zero pivot. The factorization
        /// still finishes in that case, but D is singular.
        /// </summary>
        public static void O(Extreme.Mathematics.MatrixTriangle storedTriangle, int order, Extreme.Collections.Array2D<Extreme.Mathematics.Complex<A>> matrix, Extreme.Collections.Array1D<int> pivots, out int info) {
            info = 0;
            int leadingDimension = matrix.LeadingDimension;
            // The delegate is cached lazily in a static field so that later calls reuse it.
            if (GenericLapackRoutines<A>.abw == null) GenericLapackRoutines<A>.abw = new System.Func<Extreme.Mathematics.Complex<A>, A>(GenericLapackRoutines<A>.Cabs1);
            System.Func<Extreme.Mathematics.Complex<A>, A> absSum = GenericLapackRoutines<A>.abw;
            bool upper = storedTriangle == Extreme.Mathematics.MatrixTriangle.Upper;
            if (!upper && storedTriangle != Extreme.Mathematics.MatrixTriangle.Lower) info = -1;
            else if (order < 0) info = -2;
            else if (leadingDimension < System.Math.Max(1, order)) info = -4;
            if (info != 0) {
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("ZHETF2", -info);
                return;
            }
            // alpha = (1 + sqrt 17) / 8, about 0.6404. This constant bounds element growth under
            // this pivot strategy.
            A alpha = Extreme.Mathematics.Operations<A>.Divide.Invoke(Extreme.Mathematics.Operations<A>.Add.Invoke(Extreme.Mathematics.Operations<A>.One, Extreme.Mathematics.Operations<A>.Sqrt(Extreme.Mathematics.Operations<A>.FromInt32.Invoke(17))), Extreme.Mathematics.Operations<A>.FromInt32.Invoke(8));
            int k;
            int kStep;
            int kp;
            int kk;
            int maxRow = 0;
            int maxColumn;
            A absDiagonal;
            A columnMax;
            A rowMax;
            A reciprocal;
            A d;
            A d11;
            A d22;
            A tt;
            Extreme.Mathematics.Complex<A> d12;
            Extreme.Mathematics.Complex<A> d21;
            Extreme.Mathematics.Complex<A> temp;
            Extreme.Mathematics.Complex<A> wk;
            Extreme.Mathematics.Complex<A> wkm1;
            Extreme.Mathematics.Complex<A> wkp1;
            Extreme.Collections.Array1D<Extreme.Mathematics.Complex<A>> column;
            if (upper) {
                k = order - 1;
                while (k >= 0) {
                    kStep = 1;
                    // Only the real part of the diagonal is used, because a Hermitian matrix has a
                    // real diagonal in exact arithmetic.
                    absDiagonal = Extreme.Mathematics.Operations<A>.Abs(matrix[k, k].Re);
                    if (k > 0) {
                        maxRow = Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(k, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.Column(k));
                        columnMax = absSum.Invoke(matrix[maxRow, k]);
                    } else columnMax = Extreme.Mathematics.Operations<A>.Zero;
                    // A column that is entirely zero, or whose diagonal fails the GenericLapackRoutines<A>.O test, is
                    // left unpivoted. Only the first such column is recorded in info, and its
                    // diagonal is made real.
                    if (Extreme.Mathematics.Operations<A>.EqualTo.Invoke(Extreme.Mathematics.Operations<A>.Max(absDiagonal, columnMax), Extreme.Mathematics.Operations<A>.Zero) || Extreme.Mathematics.Operations<A>.IsNaN(absDiagonal)) {
                        if (info == 0) info = k + 1;
                        kp = k;
                        matrix[k, k] = new Extreme.Mathematics.Complex<A>(matrix[k, k].Re);
                    } else {
                        // If the diagonal is large relative to the off-diagonal maximum, a 1x1
                        // pivot with no interchange is used.
                        if (Extreme.Mathematics.Operations<A>.GreaterThanOrEqual.Invoke(absDiagonal, Extreme.Mathematics.Operations<A>.Multiply.Invoke(alpha, columnMax))) {
                            kp = k;
                        } else {
                            // rowMax is the largest off-diagonal entry in row or column maxRow. It
                            // is searched in two parts because only one triangle is stored.
                            maxColumn = maxRow + Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(k - maxRow, matrix.RowFrom(maxRow, maxRow + 1)) + 1;
                            rowMax = absSum.Invoke(matrix[maxRow, maxColumn]);
                            if (maxRow > 0) {
                                maxColumn = Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(maxRow, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.Column(maxRow));
                                rowMax = Extreme.Mathematics.Operations<A>.Max(rowMax, absSum.Invoke(matrix[maxColumn, maxRow]));
                            }
                            // Use the 1x1 pivot at k if |a_kk| * rowMax >= alpha * columnMax^2.
                            // Otherwise use maxRow as a 1x1 pivot, or else a 2x2 pivot on rows k-1
                            // and k.
                            if (Extreme.Mathematics.Operations<A>.GreaterThanOrEqual.Invoke(absDiagonal, Extreme.Mathematics.Operations<A>.Multiply.Invoke(Extreme.Mathematics.Operations<A>.Multiply.Invoke(alpha, columnMax), Extreme.Mathematics.Operations<A>.Divide.Invoke(columnMax, rowMax)))) {
                                kp = k;
                            } else if (Extreme.Mathematics.Operations<A>.GreaterThanOrEqual.Invoke(Extreme.Mathematics.Operations<A>.Abs(matrix[maxRow, maxRow].Re), Extreme.Mathematics.Operations<A>.Multiply.Invoke(alpha, rowMax))) {
                                kp = maxRow;
                            } else {
                                kp = maxRow;
                                kStep = 2;
                            }
                        }
                        // kk is the row that receives the pivot: k for a 1x1 step and k-1 for a
                        // 2x2 step.
                        kk = k - kStep + 1;
                        if (kp != kk) {
                            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Swap(kp, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.Column(kk), (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.Column(kp));
                            // Between kp and kk the swapped entries sit in a row on one side and a
                            // column on the other. Each swap must therefore conjugate them to keep
                            // the matrix Hermitian.
                            for (int j = kp + 1; j < kk; j++) {
                                temp = Extreme.Mathematics.Complex<A>.Conjugate(matrix[j, kk]);
                                matrix[j, kk] = Extreme.Mathematics.Complex<A>.Conjugate(matrix[kp, j]);
                                matrix[kp, j] = temp;
                            }
                            matrix[kp, kk] = Extreme.Mathematics.Complex<A>.Conjugate(matrix[kp, kk]);
                            reciprocal = matrix[kk, kk].Re;
                            matrix[kk, kk] = new Extreme.Mathematics.Complex<A>(matrix[kp, kp].Re);
                            matrix[kp, kp] = new Extreme.Mathematics.Complex<A>(reciprocal);
                            // For a 2x2 step the off-diagonal entry of the block is also swapped
                            // into row k-1.
                            if (kStep == 2) {
                                matrix[k, k] = new Extreme.Mathematics.Complex<A>(matrix[k, k].Re);
                                temp = matrix[k - 1, k];
                                matrix[k - 1, k] = matrix[kp, k];
                                matrix[kp, k] = temp;
                            }
                        } else {
                            matrix[k, k] = new Extreme.Mathematics.Complex<A>(matrix[k, k].Re);
                            if (kStep == 2) matrix[k - 1, k - 1] = new Extreme.Mathematics.Complex<A>(matrix[k - 1, k - 1].Re);
                        }
                        if (kStep == 1) {
                            // Rank-1 update A := A - (1/d) v v^H, followed by scaling the column
                            // into L, in that order. Scaling first would change the update.
                            reciprocal = Extreme.Mathematics.Operations<A>.Divide.Invoke(Extreme.Mathematics.Operations<A>.One, matrix[k, k].Re);
                            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.HermitianRankUpdate(storedTriangle, k, Extreme.Mathematics.Operations<A>.Negate.Invoke(reciprocal), (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.Column(k), matrix);
                            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(k, reciprocal, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.Column(k));
                        } else if (k + 1 > 2) {
                            // GenericLapackRoutines<A>.doa of the real and imaginary parts is taken as the magnitude
                            // of the off-diagonal entry d12. Dividing the block by it before
                            // inverting avoids overflow. tt = 1/(d11*d22 - 1) is the scaled
                            // inverse determinant.
                            d = GenericLapackRoutines<A>.doa(matrix[k - 1, k].Re, matrix[k - 1, k].Im);
                            d22 = Extreme.Mathematics.Operations<A>.Divide.Invoke(matrix[k - 1, k - 1].Re, d);
                            d11 = Extreme.Mathematics.Operations<A>.Divide.Invoke(matrix[k, k].Re, d);
                            tt = Extreme.Mathematics.Operations<A>.Divide.Invoke(Extreme.Mathematics.Operations<A>.One, Extreme.Mathematics.Operations<A>.Subtract.Invoke(Extreme.Mathematics.Operations<A>.Multiply.Invoke(d11, d22), Extreme.Mathematics.Operations<A>.One));
                            d12 = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Divide.Invoke(matrix[k - 1, k], (Extreme.Mathematics.Complex<A>)d);
                            d = Extreme.Mathematics.Operations<A>.Divide.Invoke(tt, d);
                            // Each column j is updated using the old multipliers before they are
                            // overwritten. The diagonal is then made real again, since rounding
                            // can leave an imaginary part.
                            for (int j = k - 2; j >= 0; j--) {
                                column = matrix.Column(j);
                                wkm1 = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d, Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d11, matrix[j, k - 1]), Extreme.Mathematics.Complex<A>.ConjugateMultiply(d12, matrix[j, k])));
                                wk = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d, Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d22, matrix[j, k]), Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke(d12, matrix[j, k - 1])));
                                for (int i = j; i >= 0; i--) {
                                    column[i] = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(column[i], Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke(matrix[i, k], Extreme.Mathematics.Complex<A>.Conjugate(wk))), Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke(matrix[i, k - 1], Extreme.Mathematics.Complex<A>.Conjugate(wkm1)));
                                }
                                matrix[j, k] = wk;
                                matrix[j, k - 1] = wkm1;
                                matrix[j, j] = new Extreme.Mathematics.Complex<A>(matrix[j, j].Re, Extreme.Mathematics.Operations<A>.Zero);
                            }
                        }
                    }
                    // Pivot entries are 1-based. A 2x2 block stores the same negative interchange
                    // index in both of its rows, so a negative entry marks a 2x2 block.
                    if (kStep == 1) pivots[k] = kp + 1; else {
                        pivots[k] = -(kp + 1);
                        pivots[k - 1] = -(kp + 1);
                    }
                    k -= kStep;
                }
            } else {
                // The lower case mirrors the upper case, working from the top-left corner and
                // using columns below the diagonal.
                k = 0;
                while (k < order) {
                    kStep = 1;
                    absDiagonal = Extreme.Mathematics.Operations<A>.Abs(matrix[k, k].Re);
                    if (k + 1 < order) {
                        maxRow = k + Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(order - k - 1, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.ColumnFrom(k + 1, k)) + 1;
                        columnMax = absSum.Invoke(matrix[maxRow, k]);
                    } else columnMax = Extreme.Mathematics.Operations<A>.Zero;
                    if (Extreme.Mathematics.Operations<A>.EqualTo.Invoke(Extreme.Mathematics.Operations<A>.Max(absDiagonal, columnMax), Extreme.Mathematics.Operations<A>.Zero) || Extreme.Mathematics.Operations<A>.IsNaN(absDiagonal)) {
                        if (info == 0) info = k + 1;
                        kp = k;
                        matrix[k, k] = new Extreme.Mathematics.Complex<A>(matrix[k, k].Re);
                    } else {
                        if (Extreme.Mathematics.Operations<A>.GreaterThanOrEqual.Invoke(absDiagonal, Extreme.Mathematics.Operations<A>.Multiply.Invoke(alpha, columnMax))) {
                            kp = k;
                        } else {
                            // The row part of the rowMax search covers columns k to maxRow-1 of
                            // row maxRow. The loop after it covers the column below maxRow.
                            maxColumn = k + Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(maxRow - k, matrix.RowFrom(maxRow, k));
                            rowMax = absSum.Invoke(matrix[maxRow, maxColumn]);
                            if (maxRow + 1 < order) {
                                maxColumn = maxRow + Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.AbsoluteMaxIndex(order - maxRow - 1, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.ColumnFrom(maxRow + 1, maxRow)) + 1;
                                rowMax = Extreme.Mathematics.Operations<A>.Max(rowMax, absSum.Invoke(matrix[maxColumn, maxRow]));
                            }
                            if (Extreme.Mathematics.Operations<A>.GreaterThanOrEqual.Invoke(absDiagonal, Extreme.Mathematics.Operations<A>.Multiply.Invoke(Extreme.Mathematics.Operations<A>.Multiply.Invoke(alpha, columnMax), Extreme.Mathematics.Operations<A>.Divide.Invoke(columnMax, rowMax)))) {
                                kp = k;
                            } else if (Extreme.Mathematics.Operations<A>.GreaterThanOrEqual.Invoke(Extreme.Mathematics.Operations<A>.Abs(matrix[maxRow, maxRow].Re), Extreme.Mathematics.Operations<A>.Multiply.Invoke(alpha, rowMax))) {
                                kp = maxRow;
                            } else {
                                kp = maxRow;
                                kStep = 2;
                            }
                        }
                        kk = k + kStep - 1;
                        if (kp != kk) {
                            if (kp + 1 < order) Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.Swap(order - kp - 1, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.ColumnFrom(kp + 1, kk), (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.ColumnFrom(kp + 1, kp));
                            for (int j = kk + 1; j < kp; j++) {
                                temp = Extreme.Mathematics.Complex<A>.Conjugate(matrix[j, kk]);
                                matrix[j, kk] = Extreme.Mathematics.Complex<A>.Conjugate(matrix[kp, j]);
                                matrix[kp, j] = temp;
                            }
                            matrix[kp, kk] = Extreme.Mathematics.Complex<A>.Conjugate(matrix[kp, kk]);
                            reciprocal = matrix[kk, kk].Re;
                            matrix[kk, kk] = new Extreme.Mathematics.Complex<A>(matrix[kp, kp].Re);
                            matrix[kp, kp] = new Extreme.Mathematics.Complex<A>(reciprocal);
                            if (kStep == 2) {
                                matrix[k, k] = new Extreme.Mathematics.Complex<A>(matrix[k, k].Re);
                                temp = matrix[k + 1, k];
                                matrix[k + 1, k] = matrix[kp, k];
                                matrix[kp, k] = temp;
                            }
                        } else {
                            matrix[k, k] = new Extreme.Mathematics.Complex<A>(matrix[k, k].Re);
                            if (kStep == 2) matrix[k + 1, k + 1] = new Extreme.Mathematics.Complex<A>(matrix[k + 1, k + 1].Re);
                        }
                        if (kStep == 1) {
                            // The last column has nothing below it, so no update is done.
                            if (k + 1 < order) {
                                reciprocal = Extreme.Mathematics.Operations<A>.Divide.Invoke(Extreme.Mathematics.Operations<A>.One, matrix[k, k].Re);
                                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.HermitianRankUpdate(storedTriangle, order - k - 1, Extreme.Mathematics.Operations<A>.Negate.Invoke(reciprocal), (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.ColumnFrom(k + 1, k), matrix.From(k + 1, k + 1));
                                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyInPlace(order - k - 1, reciprocal, (Extreme.Collections.ArraySlice<Extreme.Mathematics.Complex<A>>)matrix.ColumnFrom(k + 1, k));
                            }
                        } else if (k + 1 < order - 1) {
                            d = GenericLapackRoutines<A>.doa(matrix[k + 1, k].Re, matrix[k + 1, k].Im);
                            d11 = Extreme.Mathematics.Operations<A>.Divide.Invoke(matrix[k + 1, k + 1].Re, d);
                            d22 = Extreme.Mathematics.Operations<A>.Divide.Invoke(matrix[k, k].Re, d);
                            tt = Extreme.Mathematics.Operations<A>.Divide.Invoke(Extreme.Mathematics.Operations<A>.One, Extreme.Mathematics.Operations<A>.Subtract.Invoke(Extreme.Mathematics.Operations<A>.Multiply.Invoke(d11, d22), Extreme.Mathematics.Operations<A>.One));
                            d21 = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Divide.Invoke(matrix[k + 1, k], (Extreme.Mathematics.Complex<A>)d);
                            d = Extreme.Mathematics.Operations<A>.Divide.Invoke(tt, d);
                            for (int j = k + 2; j < order; j++) {
                                column = matrix.Column(j);
                                wk = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d, Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d11, matrix[j, k]), Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke(d21, matrix[j, k + 1])));
                                wkp1 = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d, Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke((Extreme.Mathematics.Complex<A>)d22, matrix[j, k + 1]), Extreme.Mathematics.Complex<A>.ConjugateMultiply(d21, matrix[j, k])));
                                for (int i = j; i < order; i++) {
                                    column[i] = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Subtract.Invoke(column[i], Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke(matrix[i, k], Extreme.Mathematics.Complex<A>.Conjugate(wk))), Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.Multiply.Invoke(matrix[i, k + 1], Extreme.Mathematics.Complex<A>.Conjugate(wkp1)));
                                }
                                matrix[j, k] = wk;
                                matrix[j, k + 1] = wkp1;
                                matrix[j, j] = new Extreme.Mathematics.Complex<A>(matrix[j, j].Re, Extreme.Mathematics.Operations<A>.Zero);
                            }
                        }
                    }
                    if (kStep == 1) pivots[k] = kp + 1; else {
                        pivots[k] = -(kp + 1);
                        pivots[k + 1] = -(kp + 1);
                    }
                    k += kStep;
                }
            }
        }
        /// <summary>
        /// Blocked Hermitian factorization. A workLength of -1 only stores the optimal length,
        /// order * blockSize, in work[0] and returns. A positive info is the first zero pivot
        /// column, counted across all panels.
        /// </summary>
        public static void Hetrf(Extreme.Mathematics.MatrixTriangle storedTriangle, int order, Extreme.Collections.Array2D<Extreme.Mathematics.Complex<A>> matrix, Extreme.Collections.Array1D<int> pivots, Extreme.Collections.Array1D<Extreme.Mathematics.Complex<A>> work, int workLength, out int info) {
            info = 0;
            int blockInfo;
            int blockCount;
            int optimalWorkLength = 0;
            int blockSize = 0;
            int leadingDimension = matrix.LeadingDimension;
            bool upper = storedTriangle == Extreme.Mathematics.MatrixTriangle.Upper;
            bool workQuery = workLength == -1;
            if (!upper && storedTriangle != Extreme.Mathematics.MatrixTriangle.Lower) info = -1;
            else if (order < 0) info = -2;
            else if (leadingDimension < System.Math.Max(1, order)) info = -4;
            else if (workLength < 1 && !workQuery) info = -7;
            if (info == 0) {
                // Ask for the tuned block size for this routine and triangle.
                blockSize = GenericLapackRoutines<A>.Ilaenv(1, "ZHETRF", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(storedTriangle).ToString(), order, -1, -1, -1);
                optimalWorkLength = order * blockSize;
                work[0] = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.FromInt32.Invoke(optimalWorkLength);
            }
            if (info != 0) {
                Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("ZHETRF", -info);
                return;
            }
            if (workQuery) return;
            int minimumBlockSize = 2;
            int workLeadingDimension = order;
            // If the work array is too small for the tuned block, the block is shrunk to what
            // fits. If it falls below the smallest useful size, the whole matrix is done
            // unblocked.
            if (blockSize > 1 && blockSize < order) {
                if (workLength < workLeadingDimension * blockSize) {
                    blockSize = System.Math.Max(workLength / workLeadingDimension, 1);
                    minimumBlockSize = System.Math.Max(2, GenericLapackRoutines<A>.Ilaenv(2, "ZHETRF", Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack.ToLapackChar(storedTriangle).ToString(), order, -1, -1, -1));
                }
            }
            if (blockSize < minimumBlockSize) blockSize = order;
            if (upper) {
                int k = order - 1;
                while (k >= 0) {
                    // The panel routine returns blockCount, which may differ from blockSize by one
                    // so that a 2x2 pivot is not split. The leading block is finished unblocked.
                    if (k + 1 > blockSize) {
                        GenericLapackRoutines<A>.O(storedTriangle, k + 1, blockSize, out blockCount, matrix, pivots, work.AsArray2DFrom(0, order), out blockInfo);
                    } else {
                        GenericLapackRoutines<A>.O(storedTriangle, k + 1, matrix, pivots, out blockInfo);
                        blockCount = k + 1;
                    }
                    if (info == 0 && blockInfo > 0) info = blockInfo;
                    k -= blockCount;
                }
            } else {
                int k = 0;
                while (k < order) {
                    // Lower panels work on the trailing submatrix at (k, k), so the panel's local
                    // results must be shifted by k.
                    if (k < order - blockSize) {
                        GenericLapackRoutines<A>.O(storedTriangle, order - k, blockSize, out blockCount, matrix.From(k, k), pivots.From(k), work.AsArray2DFrom(0, order), out blockInfo);
                    } else {
                        GenericLapackRoutines<A>.O(storedTriangle, order - k, matrix.From(k, k), pivots.From(k), out blockInfo);
                        blockCount = order - k;
                    }
                    // Local info and pivot indices are relative to the submatrix. Adding k makes
                    // them absolute while keeping the sign that marks 2x2 blocks.
                    if (info == 0 && blockInfo > 0) info = blockInfo + k;
                    for (int i = k; i < k + blockCount; i++) {
                        if (pivots[i] > 0) pivots[i] += k; else pivots[i] -= k;
                    }
                    k += blockCount;
                }
            }
            // The optimal length is reported again, because the panel routines used work as
            // scratch.
            work[0] = Extreme.Mathematics.Operations<Extreme.Mathematics.Complex<A>>.FromInt32.Invoke(optimalWorkLength);
        }
    }
}
