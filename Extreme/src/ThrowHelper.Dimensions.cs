using Extreme.Mathematics;

namespace Extreme
{
    internal static partial class ThrowHelper
    {
        /// <summary>
        /// The exception for an operand whose row count does not match.
        /// </summary>
        public static DimensionMismatchException RowCountMismatch(string name)
        {
            return new DimensionMismatchException(DimensionType.Row, name, DimensionType.Row);
        }

        public static DimensionMismatchException RowCountMismatch(string name, string otherName)
        {
            return new DimensionMismatchException(DimensionType.Row, name, DimensionType.Row, otherName);
        }

        /// <summary>
        /// The exception for an operand whose column count does not match.
        /// </summary>
        public static DimensionMismatchException ColumnCountMismatch(string name)
        {
            return new DimensionMismatchException(DimensionType.Column, name, DimensionType.Column);
        }

        public static DimensionMismatchException ColumnCountMismatch(string name, string otherName)
        {
            return new DimensionMismatchException(DimensionType.Column, name, DimensionType.Column, otherName);
        }
    }
}
