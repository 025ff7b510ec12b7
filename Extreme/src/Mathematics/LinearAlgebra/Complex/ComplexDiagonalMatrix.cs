#region Using directives
using System;
using Extreme;
using Extreme.Collections;
using System.Security.Permissions;
using System.Runtime.Serialization;
#endregion
namespace Extreme.Mathematics.LinearAlgebra.Complex {
 /// <summary>
 /// Represents a diagonal matrix.
 /// </summary>
 /// <remarks>
 /// <para>A diagonal matrix has only the elements on the diagonal different from
 /// zero, e.g.:
 /// <code>
 /// [ 2 0 0 ]
 /// [ 0 5 0 ]
 /// [ 0 0 8 ]
 /// </code>
 /// Using this class, it is possible to create diagonal matrices with any
 /// arbitrary offset from the main diagonal. For example, the following matrix
 /// can be created as a diagonal matrix with offset -1:
 /// <code>
 /// [ 0 0 0 0 0 ]
 /// [ 1 0 0 0 0 ]
 /// [ 0 3 0 0 0 ]
 /// [ 0 0 7 0 0 ]
 /// [ 0 0 0 9 0 ]
 /// </code>
 /// </para>
 /// <para>
 /// To create a diagonal matrix, use the <b>CreateDiagonal</b> method on the matrix
 /// on which the diagonal matrix should operate. For example, the matrix above
 /// can be created as shown below:
 /// </para>
 /// <code>
 /// Matrix diagonalMatrix = Matrix.CreateDiagonal(5, 5.0, -1);
 /// </code>
 /// </remarks>
 [Serializable]
 public class ComplexDiagonalMatrix : ComplexMatrix, ISerializable {
  #region Private fields

  private ComplexVector diagonal;
  private int index;
  #endregion
  #region Constructors

  /// <summary>Creates a new instance of the <b>DiagonalMatrix</b> class.</summary>
  /// <param name="rowCount">Number of rows and columns in the matrix.
  /// The matrix is square.</param>
  /// <remarks>
  /// Use the corresponding <see cref="ComplexMatrix.CreateDiagonal(int)"/> method instead.
  /// </remarks>
  [Obsolete
   ("Use the corresponding ComplexMatrix.CreateDiagonal() method instead.")]
  public ComplexDiagonalMatrix(int rowCount)
   : base(rowCount, rowCount) {
   diagonal = ComplexVector.Create(rowCount);
  }

  /// <summary>Creates a new instance of the <b>DiagonalMatrix</b> class.</summary>
  /// <param name="values">An array containing the values for the diagonal of the 
  /// matrix to be created.</param>
  /// <remarks>Use the corresponding <see cref="ComplexMatrix.CreateDiagonal(ComplexDenseVector)"/> method instead.</remarks>
  [Obsolete("Use the corresponding ComplexMatrix.CreateDiagonal() method instead.")]
  public ComplexDiagonalMatrix(DoubleComplex[] values)
   : base(Vector.GetLength(values), Vector.GetLength(values)) {
   if (Object.ReferenceEquals(values, null))
    throw new ArgumentNullException("values");

   this.diagonal = ComplexVector.Create(values);
  }

  /// <summary>Creates a new instance of the <b>DiagonalMatrix</b> class.</summary>
  /// <param name="values">An array containing the values for the diagonal of the 
  /// matrix to be created.</param>
  public ComplexDiagonalMatrix(ComplexVector values)
   : base(ComplexVector.GetLength(values), ComplexVector.GetLength(values)) {
   if (Object.ReferenceEquals(values, null))
    throw new ArgumentNullException("values");

   this.diagonal = values;
  }

  /// <summary>Creates a new instance of the <b>DiagonalMatrix</b> class.</summary>
  /// <param name="values">An array containing the values for the diagonal of the 
  /// matrix to be created.</param>
  public ComplexDiagonalMatrix(int rowCount, int columnCount, ComplexVector values) : base(rowCount, columnCount) {
   this.diagonal = values;
  }

  private ComplexDiagonalMatrix(SerializationInfo info, StreamingContext context) : base(info, context) {
   diagonal = ComplexVector.Create((DoubleComplex[])info.GetValue("values", typeof(DoubleComplex[])));
  }
  #endregion
  #region Static methods

  /// <summary>
  /// Creates a new instance of the <see cref="ComplexDiagonalMatrix"/> class that
  /// represents an identity matrix.
  /// </summary>
  /// <param name="dimension">The dimension of the identity diagonal matrix.
  /// Determines the number of rows and columns of the created matrix.</param>
  /// <returns>An identity diagonal matrix with dimension <paramref name="dimension"/>.</returns>
  public static ComplexDiagonalMatrix CreateIdentity(int dimension) {
   return new ComplexDiagonalMatrix((ComplexVector)ComplexVector.CreateConstant(dimension, DoubleComplex.One));
  }
  #endregion

  #region Public methods

  /// <summary>
  /// Gets the diagonal number represented by the matrix.
  /// </summary>
  /// <value>An integer that indicates the diagonal that is represented by the
  /// instance.</value>
  /// <remarks>
  /// <para>Use the diagonal number to retrieve the diagonal that this matrix
  /// represents. Numbers below zero indicate diagonals below the main diagonal.
  /// The diagonals are numbered from upper left to lower right. The table below
  /// shows a few examples:
  /// </para>
  /// <list type="table">
  ///  <listheader>
  ///   <term>Diagonal number</term>
  ///   <description>
  ///    Diagonal
  ///   </description>
  ///  </listheader>
  ///  <item>
  ///   <term>0</term>
  ///   <description>The main diagonal</description>
  ///  </item>
  ///  <item>
  ///   <term>-1</term>
  ///   <description>The diagonal that is one step below the main diagonal.</description>
  ///  </item>
  ///  <item>
  ///   <term>1</term>
  ///   <description>The diagonal one step to the right of the main diagonal.</description>
  ///  </item>
  ///  <item>
  ///   <term>4</term>
  ///   <description>The diagonal four steps to the right of the main diagonal.</description>
  ///  </item>
  /// </list>
  /// <para>
  /// The table below shows which matrix element values can be changed if you
  /// call the <see cref="SetValue"/> method:
  /// </para>
  /// <code>
  /// [ m m 0 0 0 ]
  /// [ 0 m m 0 0 ]
  /// [ 0 0 m m 0 ]
  /// [ 0 0 0 m m ]
  /// </code>
  /// <para>
  /// In this case, <b>DiagonalNumber</b> is 2, and m are the matrix elements
  /// whose values can be changed. All other elements are zero and read-only.
  /// </para>
  /// </remarks>
  public int DiagonalIndex {
   get { return index; }
  }

  /// <summary>
  /// Gets the value of the element at the specified location.
  /// </summary>
  /// <param name="row">The row of the element.</param>
  /// <param name="column">The column of the element.</param>
  /// <value>The value of the element at row <paramref name="row"/> and column
  /// <paramref name="column"/>.</value>
  public override DoubleComplex GetValue(int row, int column) {
   // Only elements with column - row equal to the diagonal index are stored; every other element
   // reads as zero. For index 2 in a 4x5 matrix, element (1,3) maps to diagonal slot 1.
   if (row + index != column)
    return 0;
   if (index >= 0)
    return diagonal.GetValue(column - index);
   else
    return diagonal.GetValue(row + index);
  }

  /// <overloads>
  /// <summary>
  /// Sets the value of the element at the specified location in the matrix or
  /// one of its diagonals.
  /// </summary>
  /// </overloads>
  /// <summary>
  /// Sets the value of the element with the specified indices in this matrix.
  /// </summary>
  /// <param name="value">The new value of the element.</param>
  /// <param name="row">The row of the element.</param>
  /// <param name="column">The column of the element.</param>
  /// <exception cref="ComponentReadOnlyException">
  /// The element with the specified indices cannot be changed.
  /// </exception>
  public override void SetValue(DoubleComplex value, int row, int column) {
   // Writes off the stored diagonal are rejected rather than ignored, so a caller can never
   // believe it set a structural zero.
   if (row + index != column)
    throw new ComponentReadOnlyException();
   if (index >= 0)
    diagonal.SetValue(value, column - index);
   else
    diagonal.SetValue(value, row + index);
  }

  public override ComplexDenseVector AddProductToVector(DoubleComplex alpha, ComplexVector vector, TransposeOperation trans,
   DoubleComplex beta, ComplexDenseVector resultVector) {
   CheckProductDimensions(vector, trans, resultVector);
   if (ReferenceEquals(resultVector, null))
    resultVector = ComplexVector.Create(trans.IsTransposed() ? ColumnCount : RowCount);

   // Beta is applied first so that the result is beta*y before alpha*A*x is added; beta == 0
   // clears the vector instead of scaling, so values such as NaN already in it do not carry
   // through.
   if (beta == 0)
    resultVector.SetValue(DoubleComplex.Zero);
   else if (beta != 1)
    resultVector.Multiply(beta);
   // With alpha zero the product contributes nothing, so the scaled result is returned without
   // reading the input vector.
   if (alpha == 0)
    return resultVector;
   // Only the main diagonal reduces to an elementwise product, y[i] += alpha*d[i]*x[i]; any offset
   // shifts indices between x and y, so the general base routine handles that case.
   if (index == 0 && (trans & TransposeOperation.Conjugate) == 0) {
    for (int i = 0; i < diagonal.Length; i++)
     resultVector.SetValue(resultVector[i] + alpha * diagonal[i] * vector[i], i);
    return resultVector;
   } else {

    // Vector arithmetics not sufficient here:
    return base.AddProductToVector(alpha, vector, trans, DoubleComplex.One, resultVector);
   }
  }

  public static ComplexMatrix operator *(ComplexDiagonalMatrix diagonalMatrix, ComplexMatrix matrix) {
   if (Object.ReferenceEquals(diagonalMatrix, null))
    throw new ArgumentNullException("diagonalMatrix");
   if (Object.ReferenceEquals(matrix, null))
    throw new ArgumentNullException("matrix");
   // The clone shares storage with the argument until CloneData runs, and scaling rows in place
   // would otherwise change the caller's matrix.
   ComplexMatrix resultMatrix = matrix.Clone();
   // Take clone over, since we may modify it:
   resultMatrix.CloneData();

   // Row i of the result is row i of the operand times d[i], which equals diag(d) times the
   // matrix. The diagonal must be at least as long as the row count.
   for (int i = 0; i < matrix.RowCount; i++)
    resultMatrix.GetRow(i).Multiply(diagonalMatrix.diagonal[i]);
   return resultMatrix;

  }

  public static ComplexMatrix operator *(ComplexDenseMatrix matrix, ComplexDiagonalMatrix diagonalMatrix) {
   if (Object.ReferenceEquals(matrix, null))
    throw new ArgumentNullException("matrix");

   // Check for correctness of dimensions and operation:
   CheckProductDimensions(matrix, TransposeOperation.None, diagonalMatrix,
    TransposeOperation.None);

   ComplexMatrix resultMatrix = matrix.Clone();
   // Take clone over, since we may modify it:
   resultMatrix.CloneData();

   // Column i of the result is column i of the operand times d[i], which equals the matrix times
   // diag(d).
   for (int i = 0; i < matrix.ColumnCount; i++)
    resultMatrix.GetColumn(i).Multiply(diagonalMatrix.diagonal[i]);
   return resultMatrix;

  }
  #endregion

  #region Factorizations and solvers
  /// <summary>
  /// Decomposes the current matrix as a product of a diagonal matrix D (this matrix)
  /// and a unit matrix U.
  /// </summary>
  /// <param name="overwriteMatrix"><c>true</c> if this matrix may be overwritten
  /// by the lower triangular factor <b>L</b>; otherwise, <c>false</c>.</param>
  /// <returns>A <see cref="ComplexLUDecomposition"/> object for solving linear systems with
  /// this matrix as coefficient matrix, and for computing the matrix determinant.</returns>
  /// <remarks>
  /// <para>Since this is a diagonal matrix that is represented by an
  /// object of another class, it is not necessary to store the lower triangular factor in
  /// a new variable. Instead we set the factor matrix equal to the identity matrix,
  /// since the multiplication D * U = D, regardless of which unit matrix U is chosen.
  /// </para>
  /// <para>The only factor of this LU decomposition that is needed later on is
  /// the factor matrix. The second factor is a unit matrix, and we may safely
  /// assume that it is overwritten (which does not matter since overwriting the
  /// unit matrix is practically the same as not overwriting it). The factor
  /// matrix, however, is overwritten only if the <paramref name="overwriteMatrix"/> is set to
  /// <c>true</c>. Otherwise, we have to create a new variable with a clone of
  /// the original matrix as shown in the code below.</para>
  /// </remarks>
  public override ComplexLUDecomposition GetLUDecomposition(bool overwriteMatrix) {
   // The unit factor is RowCount x smin so that the product L*U keeps the shape of this matrix
   // even when it is not square; for a 5x3 matrix L is 5x3 with ones on its diagonal.
   int smin = Math.Min(RowCount, ColumnCount);

   ComplexMatrix lowerTriangularFactor =
    new ComplexDiagonalMatrix(
     RowCount, smin, (ComplexVector)ComplexVector.CreateConstant(smin, DoubleComplex.One));

   // With overwriteMatrix false the factor is a clone, so later changes to the decomposition do
   // not reach this instance.
   ComplexMatrix upperTriangularFactor =
    overwriteMatrix ? this : Clone();
   return ComplexLUDecomposition.Create(this, overwriteMatrix, null, lowerTriangularFactor, upperTriangularFactor, null);
  }

  /// <summary>
  /// Solves the system A x = b, where A is this matrix.
  /// </summary>
  /// <param name="rightHandSide">The right hand side of the system.</param>
  /// <param name="overwrite">true to overwrite the right hand side with the solution;
  /// otherwise, false.</param>
  /// <returns>The solution of the linear system.</returns>
  /// <remarks>
  /// If <paramref name="overwrite"/> is true, the <paramref name="rightHandSide"/> is
  /// overwritten with the solution x of the linear system.
  /// </remarks>
  /// <exception cref="MatrixSingularException">
  /// There is no solution for singular matrices, as well as for matrices
  /// that are close to being singular.
  /// </exception>
  public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide, bool overwrite) {
   if (Object.ReferenceEquals(rightHandSide, null))
    throw new ArgumentNullException("rightHandSide");
   if (RowCount != ColumnCount)
    throw new MatrixNotSquareException();
   if (RowCount != rightHandSide.Length)
    throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
   // The singularity test runs before any division, so a zero diagonal entry raises an exception
   // instead of producing infinities in the result.
   if (IsSingular())
    throw new MatrixSingularException();
   // Clone the right hand side if we don't want to overwrite:
   ComplexDenseVector resultVector = rightHandSide;
   if (!overwrite)
    resultVector = (ComplexDenseVector)rightHandSide.Clone();
   // For a diagonal system each unknown is b[i]/d[i]; for d = (2,4) and b = (6,8) the solution is
   // (3,2).
   resultVector.ElementwiseDivideInPlace(diagonal);
   return resultVector;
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
  public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide, bool overwrite) {
   if (Object.ReferenceEquals(rightHandSide, null))
    throw new ArgumentNullException("rightHandSide");
   if (RowCount != ColumnCount)
    throw new MatrixNotSquareException();
   if (RowCount != rightHandSide.RowCount)
    throw ThrowHelper.RowCountMismatch("rightHandSide");
   if (IsSingular())
    throw new MatrixSingularException();

   // Clone only if we don't want to overwrite:
   ComplexDenseMatrix resultMatrix = rightHandSide;
   if (!overwrite)
    resultMatrix = rightHandSide.ToDenseMatrix();

   // Scale rows:
   resultMatrix.UnscaleRows(diagonal);
   return resultMatrix;
  }
  /// <summary>
  /// The transpose of a square main-diagonal matrix is the matrix itself, and Solve rejects any
  /// other shape or offset as non-square or singular, so the same solve applies.
  /// </summary>
  public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix rightHandSide, bool overwrite) {
   return Solve(rightHandSide, overwrite);
  }

  public override ComplexDenseVector SolveTranspose(ComplexDenseVector rightHandSide, bool overwrite) {
   return Solve(rightHandSide, overwrite);
  }
  /// <summary>
  /// Gets the determinant of this matrix.
  /// </summary>
  /// <returns>
  /// The determinant of this matrix.
  /// </returns>
  public override DoubleComplex GetDeterminant() {
   if (RowCount != ColumnCount)
    throw new MatrixNotSquareException();
   // Any nonzero offset on a square matrix leaves at least one all-zero row, so the determinant is
   // zero without reading the values.
   if (index != 0)
    return DoubleComplex.Zero;
   return diagonal.GetProduct();
  }

  public override bool IsSingular() {
   // An offset diagonal always leaves a zero row or column, so the matrix counts as singular
   // whatever the stored values are.
   if (index != 0)
    return true;
   return (diagonal.AbsoluteMin() == 0);
  }
  /// <summary>
  /// For a diagonal matrix the exact condition number is cheap to compute, so the estimate returns
  /// the exact value.
  /// </summary>
  public override double EstimateConditionNumber() {
   return this.GetConditionNumber();
  }
  public override double GetConditionNumber() {
   // The ratio of the largest to the smallest diagonal magnitude; for magnitudes (1,4,0.5) it is
   // 8. A zero entry gives an infinite result, and an empty diagonal fails on the first read.
   double max = DoubleComplex.Abs(diagonal[0]);
   double min = max;
   for (int i = 1; i < diagonal.Length; i++) {

   // The else-if is sound because min and max start at the same value, so one element can never
   // need to update both.
   if (DoubleComplex.Abs(diagonal[i]) > max)
    max = DoubleComplex.Abs(diagonal[i]);
   else if (DoubleComplex.Abs(diagonal[i]) < min)
    min = DoubleComplex.Abs(diagonal[i]);
   }
   return max / min;
  }
  public override ComplexMatrix GetInverse(bool overwrite) {
   if (RowCount != ColumnCount)
    throw new MatrixNotSquareException();
   if (IsSingular())
    throw new MatrixSingularException();
   // Overwriting inverts the diagonal in place and returns this instance, so the caller's matrix
   // becomes its own inverse.
   if (overwrite) {
    for (int i = 0; i < RowCount; i++)
     diagonal[i] = 1.0 / diagonal[i];
    return this;
   } else {
    // A fresh array keeps the caller's diagonal unchanged when overwrite is false.
    DoubleComplex[] newDiagonal = new DoubleComplex[diagonal.Length];
    for (int i = 0; i < RowCount; i++)
     newDiagonal[i] = 1.0 / diagonal[i];
    // Must not overwrite diagonal:
    return ComplexMatrix.CreateDiagonal((ComplexVector)ComplexVector.Create(newDiagonal, true));
   }
  }

  #endregion

  #region ComponentReadOnly container access methods
  public override ComplexVector GetColumn(int column, int startRow, int endRow, int rowStride) {
   ComplexDenseVector dv = diagonal as ComplexDenseVector;
   if (Object.ReferenceEquals(dv, null))
    return base.GetColumn(column, startRow, endRow, rowStride);
    if (column < 0 || column >= ColumnCount)
     throw new ArgumentOutOfRangeException("column");
    if (startRow < 0 || startRow >= RowCount)
     throw new ArgumentOutOfRangeException("startRow");
    if (endRow < 0 || endRow >= RowCount)
     throw new ArgumentOutOfRangeException("endRow");
   // For stride 1 the length counts both endpoints. For other strides the length is the number of
   // whole steps plus one, and endRow is moved onto the last element actually reached; rows 0 to 7
   // with stride 3 give length 3 and endRow 6.
   int length;
   if (rowStride == 1)
    length = 1 + Math.Abs(endRow - startRow);
   else {
    length = Math.Abs(endRow - startRow) / rowStride;
    endRow = startRow + (length++) * rowStride;
   }
   // If the one nonzero row of this column lies outside the requested range, the slice is all
   // zeros and needs no storage.
   if (endRow < column || startRow > column)
    return new ComplexConstantVector(length, DoubleComplex.Zero);
   if (rowStride == 1)
    return
     new ComplexBandVector(length, (column - index) - startRow, (column - index) - startRow,
      dv.StorageArray, column - index, 1, true);
   else {
    // With a stride the nonzero row is part of the slice only if its distance from startRow is a
    // whole number of steps; otherwise the slice is all zeros.
    int row = (column - startRow) / rowStride;
    if (column - startRow - rowStride * row != 0)
     return new ComplexConstantVector(length, DoubleComplex.Zero);
    return
     new ComplexBandVector(length, row, row,
      dv.Storage.Values, column, 1, true);
   }
  }

  public override ComplexVector GetRow(int row, int startColumn, int endColumn, int columnStride) {
   ComplexDenseVector dv = diagonal as ComplexDenseVector;
   if (Object.ReferenceEquals(dv, null))
    return base.GetRow(row, startColumn, endColumn, columnStride);
    if (row < 0 || row >= RowCount)
     throw new ArgumentOutOfRangeException("row");
    if (startColumn < 0 || startColumn >= ColumnCount)
     throw new ArgumentOutOfRangeException("startColumn");
    if (endColumn < 0 || endColumn >= ColumnCount)
     throw new ArgumentOutOfRangeException("endColumn");
   int length;
   if (columnStride == 1)
    length = 1 + Math.Abs(endColumn - startColumn);
   else {
    length = Math.Abs(endColumn - startColumn) / columnStride;
    endColumn = startColumn + (length++) * columnStride;
   }
   // The only nonzero column in row r is r + index. If it falls outside the requested range the
   // slice is all zeros.
   if (endColumn < row + index || startColumn > row + index)
    return new ComplexConstantVector(length, DoubleComplex.Zero);
   if (columnStride == 1)
    return
     new ComplexBandVector(length, (row + index) - startColumn, (row + index) - startColumn,
      dv.Storage.Values, row + index, 1, true);
   else {
    // Like the column case, the nonzero column must be a whole number of strides from startColumn
    // to appear in the slice.
    int column = ((row + index) - startColumn) / columnStride;
    if ((row + index) - startColumn - columnStride * column != 0)
     return new ComplexConstantVector(length, DoubleComplex.Zero);
    return
     new ComplexBandVector(length, column, column,
      dv.Storage.Values, row, 1, true);
   }
  }

  #endregion

  #region IChangeTrackingE Members

  /// <summary>
  /// Creates a copy of the data that is referenced by this data object.
  /// </summary>
  /// <remarks>
  /// Use this method when a data object that shares its data with other objects needs to be
  /// modified. This method will then make a copy of the data and change the reference.
  /// </remarks>
  public override void CloneData() {
   // This gives the instance its own diagonal storage. The clone operators call it before scaling
   // so shared data is not changed.
   diagonal = (ComplexDenseVector)diagonal.Clone();
  }
  #endregion

  public override ComplexVector GetDiagonal(int index) {
   // Only the stored diagonal has data. Any other diagonal is a zero vector whose length is the
   // number of elements that diagonal has in a RowCount x ColumnCount matrix.
   if (index == this.index)
    return diagonal;
   if (index < 0)
    return
     new ComplexConstantVector(
      Math.Min(RowCount + index, ColumnCount), DoubleComplex.Zero);
   else
    return
     new ComplexConstantVector(
      Math.Min(RowCount, ColumnCount - index), DoubleComplex.Zero);
  }

  /// <summary>
  /// The array is filled in column-major positions (row + RowCount*column) whatever elementOrder is
  /// passed; for index 1 in a 3x3 matrix, element i goes to slot 3*(i+1)+i.
  /// </summary>
  public override DoubleComplex[] ToArray(MatrixElementOrder elementOrder) {
   DoubleComplex[] array = new DoubleComplex[RowCount * ColumnCount];
   if (index >= 0) {
    for (int i = 0; i < Math.Min(RowCount, ColumnCount - index); i++)
     array[RowCount * (i + index) + i] = diagonal.GetValue(i);
   } else {
    for (int i = 0; i < Math.Min(RowCount + index, ColumnCount); i++)
     array[-index + RowCount * i + i] = diagonal.GetValue(i);
   }
   return array;
  }

  /// <summary>
  /// This scales the stored diagonal in place and returns this instance rather than a new matrix.
  /// </summary>
  public override ComplexMatrix Multiply(DoubleComplex factor) {
   diagonal.Multiply(factor);
   return this;
  }

  public override ComplexMatrix Multiply(MatrixOperationSide side, TransposeOperation transposeA, TransposeOperation transposeB, ComplexMatrix matrix) {
   if (Object.ReferenceEquals(matrix, null))
    throw new ArgumentNullException("matrix");

   // Check for correctness of dimensions and operation:
   CheckProductDimensions(this, transposeA, matrix, transposeB);

   // Take clone over, since we may modify it:
   matrix = matrix.Clone();
   matrix.CloneData();

   if (side == MatrixOperationSide.Left)
    return matrix.ScaleRows(diagonal);
   else
    return matrix.ScaleColumns(diagonal);
  }
  public override int Rank(double tolerance) {
   int rank = 0;
   // A negative tolerance selects a default of machine epsilon times the larger dimension times
   // the largest magnitude; for a 4x4 matrix with largest magnitude 10 this is about 8.9e-15.
   if (tolerance < 0)
    tolerance = 2.220446049250313e-16 * Math.Max(RowCount, ColumnCount) * diagonal.AbsoluteMax();
   for (int i = 0; i < diagonal.Length; i++)
    if (DoubleComplex.Abs(diagonal[i]) > tolerance)
     rank++;
   return rank;

  }
  public override ComplexMatrix Transpose() {
   // Only a square main-diagonal matrix is its own transpose. Any other case gets a new matrix
   // with its dimensions swapped that shares the same diagonal storage.
   if (!(this.index != 0 || this.RowCount != this.ColumnCount))
    return this;
   else
    return
     new ComplexDiagonalMatrix(ColumnCount, RowCount, diagonal);
  }
  public override bool IsElementWritable(int row, int column) {
   if (row + index == column) {
    if (index >= 0)
     return diagonal.IsElementWritable(column - index);
    else
     return diagonal.IsElementWritable(row + index);
   } else
    return false;
  }
  public override ComplexMatrix GetSubmatrix(int startRow, int endRow, int rowStride, int startColumn, int endColumn, int columnStride, TransposeOperation transposeOperation) {
   if (startRow < 0 || startRow >= RowCount)
    throw new ArgumentOutOfRangeException("startRow");
   if (endRow < 0 || endRow >= RowCount)
    throw new ArgumentOutOfRangeException("endRow");
   if (startColumn < 0 || startColumn >= ColumnCount)
    throw new ArgumentOutOfRangeException("startColumn");
   if (endColumn < 0 || endColumn >= ColumnCount)
    throw new ArgumentOutOfRangeException("endColumn");

   return base.GetSubmatrix(startRow, endRow, rowStride, startColumn, endColumn, columnStride, transposeOperation);
  }
  #region ISerializable Members
  /// <summary>
  /// Populates a <see cref="SerializationInfo"/> with the data needed to serialize this object.
  /// </summary>
  /// <param name="info">The <see cref="SerializationInfo"/> to populate with data.</param>
  /// <param name="context">The destination for this serialization.</param>
  [SecurityPermission(SecurityAction.LinkDemand, SerializationFormatter = true)]
  public override void GetObjectData(SerializationInfo info, StreamingContext context) {
   if (Object.ReferenceEquals(info, null))
    throw new ArgumentNullException("info");

   base.GetObjectData(info, context);
   // The diagonal is written as a plain array under "values"; the deserializing constructor reads
   // that same key back.
   DoubleComplex[] values = diagonal.ToArray();
   info.AddValue("index", this.index);
   info.AddValue("values", values, values.GetType());
  }

  #endregion
 }
}
