/*
 * Wraps a complex LU factorization with row and column pivoting and uses it to solve systems and
 * transposed systems, and to compute rank, determinant, inverse and a list of factors. The four
 * factor fields are filled either by Create, from factors the caller supplies, or by Decompose.
 * The public factor getters and most operations call Decompose first, so the factors are produced
 * on first use. Solving applies the row permutation, a forward solve with the lower factor, a back
 * solve with the upper factor, then undoes the column permutation, all in place on one buffer.
 */
using System;
using System.Collections.ObjectModel;
using Extreme.Mathematics.Generic;
namespace Extreme.Mathematics.LinearAlgebra.Complex
{
 public partial class ComplexLUDecomposition : ComplexDecomposition
 {
  private double pivotTolerance;
  private Permutation rowPermutation;
  private Permutation columnPermutation;
  private ComplexMatrix lowerTriangularFactor;
  private ComplexMatrix upperTriangularFactor;
  /// <summary>
  /// Cache for the Factors property; it is built once, on first read.
  /// </summary>
  private ReadOnlyCollection<ComplexMatrix> factors;
  protected internal ComplexLUDecomposition(ComplexMatrix matrix, bool
  overwriteBaseMatrix) : base(matrix, overwriteBaseMatrix)
  {
   // Scales the double-precision machine epsilon by the smaller dimension, so a 5x3 matrix gets 3
   // * 2.22e-16, about 6.66e-16.
   pivotTolerance = 2.220446049250313e-16 * Math.Min(matrix.RowCount, matrix
   .ColumnCount);
  }
  /// <summary>
  /// Builds a decomposition from factors that are already computed instead of factoring the matrix.
  /// </summary>
  internal static ComplexLUDecomposition Create(ComplexMatrix matrix, bool
  overwriteBaseMatrix, Permutation rowOrder, ComplexMatrix lower,
  ComplexMatrix upper, Permutation columnOrder)
  {
   var decomposition = new ComplexLUDecomposition(matrix, overwriteBaseMatrix);
   // A null row or column order is replaced by a new Permutation sized to the matching dimension.
   decomposition.RowPermutation = rowOrder ?? new Permutation(matrix.RowCount);
   decomposition.LowerTriangularFactor = lower;
   decomposition.UpperTriangularFactor = upper;
   decomposition.ColumnPermutation = columnOrder ?? new Permutation(matrix.ColumnCount);
   // Sets Done so the supplied factors count as the finished decomposition.
   decomposition.Done = true;
   return decomposition;
  }
  /// <summary>
  /// Each factor getter calls Decompose before returning its field, so reading a property can start
  /// the factorization; the setters only store a value.
  /// </summary>
  public ComplexMatrix UpperTriangularFactor
  {
   get
   {
    Decompose();
    return upperTriangularFactor;
   }
   protected set { upperTriangularFactor = value; }
  }
  public ComplexMatrix LowerTriangularFactor
  {
   get
   {
    Decompose();
    return lowerTriangularFactor;
   }
   protected set { lowerTriangularFactor = value; }
  }
  public Permutation RowPermutation
  {
   get
   {
    Decompose();
    return rowPermutation;
   }
   protected set { rowPermutation = value; }
  }
  public Permutation ColumnPermutation
  {
   get
   {
    Decompose();
    return columnPermutation;
   }
   protected set { columnPermutation = value; }
  }
  [Obsolete("Use RowPermutation.Apply instead.")]
  public ComplexVector ApplyP(ComplexVector vector)
  {
   if (vector == null)
   {
    throw new ArgumentNullException("vector");
   }
   // The vector may be longer than the row count but not shorter; a shorter vector is a dimension
   // mismatch.
   if (!(BaseMatrix.RowCount <= vector.Length))
   {
    throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Column);
   }
   return ApplyP(vector, false);
  }
  [Obsolete("Use RowPermutation.Apply instead.")]
  public ComplexVector ApplyP(ComplexVector vector, bool overwrite)
  {
   if (vector == null)
   {
    throw new ArgumentNullException("vector");
   }
   if (!(BaseMatrix.RowCount <= vector.Length))
   {
    throw new DimensionMismatchException(DimensionType.Length, "vector", DimensionType.Column);
   }
   Decompose();
   // Unless overwrite is set, a dense copy is permuted and the caller's vector stays as it was.
   if (!overwrite)
   {
    vector = vector.ToDenseVector();
   }
   RowPermutation.Apply(vector);
   return vector;
  }
  [Obsolete("Use RowPermutation.Apply instead.")]
  public ComplexDenseMatrix ApplyP(ComplexMatrix matrix)
  {
   if (matrix == null)
   {
    throw new ArgumentNullException("matrix");
   }
   if (!(BaseMatrix.RowCount <= matrix.RowCount))
   {
    throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Column);
   }
   Decompose();
   // Passes overwrite as true, so the dense matrix returned by ToDenseMatrix is permuted directly
   // and no second conversion is made.
   return ApplyP(matrix.ToDenseMatrix(), true);
  }
  [Obsolete("Use RowPermutation.Apply instead.")]
  public ComplexDenseMatrix ApplyP(ComplexDenseMatrix matrix, bool overwrite
  )
  {
   if (matrix == null)
   {
    throw new ArgumentNullException("matrix");
   }
   if (!(BaseMatrix.RowCount <= matrix.RowCount))
   {
    throw new DimensionMismatchException(DimensionType.Row, "matrix", DimensionType.Column);
   }
   if (!overwrite)
   {
    matrix = matrix.ToDenseMatrix();
   }
   matrix.PermuteRows(RowPermutation);
   return matrix;
  }
  public override ComplexDenseVector Solve(ComplexDenseVector rightHandSide,
  bool overwrite)
  {
   if (rightHandSide == null)
   {
    throw new ArgumentNullException("rightHandSide");
   }
   if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
   {
    throw new MatrixNotSquareException();
   }
   if (BaseMatrix.RowCount != rightHandSide.Length)
   {
    throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
   }
   Decompose();
   // Singularity is checked only after Decompose, because it depends on the computed factors.
   if (IsSingular())
   {
    throw new MatrixSingularException();
   }
   // With overwrite set, result is the caller's own vector and its contents are replaced by the
   // solution.
   ComplexDenseVector result = rightHandSide;
   if (!overwrite)
   {
    result = (ComplexDenseVector)rightHandSide.Clone();
   }
   // The order matters: permute the rows, solve with the lower factor, then with the upper factor.
   // Each triangular solve relies on the previous step having run.
   RowPermutation.Apply(result);
   lowerTriangularFactor.Solve(result, true);
   upperTriangularFactor.Solve(result, true);
   // Undoes the column pivoting so the unknowns come back in the order of the original columns.
   ColumnPermutation.ApplyInverse(result);
   return result;
  }
  public override ComplexDenseMatrix Solve(ComplexDenseMatrix rightHandSide,
  bool overwrite)
  {
   if (rightHandSide == null)
   {
    throw new ArgumentNullException("rightHandSide");
   }
   if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
   {
    throw new MatrixNotSquareException();
   }
   if (BaseMatrix.RowCount != rightHandSide.RowCount)
   {
    throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);
   }
   Decompose();
   if (IsSingular())
   {
    throw new MatrixSingularException();
   }
   ComplexDenseMatrix result = rightHandSide;
   if (!overwrite)
   {
    result = (ComplexDenseMatrix)rightHandSide.Clone();
   }
   result.PermuteRows(RowPermutation);
   lowerTriangularFactor.Solve(result, true);
   upperTriangularFactor.Solve(result, true);
   // The matrix form undoes the column permutation by permuting rows with its inverse, matching
   // ApplyInverse in the vector overload.
   result.PermuteRows(ColumnPermutation.GetInverse());
   return result;
  }
  public override ComplexDenseMatrix SolveTranspose(ComplexDenseMatrix
  rightHandSide, bool overwrite)
  {
   if (rightHandSide == null)
   {
    throw new ArgumentNullException("rightHandSide");
   }
   if (IsSingular())
   {
    throw new MatrixSingularException();
   }
   ComplexDenseMatrix result = rightHandSide;
   if (!overwrite)
   {
    result = (ComplexDenseMatrix)rightHandSide.Clone();
   }
   // The transposed system reverses the sequence: column permutation first, then the upper factor,
   // then the lower factor, and the inverse row permutation last.
   result.PermuteRows(ColumnPermutation);
   UpperTriangularFactor.SolveTranspose(result, true);
   LowerTriangularFactor.SolveTranspose(result, true);
   result.PermuteRows(RowPermutation.GetInverse());
   return result;
  }
  public override ComplexDenseVector SolveTranspose(ComplexDenseVector
  rightHandSide, bool overwrite)
  {
   if (rightHandSide == null)
   {
    throw new ArgumentNullException("rightHandSide");
   }
   if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
   {
    throw new MatrixNotSquareException();
   }
   if (BaseMatrix.RowCount != rightHandSide.Length)
   {
    throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
   }
   if (IsSingular())
   {
    throw new MatrixSingularException();
   }
   ComplexDenseVector result = rightHandSide;
   if (!overwrite)
   {
    result = (ComplexDenseVector)rightHandSide.Clone();
   }
   ColumnPermutation.Apply(result);
   UpperTriangularFactor.SolveTranspose(result, true);
   LowerTriangularFactor.SolveTranspose(result, true);
   RowPermutation.ApplyInverse(result);
   return result;
  }
  public override int Rank(double tolerance)
  {
   Decompose();
   if (tolerance < 0)
   {
    // A negative tolerance selects the default, epsilon * max(rows, cols) * one-norm. For a 3x4
    // matrix with one-norm 10 this is about 2.22e-16 * 4 * 10, or 8.9e-15.
    tolerance = 2.220446049250313e-16 * Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount) *
    BaseMatrix.OneNorm();
   }
   var diagonal = upperTriangularFactor.GetDiagonal(0);
   int result = 0;
   // Rank is the number of diagonal entries of the upper factor whose modulus is above the
   // tolerance.
   for (int index = 0; index < diagonal.Length; index++)
   {
    if (DoubleComplex.Abs(diagonal[index]) > tolerance)
    {
     result++;
    }
   }
   return result;
  }
  public override ComplexMatrix GetInverse(bool overwrite)
  {
   if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
   {
    throw new MatrixNotSquareException();
   }
   // Solves against a fresh identity with overwrite set, so that identity matrix is turned into
   // the inverse in place. The overwrite argument of this method is not used.
   return Solve(ComplexDenseMatrix.GetIdentity(BaseMatrix.RowCount), true);
  }
  public override DoubleComplex GetDeterminant()
  {
   if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
   {
    throw new DimensionMismatchException(StringResources.GetString("matrixNotSquare"));
   }
   DoubleComplex result;
   Decompose();
   // The determinant of the upper factor is negated once for each odd permutation. If both
   // permutations are odd, the two negations cancel and the sign is unchanged.
   result = upperTriangularFactor.GetDeterminant();
   if (!RowPermutation.IsEven)
   {
    result = -result;
   }
   if (!ColumnPermutation.IsEven)
   {
    result = -result;
   }
   return result;
  }
  public override ReadOnlyCollection<ComplexMatrix> Factors
  {
   get
   {
    Decompose();
    if (factors == null)
    {
     // Four matrices in order: the inverse row permutation, the lower factor, the upper factor,
     // and the column permutation. Each permutation is wrapped as a composed matrix.
     factors = new ReadOnlyCollection<ComplexMatrix>(new ComplexMatrix[] {
     new ComposedComplexMatrix(new PermutationMatrix(rowPermutation.
     GetInverse()), null), lowerTriangularFactor, upperTriangularFactor, new
     ComposedComplexMatrix(new PermutationMatrix(columnPermutation), null) });
    }
    return factors;
   }
  }
 }
}
