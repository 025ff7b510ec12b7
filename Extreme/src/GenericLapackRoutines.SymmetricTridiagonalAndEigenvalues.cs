using System;
using System.Linq;
using Extreme.Statistics;
using Extreme.Collections;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra.Implementation;

namespace Extreme
{
internal partial class GenericLapackRoutines<A>{
/// <summary>
/// Estimates the reciprocal condition number in the 1-norm of a matrix factored as U*D*U**T or
/// L*D*L**T, given Anorm, the 1-norm of the original matrix. Rcond is zero when D has a zero 1x1
/// pivot or Anorm is not positive, and one when N is zero.
/// </summary>
public static void Sycon(MatrixTriangle Uplo, int N,Array2D<A> Matrix,Array1D<int> Ipiv,A Anorm,out A Rcond,Array1D<A> Work,Array1D<int> IWork,out int Info){int J,Kstep;
	A Akm1k;      Array1D<int> Isave=new Array1D<int>(3);Int32 LDA=Matrix.LeadingDimension; Rcond=Operations<A>.Zero;Info = 0;
        bool Upper=Uplo==MatrixTriangle.Upper;bool Valid=Upper || Uplo==MatrixTriangle.Lower; if (!Valid)Info=-1;else if (N<0)Info=-2;else if (LDA<Math.Max(1,N))Info=-4; else if(Operations<A>.LessThan.Invoke(Anorm,Operations<A>.Zero))Info=-6;if(Info!=0){CoreImplementations<A>.Blas.XERBLA("DSYCON",-Info);return;}else{
      // Quick return if possible
      Rcond=Operations<A>.Zero;if(N==0) {Rcond = Operations<A>.One; return;}else if(Operations<A>.LessThanOrEqual.Invoke(Anorm,Operations<A>.Zero)) return;
      // Check that the diagonal matrix D is nonsingular
      if(Upper){for(J=N-1;J>=0;J--){if (Ipiv[J] > 0 && Operations<A>.EqualTo.Invoke(Matrix[J,J], Operations<A>.Zero))return;}}
      else{for(J=0; J<N; J++){if(Ipiv[J]>0 && Operations<A>.EqualTo.Invoke(Matrix[J,J], Operations<A>.Zero))return;}}
      // Estimate the 1-norm of the inverse
      Kstep=0;Akm1k=Operations<A>.Zero;while(true){GenericLapackRoutines<A>.O(N, Work.From(N), Work, IWork, ref Akm1k, ref Kstep, Isave); if(Kstep==0) break;GenericLapackRoutines<A>.Sytrs(Uplo, N, 1, Matrix, Ipiv, Work.AsArray2DFrom(0, N), out Info); }if (Operations<A>.NotEqualTo.Invoke(Akm1k,Operations<A>.Zero))Rcond = Operations<A>.Divide.Invoke(Operations<A>.Divide.Invoke(Operations<A>.One,Akm1k),Anorm);}}
                /// <summary>
                /// Unblocked reduction of a symmetric matrix to tridiagonal form by N-1 Householder
                /// reflectors; D receives the diagonal, E the off-diagonal, Tau the reflector
                /// scalars, and the reflector vectors overwrite the unused triangle.
                /// </summary>
                public static void V(MatrixTriangle Uplo,Int32 N,Array2D<A> Matrix,Array1D<A> D,Array1D<A> E,Array1D<A> Tau, out Int32 Info){Info=0;bool Upper=false,Valid=false;int J;A Alpha=Operations<A>.Zero;A T=Operations<A>.Zero;int LDA=Matrix.LeadingDimension;Upper=(Uplo==MatrixTriangle.Upper);Valid=(Upper || Uplo==MatrixTriangle.Lower);if(!Valid) Info=-1;else if(N<0)Info=-2;else if((LDA<Math.Max(1,N)))Info=-4;if(Info!=0){CoreImplementations<A>.Blas.XERBLA("DSYTD2",-Info);return;}else{if(N<=0)return;if(Upper){
// Reduce the upper triangle of a.
               for(J=N-2;J>=0;J-- ){
               // generate elementary reflector h(i) = i - tau * v * v**T to annihilate a(1:i-1,i+1)
                  GenericLapackRoutines<A>.O(J+1, ref Matrix.Values[Matrix.GetIndex(J,J+1)], Matrix.Column(J+1), out T);
                  // E[J] must be saved before the element is set to one, because the reflector is
                  // applied with its leading element taken as one; it is written back after the
                  // update.
                  E[J] = Matrix[J,J + 1];
               // The product Tau = tau*A*v is corrected by alpha*v with alpha = -tau/2*(Tau.v), so
               // that the rank-2 update A := A - v*w**T - w*v**T applies H from both sides at
               // once.
               if(Operations<A>.NotEqualTo.Invoke(T,Operations<A>.Zero)){ Matrix[J,J+1] = Operations<A>.One;CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(Uplo,J+1,T,    Matrix, Matrix.Column(J+1),Operations<A>.Zero,Tau);Alpha = Operations<A>.Negate.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Divide.Invoke(Operations<A>.One,Operations<A>.FromInt32.Invoke(2)),T),CoreImplementations<A>.Blas.DotProduct(J+1,Tau,Matrix.Column(J+1))));CoreImplementations<A>.Blas.MultiplyAndAddInPlace(J+1,Alpha,    Matrix.Column(J+1),Tau);CoreImplementations<A>.Blas.SymmetricRankUpdate(Uplo,J+1,Operations<A>.Negate.Invoke(Operations<A>.One),    Matrix.Column(J+1),Tau,Matrix );Matrix[J,J + 1] = E[J];}
               D[J+1] = Matrix[J + 1,J + 1];         Tau[J] = T;
               }
               // The upper loop ends at J=0 and only ever stores D[J+1], so the first diagonal
               // element is read separately.
               D[0] = Matrix[0,0];}else{

               // Reduce the lower triangle of A.
               for(J=0;J<=N-2;J++ ){

               // generate elementary reflector H(i) = I - tau * v * v**T to annihilate A(i+2:n,i).
                  GenericLapackRoutines<A>.O(N - J-1,ref Matrix.Values[Matrix.GetIndex(J+1,J)],Matrix.ColumnFrom(Math.Min(J + 3,N)-1,J),out T);
                  E[J] = Matrix[J + 1,J];

                  // apply H(i) from both sides to A(i+1:n,i+1:n).
               if(Operations<A>.NotEqualTo.Invoke(T,Operations<A>.Zero)){ Matrix[J + 1,J] = Operations<A>.One;CoreImplementations<A>.Blas.SymmetricMultiplyAndAddInPlace(Uplo,N - J-1,T,    Matrix.From(J+1,J+1),Matrix.ColumnFrom(J+1,J),Operations<A>.Zero,Tau.From(J));Alpha = Operations<A>.Negate.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Multiply.Invoke(Operations<A>.Divide.Invoke(Operations<A>.One,Operations<A>.FromInt32.Invoke(2)),T),CoreImplementations<A>.Blas.DotProduct(N-J-1,Tau.From(J),Matrix.ColumnFrom(J+1,J))));CoreImplementations<A>.Blas.MultiplyAndAddInPlace(N-J-1,Alpha,    Matrix.ColumnFrom(J+1,J),Tau.From(J));CoreImplementations<A>.Blas.SymmetricRankUpdate(Uplo,N-J-1,Operations<A>.Negate.Invoke(Operations<A>.One),    Matrix.ColumnFrom(J+1,J),Tau.From(J),Matrix.From(J+1,J+1) );Matrix[J + 1,J] = E[J];}
               D[J] = Matrix[J,J];          Tau[J] = T;
               }
               // The lower loop stores D[J] only up to N-2, so the last diagonal element is read
               // here.
               D[N-1] = Matrix[N - 1,N - 1];}
               }}
                /// <summary>
                /// Blocked reduction to tridiagonal form. Lwork == -1 is a workspace query that
                /// only stores the optimal size N*Nb in Work[0].
                /// </summary>
                public static void Z(MatrixTriangle Uplo, Int32 N,Array2D<A> Matrix,Array1D<A> D, Array1D<A> E, Array1D<A> Tau, Array1D<A> Work,Int32 Lwork,out Int32 Info){Info=0;bool Lquery=false;bool Upper=false;bool Valid=false;Int32 Nb=0;Int32 Nbmin=0;Int32 Ldwork=0;Int32 Lwkopt=0;Int32 Iinfo=0;Int32 Iws=0;Int32 I=0;Int32 J=0;Int32 Kk=0;Int32 Nx=0;Int32 LDA;
         LDA=Matrix.LeadingDimension;Upper=(Uplo==MatrixTriangle.Upper);Lquery=Lwork==-1;Valid=Upper || Uplo==MatrixTriangle.Lower;if(!Valid)Info=-1;else if(N<0)Info=-2;else if((LDA<Math.Max(1,N)))Info=-4;else if((Lwork<1)&&!(Lquery)) Info=-9;if(Info==0)  {
               //  determine the block size.
               Nb = GenericLapackRoutines<A>.Ilaenv(1,     "DSYTRD", (ManagedLapack.ToLapackChar(Uplo)).ToString(),N,-1,-1, -1);Lwkopt = N * Nb;Work[0] = Operations<A>.FromInt32.Invoke(Lwkopt ); }if(Info!=0){CoreImplementations<A>.Blas.XERBLA("DSYTRD",-Info);return;}else if(Lquery)return;else{// Quick return if possible
         if(N==0){ Work[0]=Operations<A>.FromInt32.Invoke(1);return;}
               // If Lwork is smaller than N*Nb, the block size shrinks to Lwork/N; if that falls
               // below the minimum block size, Nx = N and the whole reduction runs unblocked.
               Nx = N; Iws = 1;if(Nb>1&& Nb<N){Nx=Math.Max(Nb,GenericLapackRoutines<A>.Ilaenv(3,     "DSYTRD", (ManagedLapack.ToLapackChar(Uplo)).ToString(),N,-1,-1, -1));if(Nx<N){Ldwork =N;Iws = Ldwork * Nb;if(Lwork<Iws){ Nb=Math.Max(Lwork / Ldwork, 1);Nbmin = GenericLapackRoutines<A>.Ilaenv(2,     "DSYTRD", (ManagedLapack.ToLapackChar(Uplo)).ToString(),N,-1,-1, -1);if(Nb<Nbmin)Nx= N;}}else{ Nx=N;}}else Nb = 1;if(Upper){// Reduce the upper triangle of a.
                  // columns 1:kk are handled by the unblocked method.
                  Kk = N - ((N - Nx + Nb - 1) / Nb) * Nb;
                  for(I = N - Nb; I >= Kk; I -= Nb){
               // Reduce columns i:i+nb-1 to tridiagonal form and form the matrix W which is needed to update the unreduced part of the matrix
               GenericLapackRoutines<A>.DLATRD(Uplo,I + Nb, Nb, Matrix, E, Tau, Work.AsArray2DFrom(0, Ldwork));
               // update the unreduced submatrix a(1:i+ib-1,1:i+ib-1), using an update of the form:  a := a - v*w**T - w*v**T
               CoreImplementations<A>.Blas.SymmetricRankUpdate(Uplo,TransposeOperation.None,I,Nb,          Operations<A>.Negate.Invoke(Operations<A>.One), Matrix.From(0,I), Work.AsArray2DFrom(0,Ldwork), Operations<A>.One,Matrix);
                        // The blocked step leaves the off-diagonal positions holding reflector
                        // data, so the superdiagonal is restored from E and the diagonal is copied
                        // into D.
                        for(J = I; J < I + Nb; J++){Matrix[J - 1,J] = E[J - 1];D[J] = Matrix[J,J];}}
               // Use unblocked code to reduce the last or only block
               GenericLapackRoutines<A>.V(Uplo, Kk,Matrix, D, E, Tau, out Iinfo);}else{// Reduce the lower triangle of A.
                  for(I = 0; I <= N - Nx - 1; I += Nb){
               // Reduce columns i:i+nb-1 to tridiagonal form and form the matrix W which is needed to update the unreduced part of the matrix
               GenericLapackRoutines<A>.DLATRD(Uplo,N - I,Nb, Matrix.From(I,I), E.From(I), Tau.From(I), Work.AsArray2DFrom(0,Ldwork));
                              // update the unreduced submatrix a(i+ib:n,i+ib:n), using an update of the form:  a := a - v*w**T - w*v**T
               CoreImplementations<A>.Blas.SymmetricRankUpdate(Uplo,TransposeOperation.None,N-I-Nb, Nb,          Operations<A>.Negate.Invoke(Operations<A>.One), Matrix.From(I+Nb,I), Work.AsArray2DFrom(Nb,Ldwork),    Operations<A>.One, Matrix.From(I+Nb,I+Nb));
                        // Same restoration as in the upper case, using the subdiagonal for the
                        // lower triangle.
                        for(J = I; J < I + Nb; J++){Matrix[J + 1,J] = E[J];D[J] = Matrix[J,J];}}
               // Use unblocked code to reduce the last or only block
               GenericLapackRoutines<A>.V(Uplo, N-I,Matrix.From(I,I),D.From(I), E.From(I),Tau.From(I), out Iinfo);}
         Work[0]=Operations<A>.FromInt32.Invoke(Lwkopt);}}
                /// <summary>
                /// Computes all eigenvalues, and with Jobz 'V' also the eigenvectors, of a
                /// symmetric matrix by divide and conquer. Minimum workspace is 2N+1 (with IWork 1)
                /// for eigenvalues only, or 6N+2N^2+1 (with IWork 5N+3) for vectors; for example
                /// N=10 needs 261 and 53.
                /// </summary>
                public static void Syevd(Char Jobz,MatrixTriangle Uplo,Int32 N,Array2D<A> Matrix,Array1D<A> Wk,Array1D<A> Work,Int32 Lwork,Array1D<Int32> IWork,Int32 Liwork, out Int32 Info){bool Wantz=false;bool Lquery=false;bool Lower=false;Int32 Lopt=0;Int32 Lwmin=0;Int32 Liopt=0;Int32 Liwmin=0;Int32 Iscale=0;Int32 Iinfo=0;
   Int32 Inde=0;Int32 Indtau=0;Int32 Indwrk=0;Int32 Llwork=0;Int32 Indwk2=0;Int32 Llwrk2=0;A SafMin=Operations<A>.Zero;A Eps=Operations<A>.Zero;A SmLnm=Operations<A>.Zero;A BgNrm=Operations<A>.Zero;A Anrm=Operations<A>.Zero;A RMax=Operations<A>.Zero;A RMin=Operations<A>.Zero;A Sigma=Operations<A>.Zero;Int32 LDA=Matrix.LeadingDimension;Wantz=((Jobz=='V'));Lower=(Uplo==MatrixTriangle.Lower); Lquery = (Lwork == -1 || Liwork == -1);Info = 0; if (!(Wantz || (Jobz=='N'))) Info=-1; else if (!(Lower || Uplo==MatrixTriangle.Upper)) Info=-2;else if (N<0) Info=-3; else  if (LDA<Math.Max(1,N)) Info=-5;if (Info==0){if (N<=1){ Liwmin = 1;Lwmin = 1;Lopt = Lwmin;Liopt = Liwmin;}else{if (Wantz){ Liwmin =5* N+3;Lwmin=6*N+2* (int)Elementary.Pow(N,2)+1;}else  { Liwmin = 1; Lwmin = 2*N+1;}Lopt = Math.Max(Lwmin,2*N+N*GenericLapackRoutines<A>.Ilaenv(1,     "DSYTRD", (ManagedLapack.ToLapackChar(Uplo)).ToString(), N, -1 , -1 ,-1));Liopt = Liwmin;}Work[0] = Operations<A>.FromInt32.Invoke(( Lopt ));IWork[0] = Liopt;if (Lwork < Lwmin && !(Lquery)) Info = -8;else if (Liwork < Liwmin && !(Lquery)) Info = -10;}if (Info!=0){CoreImplementations<A>.Blas.XERBLA("DSYEVD",-Info);return;}else if (Lquery)return;else{// Quick return if possible
         if(N==0)return;
      // A 1x1 matrix is its own eigenvalue, and its eigenvector is simply one.
      if(N==1){ Wk[0]=Matrix[0,0];if(Wantz)Matrix[0,0] = Operations<A>.One;return;}
      //  get machine constants.
      SafMin = GenericLapackRoutines<A>.DLAMCH('S');Eps = GenericLapackRoutines<A>.DLAMCH('P');// Scale matrix to allowable range, if necessary.
            // The limits RMin = sqrt(SafMin/Eps) and RMax = 1/RMin keep the largest element in a
            // range where the reduction neither underflows nor overflows; Sigma scales it into
            // that range.
            SmLnm = (Operations<A>.Divide.Invoke(SafMin,Eps));
      BgNrm = (Operations<A>.Divide.Invoke(Operations<A>.One,SmLnm));RMin = (Operations<A>.Sqrt(SmLnm));RMax = (Operations<A>.Sqrt(BgNrm));Anrm =GenericLapackRoutines<A>.DLANSY(MatrixNorm.Maximum, Uplo, N,    Matrix, Work);Iscale = 0;if(Operations<A>.GreaterThan.Invoke(Anrm,Operations<A>.Zero)  && Operations<A>.LessThan.Invoke(Anrm,RMin)){Iscale = 1;Sigma = (Operations<A>.Divide.Invoke(RMin,Anrm));}else if(Operations<A>.GreaterThan.Invoke(Anrm,RMax)){ Iscale = 1;   Sigma = (Operations<A>.Divide.Invoke(RMax,Anrm)); }if(Iscale==1){ GenericLapackRoutines<A>.O(ManagedLapack.ToLapackChar(Uplo), 0,0, Operations<A>.One,Sigma, N, N, Matrix, out Info);}// Call DSYTRD to reduce symmetric matrix to tridiagonal form
         // Work is laid out as E (N elements), Tau (N), then either the workspace of the reduction
         // or an N-by-N eigenvector matrix followed by the remaining space at Indwk2.
         Inde = 0;
         Indtau = Inde + N;
         Indwrk = Indtau + N;
         Llwork = Lwork - Indwrk;
         Indwk2 = Indwrk + N * N;
         Llwrk2 = Lwork - Indwk2;


         // The eigenvalues end up in Wk because they start as the diagonal D of the tridiagonal
         // matrix.
         GenericLapackRoutines<A>.Z(Uplo, N, Matrix, Wk, Work.From(Inde), Work.From(Indtau), Work.From(Indwrk), Llwork, out Iinfo);
      // For eigenvalues only, call DSTERF.  For eigenvectors, first call DSTEDC to compute the eigenvalues and eigenvectors of the tridiagonal matrix, then call DORMTR to back
      //  transform eigenvectors of matrix to eigenvectors of original symmetric matrix.
      if(!(Wantz))GenericLapackRoutines<A>.DSTERF(N, Wk, Work.From(Inde), out Info);else{ GenericLapackRoutines<A>.DSTEDC( 'I', N, Wk, Work.From(Inde),    Work.AsArray2DFrom(Indwrk, N), Work.From(Indwk2), Llwrk2, IWork, Liwork, out Info);GenericLapackRoutines<A>.DORMTR(MatrixOperationSide.Left,Uplo,TransposeOperation.None, N,N,Matrix, Work.From(Indtau),    Work.AsArray2DFrom(Indwrk, N),Work.From(Indwk2), Llwrk2, out Iinfo);GenericLapackRoutines<A>.V(MatrixTriangle.Both,N,N,Work.AsArray2DFrom(Indwrk, N),Matrix);}// If matrix was scaled, then rescale eigenvalues appropriately.
      // The eigenvalues are divided by Sigma to undo the scaling; eigenvectors are unchanged by
      // scaling.
      if(Iscale==1)CoreImplementations<A>.Blas.MultiplyInPlace(N,Operations<A>.Divide.Invoke(Operations<A>.One,Sigma),Wk);Work[0] = Operations<A>.FromInt32.Invoke(Lopt);IWork[0] = Liopt;}}
}
}
