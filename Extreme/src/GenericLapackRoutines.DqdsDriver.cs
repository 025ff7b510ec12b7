namespace Extreme {
  using Extreme.Collections;
  using Extreme.Mathematics;
  internal partial class GenericLapackRoutines<A> {
    /// <summary>
    /// DLASQ2 computes all the eigenvalues of the symmetric positive 
    /// definite tridiagonal matrix associated with the qd array Z to high
    /// relative accuracy, in the absence of denormalization, underflow
    /// and overflow.
    /// </summary>
    /// <param name="N">The number of rows and columns in the matrix.</param>
    /// <param name="Z">The array containing the qd array.</param>
    /// <param name="Info">Output flag : 0 = no errors, negative = illegal input, 1 = negative shift, 2 = some eigenvalues failed to converge, 3 = too many iterations.</param>
    public static void DLASQ2(int N, Array1D<A> Z, out int Info) {
      // Local variables
      bool Ieee = false;
      int I = 0;
      int K = 0;
      int I0 = 0;
      int N0 = 0;
      int I1 = 0;
      int N1 = 0;
      int N4 = 0;
      int PP = 0;
      int Splt = 0;
      int TType = 0;
      int Iter = 0;
      int NFail = 0;
      int NDiv = 0;
      int IWhilA = 0;
      int IWhilB = 0;
      int NBig = 0;
      int KMin = 0;
      int IInfo = 0;
      A D = Operations<A>.Zero;
      A E = Operations<A>.Zero;
      A Dee = Operations<A>.Zero;
      A DeeMin = Operations<A>.Zero;
      A Desig = Operations<A>.Zero;
      A DMin = Operations<A>.Zero;
      A DMin1 = Operations<A>.Zero;
      A DMin2 = Operations<A>.Zero;
      A DN = Operations<A>.Zero;
      A DNm1 = Operations<A>.Zero;
      A DNm2 = Operations<A>.Zero;
      A G = Operations<A>.Zero;
      A Tau = Operations<A>.Zero;
      A EMax = Operations<A>.Zero;
      A EMin = Operations<A>.Zero;
      A Eps = Operations<A>.Zero;
      A OldEMin = Operations<A>.Zero;
      A QMax = Operations<A>.Zero;
      A QMin = Operations<A>.Zero;
      A DN1 = Operations<A>.Zero;
      A DN2 = Operations<A>.Zero;
      A SafMin = Operations<A>.Zero;
      A Sigma = Operations<A>.Zero;
      A Temp = Operations<A>.Zero;
      A Tol = Operations<A>.Zero;
      A Tol2 = Operations<A>.Zero;
      A Trace = Operations<A>.Zero;
      A ZMax = Operations<A>.Zero;
      A TempE = Operations<A>.Zero;
      A TempQ = Operations<A>.Zero;
      Info = 0;
      Eps = GenericLapackRoutines<A>.DLAMCH('P');
      SafMin = GenericLapackRoutines<A>.DLAMCH('S');
      // Tol is a hundred machine epsilons. Tol2 is its square, so a test such as e <= Tol2*d
      // compares an entry with a product of two values of the same scale.
      Tol = Operations<A>.Multiply.Invoke(Eps, Operations<A>.FromInt32.Invoke(100));
      Tol2 = Operations<A>.Pow(Tol, 2);
      // Check for input errors
      if (N < 0) {
        Info = -1;
        Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASQ2", 1);
        return;
      } else if (N == 0) {
        return;
      } else if (N == 1) {
        // 1-by-1 case.
        if (Operations<A>.LessThan.Invoke(Z[0], Operations<A>.Zero)) {
          Info = -201;
          Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASQ2", 2);
        }
      } else if (N == 2) {
        // 2-by-2 case.
        if (Operations<A>.LessThan.Invoke(Z[1], Operations<A>.Zero) || Operations<A>.LessThan.Invoke(Z[2], Operations<A>.Zero)) {
          Info = -2;
          Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASQ2", 2);
        } else {
          // Orders the two q values so that Z[0] is the larger one.
          if (Operations<A>.GreaterThan.Invoke(Z[2], Z[0])) {
            D = Z[2];
            Z[2] = Z[0];
            Z[0] = D;
          }
          Z[4] = Operations<A>.Add.Invoke(Operations<A>.Add.Invoke(Z[0], Z[1]), Z[2]);
          // The coupling is folded in only when Z[1] is not negligible against Z[2]. Otherwise
          // both diagonal entries are already eigenvalues.
          if (Operations<A>.GreaterThan.Invoke(Z[1], Operations<A>.Multiply.Invoke(Z[2], Tol2))) {
            DN1 = Operations<A>.Multiply.Invoke(Operations<A>.FromDouble.Invoke(0.5), Operations<A>.Add.Invoke(Operations<A>.Subtract.Invoke(Z[0], Z[2]), Z[1]));
            DN2 = Operations<A>.Multiply.Invoke(Z[2], Operations<A>.Divide.Invoke(Z[1], DN1));
            // Chooses between two algebraically equal forms for the correction. The choice depends
            // on whether DN2 exceeds DN1, so that the square root is always taken of a well-scaled
            // sum.
            if (Operations<A>.LessThanOrEqual.Invoke(DN2, DN1)) {
              DN2 = Operations<A>.Multiply.Invoke(Z[2], Operations<A>.Divide.Invoke(Z[1], Operations<A>.Multiply.Invoke(DN1, Operations<A>.Add.Invoke(Operations<A>.One, Operations<A>.Sqrt(Operations<A>.Add.Invoke(Operations<A>.One, Operations<A>.Divide.Invoke(DN2, DN1)))))));
            } else {
              DN2 = Operations<A>.Multiply.Invoke(Z[2], Operations<A>.Divide.Invoke(Z[1], Operations<A>.Add.Invoke(DN1, Operations<A>.Multiply.Invoke(Operations<A>.Sqrt(DN1), Operations<A>.Sqrt(Operations<A>.Add.Invoke(DN1, DN2))))));
            }
            DN1 = Operations<A>.Add.Invoke(Operations<A>.Add.Invoke(Z[0], DN2), Z[1]);
            Z[2] = Operations<A>.Multiply.Invoke(Z[2], Operations<A>.Divide.Invoke(Z[0], DN1));
            Z[0] = DN1;
          }
          Z[1] = Z[2];
          Z[5] = Operations<A>.Add.Invoke(Z[1], Z[0]);
        }
      } else {
        // General case: check the entries and accumulate sums and extremes.
        Z[2 * N - 1] = Operations<A>.Zero;
        EMin = Z[1];
        QMax = Operations<A>.Zero;
        ZMax = Operations<A>.Zero;
        D = Operations<A>.Zero;
        E = Operations<A>.Zero;
        for (I = 0; I < 2 * (N - 1); I += 2) {
          if (Operations<A>.LessThan.Invoke(Z[I], Operations<A>.Zero)) {
            Info = -201;
            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASQ2", 2);
            return;
          }
          if (Operations<A>.LessThan.Invoke(Z[I + 1], Operations<A>.Zero)) {
            Info = -202;
            Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASQ2", 2);
            return;
          }
          D = Operations<A>.Add.Invoke(D, Z[I]);
          E = Operations<A>.Add.Invoke(E, Z[I + 1]);
          QMax = Operations<A>.Max(QMax, Z[I]);
          EMin = Operations<A>.Min(EMin, Z[I + 1]);
          ZMax = Operations<A>.Max(QMax, Operations<A>.Max(ZMax, Z[I + 1]));
        }
        if (Operations<A>.LessThan.Invoke(Z[2 * N - 2], Operations<A>.Zero)) {
          // Input error codes are 200 plus the one-based position. For example, N = 3 with a
          // negative last q gives -205.
          Info = -(2 * N + 199);
          Extreme.Mathematics.Generic.CoreImplementations<A>.Blas.XERBLA("DLASQ2", 2);
          return;
        }
        D = Operations<A>.Add.Invoke(D, Z[2 * N - 2]);
        QMax = Operations<A>.Max(QMax, Z[2 * N - 2]);
        ZMax = Operations<A>.Max(QMax, ZMax);
        // With every e zero the matrix is diagonal, so its eigenvalues are the q values.
        if (Operations<A>.EqualTo.Invoke(E, Operations<A>.Zero)) {
          // Diagonal matrix: just sort the diagonal.
          for (I = 1; I < N; I++) {
            // Moves the q values, which sit at even slots, into the first N slots before sorting.
            Z[I] = Z[2 * (I + 1) - 2];
          }
          GenericLapackRoutines<A>.DLASRT('D', N, Z, out IInfo);
          Z[2 * N - 2] = D;
          return;
        }
        Trace = Operations<A>.Add.Invoke(D, E);
        // All entries are non-negative, so a zero trace means every eigenvalue is zero.
        if (Operations<A>.EqualTo.Invoke(Trace, Operations<A>.Zero)) {
          Z[2 * N - 2] = Operations<A>.Zero;
          return;
        }
        // Check whether IEEE arithmetic may be relied upon.
        Ieee = GenericLapackRoutines<A>.Ilaenv(10, "DLASQ2", "N", 1, 2, 3, 4) == 1 && GenericLapackRoutines<A>.Ilaenv(11, "DLASQ2", "N", 1, 2, 3, 4) == 1;
        // Rearrange the data for locality.
        for (I = 2 * N - 1; I >= 1; I -= 2) {
          Z[2 * (I + 1) - 1] = Operations<A>.Zero;
          Z[2 * (I + 1) - 2] = Z[I];
          Z[2 * (I + 1) - 3] = Operations<A>.Zero;
          Z[2 * (I + 1) - 4] = Z[I - 1];
        }
        I0 = 1;
        N0 = N;
        // Reverse the qd-array, if warranted.
        if (Operations<A>.LessThan.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromDouble.Invoke(1.5), Z[4 * I0 - 4]), Z[4 * N0 - 4])) {
          N4 = 4 * (I0 + N0);
          for (K = 4 * I0 - 1; K < 2 * (I0 + N0 - 1); K += 4) {
            Temp = Z[K - 3];
            Z[K - 3] = Z[N4 - K - 5];
            Z[N4 - K - 5] = Temp;
            Temp = Z[K - 1];
            Z[K - 1] = Z[N4 - K - 7];
            Z[N4 - K - 7] = Temp;
          }
        }
        // Initial split checking via dqd and Li's test.
        PP = 0;
        for (I = 0; I <= 1; I++) {
          D = Z[4 * N0 + PP - 4];
          for (K = 4 * (N0 - 1) + PP - 1; K >= 4 * I0 + PP - 1; K -= 4) {
            if (Operations<A>.LessThanOrEqual.Invoke(Z[K - 1], Operations<A>.Multiply.Invoke(Tol2, D))) {
              // A negligible e is replaced by negative zero to record a split. The running d
              // restarts from the q above the split.
              Z[K - 1] = Operations<A>.Negate.Invoke(Operations<A>.Zero);
              D = Z[K - 3];
            } else {
              D = Operations<A>.Multiply.Invoke(Z[K - 3], Operations<A>.Divide.Invoke(D, Operations<A>.Add.Invoke(D, Z[K - 1])));
            }
          }
          // dqd maps Z to ZZ plus Li's test.
          EMin = Z[4 * I0 + PP];
          D = Z[4 * I0 + PP - 4];
          for (K = 4 * I0 + PP - 1; K < 4 * (N0 - 1) + PP; K += 4) {
            // The dqd transform writes into the other half of each four-slot group, chosen by PP,
            // so the current values stay readable while the new ones are formed.
            Z[K - 2 * PP - 2] = Operations<A>.Add.Invoke(D, Z[K - 1]);
            if (Operations<A>.LessThanOrEqual.Invoke(Z[K - 1], Operations<A>.Multiply.Invoke(Tol2, D))) {
              Z[K - 1] = Operations<A>.Negate.Invoke(Operations<A>.Zero);
              Z[K - 2 * PP - 2] = D;
              Z[K - 2 * PP] = Operations<A>.Zero;
              D = Z[K + 1];
            } else if (Operations<A>.LessThan.Invoke(Operations<A>.Multiply.Invoke(SafMin, Z[K + 1]), Z[K - 2 * PP - 2]) && Operations<A>.LessThan.Invoke(Operations<A>.Multiply.Invoke(SafMin, Z[K - 2 * PP - 2]), Z[K + 1])) {
              Temp = Operations<A>.Divide.Invoke(Z[K + 1], Z[K - 2 * PP - 2]);
              Z[K - 2 * PP] = Operations<A>.Multiply.Invoke(Z[K - 1], Temp);
              D = Operations<A>.Multiply.Invoke(D, Temp);
            } else {
              Z[K - 2 * PP] = Operations<A>.Multiply.Invoke(Z[K + 1], Operations<A>.Divide.Invoke(Z[K - 1], Z[K - 2 * PP - 2]));
              D = Operations<A>.Multiply.Invoke(Z[K + 1], Operations<A>.Divide.Invoke(D, Z[K - 2 * PP - 2]));
            }
            EMin = Operations<A>.Min(EMin, Z[K - 2 * PP]);
          }
          Z[4 * N0 - PP - 3] = D;
          // Now find qmax.
          QMax = Z[4 * I0 - PP - 3];
          for (K = 4 * I0 - PP + 1; K <= 4 * N0 - PP - 3; K += 4) {
            QMax = Operations<A>.Max(QMax, Z[K]);
          }
          // Prepare for the next iteration on K.
          PP = 1 - PP;
        }
        // Initialise variables to pass to the shift and deflation step.
        TType = 0;
        DMin1 = Operations<A>.Zero;
        DMin2 = Operations<A>.Zero;
        DN = Operations<A>.Zero;
        DNm1 = Operations<A>.Zero;
        DNm2 = Operations<A>.Zero;
        G = Operations<A>.Zero;
        Tau = Operations<A>.Zero;
        Iter = 2;
        NFail = 0;
        // NDiv starts at twice the number of off-diagonal entries.
        NDiv = 2 * (N0 - I0);
        // The outer loop allows at most N+1 passes. If it runs out, the check below sets Info = 3.
        for (IWhilA = 0; IWhilA <= N; IWhilA++) {
          if (N0 < 1) break;
          // While array unfinished do: E(N0) holds the value of sigma when the
          // submatrix in I0:N0 splits from the rest of the array.
          Desig = Operations<A>.Zero;
          if (N0 == N) {
            Sigma = Operations<A>.Zero;
          } else {
            // The shift of a split-off block is kept negated in its last e slot. A negative
            // recovered sigma therefore ends the method with Info = 1.
            Sigma = Operations<A>.Negate.Invoke(Z[4 * N0 - 2]);
          }
          if (Operations<A>.LessThan.Invoke(Sigma, Operations<A>.Zero)) {
            Info = 1;
            return;
          }
          // Find last unreduced submatrix's top index I0, find QMAX and EMIN.
          EMax = Operations<A>.Zero;
          if (N0 > I0) {
            EMin = Operations<A>.Abs(Z[4 * N0 - 6]);
          } else {
            EMin = Operations<A>.Zero;
          }
          QMin = Z[4 * N0 - 4];
          QMax = QMin;
          for (K = 4 * N0 - 1; K >= 7; K -= 4) {
            // A non-positive e marks a split. The scan stops there, and the index it stops at
            // becomes the block's top row I0.
            if (Operations<A>.LessThanOrEqual.Invoke(Z[K - 5], Operations<A>.Zero)) break;
            if (Operations<A>.GreaterThanOrEqual.Invoke(QMin, Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(4), EMax))) {
              QMin = Operations<A>.Min(QMin, Z[K - 3]);
              EMax = Operations<A>.Max(EMax, Z[K - 5]);
            }
            QMax = Operations<A>.Max(QMax, Operations<A>.Add.Invoke(Z[K - 7], Z[K - 5]));
            EMin = Operations<A>.Min(EMin, Z[K - 5]);
          }
          // If no split was found, K is forced to 3, so that I0 = (3+1)/4 = 1 and the block starts
          // at the first row.
          if (K < 7) K = 3;
          I0 = (K + 1) / 4;
          // Store EMIN for passing to the shift computation.
          PP = 0;
          if (N0 - I0 > 1) {
            Dee = Z[4 * I0 - 4];
            DeeMin = Dee;
            KMin = I0;
            for (K = 4 * I0; K <= 4 * N0 - 4; K += 4) {
              Dee = Operations<A>.Multiply.Invoke(Z[K], Operations<A>.Divide.Invoke(Dee, Operations<A>.Add.Invoke(Dee, Z[K - 2])));
              if (Operations<A>.LessThanOrEqual.Invoke(Dee, DeeMin)) {
                DeeMin = Dee;
                KMin = (K + 4) / 4;
              }
            }
            // The block is flipped only when the smallest d lies in the top third of the block and
            // is at most half the last q. PP = 2 records the flip for the caller. Both halves of
            // every group are swapped.
            if ((KMin - I0) * 2 < N0 - KMin && Operations<A>.LessThanOrEqual.Invoke(DeeMin, Operations<A>.Multiply.Invoke(Operations<A>.FromDouble.Invoke(0.5), Z[4 * N0 - 4]))) {
              N4 = 4 * (I0 + N0);
              PP = 2;
              for (K = 4 * I0 - 1; K < 2 * (I0 + N0 - 1); K += 4) {
                Temp = Z[K - 3];
                Z[K - 3] = Z[N4 - K - 5];
                Z[N4 - K - 5] = Temp;
                Temp = Z[K - 2];
                Z[K - 2] = Z[N4 - K - 4];
                Z[N4 - K - 4] = Temp;
                Temp = Z[K - 1];
                Z[K - 1] = Z[N4 - K - 7];
                Z[N4 - K - 7] = Temp;
                Temp = Z[K];
                Z[K] = Z[N4 - K - 6];
                Z[N4 - K - 6] = Temp;
              }
            }
          }
          // Put -(initial shift) into DMIN.
          DMin = Operations<A>.Negate.Invoke(Operations<A>.Max(Operations<A>.Zero, Operations<A>.Subtract.Invoke(QMin, Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(2), Operations<A>.Sqrt(QMin)), Operations<A>.Sqrt(EMax)))));
          // Now I0:N0 is unreduced.
          NBig = 100 * (N0 - I0 + 1);
          for (IWhilB = 0; IWhilB < NBig; IWhilB++) {
            if (I0 > N0) break;
            // While submatrix unfinished take a good dqds step.
            GenericLapackRoutines<A>.DLASQ3(I0, ref N0, Z, ref PP, ref DMin, ref Sigma, ref Desig, QMax, ref NFail, ref Iter, ref NDiv, Ieee, ref TType, ref DMin1, ref DMin2, ref DN, ref DNm1, ref DNm2, ref G, ref Tau);
            // The step has consumed one half of the array, so the next step reads the other half.
            PP = 1 - PP;
            // When EMIN is very small check for splits.
            if (PP == 0 && N0 - I0 >= 3) {
              if (Operations<A>.LessThanOrEqual.Invoke(Z[4 * N0 - 1], Operations<A>.Multiply.Invoke(Tol2, QMax)) || Operations<A>.LessThanOrEqual.Invoke(Z[4 * N0 - 2], Operations<A>.Multiply.Invoke(Tol2, Sigma))) {
                Splt = I0 - 1;
                QMax = Z[4 * I0 - 4];
                EMin = Z[4 * I0 - 2];
                OldEMin = Z[4 * I0 - 1];
                for (K = 4 * I0 - 1; K < 4 * (N0 - 3); K += 4) {
                  if (Operations<A>.LessThanOrEqual.Invoke(Z[K], Operations<A>.Multiply.Invoke(Tol2, Z[K - 3])) || Operations<A>.LessThanOrEqual.Invoke(Z[K - 1], Operations<A>.Multiply.Invoke(Tol2, Sigma))) {
                    // Storing -sigma in the split e lets the outer loop read back this block's
                    // shift as Sigma.
                    Z[K - 1] = Operations<A>.Negate.Invoke(Sigma);
                    Splt = (K + 1) / 4;
                    QMax = Operations<A>.Zero;
                    EMin = Z[K + 3];
                    OldEMin = Z[K + 4];
                  } else {
                    QMax = Operations<A>.Max(QMax, Z[K + 1]);
                    EMin = Operations<A>.Min(EMin, Z[K - 1]);
                    OldEMin = Operations<A>.Min(OldEMin, Z[K]);
                  }
                }
                Z[4 * N0 - 2] = EMin;
                Z[4 * N0 - 1] = OldEMin;
                I0 = Splt + 1;
              }
            }
          }
          // Running out of steps means the block did not converge. The code undoes the shift on
          // every block above and returns the partial values with Info = 2.
          if (IWhilB >= NBig) {
            // Maximum number of iterations exceeded: restore the shift
            // and return the current values.
            Info = 2;
            I1 = I0;
            N1 = N0;
            while (true) {
              TempQ = Z[4 * I0 - 4];
              // Adds the accumulated shift back to the first q, then rebuilds each later q and e
              // from the shifted values.
              Z[4 * I0 - 4] = Operations<A>.Add.Invoke(Z[4 * I0 - 4], Sigma);
              for (I = I0; I < N0; I++) {
                TempE = Z[4 * (I + 1) - 6];
                Z[4 * (I + 1) - 6] = Operations<A>.Multiply.Invoke(Z[4 * (I + 1) - 6], Operations<A>.Divide.Invoke(TempQ, Z[4 * (I + 1) - 8]));
                TempQ = Z[4 * (I + 1) - 4];
                Z[4 * (I + 1) - 4] = Operations<A>.Subtract.Invoke(Operations<A>.Add.Invoke(Operations<A>.Add.Invoke(Z[4 * (I + 1) - 4], Sigma), TempE), Z[4 * (I + 1) - 6]);
              }
              if (I1 <= 1) break;
              // Prepare to do this on the previous block if there is one.
              N1 = I1 - 1;
              // Moves up past non-negative e entries until the previous split, which is stored as
              // a negative shift.
              while (I1 >= 2 && Operations<A>.GreaterThanOrEqual.Invoke(Z[4 * I1 - 6], Operations<A>.Zero)) {
                I1--;
              }
              Sigma = Operations<A>.Negate.Invoke(Z[4 * N1 - 2]);
            }
            for (I = 0; I < N; I++) {
              Z[2 * (I + 1) - 2] = Z[4 * (I + 1) - 4];
              if (I + 1 < N0) {
                Z[2 * (I + 1) - 1] = Z[4 * (I + 1) - 2];
              } else {
                // The last e of the returned array is set to zero.
                Z[2 * (I + 1) - 1] = Operations<A>.FromInt32.Invoke(0);
              }
            }
            return;
          }
        }
        if (IWhilA > N) {
          Info = 3;
          return;
        }
        // Move q's to the front.
        for (I = 1; I < N; I++) {
          // Gathers the q of each four-slot group into the first N slots.
          Z[I] = Z[4 * (I + 1) - 4];
        }
        // Sort and compute sum of eigenvalues.
        GenericLapackRoutines<A>.DLASRT('D', N, Z, out IInfo);
        E = Operations<A>.Zero;
        for (I = N - 1; I >= 0; I--) {
          E = Operations<A>.Add.Invoke(E, Z[I]);
        }
        // Store trace, sum(eigenvalues) and information on performance.
        Z[2 * N] = Trace;
        Z[2 * N + 1] = E;
        Z[2 * N + 2] = Operations<A>.FromInt32.Invoke(Iter);
        Z[2 * N + 3] = Operations<A>.Divide.Invoke(Operations<A>.FromInt32.Invoke(NDiv), Operations<A>.FromInt32.Invoke((int)Extreme.Mathematics.Elementary.Pow(N, 2)));
        // Example: 3 failures in 60 iterations stores 5.
        Z[2 * N + 4] = Operations<A>.Divide.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.FromInt32.Invoke(100), Operations<A>.FromInt32.Invoke(NFail)), Operations<A>.FromInt32.Invoke(Iter));
      }
    }
  }
}
