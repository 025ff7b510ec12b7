using System;
using System.Linq;
using static Extreme.Mathematics.LinearAlgebra.Implementation.ManagedLapack;

namespace Extreme
{
  using Collections;
  using Mathematics;
  using Mathematics.Implementation;

  partial class LapackRoutines
  {
    /// <summary>
    /// Computes a step of a QR factorization with column pivoting of a complex matrix,
    /// factoring at most <paramref name="blockSize"/> columns.
    /// </summary>
    /// <param name="rows">Number of rows of the matrix.</param>
    /// <param name="columns">Number of columns of the matrix.</param>
    /// <param name="offset">Number of rows that have already been factored.</param>
    /// <param name="blockSize">Maximum number of columns to factor.</param>
    /// <param name="factored">On return, the number of columns actually factored.</param>
    /// <param name="a">The matrix to factor.</param>
    /// <param name="pivots">The column permutation.</param>
    /// <param name="tau">The scalar factors of the elementary reflectors.</param>
    /// <param name="partialNorms">The partial column norms.</param>
    /// <param name="exactNorms">The exact column norms.</param>
    /// <param name="auxiliary">Auxiliary workspace.</param>
    /// <param name="f">The matrix F used for the update of the trailing columns.</param>
    public static void O(
      int rows,
      int columns,
      int offset,
      int blockSize,
      out int factored,
      Array2D<DoubleComplex> a,
      Array1D<int> pivots,
      Array1D<DoubleComplex> tau,
      Array1D<double> partialNorms,
      Array1D<double> exactNorms,
      Array1D<DoubleComplex> auxiliary,
      Array2D<DoubleComplex> f)
    {
      factored = 0;
      var linearAlgebra = CoreImplementations.LinearAlgebra;

      // Local scalars
      int temp;
      int j;
      int k;
      int lastRank;
      int lastNormUpdate;
      int pivot;
      int row;
      double ratio;
      double ratio2;
      double tolerance;
      DoubleComplex akk = DoubleComplex.Zero;

      // Columns past this rank need no norm downdate, because no rows remain below the current row
      // to hold a norm.
      lastRank = System.Math.Min(rows, columns + offset);
      lastNormUpdate = -1;
      k = -1;
      // Downdating a norm loses relative accuracy once the remaining norm falls to about the
      // square root of the value returned by DLAMCH('E'). Past that point the norm is recomputed rather
      // than scaled.
      tolerance = System.Math.Sqrt(DLAMCH('E'));

      // Factor the columns one at a time.
      while (k + 1 < blockSize && (lastNormUpdate + 1 == 0))
      {
        k++;

        row = offset + k;

        // Find the column with the greatest norm
        pivot = k + linearAlgebra.AbsoluteMaxIndex(columns - k, partialNorms.From(k));
        // Swap the columns if needed.
        if (!(pivot == k))
        {
          linearAlgebra.Swap(rows, a.Column(pivot), a.Column(k));
          linearAlgebra.Swap(k, f.Row(pivot), f.Row(k));
          temp = pivots[pivot];
          pivots[pivot] = pivots[k];
          pivots[k] = temp;
          // The old partial and exact norms of column k are copied into the pivot slot, but the
          // pivot's norms are not copied into k. Column k's norms are never read again, since the
          // search always starts at k + 1.
          partialNorms[pivot] = partialNorms[k];
          exactNorms[pivot] = exactNorms[k];
        }

        // Apply the previous reflectors to column k.
        if (k + 1 > 1)
        {
          // The conjugation of row k of F is undone after the product. It is needed because the
          // update uses conj(F(k,0:k)) while F is stored unconjugated.
          for (j = 0; j < k; j += 1)
          {
            f[k, j] = DoubleComplex.Conjugate(f[k, j]);
          }

          // This brings column k up to date with the k earlier reflectors of this block before its
          // own reflector is formed: A(row:, k) -= A(row:, 0:k) * conj(F(k, 0:k)).
          linearAlgebra.MultiplyAndAddInPlace(
            TransposeOperation.None,
            rows - row,
            k,
            -DoubleComplex.One,
            a.From(row, 0),
            f.Row(k),
            DoubleComplex.One,
            a.ColumnFrom(row, k));

          for (j = 0; j < k; j += 1)
          {
            f[k, j] = DoubleComplex.Conjugate(f[k, j]);
          }
        }

        // Generate the elementary reflector h( k ).
        if (row + 1 < rows)
        {
          // The reflector annihilates A(row+1:rows, k). On the last row there is nothing below the
          // diagonal, so the else branch passes length 1 and only tau is produced.
          ZLARFG(rows - row, ref a.Values[a.GetIndex(row, k)], a.ColumnFrom(row + 1, k), out tau.Values[tau.GetIndex(k)]);
        }
        else
        {
          ZLARFG(1, ref a.Values[a.GetIndex(row, k)], a.ColumnFrom(row, k), out tau.Values[tau.GetIndex(k)]);
        }

        // The diagonal is set to one so that the column is the full Householder vector v for the
        // products below. The real akk is restored at the end of the iteration.
        akk = a[row, k];
        a[row, k] = DoubleComplex.One;

        // Compute the k-th column of F.
        if (k + 1 < columns)
          linearAlgebra.MultiplyAndAddInPlace(
            TransposeOperation.ConjugateTranspose,
            rows - row,
            columns - k - 1,
            tau[k],
            a.From(row, k + 1),
            a.ColumnFrom(row, k),
            DoubleComplex.Zero,
            f.ColumnFrom(k + 1, k));

        // The entries F(0:k+1, k) are cleared first. The product above fills only rows k+1 onward,
        // and the update below accumulates into the whole column.
        ArrayKernels.O<DoubleComplex>(k + 1, DoubleComplex.Zero, f.Column(k));

        // Incremental update of F.
        j = k + 1;
        if (k + 1 > 1)
        {
          // auxiliary = -tau * A(row:, 0:k)^H * v. Folding it into F(:, k) accounts for the
          // earlier reflectors, so that F stays equal to tau * A^H * V for the whole block.
          linearAlgebra.MultiplyAndAddInPlace(
            TransposeOperation.ConjugateTranspose,
             rows - row,
             k,
             -tau[k],
             a.From(row, 0),
             a.ColumnFrom(row, k),
             DoubleComplex.Zero,
             auxiliary.From(0));

          linearAlgebra.MultiplyAndAddInPlace(
            TransposeOperation.None,
            columns,
            k,
            DoubleComplex.One,
            f.From(0, 0),
            auxiliary.From(0),
            DoubleComplex.One,
            f.Column(k));
        }

        // Update the current row of A.
        if (k + 1 < columns)
          linearAlgebra.MultiplyAndAddInPlace(
              TransposeOperation.None,
              TransposeOperation.ConjugateTranspose,
              1,
              columns - k - 1,
              k + 1,
              -DoubleComplex.One,
              a.From(row, 0),
              f.From(k + 1, 0),
              DoubleComplex.One,
              a.From(row, k + 1));
        // Norm downdates are skipped on the last usable row, because no trailing rows remain that
        // could carry a norm.
        if (row + 1 < lastRank)
        {
          for (j = k + 1; j < columns; j += 1)
          {
            // Update the unfactorized column norms
            if (partialNorms[j] != 0)
            {
              ratio = DoubleComplex.Abs(a[row, j]) / partialNorms[j];
              // Removing the entry just moved into the factored row leaves norm^2 scaled by 1 -
              // (|a|/norm)^2, clamped at zero against rounding. Example: |a| = 3 and norm = 5 give
              // a ratio of 0.6 and a factor of 0.64, so the new norm is 4.
              ratio = System.Math.Max(0, (1 + ratio) * (1 - ratio));

              // The scaled partial norm is compared with the norm that was last computed exactly,
              // to measure how much cancellation has built up.
              ratio2 = ratio * Elementary.Pow(partialNorms[j] / exactNorms[j], 2);
              if (ratio2 <= tolerance)
              {
                // Columns that need recomputation form a linked list threaded through exactNorms.
                // Each one stores the previous head plus one, and zero ends the list. exactNorms
                // is overwritten with the true norm afterwards.
                exactNorms[j] = lastNormUpdate + 1;
                lastNormUpdate = j;
              }
              else
                partialNorms[j] *= System.Math.Sqrt(ratio);
            }
          }
        }

        a[row, k] = akk;
      }

      // At least one column is factored even when the loop exits early, because k starts at -1 and
      // the loop body always runs at least once.
      factored = k + 1;
      row = offset + factored - 1;

      // Apply the block reflector to the rest of the matrix.
      if (!(factored >= System.Math.Min(columns, rows - offset)))
        linearAlgebra.MultiplyAndAddInPlace(
          TransposeOperation.None,
          TransposeOperation.ConjugateTranspose,
          rows - row - 1,
          columns - factored,
          factored,
          -DoubleComplex.One,
          a.From(row + 1, 0),
          f.From(factored, 0),
          DoubleComplex.One,
          a.From(row + 1, factored));

      // Recompute the column norms that could not be updated.
      while (lastNormUpdate + 1 > 0)
      {
        // The next list link is read before exactNorms is overwritten by the recomputed norm
        // below.
        temp = Mathematics.LinearAlgebra.Implementation.ManagedLapack.RoundToInt32(exactNorms[lastNormUpdate]);
        // These norms are recomputed directly from the now fully updated rows below the factored
        // block.
        partialNorms[lastNormUpdate] = linearAlgebra.TwoNorm(rows - row - 1, a.ColumnFrom(row + 1, lastNormUpdate));
        exactNorms[lastNormUpdate] = partialNorms[lastNormUpdate];
        lastNormUpdate = temp - 1;
      }
    }

    /// <summary>
    /// Reduces the first rows and columns of a complex matrix to bidiagonal form.
    /// </summary>
    /// <param name="rows">Number of rows of the matrix.</param>
    /// <param name="columns">Number of columns of the matrix.</param>
    /// <param name="blockSize">Number of rows and columns to reduce.</param>
    /// <param name="a">The matrix to reduce.</param>
    /// <param name="diagonal">The diagonal elements of the bidiagonal matrix.</param>
    /// <param name="offDiagonal">The off-diagonal elements of the bidiagonal matrix.</param>
    /// <param name="tauQ">The scalar factors of the reflectors that make up Q.</param>
    /// <param name="tauP">The scalar factors of the reflectors that make up P.</param>
    /// <param name="x">The matrix X used to update the unreduced part of the matrix.</param>
    /// <param name="y">The matrix Y used to update the unreduced part of the matrix.</param>
    public static void Z(
      int rows,
      int columns,
      int blockSize,
      Array2D<DoubleComplex> a,
      Array1D<double> diagonal,
      Array1D<double> offDiagonal,
      Array1D<DoubleComplex> tauQ,
      Array1D<DoubleComplex> tauP,
      Array2D<DoubleComplex> x,
      Array2D<DoubleComplex> y
                         )
    {
      var linearAlgebra = CoreImplementations.LinearAlgebra;
      // Local scalars
      int i;
      DoubleComplex alpha = DoubleComplex.Zero;

      // Quick return if possible
      if (rows <= 0 || columns <= 0) return;

      // A tall or square matrix is reduced to upper bidiagonal form and a wide one to lower,
      // following the convention for bidiagonal reduction.
      if (rows >= columns)
      {
        // Reduce to upper bidiagonal form
        for (i = 0; i < blockSize; i++)
        {
          // Update A(i:m, i)
          ZLACGV(i, y.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i, i, -DoubleComplex.One, a.From(i, 0), y.Row(i), DoubleComplex.One, a.ColumnFrom(i, i));
          ZLACGV(i, y.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i, i, -DoubleComplex.One, x.From(i, 0), a.Column(i), DoubleComplex.One, a.ColumnFrom(i, i));

          // Generate the reflector Q(i)
          alpha = a[i, i];
          // The starting row is capped at rows - 1 so that the view stays inside the matrix when i
          // is the last row. The vector length passed in then limits what is actually used.
          ZLARFG(rows - i, ref alpha, a.ColumnFrom(Math.Min(i + 2, rows) - 1, i), out tauQ.Values[tauQ.GetIndex(i)]);
          // Only the real part is stored, because the reflector leaves a real value in alpha.
          diagonal[i] = alpha.Re;
          // When this is the last column there is no P(i) reflector to build and no Y or X column
          // to compute.
          if (!(i + 1 >= columns))
          {
            a[i, i] = DoubleComplex.One;

            // Compute Y(i+1:n, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i, columns - i - 1, DoubleComplex.One, a.From(i, i + 1), a.ColumnFrom(i, i), DoubleComplex.Zero, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i, i, DoubleComplex.One, a.From(i, 0), a.ColumnFrom(i, i), DoubleComplex.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i - 1, i, -DoubleComplex.One, y.From(i + 1, 0), y.Column(i), DoubleComplex.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i, i, DoubleComplex.One, x.From(i, 0), a.ColumnFrom(i, i), DoubleComplex.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i, columns - i - 1, -DoubleComplex.One, a.From(0, i + 1), y.Column(i), DoubleComplex.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(columns - i - 1, tauQ[i], y.ColumnFrom(i + 1, i));

            // Update A(i, i+1:n)
            ZLACGV(columns - i - 1, a.RowFrom(i, i + 1));
            ZLACGV(i + 1, a.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i - 1, i + 1, -DoubleComplex.One, y.From(i + 1, 0), a.Row(i), DoubleComplex.One, a.RowFrom(i, i + 1));
            ZLACGV(i + 1, a.Row(i));
            ZLACGV(i, x.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i, columns - i - 1, -DoubleComplex.One, a.From(0, i + 1), x.Row(i), DoubleComplex.One, a.RowFrom(i, i + 1));
            ZLACGV(i, x.Row(i));

            // Generate the reflector P(i)
            alpha = a[i, i + 1];
            // The row view is capped at columns - 1 in the same way, for the case where only one
            // entry remains to the right.
            ZLARFG(columns - i - 1, ref alpha, a.RowFrom(i, Math.Min(i + 3, columns) - 1), out tauP.Values[tauP.GetIndex(i)]);
            offDiagonal[i] = alpha.Re;
            // The unit value stands in so that the row is the full reflector vector for the X
            // products. On this path it is left in place, as in the standard blocked routine,
            // because the caller reads offDiagonal instead.
            a[i, i + 1] = DoubleComplex.One;

            // Compute X(i+1:m, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, columns - i - 1, DoubleComplex.One, a.From(i + 1, i + 1), a.RowFrom(i, i + 1), DoubleComplex.Zero, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, columns - i - 1, i + 1, DoubleComplex.One, y.From(i + 1, 0), a.RowFrom(i, i + 1), DoubleComplex.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i + 1, -DoubleComplex.One, a.From(i + 1, 0), x.Column(i), DoubleComplex.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i, columns - i - 1, DoubleComplex.One, a.From(0, i + 1), a.RowFrom(i, i + 1), DoubleComplex.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, -DoubleComplex.One, x.From(i + 1, 0), x.Column(i), DoubleComplex.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(rows - i - 1, tauP[i], x.ColumnFrom(i + 1, i));
            // This matches the dpd call that opened the A(i, i+1:n) update, so the stored row
            // returns to its convention.
            ZLACGV(columns - i - 1, a.RowFrom(i, i + 1));
          }
        }
      }
      else
      {
        // Reduce to lower bidiagonal form
        for (i = 0; i < blockSize; i++)
        {
          // Update A(i, i:n)
          ZLACGV(columns - i, a.RowFrom(i, i));
          ZLACGV(i, a.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i, i, -DoubleComplex.One, y.From(i, 0), a.Row(i), DoubleComplex.One, a.RowFrom(i, i));
          ZLACGV(i, a.Row(i));
          ZLACGV(i, x.Row(i));
          linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i, columns - i, -DoubleComplex.One, a.From(0, i), x.Row(i), DoubleComplex.One, a.RowFrom(i, i));
          ZLACGV(i, x.Row(i));

          // Generate the reflector P(i)
          alpha = a[i, i];
          ZLARFG(columns - i, ref alpha, a.RowFrom(i, Math.Min(i + 2, columns) - 1), out tauP.Values[tauP.GetIndex(i)]);
          diagonal[i] = alpha.Re;
          if (!(i + 1 >= rows))
          {
            a[i, i] = DoubleComplex.One;

            // Compute X(i+1:m, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, columns - i, DoubleComplex.One, a.From(i + 1, i), a.RowFrom(i, i), DoubleComplex.Zero, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, columns - i, i, DoubleComplex.One, y.From(i, 0), a.RowFrom(i, i), DoubleComplex.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, -DoubleComplex.One, a.From(i + 1, 0), x.Column(i), DoubleComplex.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, i, columns - i, DoubleComplex.One, a.From(0, i), a.RowFrom(i, i), DoubleComplex.Zero, x.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, -DoubleComplex.One, x.From(i + 1, 0), x.Column(i), DoubleComplex.One, x.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(rows - i - 1, tauP[i], x.ColumnFrom(i + 1, i));
            ZLACGV(columns - i, a.RowFrom(i, i));

            // Update A(i+1:m, i)
            ZLACGV(i, y.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i, -DoubleComplex.One, a.From(i + 1, 0), y.Row(i), DoubleComplex.One, a.ColumnFrom(i + 1, i));
            ZLACGV(i, y.Row(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, rows - i - 1, i + 1, -DoubleComplex.One, x.From(i + 1, 0), a.Column(i), DoubleComplex.One, a.ColumnFrom(i + 1, i));

            // Generate the reflector Q(i)
            alpha = a[i + 1, i];
            ZLARFG(rows - i - 1, ref alpha, a.ColumnFrom(Math.Min(i + 3, rows) - 1, i), out tauQ.Values[tauQ.GetIndex(i)]);
            offDiagonal[i] = alpha.Re;
            a[i + 1, i] = DoubleComplex.One;

            // Compute Y(i+1:n, i)
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i - 1, columns - i - 1, DoubleComplex.One, a.From(i + 1, i + 1), a.ColumnFrom(i + 1, i), DoubleComplex.Zero, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i - 1, i, DoubleComplex.One, a.From(i + 1, 0), a.ColumnFrom(i + 1, i), DoubleComplex.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, columns - i - 1, i, -DoubleComplex.One, y.From(i + 1, 0), y.Column(i), DoubleComplex.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, rows - i - 1, i + 1, DoubleComplex.One, x.From(i + 1, 0), a.ColumnFrom(i + 1, i), DoubleComplex.Zero, y.Column(i));
            linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.ConjugateTranspose, i + 1, columns - i - 1, -DoubleComplex.One, a.From(0, i + 1), y.Column(i), DoubleComplex.One, y.ColumnFrom(i + 1, i));
            linearAlgebra.MultiplyInPlace(columns - i - 1, tauQ[i], y.ColumnFrom(i + 1, i));
          }
          else
            ZLACGV(columns - i, a.RowFrom(i, i));
        }
      }
    }

    /// <summary>
    /// Copies all or part of a real matrix to a complex matrix.
    /// </summary>
    /// <param name="triangle">Specifies whether the upper triangle, the lower triangle or the whole matrix is copied.</param>
    /// <param name="rows">Number of rows to copy.</param>
    /// <param name="columns">Number of columns to copy.</param>
    /// <param name="source">The real matrix.</param>
    /// <param name="destination">The complex matrix that receives the copy.</param>
    public static void O(
                          MatrixTriangle triangle,
                          int rows,
                          int columns,
                          Array2D<double> source,
                          Array2D<DoubleComplex> destination)
    {
      if (!(triangle != MatrixTriangle.Upper))
      {
        for (int j = 0; j < columns; ++j)
        {
          var destinationColumn = destination.Column(j);
          var sourceColumn = source.Column(j);
          // Only rows 0..min(j, rows-1) of column j are written. Entries of the destination
          // outside the triangle are left untouched.
          for (int i = 0; i < Math.Min(j + 1, rows); ++i)
            destinationColumn[i] = new DoubleComplex(sourceColumn[i]);
        }
        return;
      }


      if (!(triangle != MatrixTriangle.Lower))
      {
        for (int j = 0; j < columns; ++j)
        {
          var destinationColumn = destination.Column(j);
          var sourceColumn = source.Column(j);
          // The loop starts at the diagonal. For j >= rows the loop does not run, so the column is
          // skipped.
          for (int i = j; i < rows; ++i)
            destinationColumn[i] = new DoubleComplex(sourceColumn[i]);
        }
        return;
      }

      for (int j = 0; j < columns; ++j)
      {
        var destinationColumn = destination.Column(j);
        var sourceColumn = source.Column(j);
        for (int i = 0; i < rows; ++i)
          destinationColumn[i] = new DoubleComplex(sourceColumn[i]);
      }
    }

    /// <summary>
    /// Multiplies a complex matrix by a real square matrix: C = A * B.
    /// </summary>
    /// <param name="rows">Number of rows of A and C.</param>
    /// <param name="columns">Number of columns of A and C, and the order of B.</param>
    /// <param name="a">The complex matrix A.</param>
    /// <param name="b">The real square matrix B.</param>
    /// <param name="c">The complex matrix C that receives the result.</param>
    /// <param name="work">Workspace of length at least 2 * rows * columns.</param>
    public static void O(
      int rows, int columns,
      Array2D<DoubleComplex> a,
      Array2D<double> b,
      Array2D<DoubleComplex> c,
      Array1D<double> work)
    {
      var linearAlgebra = CoreImplementations.LinearAlgebra;
      // The work array holds two rows-by-columns blocks, each column-major with leading dimension
      // rows. The first holds one component of A and the second holds that component times B.
      int offset;
      Array1D<DoubleComplex> aColumn, cColumn;

      // Quick return if possible
      if (!(rows != 0 && columns != 0)) return;

      // Multiply the real part.
      for (int j = 0; j < columns; j++)
      {
        aColumn = a.Column(j);
        for (int i = 0; i < rows; i++)
          work[j * rows + i] = aColumn[i].Re;
      }
      // Example: for rows = 3 and columns = 2, the real input occupies work[0..6) and the product
      // occupies work[6..12).
      offset = rows * columns;
      linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, columns, 1.0, work.AsArray2DFrom(0, rows), b, 0.0, work.AsArray2DFrom(offset, rows));

      for (int j = 0; j < columns; j++)
      {
        cColumn = c.Column(j);
        // The real pass writes C with a zero imaginary part. The imaginary pass then keeps that
        // real part and replaces only the imaginary part. C must therefore not alias A, since A is
        // read again after C has been written.
        for (int i = 0; i < rows; i++)
          cColumn[i] = new DoubleComplex(work[offset + j * rows + i]);
      }

      // Multiply the imaginary part.
      for (int j = 0; j < columns; j++)
      {
        aColumn = a.Column(j);
        for (int i = 0; i < rows; i++)
          work[j * rows + i] = aColumn[i].Im;
      }

      linearAlgebra.MultiplyAndAddInPlace(TransposeOperation.None, TransposeOperation.None, rows, columns, columns, 1.0, work.AsArray2DFrom(0, rows), b, 0.0, work.AsArray2DFrom(offset, rows));

      for (int j = 0; j < columns; j++)
      {
        cColumn = c.Column(j);
        for (int i = 0; i < rows; i++)
          cColumn[i] = new DoubleComplex(cColumn[i].Re, work[offset + j * rows + i]);
      }
    }
  }
}
