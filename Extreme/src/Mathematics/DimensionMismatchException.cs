using System;
using System.Runtime.Serialization;

namespace Extreme.Mathematics
{
    /// <summary>
    /// The exception that is thrown when a dimension of an argument does not match a dimension of
    /// the object or of another argument.
    /// </summary>
    [Serializable]
    public class DimensionMismatchException : ArgumentException
    {
        public DimensionMismatchException()
            : base("The dimensions of the arguments do not match.")
        {
        }

        public DimensionMismatchException(string message)
            : base(message)
        {
        }

        public DimensionMismatchException(DimensionType dimension, string paramName)
            : base(string.Format("The {0} of '{1}' does not match.", Describe(dimension), paramName), paramName)
        {
        }

        public DimensionMismatchException(DimensionType dimension, string paramName, string message)
            : base(message, paramName)
        {
        }

        /// <summary>
        /// The given dimension of paramName does not match the other dimension of this object.
        /// </summary>
        public DimensionMismatchException(DimensionType dimension, string paramName, DimensionType otherDimension)
            : base(string.Format("The {0} of '{1}' does not match the {2}.", Describe(dimension), paramName, Describe(otherDimension)), paramName)
        {
        }

        /// <summary>
        /// The given dimension of paramName does not match the other dimension of otherParamName.
        /// </summary>
        public DimensionMismatchException(DimensionType dimension, string paramName, DimensionType otherDimension, string otherParamName)
            : base(string.Format("The {0} of '{1}' does not match the {2} of '{3}'.", Describe(dimension), paramName, Describe(otherDimension), otherParamName), paramName)
        {
        }

        protected DimensionMismatchException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        private static string Describe(DimensionType dimension)
        {
            switch (dimension)
            {
                case DimensionType.Row:
                    return "number of rows";
                case DimensionType.Column:
                    return "number of columns";
                case DimensionType.Length:
                    return "length";
                default:
                    return "dimension";
            }
        }
    }

    /// <summary>
    /// The exception that is thrown when an operation that needs a square matrix gets one that is not.
    /// </summary>
    [Serializable]
    public class MatrixNotSquareException : ArgumentException
    {
        public MatrixNotSquareException()
            : base("The matrix is not square.")
        {
        }

        public MatrixNotSquareException(string paramName)
            : base("The matrix is not square.", paramName)
        {
        }

        protected MatrixNotSquareException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }

    /// <summary>
    /// The exception that is thrown when there are fewer observations than a calculation needs.
    /// </summary>
    [Serializable]
    public class InsufficientDataException : InvalidOperationException
    {
        public InsufficientDataException(string message)
            : base(message)
        {
        }

        public InsufficientDataException(int requiredCount)
            : base(string.Format("At least {0} observations are required.", requiredCount))
        {
        }

        public InsufficientDataException(int requiredCount, int actualCount)
            : base(string.Format("At least {0} observations are required; there are {1}.", requiredCount, actualCount))
        {
        }

        public InsufficientDataException(string message, int requiredCount, int actualCount)
            : base(message)
        {
        }

        protected InsufficientDataException(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }
    }
}
