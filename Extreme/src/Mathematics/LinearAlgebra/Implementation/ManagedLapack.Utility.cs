/*
 * Small static helpers for the partial ManagedLapack class. They splice strings, convert between
 * the library's matrix-option enums and the single-letter option codes LAPACK routines take, and
 * raise an exception from a routine name and info code. They also do rounding and sign copying for
 * double, float, int and a generic numeric type reached through Operations<A>. Enum values outside
 * the named cases become 'X', while unknown letters map to a fixed default enum value rather than
 * failing. None of the methods keep state.
 */
using System;
using System.Globalization;

namespace Extreme.Mathematics.LinearAlgebra.Implementation
{
    public sealed partial class ManagedLapack
    {
        #region Utility methods

        /// <summary>
        /// Returns a new string with one character swapped, e.g. ("abc", 1, 'X') gives "aXc"; index
        /// must lie in 0..Length-1 or Substring throws ArgumentOutOfRangeException.
        /// </summary>
        internal static String ReplaceCharacter(String text, int index, char replacement)
        {
            return text.Substring(0, index) + replacement + text.Substring(index + 1);
        }

        /// <summary>
        /// Replaces length characters starting at index with replacement, whose own length may
        /// differ, e.g. ("abcdef", 1, 2, "XY") gives "aXYdef"; index + length must not exceed
        /// text.Length.
        /// </summary>
        internal static String ReplaceSubstring(String text, int index, int length, String replacement)
        {
            return text.Substring(0, index) + replacement + text.Substring(index + length);
        }


        /// <summary>
        /// Gives the option letter passed to LAPACK-style routines and used to build Ilaenv option
        /// strings; any value outside the three named cases yields 'X'.
        /// </summary>
        internal static Char ToLapackChar(TransposeOperation trans)
        {
            switch (trans)
            {
                case TransposeOperation.None:
                    return 'N';
                case TransposeOperation.Transpose:
                    return 'T';
                case TransposeOperation.ConjugateTranspose:
                    return 'C';
                default:
                    return 'X';
            }
        }

        internal static Char ToLapackChar(MatrixTriangle triangle)
        {
            switch (triangle)
            {
                case MatrixTriangle.Lower:
                    return 'L';
                case MatrixTriangle.Upper:
                    return 'U';
                default:
                    return 'X';
            }
        }

        internal static Char ToLapackChar(MatrixDiagonal diag)
        {
            switch (diag)
            {
                case MatrixDiagonal.UnitDiagonal:
                    return 'U';
                case MatrixDiagonal.NonUnitDiagonal:
                    return 'N';
                default:
                    return 'X';
            }
        }

        internal static Char ToLapackChar(MatrixOperationSide side)
        {
            switch (side)
            {
                case MatrixOperationSide.Left:
                    return 'L';
                case MatrixOperationSide.Right:
                    return 'R';
                default:
                    return 'X';
            }
        }

        /// <summary>
        /// Same pattern for norms, e.g. OneNorm gives 'O'; unnamed values yield 'X'.
        /// </summary>
        internal static Char ToLapackChar(MatrixNorm norm)
        {
            switch (norm)
            {
                case MatrixNorm.Maximum:
                    return 'M';
                case MatrixNorm.Frobenius:
                    return 'F';
                case MatrixNorm.OneNorm:
                    return 'O';
                case MatrixNorm.InfinityNorm:
                    return 'I';
                default:
                    return 'X';
            }
        }

        /// <summary>
        /// Reverse mapping that only recognizes uppercase letters; lowercase or unknown characters
        /// fall back to None, so both 'n' and 'Q' give no transpose.
        /// </summary>
        internal static TransposeOperation ToTransposeOperation(char x)
        {
            switch (x)
            {
                case 'N':
                    return TransposeOperation.None;
                case 'T':
                    return TransposeOperation.Transpose;
                case 'C':
                    return TransposeOperation.ConjugateTranspose;
                default:
                    return TransposeOperation.None;
            }
        }


        /// <summary>
        /// Unlike the other parsers, an unknown letter maps to Both rather than to one of the two
        /// named triangles.
        /// </summary>
        internal static MatrixTriangle ToMatrixTriangle(char x)
        {
            switch (x)
            {
                case 'L':
                    return MatrixTriangle.Lower;
                case 'U':
                    return MatrixTriangle.Upper;
                default:
                    return MatrixTriangle.Both;
            }
        }

        /// <summary>
        /// Anything other than 'U', including lowercase 'u', is read as a non-unit diagonal.
        /// </summary>
        internal static MatrixDiagonal ToMatrixDiagonal(char x)
        {
            switch (x)
            {
                case 'N':
                    return MatrixDiagonal.NonUnitDiagonal;
                case 'U':
                    return MatrixDiagonal.UnitDiagonal;
                default:
                    return MatrixDiagonal.NonUnitDiagonal;
            }
        }

        internal static MatrixOperationSide ToMatrixOperationSide(char x)
        {
            switch (x)
            {
                case 'L':
                    return MatrixOperationSide.Left;
                case 'R':
                    return MatrixOperationSide.Right;
                default:
                    return MatrixOperationSide.Left;
            }
        }

        #region Managed Lapack Error

        /// <summary>
        /// Always throws; the message carries the routine name and the info code, formatted with
        /// the current culture's number format.
        /// </summary>
        internal static void ThrowLapackError(String routineName, int info)
        {
            throw new ArithmeticException(String.Format(
                NumberFormatInfo.CurrentInfo,
                "LAPACK error in routine '{0}', error code {1}",
                routineName, info));
        }
        #endregion

        #region Mathematical and logical utility methods

        /// <summary>
        /// Rounds half away from zero: the cast truncates toward zero, so adding or subtracting 0.5
        /// first turns 2.5 into 3 and -2.5 into -3, while 2.4 becomes 2.
        /// </summary>
        internal static int RoundToInt32(Double d)
        {
            return d >= 0 ? (int)(d + 0.5) : (int)(d - 0.5);
        }

        /// <summary>
        /// Generic form of the same rule: half is built as One scaled by 2^-1, then added or
        /// subtracted according to the sign before Operations&lt;A&gt;.ToInt32 converts the result.
        /// </summary>
        internal static int RoundToInt32<A>(A a)
        {
            A half = Operations<A>.ScaleByPowerOfTwo(
                Operations<A>.One, -1);
            if (Operations<A>.GreaterThanOrEqual(
                a, Operations<A>.Zero))
                return Operations<A>.ToInt32(Operations<A>.Add(a, half));
            else
                return Operations<A>.ToInt32(Operations<A>.Subtract(a, half));
        }

        /// <summary>
        /// Returns the magnitude of value with the sign of sign; a zero sign counts as
        /// non-negative, so CopySign(-3, 0) gives 3.
        /// </summary>
        internal static A CopySign<A>(A value, A sign)
        {
            return Operations<A>.Compare(sign, Operations<A>.Zero) >= 0
                ? Operations<A>.Abs(value)
                : Operations<A>.Negate(Operations<A>.Abs(value));
        }

        /// <summary>
        /// Because -0.0 &gt;= 0 holds, a negative-zero sign gives a positive result, and a NaN sign
        /// gives a negative one since comparisons with NaN are false.
        /// </summary>
        internal static Double CopySign(Double value, Double sign)
        {
            return sign >= 0d ? Math.Abs(value) : -Math.Abs(value);
        }

        internal static Single CopySign(Single value, Single sign)
        {
            return sign >= 0f ? Math.Abs(value) : -Math.Abs(value);
        }

        /// <summary>
        /// Math.Abs throws OverflowException when value is Int32.MinValue.
        /// </summary>
        internal static Int32 CopySign(Int32 value, Int32 sign)
        {
            return sign >= 0 ? Math.Abs(value) : -Math.Abs(value);
        }
        #endregion
        #endregion
    }
}
