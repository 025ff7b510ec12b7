using System;
using System.Runtime.Serialization;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The exception that is thrown when a <see cref="Matrix"/> is found not to be positive definite.
    /// </summary>
    [Serializable]
    public class MatrixNotPositiveDefiniteException : System.ArithmeticException
    {
        /// <summary>
        /// Initializes a new instance of the <strong>MatrixNotPositiveDefiniteException</strong> class.
        /// </summary>
        public MatrixNotPositiveDefiniteException()
            : base(StringResources.GetString("matrixNotPositiveDefinite"))
        {
        }

        /// <summary>
        /// Initializes a new instance of the <strong>MatrixNotPositiveDefiniteException</strong> class
        /// with a specified error message.
        /// </summary>
        /// <param name="message">The error message that explains the reason for the exception.</param>
        public MatrixNotPositiveDefiniteException(string message)
            : base(message)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <strong>MatrixNotPositiveDefiniteException</strong> class with a specified error
        /// message and a reference to the inner exception that is the cause of this exception.
        /// </summary>
        /// <param name="message">The error message that explains the reason for the exception.</param>
        /// <param name="innerException">
        /// The exception that is the cause of the current exception, or a null reference
        /// (<b>Nothing</b> in Visual Basic) if no inner exception is specified.
        /// </param>
        public MatrixNotPositiveDefiniteException(string message, Exception innerException)
            : base(message, innerException)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <strong>MatrixNotPositiveDefiniteException</strong> class with serialized data.
        /// </summary>
        /// <param name="serializationInfo">The object that holds the serialized object data.</param>
        /// <param name="streamingContext">The contextual information about the source or destination.</param>
        /// <exception cref="ArgumentNullException"><paramref name="serializationInfo"/> is null reference (<b>Nothing</b> in Visual Basic).</exception>
        /// <exception cref="SerializationException">The class name is null or <see cref="HResult"/> is zero (0).</exception>
        protected MatrixNotPositiveDefiniteException(SerializationInfo serializationInfo, StreamingContext streamingContext)
            : base(serializationInfo, streamingContext)
        {
        }
    }
}
