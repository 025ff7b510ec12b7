/*
 * Eigenvalue decompositions for complex Hermitian and general square matrices, plus an abstract
 * Decomposition base and a symmetric indefinite base derived from it. Factors are computed lazily.
 * Decompose returns at once once Done is set; otherwise it works in the base matrix itself when
 * Overwrite is true, or in a clone, records singularity through SetSingular and sets Done. Solvers
 * check their arguments, decompose, reject singular matrices and then apply the stored factors to
 * the right hand side. Factors lists are built once and cached, and the base Multiply methods
 * apply them last to first.
 */
#region Using directives

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Extreme.Mathematics.LinearAlgebra.Complex;

#endregion
namespace Extreme.Mathematics.LinearAlgebra {
 /// <summary>
 /// Factors a Hermitian matrix as V diag(lambda) V^H, with the eigenvectors as the columns of V;
 /// the eigenvalues are real.
 /// </summary>
 public class HermitianEigenvalueDecomposition : ComplexEigenvalueDecomposition {
  /// <summary>
  /// Cached Factors list, built on first read and reused after that.
  /// </summary>
  ReadOnlyCollection<ComplexMatrix> readOnlyCollection;
  public HermitianEigenvalueDecomposition(Complex.ComplexHermitianMatrix matrix, bool overwrite) : base (matrix, overwrite) {
   if (Object.ReferenceEquals(matrix, null))
    throw new ArgumentNullException("matrix");
  }
  public override void Decompose() {

   #region Preconditions
   // Nothing to do, if we've already decomposed:
   if (Done)
    return;
   #endregion

   #region Local variables and preparations
   // A workspace where we can do our operations:
   Complex.ComplexHermitianMatrix workspace = BaseMatrix as Complex.ComplexHermitianMatrix;
   // Overwrite decides whether the decomposition may change the base matrix; when it is false, a
   // clone takes the changes instead.
   if (Overwrite)
    workspace = (Complex.ComplexHermitianMatrix)BaseMatrix;
   else
    workspace = (Complex.ComplexHermitianMatrix)BaseMatrix.Clone();

   int dimension = workspace.RowCount;
   // The eigenvector matrix is described by the workspace's storage array, offset and leading
   // dimension in column-major order, which is the storage passed to the decomposition call below.
   Complex.ComplexDenseMatrix eigenVectors = 
    ComplexMatrix.Create(dimension, dimension,
     workspace.Storage.Values, workspace.Storage.Offset, workspace.Storage.LeadingDimension, MatrixElementOrder.ColumnMajor);
   DenseVector eigenValues = Vector.Create(dimension);

   #endregion

   #region BL level implementation
   int returnInfo;

   // The 'V' argument asks for eigenvectors as well as eigenvalues, following the LAPACK
   // convention.
   CoreImplementations.Decompositions.HermitianEigenvalueDecompose('V', workspace.TriangleMode, dimension, 
    workspace.Storage, eigenValues.StorageArray, 
    out returnInfo);
   #endregion

   // Only an exact zero eigenvalue marks the matrix singular; a tiny nonzero one does not.
   if (eigenValues.AbsoluteMin() == 0)
    SetSingular();

   Eigenvectors = eigenVectors;
   // The eigenvalues of a Hermitian matrix are real, so they are wrapped with no imaginary part.
   Eigenvalues = new Complex.ComposedComplexVector(eigenValues, null);
   Done = true;
  }

  public override DoubleComplex GetDeterminant() {
   Decompose();
   // The determinant is the product of the eigenvalues; for example, eigenvalues 2, -3 and 0.5
   // give -3.
   return ComplexVector.Product(Eigenvalues);
  }

  public override ComplexMatrix GetInverse(bool overwrite) {
   Decompose();
   if (IsSingular())
    throw new MatrixSingularException();
   // Easiest solution:
   Vector values = Eigenvalues.GetRealPart();
   ComplexMatrix vectors = Eigenvectors;
   Complex.ComplexHermitianMatrix inv = ComplexMatrix.CreateHermitian(values.Length);
   // Builds the inverse as the sum of (1/lambda_i) v_i v_i^H; with eigenvalues 2 and 4, the two
   // outer products are weighted 0.5 and 0.25.
   for (int i = 0; i < values.Length; i++)
    inv.AddOuterProduct(1 / values[i], vectors.GetColumn(i));
   return inv;

  }
  /// <summary>
  /// Example: eigenvalues 4, -0.5 and 1 give 4 / 0.5 = 8.
  /// </summary>
  public override double EstimateConditionNumber() {
   Decompose();
   Vector realValues = Eigenvalues.GetRealPart();
   // For magnitudes this is the ratio of extreme eigenvalues. The largest and smallest absolute
   // values are used, so the signs of the eigenvalues do not matter.
   return realValues.AbsoluteMax() / realValues.AbsoluteMin();
  }
  public override int Rank(double tolerance) {
   int rank = 0;
   Vector e = Eigenvalues.GetRealPart();
   // Counts the eigenvalues whose magnitude exceeds the tolerance; with tolerance 1e-10, the
   // eigenvalues 3, -1e-12 and 0.5 give a rank of 2.
   for (int i = 0; i < e.Length; i++)
    if (Math.Abs(e[i]) > tolerance)
     rank++;
   return rank;
  }

  /// <summary>
  /// Solves the system A X = B, where A is the current matrix and X and B are matrices.
  /// </summary>
  /// <param name="rightHandSide">The right hand side of the system.</param>
  /// <param name="overwrite"><c>true</c> if the <paramref name="rightHandSide"/> may be
  /// overwritten with the solution; otherwise <c>false</c>.</param>
  /// <returns>The solution of the linear system.</returns>
  /// <exception cref="MatrixSingularException">
  /// There is no solution for singular matrices, as well as for matrices
  /// that are close to being singular.
  /// </exception>
  public override Complex.ComplexDenseMatrix Solve(Complex.ComplexDenseMatrix rightHandSide, bool overwrite) {
   #region Preconditions
   // The arguments are checked before Decompose, so invalid input fails without paying for a
   // decomposition.
   if (Object.ReferenceEquals(rightHandSide, null))
    throw new ArgumentNullException("rightHandSide");
   if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
    throw new MatrixNotSquareException();
   if (BaseMatrix.RowCount != rightHandSide.RowCount)
    throw ThrowHelper.RowCountMismatch("rightHandSide");
   #endregion

   Decompose();
   if (IsSingular())
    throw new MatrixSingularException();
   // Clone only if we don't want to overwrite:
   if (!overwrite)
    rightHandSide = rightHandSide.ToDenseMatrix();

   ComplexVector values = Eigenvalues;
   ComplexMatrix vectors = Eigenvectors;
   // The solve applies the eigenvector transform, divides by the eigenvalues, then applies the
   // reverse transform, so x = V * diag(1/lambda) * V^H * b. The order of the three steps matters.
   rightHandSide.PreMultiply(vectors.ConjugateTranspose());
   // Scale rows:
   rightHandSide.UnscaleRows(values);
   rightHandSide.PreMultiply(vectors);
   return rightHandSide;
  }
  public override Complex.ComplexDenseVector Solve(Complex.ComplexDenseVector rightHandSide, bool overwrite) {
   #region Preconditions
   if (Object.ReferenceEquals(rightHandSide, null))
    throw new ArgumentNullException("rightHandSide");
   if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
    throw new MatrixNotSquareException();
   if (BaseMatrix.RowCount != rightHandSide.Length)
    throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
   #endregion

   Decompose();
   if (IsSingular())
    throw new MatrixSingularException();
   // Clone the right hand side if we don't want to overwrite:
   if (!overwrite)
    rightHandSide = rightHandSide.ToDenseVector();
   ComplexVector values = Eigenvalues;
   ComplexMatrix vectors = Eigenvectors;
   (vectors.ConjugateTranspose() * rightHandSide).CopyTo(rightHandSide);
   // Between the two transforms, each coordinate is divided by its eigenvalue; with V equal to the
   // identity and eigenvalues 2 and 4, b = (2, 8) becomes (1, 2). The products are copied back so
   // the result stays in rightHandSide's storage.
   rightHandSide.ElementwiseDivideInPlace(values);
   (vectors * rightHandSide).CopyTo(rightHandSide);
   return rightHandSide;
  }
  public override Complex.ComplexDenseMatrix SolveTranspose(Complex.ComplexDenseMatrix rightHandSide, bool overwrite) {
   if (Object.ReferenceEquals(rightHandSide, null))
    throw new ArgumentNullException("rightHandSide");
   Decompose();
   if (IsSingular())
    throw new MatrixSingularException();
   if (!overwrite)
    rightHandSide = rightHandSide.ToDenseMatrix();
   // The transpose of V diag(lambda) V^H with real lambda is conj(V) diag(lambda) V^T. So this
   // applies V^T, divides by the eigenvalues, and then applies conj(V), written as the transposed
   // conjugate transpose.
   rightHandSide.PreMultiply(Eigenvectors.Transpose());
   rightHandSide.UnscaleRows(Eigenvalues);
   rightHandSide.PreMultiply(Eigenvectors.ConjugateTranspose().Transpose());
   return rightHandSide;
  }

  public override Complex.ComplexDenseVector SolveTranspose(Complex.ComplexDenseVector rightHandSide, bool overwrite) {
   if (Object.ReferenceEquals(rightHandSide, null))
    throw new ArgumentNullException("rightHandSide");
   Decompose();
   if (IsSingular())
    throw new MatrixSingularException();
   if (!overwrite)
    rightHandSide = rightHandSide.ToDenseVector();
   (Eigenvectors.Transpose() * rightHandSide).CopyTo(rightHandSide);
   rightHandSide.ElementwiseDivideInPlace(Eigenvalues);
   (Eigenvectors.ConjugateTranspose().Transpose() * rightHandSide).CopyTo(rightHandSide);
   return rightHandSide;
  }

  /// <summary>
  /// Returns V, diag(lambda) and V^H in that order, so their product reproduces the matrix.
  /// </summary>
  public override ReadOnlyCollection<ComplexMatrix> Factors {
   get {
    Decompose();
    if (Object.ReferenceEquals(readOnlyCollection, null)) {
     Complex.ComplexMatrix[] factorArray = new Complex.ComplexMatrix[] {
      Eigenvectors,
      ComplexMatrix.CreateDiagonal(Eigenvalues),
      Eigenvectors.ConjugateTranspose()
     };
     readOnlyCollection = new ReadOnlyCollection<ComplexMatrix>(factorArray);
    }
    return readOnlyCollection;
   }
  }
 }
 /// <summary>
 /// Handles general square complex matrices, whose eigenvalues and eigenvectors may be complex.
 /// </summary>
 public class NonHermitianEigenvalueDecomposition : ComplexEigenvalueDecomposition {
  private Complex.ComplexDenseMatrix denseMatrix;
  public NonHermitianEigenvalueDecomposition(Complex.ComplexDenseMatrix matrix, bool overwrite) : base(matrix, overwrite) {
   if (Object.ReferenceEquals(matrix, null))
    throw new ArgumentNullException("matrix");
   // Squareness is required because the eigenvalue routine works on a dimension-by-dimension
   // matrix.
   if (matrix.RowCount != matrix.ColumnCount)
    throw new MatrixNotSquareException("matrix");
   denseMatrix = matrix;
  }

  public override void Decompose() {
   #region Precondition checks
   // Check whether we already have decomposed:
   if (Done)
    return;
   #endregion

   #region Local variables and preparations
   // A workspace where we can do our operations:
   Complex.ComplexDenseMatrix workspace;
   if (Overwrite)
    workspace = (Complex.ComplexDenseMatrix)BaseMatrix;
   else
    workspace = (Complex.ComplexDenseMatrix)BaseMatrix.Clone();

   int dimension = workspace.RowCount;
   Complex.ComplexDenseMatrix eigenVectors = ComplexMatrix.Create(dimension, dimension);
   Complex.ComplexDenseVector eigenValues = ComplexVector.Create(dimension);
   // Doing the actual work on BL level:
   int returnInfo;
   // Under the LAPACK convention, 'N' skips the left eigenvectors and 'V' computes the right ones,
   // which are written into eigenVectors.
   CoreImplementations.Decompositions.EigenvalueDecompose('N', 'V', dimension, 
    workspace.Storage, eigenValues.Storage.AsArray1D(), 
    eigenVectors.Storage, eigenVectors.Storage, out returnInfo);
   if (eigenValues.AbsoluteMin() == 0)
    SetSingular();

   Eigenvectors = eigenVectors;
   Eigenvalues = eigenValues;
   Done = true;
   #endregion
  }
 }
 /// <summary>
 /// Shared state for lazy decompositions: the base matrix, the overwrite choice, and flags that
 /// record whether the factors exist and whether the matrix was found singular.
 /// </summary>
 public abstract class Decomposition : LinearOperator {
  private Matrix matrix;
  private bool overwrite;
  private bool done;
  private bool singular;

  #region Properties
  public Matrix BaseMatrix
  {
   get { return matrix; }
  }
  public sealed override int RowCount
  {
   get { return matrix.RowCount; }
  }
  public sealed override int ColumnCount
  {
   get { return matrix.ColumnCount; }
  }
  public bool Overwrite 
  {
   get { return overwrite; }
   // Changing Overwrite after decomposing could not affect factors that were already computed, so
   // the change is rejected once Done is set.
   set { if (done) ThrowHelper.ThrowInvalidOperation();  overwrite = value; }
  }
  public abstract ReadOnlyCollection<Matrix> Factors { get; }

  protected bool Done
  {
   get { return done; }
   set { done = value; }
  }
  #endregion

  public abstract void Decompose();
  protected Decomposition(Matrix matrix, bool overwrite) {
   this.overwrite = overwrite;
   this.matrix = matrix;
  }
  #region Additional methods
  /// <summary>
  /// Derived classes call this during Decompose; nothing here clears the flag afterwards.
  /// </summary>
  protected void SetSingular() {
   singular = true;
  }
  public override Vector Multiply(Vector vector) {
   ReadOnlyCollection<Matrix> factors = Factors;
   // Factors are applied last to first, so for F0, F1 and F2 the result is F0(F1(F2 x)).
   for (int i = factors.Count - 1; i >= 0; i--)
    vector = factors[i].Multiply(vector);
   return vector;
  }
  public override Vector MultiplyTranspose(Vector vector) {
   // Transposing reverses a product, (F0 F1 F2)^T x = F2^T(F1^T(F0^T x)), so the factors are
   // applied first to last.
   foreach (Matrix factor in Factors)
    vector = factor.MultiplyTranspose(vector);
   return vector;
  }
  public override Matrix Multiply(Matrix matrix) {
   ReadOnlyCollection<Matrix> factors = Factors;
   // Multiply factors in backwards order:
   for (int i = factors.Count - 1; i >= 0; i--)
    matrix = factors[i].Multiply(matrix);
   return matrix;
  }
  public override Matrix MultiplyTranspose(Matrix matrix) {
   foreach (Matrix factor in Factors)
    matrix = factor.MultiplyTranspose(matrix);
   return matrix;
  }

  public override bool IsSingular() {
   // Decompose runs first because the singular flag is set only while decomposing.
   Decompose();
   return singular;
  }
  #endregion
 }
 /// <summary>
 /// An abstract base class for all symmetric indefinite matrix decompositions.
 /// </summary>
 public abstract class SymmetricIndefiniteDecomposition : Decomposition {
  /// <summary>
  /// Set by derived classes through the protected setters; the public getters decompose before
  /// returning them.
  /// </summary>
  private Matrix lowerTriangular;
  private Matrix upperTriangular;
  private ReadOnlyCollection<Matrix> factorCollection;


  /// <summary>
  /// Gets the upper triangular factor.
  /// </summary>
  /// <value>The upper triangular factor of the symmetric indefinite decomposition.</value>
  public Matrix UpperTriangularFactor
  {
   get
   {
    Decompose();
    return upperTriangular;

   }
   protected set
   {
    upperTriangular = value;
   }
  }

  public Matrix LowerTriangularFactor
  {
   get
   {
    Decompose();
    return lowerTriangular;
   }
   protected set
   {
    lowerTriangular = value;
   }
  }

  /// <summary>
  /// A symmetric matrix equals its transpose, so the transposed solve is the plain solve.
  /// </summary>
  public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite) {
   return Solve(rightHandSide, overwrite);
  }

  public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite) {
   return Solve(rightHandSide, overwrite);
  }

  public override int Rank(double tolerance) {
   Decompose();
   // A negative tolerance is replaced by machine epsilon times the larger dimension times the
   // one-norm; for a 3 by 3 matrix with one-norm 10, that is about 6.7e-15.
   if (tolerance < 0)
    tolerance = 2.220446049250313e-16 * Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount) * BaseMatrix.OneNorm();
   // Counts the entries on the lower factor's diagonal whose magnitude exceeds the tolerance.
   Vector eigenvalues = LowerTriangularFactor.GetDiagonal();
   int rank = 0;
   for (int i = 0; i < eigenvalues.Length; i++)
    if (Math.Abs(eigenvalues[i]) > tolerance)
     rank++;
   return rank;
  }
  protected SymmetricIndefiniteDecomposition(Matrix matrix, bool overwrite) : base(matrix, overwrite) {
  }

  public override ReadOnlyCollection<Matrix> Factors
  {
   get
   {
    Decompose();
    if (Object.ReferenceEquals(factorCollection, null)) {
     // Cached as L and L^T, so multiplying through Factors computes L(L^T x).
     Matrix[] factorArray = new Matrix[] { LowerTriangularFactor, LowerTriangularFactor.Transpose() };
     factorCollection = new ReadOnlyCollection<Matrix>(factorArray);
    }
    return factorCollection;
   }
  }
 }
}
