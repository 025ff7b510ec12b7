/*
 * Exposes the complex eigenvectors, one column per eigenvalue, running the decomposition first;
 * derived classes assign them through the protected setter.
 */
namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class NonsymmetricEigenvalueDecomposition<T>
    {
        public Matrix<Complex<T>> ComplexEigenvectors
        {
            get
            {
                Decompose();
                return this.complexEigenvectors;
            }
            protected set { this.complexEigenvectors = value; }
        }
    }
}
