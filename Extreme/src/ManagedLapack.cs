/*
 * Provides static helpers for managed LAPACK-style routines over a generic element type A. Max,
 * Min and CopySign work through one shared arithmetic object, resolved once per closed type A when
 * the class is first used. GetEnvironmentValue returns tuning values keyed by a parameter number
 * and a routine name. SwapRows applies pivot row interchanges to column-major storage, and
 * ThrowLapackError turns an error code into an exception. Matrix and pivot arguments use one-based
 * row, column and pivot numbers, which the offset arguments shift into the arrays.
 */
using System;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme
{
  /// <summary>
  /// Holds only static members, so the private constructor keeps callers from creating instances.
  /// </summary>
  internal sealed class ManagedLapack<A>
  {

    private ManagedLapack()
    {

    }

    /// <summary>
    /// Looked up under the key "Arithmetic" for typeof(A) and cast to IRingOperations&lt;A&gt;. If
    /// the registry returns an object of another type, the cast fails inside the static initializer
    /// and the first use of the class throws TypeInitializationException.
    /// </summary>
    private static Extreme.Mathematics.Generic.IRingOperations<A> operations =
      (Extreme.Mathematics.Generic.IRingOperations<A>)(Extreme.Mathematics.Generic.TypeAssociationRegistry.GetInstance(typeof(A), "Arithmetic"));


    public static A Max(A first, A second)
    {
      // When the two values compare equal, second is returned.
      if (ManagedLapack<A>.operations.Compare(first, second) > 0) return first; else return second;
    }

    public static A Min(A first, A second)
    {
      // When the two values compare equal, first is returned, so Min and Max pick different
      // arguments on a tie.
      if (ManagedLapack<A>.operations.Compare(first, second) > 0) return second; else return first;
    }

    /// <summary>
    /// For parameters 1 to 3, the answer depends on the routine name, read as a type letter, a
    /// two-letter prefix and a three-letter operation; parameters 4 to 11 return fixed or
    /// size-based values, and any other parameter returns -1.
    /// </summary>
    public static Int32 GetEnvironmentValue(Int32 parameter, String routineName, String options, Int32 n1, Int32 n2, Int32 n3, Int32 n4)
    {
      Int32 result = 0;
      Boolean isComplex = false;
      Boolean isReal = false;
      String prefix = "  ";
      String suffix = "  ";
      String operation = "   ";
      String upperName = "      ";
      Int32 blockSize = 0;
      Int32 minBlockSize = 0;
      Int32 crossover = 0;
      switch (parameter)
      {
        case 1:
        case 2:
        case 3:
          {
            result = 1;
            // A null routineName throws here, and an empty one throws on the first character test.
            upperName = routineName.ToUpper(System.Globalization.CultureInfo.CurrentCulture);
            isReal = upperName[0] == 'S' || upperName[0] == 'D';
            isComplex = upperName[0] == 'C' || upperName[0] == 'Z';
            // Names not starting with S, D, C or Z return 1 for all three parameters, before any
            // substring is taken.
            if (!(isComplex || isReal)) return result;
            // From here on the name needs at least six characters, or Substring throws. For
            // example, "DGETRF" gives prefix "GE", operation "TRF" and suffix "RF".
            prefix = upperName.Substring(1, 2);
            operation = upperName.Substring(3, 3);
            suffix = operation.Substring(1, 2);
            switch (parameter)
            {
              case 1:
                {
                  // Routine families not matched below keep this default of 1.
                  blockSize = 1;
                  if (prefix.StartsWith("GE"))
                  {
                    if (operation.StartsWith("TRF")) { if (isReal) blockSize = 64; else blockSize = 64; }
                    else if (operation.StartsWith("QRF") || operation.StartsWith("RQF") || operation.StartsWith("LQF") || operation.StartsWith("QLF")) { if (isReal) blockSize = 32; else blockSize = 32; }
                    else if (operation.StartsWith("HRD")) { if (isReal) blockSize = 32; else blockSize = 32; }
                    else if (operation.StartsWith("BRD")) { if (isReal) blockSize = 32; else blockSize = 32; }
                    else if (operation.StartsWith("TRI")) { if (isReal) blockSize = 64; else blockSize = 64; }
                  }
                  else if (prefix.StartsWith("PO"))
                  {
                    if (operation.StartsWith("TRF")) { if (isReal) blockSize = 64; else blockSize = 64; }
                  }
                  else if (prefix.StartsWith("SY"))
                  {
                    if (operation.StartsWith("TRF")) { if (isReal) blockSize = 64; else blockSize = 64; }
                    else if (isReal && operation.StartsWith("TRD")) blockSize = 32;
                    else if (isReal && operation.StartsWith("GST")) blockSize = 64;
                  }
                  else if (isComplex && prefix.StartsWith("HE"))
                  {
                    if (operation.StartsWith("TRF")) blockSize = 64;
                    else if (operation.StartsWith("TRD")) blockSize = 32;
                    else if (operation.StartsWith("GST")) blockSize = 64;
                  }
                  else if (isReal && prefix.StartsWith("OR"))
                  {
                    if (operation[0] == 'G')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) blockSize = 32;
                    }
                    else if (operation[0] == 'M')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) blockSize = 32;
                    }
                  }
                  else if (isComplex && prefix.StartsWith("UN"))
                  {
                    if (operation[0] == 'G')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) blockSize = 32;
                    }
                    else if (operation[0] == 'M')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) blockSize = 32;
                    }
                  }
                  else if (prefix.StartsWith("GB"))
                  {
                    if (operation.StartsWith("TRF"))
                    {
                      // The band case uses n4 as the size threshold: n4 = 64 gives 1, and n4 = 65
                      // gives 32, for both real and complex names.
                      if (isReal) if (n4 <= 64) blockSize = 1; else blockSize = 32; else if (n4 <= 64) blockSize = 1; else blockSize = 32;
                    }
                  }
                  else if (prefix.StartsWith("PB"))
                  {
                    if (operation.StartsWith("TRF"))
                    {
                      // Unlike the band case above, this threshold is tested on n2 rather than n4.
                      if (isReal) if (n2 <= 64) blockSize = 1; else blockSize = 32; else if (n2 <= 64) blockSize = 1; else blockSize = 32;
                    }
                  }
                  else if (prefix.StartsWith("TR"))
                  {
                    if (operation.StartsWith("TRI")) if (isReal) blockSize = 64; else blockSize = 64;
                  }
                  else if (prefix.StartsWith("LA"))
                  {
                    if (operation.StartsWith("UUM")) if (isReal) blockSize = 64; else blockSize = 64;
                  }
                  else if (isReal && prefix.StartsWith("ST"))
                  {
                    if (operation.StartsWith("EBZ")) blockSize = 1;
                  }
                  result = blockSize;
                  return result;
                }
              case 2:
                {
                  // Any family not matched below returns 2.
                  minBlockSize = 2;
                  if (prefix.StartsWith("GE"))
                  {
                    if (operation.StartsWith("QRF") || operation.StartsWith("RQF") || operation.StartsWith("LQF") || operation.StartsWith("QLF"))
                    {
                      if (isReal) minBlockSize = 2; else minBlockSize = 2;
                    }
                    else if (operation.StartsWith("HRD")) { if (isReal) minBlockSize = 2; else minBlockSize = 2; }
                    else if (operation.StartsWith("BRD")) { if (isReal) minBlockSize = 2; else minBlockSize = 2; }
                    else if (operation.StartsWith("TRI")) { if (isReal) minBlockSize = 2; else minBlockSize = 2; }
                  }
                  else if (prefix.StartsWith("SY"))
                  {
                    if (operation.StartsWith("TRF"))
                    {
                      if (isReal) minBlockSize = 8; else minBlockSize = 8;
                    }
                    else if (isReal && operation.StartsWith("TRD")) minBlockSize = 2;
                  }
                  else if (isComplex && prefix.StartsWith("HE"))
                  {
                    if (operation.StartsWith("TRD")) minBlockSize = 2;
                  }
                  else if (isReal && prefix.StartsWith("OR"))
                  {
                    if (operation[0] == 'G')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) minBlockSize = 2;
                    }
                    else if (operation[0] == 'M')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) minBlockSize = 2;
                    }
                  }
                  else if (isComplex && prefix.StartsWith("UN"))
                  {
                    if (operation[0] == 'G')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) minBlockSize = 2;
                    }
                    else if (operation[0] == 'M')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) minBlockSize = 2;
                    }
                  }
                  result = minBlockSize;
                  return result;
                }
              case 3:
                {
                  // Families not matched below return 0.
                  crossover = 0;
                  if (prefix.StartsWith("GE"))
                  {
                    if (operation.StartsWith("QRF") || operation.StartsWith("RQF") || operation.StartsWith("LQF") || operation.StartsWith("QLF"))
                    {
                      if (isReal) crossover = 128; else crossover = 128;
                    }
                    else if (operation.StartsWith("HRD")) { if (isReal) crossover = 128; else crossover = 128; }
                    else if (operation.StartsWith("BRD")) { if (isReal) crossover = 128; else crossover = 128; }
                  }
                  else if (prefix.StartsWith("SY"))
                  {
                    if (isReal && operation.StartsWith("TRD")) crossover = 32;
                  }
                  else if (isComplex && prefix.StartsWith("HE"))
                  {
                    if (operation.StartsWith("TRD")) crossover = 32;
                  }
                  else if (isReal && prefix.StartsWith("OR"))
                  {
                    if (operation[0] == 'G')
                    {
                      // As in the block-size case, "DORGQR" splits into prefix "OR", operation
                      // "GQR" and suffix "QR", so it returns 128 here. Unlike cases 1 and 2,
                      // operations starting with 'M' get no entry and keep 0.
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) crossover = 128;
                    }
                  }
                  else if (isComplex && prefix.StartsWith("UN"))
                  {
                    if (operation[0] == 'G')
                    {
                      if (suffix.StartsWith("QR") || suffix.StartsWith("RQ") || suffix.StartsWith("LQ") || suffix.StartsWith("QL") || suffix.StartsWith("HR") ||
                        suffix.StartsWith("TR") || suffix.StartsWith("BR")) crossover = 128;
                    }
                  }
                  result = crossover;
                  return result;
                }
            }
            break;
          }
        case 4:
          result = 6;
          return result;
        case 5:
          result = 2;
          return result;
        case 6:
          // The product is truncated toward zero: n1 = 10 and n2 = 20 give (int)(10 * 1.6) = 16.
          result = (Int32)(System.Math.Min(n1, n2) * 1.6);
          return result;
        case 7:
          result = 1;
          return result;
        case 8:
          result = 50;
          return result;
        case 9:
          result = 25;
          return result;
        case 10:
          result = 1;
          if (result == 1) result = 1;
          return result;
        case 11:
          result = 1;
          if (result == 1) result = 1;
          return result;
      }
      // Reached for parameter values outside 1 to 11, such as 0 or negative numbers.
      result = -1;
      return result;
    }

    /// <summary>
    /// Swaps each row from firstRow to lastRow with the row named by its pivot entry, across all
    /// columnCount columns. Element (r, c) sits at matrix[r - 1 + (c - 1) * leadingDimension +
    /// matrixOffset].
    /// </summary>
    public static void SwapRows(Int32 columnCount, A[] matrix, Int32 matrixOffset, Int32 leadingDimension, Int32 firstRow, Int32 lastRow, Int32[] pivots, Int32 pivotOffset, Int32 increment)
    {
      Int32 row = 0;
      Int32 startRow = 0;
      Int32 endRow = 0;
      Int32 step = 0;
      Int32 pivotRow = 0;
      Int32 pivotIndex = 0;
      Int32 pivotStart = 0;
      Int32 blockStart = 0;
      Int32 column = 0;
      Int32 blockedCount = 0;
      A temp = ManagedLapack<A>.operations.Zero;
      if (increment > 0)
      {
        pivotStart = firstRow;
        startRow = firstRow;
        endRow = lastRow;
        step = 1;
      }
      else if (increment < 0)
      {
        // Walking backward, the first pivot read is at one-based position 1 + (1 - lastRow) *
        // increment. With lastRow = 5 and increment = -1 this is 5, so rows 5, 4, 3, 2 read pivots
        // 5, 4, 3, 2. Applying the same swaps in reverse order undoes a forward pass.
        pivotStart = 1 + (1 - lastRow) * increment;
        startRow = lastRow;
        endRow = firstRow;
        step = -1;
      }
      else return;
      // Rounds down to whole blocks of 32 columns. For columnCount = 70 this gives 64, so columns
      // 1–32 and 33–64 are handled as blocks and 65–70 as the remainder.
      blockedCount = columnCount / 32 * 32;
      if (blockedCount != 0)
      {
        Int32 blockWidth = 32;
        for (blockStart = 1; blockStart <= blockedCount; blockStart += blockWidth)
        {
          // The pivot position restarts for each block because every column block must replay the
          // whole sequence of interchanges.
          pivotIndex = pivotStart;
          for (row = startRow; ((step < 0 ? row >= endRow : row <= endRow)); row += step)
          {
            pivotRow = pivots[pivotIndex - 1 + pivotOffset];
            // The swaps run in sequence, so a later swap sees rows moved by earlier ones; changing
            // the loop order would give a different permutation.
            if (pivotRow != row)
            {
              for (column = blockStart; column <= blockStart + 31; column++)
              {
                temp = matrix[row - 1 + (column - 1) * leadingDimension + matrixOffset];
                matrix[row - 1 + (column - 1) * leadingDimension + matrixOffset] = matrix[pivotRow - 1 + (column - 1) * leadingDimension + matrixOffset];
                matrix[pivotRow - 1 + (column - 1) * leadingDimension + matrixOffset] = temp;
              }
            }
            pivotIndex += increment;
          }
        }
      }
      // Handles the leftover columns, or every column when columnCount is below 32.
      if (blockedCount != columnCount)
      {
        // Turns the count of blocked columns into the one-based number of the first leftover
        // column.
        blockedCount = blockedCount + 1;
        pivotIndex = pivotStart;
        for (row = startRow; ((step < 0 ? row >= endRow : row <= endRow)); row += step)
        {
          pivotRow = pivots[pivotIndex - 1 + pivotOffset];
          if (pivotRow != row)
          {
            for (column = blockedCount; column <= columnCount; column++)
            {
              temp = matrix[row - 1 + (column - 1) * leadingDimension + matrixOffset];
              matrix[row - 1 + (column - 1) * leadingDimension + matrixOffset] = matrix[pivotRow - 1 + (column - 1) * leadingDimension + matrixOffset];
              matrix[pivotRow - 1 + (column - 1) * leadingDimension + matrixOffset] = temp;
            }
          }
          pivotIndex += increment;
        }
      }
    }

    /// <summary>
    /// Never returns normally; the message includes the routine name and the error code, formatted
    /// with the current culture.
    /// </summary>
    public static void ThrowLapackError(String routine, Int32 errorCode)
    {
      throw new ArithmeticException(
        String.Format(System.Globalization.NumberFormatInfo.CurrentInfo, "LAPACK error in routine '{0}', error code {1}", routine, errorCode));
    }

    public static A CopySign(A magnitude, A sign)
    {
      // A sign that is zero or negative yields the negated magnitude, so CopySign(3, 0) and
      // CopySign(-3, -1) both return -3, while CopySign(-3, 2) returns 3.
      return (ManagedLapack<A>.operations.Compare(sign, ManagedLapack<A>.operations.Zero) > 0) ? ManagedLapack<A>.operations.Abs(magnitude) : ManagedLapack<A>.operations.Negate(ManagedLapack<A>.operations.Abs(magnitude));
    }
  }
}
