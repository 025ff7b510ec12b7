/*
 * Declares, as two generic interfaces, the dense and the sparse linear algebra operations an
 * implementation supplies for element type T; both also extend IImplementation and IParallelized,
 * so any implementer must satisfy those as well. Dense members take vectors as ArraySlice<T> with
 * an explicit element count and matrices as Array2D<T> with explicit dimensions. The sparse
 * interface instead passes sparse data as value arrays with integer index arrays. Many members
 * share a name and differ only in argument shape, so the parameter list of a call selects the
 * vector, matrix-vector or matrix-matrix form.
 */
using Extreme.Collections;

namespace Extreme.Mathematics.Implementation
{
    /// <summary>
    /// Defines the dense linear algebra operations that an implementation provides.
    /// </summary>
    public interface ILinearAlgebraOperations<T> : IImplementation, IParallelized
    {
        /// <summary>
        /// Each vector operation takes its element count n as a separate argument rather than
        /// reading a length from the slice.
        /// </summary>
        void MultiplyInPlace(int n, T alpha, ArraySlice<T> x);
        void MultiplyAndAddInPlace(int n, T alpha, ArraySlice<T> x, ArraySlice<T> y);
        void Swap(int n, ArraySlice<T> x, ArraySlice<T> y);
        void Copy(int n, ArraySlice<T> x, ArraySlice<T> y);
        T TwoNorm(int n, ArraySlice<T> x);
        T OneNorm(int n, ArraySlice<T> x);
        /// <summary>
        /// Returns a position as int, unlike the norm members, which return T.
        /// </summary>
        int AbsoluteMaxIndex(int n, ArraySlice<T> x);
        /// <summary>
        /// All four arguments are passed by ref, so an implementation can both read and overwrite
        /// each of them.
        /// </summary>
        void CreateGivensRotation(ref T a, ref T b, ref T c, ref T s);
        void Rotate(int n, ArraySlice<T> x, ArraySlice<T> y, T c, T s);
        /// <summary>
        /// Matrix-vector overload: a transpose option, dimensions m and n, scale factors alpha and
        /// beta, matrix a and vectors x and y.
        /// </summary>
        void MultiplyAndAddInPlace(TransposeOperation transposeOperation, int m, int n, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y);
        /// <summary>
        /// TriangularMultiplyInPlace and TriangularSolveInPlace take identical parameter lists, so
        /// switching a call from one to the other needs no argument changes.
        /// </summary>
        void TriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transposeOperation, MatrixDiagonal diagonal, int n, Array2D<T> a, ArraySlice<T> x);
        void TriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transposeOperation, MatrixDiagonal diagonal, int n, Array2D<T> a, ArraySlice<T> x);
        void SymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y);
        void RankUpdate(int m, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a);
        void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, Array2D<T> a);
        void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a);
        /// <summary>
        /// The band members repeat the dense signatures with band widths added: kl and ku here, a
        /// single k in the symmetric and triangular forms.
        /// </summary>
        void BandMultiplyAndAddInPlace(TransposeOperation transposeOperation, int m, int n, int kl, int ku, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y);
        void BandSymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, int k, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y);
        void BandTriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transposeOperation, MatrixDiagonal diagonal, int n, int k, Array2D<T> a, ArraySlice<T> x);
        void BandTriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transposeOperation, MatrixDiagonal diagonal, int n, int k, Array2D<T> a, ArraySlice<T> x);
        /// <summary>
        /// Matrix-matrix overload, with separate transpose options for a and b and three dimensions
        /// m, n and k.
        /// </summary>
        void MultiplyAndAddInPlace(TransposeOperation transA, TransposeOperation transB, int m, int n, int k, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c);
        void SymmetricMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c);
        void TriangularMultiplyInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, T alpha, Array2D<T> a, Array2D<T> b);
        void TriangularSolveInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, T alpha, Array2D<T> a, Array2D<T> b);
        /// <summary>
        /// SymmetricRankUpdate has three overloads: one vector x, two vectors x and y, or matrices
        /// with a transpose option and beta.
        /// </summary>
        void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, T beta, Array2D<T> c);
        void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c);
        T DotProduct(int n, ArraySlice<T> x, ArraySlice<T> y);
        T ConjugateDotProduct(int n, ArraySlice<T> x, ArraySlice<T> y);
        T RealOneNorm(int n, ArraySlice<T> x);
        /// <summary>
        /// The Hermitian and conjugate members mirror the symmetric and general ones with identical
        /// parameter lists; HermitianRankUpdate matches SymmetricRankUpdate overload by overload,
        /// and ConjugateRankUpdate matches RankUpdate.
        /// </summary>
        void HermitianMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y);
        void ConjugateRankUpdate(int m, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a);
        void HermitianRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, Array2D<T> a);
        void HermitianRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a);
        void HermitianMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c);
        void HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, T beta, Array2D<T> c);
        void HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c);
        void Copy(MatrixTriangle storageTriangle, int m, int n, Array2D<T> a, Array2D<T> b);
        /// <summary>
        /// Each norm member returns its result as T, the element type, and takes a MatrixNorm to
        /// pick the norm; the triangular, symmetric and Hermitian variants add the storage options
        /// of their matrix kind.
        /// </summary>
        T FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<T> a);
        T TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<T> a);
        T SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<T> a);
        T HermitianMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<T> a);
    }

    /// <summary>
    /// Defines the sparse linear algebra operations that an implementation provides.
    /// </summary>
    public interface ISparseLinearAlgebraOperations<T> : IImplementation, IParallelized
    {
        /// <summary>
        /// The sparse vector is passed as a value array x with a matching index array indx, while
        /// the dense operand y stays an ArraySlice.
        /// </summary>
        T DotProduct(int n, Array1D<T> x, Array1D<int> indx, ArraySlice<T> y);
        void ScaleAndAddInPlace(int n, T alpha, Array1D<T> x, Array1D<int> indx, ArraySlice<T> y);
        /// <summary>
        /// Gather and GatherAndZero list the dense slice y first, whereas Scatter lists x and indx
        /// first and y last.
        /// </summary>
        void Gather(int n, ArraySlice<T> y, Array1D<T> x, Array1D<int> indx);
        void GatherAndZero(int n, ArraySlice<T> y, Array1D<T> x, Array1D<int> indx);
        void Scatter(int n, Array1D<T> x, Array1D<int> indx, ArraySlice<T> y);
        /// <summary>
        /// The sparse matrix arrives as raw arrays a, aRows, aPointerB and aPointerE plus
        /// structure, triangle and diagonal options instead of an Array2D; the overload below swaps
        /// slices x and y for Array2D b and c and adds a dimension n.
        /// </summary>
        void MultiplyAndAddInPlace(TransposeOperation transA, int m, int k, T alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, T[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<T> x, T beta, ArraySlice<T> y);
        /// <summary>
        /// Unlike the dense TriangularSolveInPlace, this takes separate input x and output y slices
        /// and an alpha factor.
        /// </summary>
        void TriangularSolve(TransposeOperation transA, int m, T alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, T[] a, int[] aRows, int[] aPointerB, int[] aPointerE, ArraySlice<T> x, ArraySlice<T> y);
        void MultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int k, T alpha, MatrixStructure structure, MatrixTriangle storageTriangle, MatrixDiagonal matrixDiagonal, T[] a, int[] aRows, int[] aPointerB, int[] aPointerE, Array2D<T> b, T beta, Array2D<T> c);
    }
}
