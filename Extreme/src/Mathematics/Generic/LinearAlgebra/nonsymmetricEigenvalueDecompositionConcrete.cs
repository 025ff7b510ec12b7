/*
 * Declares the backing fields for the raw eigenvectors and the complex eigenvalues and
 * eigenvectors that the properties return.
 */
namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    public abstract partial class NonsymmetricEigenvalueDecomposition<T> : EigenvalueDecomposition<T>
    {
        private Matrix<T> rawEigenvectors;
        private Vector<Complex<T>> complexEigenvalues;
        private Matrix<Complex<T>> complexEigenvectors;
    }
}
