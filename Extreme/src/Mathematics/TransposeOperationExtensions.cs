namespace Extreme.Mathematics
{
    /// <summary>
    /// Questions and changes on a <see cref="TransposeOperation"/>, whose Transpose and Conjugate
    /// values are bits.
    /// </summary>
    internal static class TransposeOperationExtensions
    {
        /// <summary>
        /// True for Transpose and ConjugateTranspose: rows and columns change places.
        /// </summary>
        public static bool IsTransposed(this TransposeOperation operation)
        {
            return (operation & TransposeOperation.Transpose) != 0;
        }

        /// <summary>
        /// The operation with the transpose bit flipped and the conjugation kept: None and
        /// Transpose change places, as do Conjugate and ConjugateTranspose.
        /// </summary>
        public static TransposeOperation Opposite(this TransposeOperation operation)
        {
            return operation ^ TransposeOperation.Transpose;
        }
    }
}
