/*
 * Exposes the raw real eigenvector matrix, running the decomposition on first access; the dense
 * implementation stores conjugate pairs as adjacent columns.
 */
namespace Extreme.Mathematics.Generic.LinearAlgebra
{
    partial class NonsymmetricEigenvalueDecomposition<T>
    {
        public Matrix<T> RawEigenvectors
        {
            get
            {
                Decompose();
                return this.rawEigenvectors;
            }
            protected set { this.rawEigenvectors = value; }
        }
    }
}
