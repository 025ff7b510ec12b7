using System;
using Extreme.Collections;
using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.Generic.LinearAlgebra.Implementation
{
    /// <summary>
    /// The BLAS operations of GenericBlas&lt;T&gt; that the other parts do not write out, for the
    /// real type T and for Complex&lt;T&gt;. Each one runs a kernel written once over the element
    /// type U, with the arithmetic of Operations&lt;U&gt;; conjugation is the identity for real U.
    /// </summary>
    public partial class GenericBlas<T>
    {
        public override string Name
        {
            get { return "Generic BLAS for " + typeof(T).ToString(); }
        }

        public override System.Reflection.ProcessorArchitecture Platform
        {
            get { return System.Reflection.ProcessorArchitecture.MSIL; }
        }

        #region Kernels over the element type U

        private static U Conj<U>(U x) { return Operations<U>.Conjugate(x); }
        private static U Mul<U>(U x, U y) { return Operations<U>.Multiply(x, y); }
        private static U Add<U>(U x, U y) { return Operations<U>.Add(x, y); }

        private static T AbsReal(T x) { return Operations<T>.Abs(x); }
        private static T AbsComplex(Complex<T> x) { return x.Magnitude; }
        private static T AbsSumComplex(Complex<T> x) { return Operations<T>.Add(Operations<T>.Abs(x.Re), Operations<T>.Abs(x.Im)); }
        private static Complex<T> ToComplex(T x) { return new Complex<T>(x, Operations<T>.Zero); }

        /// <summary>Element (i,j) of op(A).</summary>
        private static U OpElement<U>(TransposeOperation trans, Array2D<U> a, int i, int j)
        {
            switch (trans)
            {
                case TransposeOperation.None: return a[i, j];
                case TransposeOperation.Transpose: return a[j, i];
                case TransposeOperation.Conjugate: return Conj(a[i, j]);
                default: return Conj(a[j, i]);
            }
        }

        private static void Scale<U>(int n, U alpha, ArraySlice<U> x)
        {
            for (int i = 0; i < n; i++)
                x[i] = Mul(alpha, x[i]);
        }

        private static void Axpy<U>(int n, U alpha, ArraySlice<U> x, ArraySlice<U> y)
        {
            if (Operations<U>.IsZero(alpha)) return;
            for (int i = 0; i < n; i++)
                y[i] = Add(y[i], Mul(alpha, x[i]));
        }

        private static void SwapK<U>(int n, ArraySlice<U> x, ArraySlice<U> y)
        {
            for (int i = 0; i < n; i++)
            {
                U t = x[i]; x[i] = y[i]; y[i] = t;
            }
        }

        private static void CopyK<U>(int n, ArraySlice<U> x, ArraySlice<U> y)
        {
            for (int i = 0; i < n; i++)
                y[i] = x[i];
        }

        private static U Dot<U>(int n, ArraySlice<U> x, ArraySlice<U> y, bool conjugate)
        {
            U sum = Operations<U>.Zero;
            for (int i = 0; i < n; i++)
                sum = Add(sum, Mul(conjugate ? Conj(x[i]) : x[i], y[i]));
            return sum;
        }

        private static int MaxIndex<U>(int n, ArraySlice<U> x, Func<U, T> abs)
        {
            int index = 0;
            T max = Operations<T>.Zero;
            for (int i = 0; i < n; i++)
            {
                T v = abs(x[i]);
                if (Operations<T>.GreaterThan(v, max)) { max = v; index = i; }
            }
            return index;
        }

        private static T SumAbs<U>(int n, ArraySlice<U> x, Func<U, T> abs)
        {
            T sum = Operations<T>.Zero;
            for (int i = 0; i < n; i++)
                sum = Operations<T>.Add(sum, abs(x[i]));
            return sum;
        }

        /// <summary>The Euclidean norm, scaled by the largest magnitude so that the squares cannot overflow.</summary>
        private static T Norm2<U>(int n, ArraySlice<U> x, Func<U, T> abs)
        {
            T scale = Operations<T>.Zero;
            for (int i = 0; i < n; i++)
                scale = Operations<T>.Max(scale, abs(x[i]));
            if (Operations<T>.IsZero(scale)) return scale;
            T sum = Operations<T>.Zero;
            for (int i = 0; i < n; i++)
            {
                T r = Operations<T>.Divide(abs(x[i]), scale);
                sum = Operations<T>.Add(sum, Operations<T>.Multiply(r, r));
            }
            return Operations<T>.Multiply(scale, Operations<T>.Sqrt(sum));
        }

        private static void RotateK<U>(int n, ArraySlice<U> x, ArraySlice<U> y, U c, U s)
        {
            for (int i = 0; i < n; i++)
            {
                U xi = x[i], yi = y[i];
                x[i] = Add(Mul(c, xi), Mul(s, yi));
                y[i] = Operations<U>.Subtract(Mul(c, yi), Mul(Conj(s), xi));
            }
        }

        /// <summary>y := alpha*op(A)*x + beta*y for the m-by-n matrix A.</summary>
        private static void Gemv<U>(TransposeOperation trans, int m, int n, U alpha, Array2D<U> a, ArraySlice<U> x, U beta, ArraySlice<U> y)
        {
            bool none = trans == TransposeOperation.None || trans == TransposeOperation.Conjugate;
            int rows = none ? m : n, cols = none ? n : m;
            for (int i = 0; i < rows; i++)
            {
                U sum = Operations<U>.Zero;
                if (!Operations<U>.IsZero(alpha))
                    for (int j = 0; j < cols; j++)
                        sum = Add(sum, Mul(OpElement(trans, a, i, j), x[j]));
                U yi = Operations<U>.IsZero(beta) ? Operations<U>.Zero : Mul(beta, y[i]);
                y[i] = Add(yi, Mul(alpha, sum));
            }
        }

        /// <summary>y := alpha*op(A)*x + beta*y for the m-by-n band matrix A with kl sub- and ku superdiagonals.</summary>
        private static void Gbmv<U>(TransposeOperation trans, int m, int n, int kl, int ku, U alpha, Array2D<U> a, ArraySlice<U> x, U beta, ArraySlice<U> y)
        {
            bool none = trans == TransposeOperation.None || trans == TransposeOperation.Conjugate;
            bool conj = trans == TransposeOperation.Conjugate || trans == TransposeOperation.ConjugateTranspose;
            int rows = none ? m : n, cols = none ? n : m;
            U[] result = new U[rows];
            for (int i = 0; i < rows; i++) result[i] = Operations<U>.Zero;
            for (int j = 0; j < n; j++)
                for (int i = Math.Max(0, j - ku); i <= Math.Min(m - 1, j + kl); i++)
                {
                    U aij = a[ku + i - j, j];
                    if (conj) aij = Conj(aij);
                    if (none) result[i] = Add(result[i], Mul(aij, x[j]));
                    else result[j] = Add(result[j], Mul(aij, x[i]));
                }
            for (int i = 0; i < rows; i++)
            {
                U yi = Operations<U>.IsZero(beta) ? Operations<U>.Zero : Mul(beta, y[i]);
                y[i] = Add(yi, Mul(alpha, result[i]));
            }
        }

        /// <summary>Element (i,j) of the full symmetric (or Hermitian) matrix whose storage triangle is in a.</summary>
        private static U SymElement<U>(MatrixTriangle triangle, Array2D<U> a, int i, int j, bool hermitian)
        {
            bool stored = triangle == MatrixTriangle.Upper ? i <= j : i >= j;
            if (stored) return a[i, j];
            return hermitian ? Conj(a[j, i]) : a[j, i];
        }

        private static void Symv<U>(MatrixTriangle triangle, int n, U alpha, Array2D<U> a, ArraySlice<U> x, U beta, ArraySlice<U> y, bool hermitian)
        {
            U[] result = new U[n];
            for (int i = 0; i < n; i++)
            {
                U sum = Operations<U>.Zero;
                for (int j = 0; j < n; j++)
                    sum = Add(sum, Mul(SymElement(triangle, a, i, j, hermitian), x[j]));
                result[i] = sum;
            }
            for (int i = 0; i < n; i++)
            {
                U yi = Operations<U>.IsZero(beta) ? Operations<U>.Zero : Mul(beta, y[i]);
                y[i] = Add(yi, Mul(alpha, result[i]));
            }
        }

        private static U BandSymElement<U>(MatrixTriangle triangle, int k, Array2D<U> a, int i, int j)
        {
            if (Math.Abs(i - j) > k) return Operations<U>.Zero;
            if (triangle == MatrixTriangle.Upper)
                return i <= j ? a[k + i - j, j] : a[k + j - i, i];
            return i >= j ? a[i - j, j] : a[j - i, i];
        }

        /// <summary>Element (i,j) of the triangular matrix (band or full) that accessor reads in its storage triangle.</summary>
        private static U TriElement<U>(MatrixTriangle triangle, MatrixDiagonal diag, Func<int, int, U> stored, int i, int j)
        {
            if (i == j && diag == MatrixDiagonal.UnitDiagonal) return Operations<U>.One;
            bool inTriangle = triangle == MatrixTriangle.Upper ? i <= j : i >= j;
            return inTriangle ? stored(i, j) : Operations<U>.Zero;
        }

        /// <summary>Element (i,j) of op(T) for the triangular matrix T.</summary>
        private static U OpTriElement<U>(MatrixTriangle triangle, TransposeOperation trans, MatrixDiagonal diag, Func<int, int, U> stored, int i, int j)
        {
            switch (trans)
            {
                case TransposeOperation.None: return TriElement(triangle, diag, stored, i, j);
                case TransposeOperation.Transpose: return TriElement(triangle, diag, stored, j, i);
                case TransposeOperation.Conjugate: return Conj(TriElement(triangle, diag, stored, i, j));
                default: return Conj(TriElement(triangle, diag, stored, j, i));
            }
        }

        /// <summary>Whether op(T) is upper triangular.</summary>
        private static bool OpIsUpper(MatrixTriangle triangle, TransposeOperation trans)
        {
            bool transposed = trans == TransposeOperation.Transpose || trans == TransposeOperation.ConjugateTranspose;
            return (triangle == MatrixTriangle.Upper) != transposed;
        }

        /// <summary>x := op(T)*x for the triangular matrix T of order n.</summary>
        private static void Trmv<U>(MatrixTriangle triangle, TransposeOperation trans, MatrixDiagonal diag, int n, Func<int, int, U> stored, ArraySlice<U> x)
        {
            U[] result = new U[n];
            bool upper = OpIsUpper(triangle, trans);
            for (int i = 0; i < n; i++)
            {
                U sum = Operations<U>.Zero;
                int first = upper ? i : 0, last = upper ? n - 1 : i;
                for (int j = first; j <= last; j++)
                    sum = Add(sum, Mul(OpTriElement(triangle, trans, diag, stored, i, j), x[j]));
                result[i] = sum;
            }
            for (int i = 0; i < n; i++)
                x[i] = result[i];
        }

        /// <summary>Solves op(T)*x = b for the triangular matrix T of order n; b is passed in x and overwritten.</summary>
        private static void Trsv<U>(MatrixTriangle triangle, TransposeOperation trans, MatrixDiagonal diag, int n, Func<int, int, U> stored, ArraySlice<U> x)
        {
            if (OpIsUpper(triangle, trans))
            {
                for (int i = n - 1; i >= 0; i--)
                {
                    U sum = x[i];
                    for (int j = i + 1; j < n; j++)
                        sum = Operations<U>.Subtract(sum, Mul(OpTriElement(triangle, trans, diag, stored, i, j), x[j]));
                    x[i] = diag == MatrixDiagonal.UnitDiagonal ? sum : Operations<U>.Divide(sum, OpTriElement(triangle, trans, diag, stored, i, i));
                }
            }
            else
            {
                for (int i = 0; i < n; i++)
                {
                    U sum = x[i];
                    for (int j = 0; j < i; j++)
                        sum = Operations<U>.Subtract(sum, Mul(OpTriElement(triangle, trans, diag, stored, i, j), x[j]));
                    x[i] = diag == MatrixDiagonal.UnitDiagonal ? sum : Operations<U>.Divide(sum, OpTriElement(triangle, trans, diag, stored, i, i));
                }
            }
        }

        private static Func<int, int, U> Full<U>(Array2D<U> a) { return (i, j) => a[i, j]; }

        private static Func<int, int, U> Band<U>(MatrixTriangle triangle, int k, Array2D<U> a)
        {
            if (triangle == MatrixTriangle.Upper)
                return (i, j) => j - i > k ? Operations<U>.Zero : a[k + i - j, j];
            return (i, j) => i - j > k ? Operations<U>.Zero : a[i - j, j];
        }

        /// <summary>
        /// B := alpha*op(A)*B (left) or alpha*B*op(A) (right) for the m-by-n matrix B and the
        /// triangular A; with solve, B := alpha*inv(op(A))*B or alpha*B*inv(op(A)).
        /// </summary>
        private static void Trmm<U>(MatrixOperationSide side, MatrixTriangle triangle, TransposeOperation trans, MatrixDiagonal diag, int m, int n, U alpha, Array2D<U> a, Array2D<U> b, bool solve)
        {
            Func<int, int, U> stored = Full(a);
            if (side == MatrixOperationSide.Left)
            {
                // Each column of B is one vector for op(A).
                U[] column = new U[m];
                for (int j = 0; j < n; j++)
                {
                    for (int i = 0; i < m; i++) column[i] = Mul(alpha, b[i, j]);
                    var slice = new ArraySlice<U>(column);
                    if (solve) Trsv(triangle, trans, diag, m, stored, slice);
                    else Trmv(triangle, trans, diag, m, stored, slice);
                    for (int i = 0; i < m; i++) b[i, j] = column[i];
                }
            }
            else
            {
                // A row r of B times op(A) is op(A)ᵀ times rᵀ: transpose the operation.
                TransposeOperation t;
                switch (trans)
                {
                    case TransposeOperation.None: t = TransposeOperation.Transpose; break;
                    case TransposeOperation.Transpose: t = TransposeOperation.None; break;
                    case TransposeOperation.Conjugate: t = TransposeOperation.ConjugateTranspose; break;
                    default: t = TransposeOperation.Conjugate; break;
                }
                U[] row = new U[n];
                for (int i = 0; i < m; i++)
                {
                    for (int j = 0; j < n; j++) row[j] = Mul(alpha, b[i, j]);
                    var slice = new ArraySlice<U>(row);
                    if (solve) Trsv(triangle, t, diag, n, stored, slice);
                    else Trmv(triangle, t, diag, n, stored, slice);
                    for (int j = 0; j < n; j++) b[i, j] = row[j];
                }
            }
        }

        /// <summary>C := alpha*op(A)*op(B) + beta*C, C m-by-n, op(A) m-by-k.</summary>
        private static void Gemm<U>(TransposeOperation transA, TransposeOperation transB, int m, int n, int k, U alpha, Array2D<U> a, Array2D<U> b, U beta, Array2D<U> c)
        {
            for (int j = 0; j < n; j++)
                for (int i = 0; i < m; i++)
                {
                    U sum = Operations<U>.Zero;
                    if (!Operations<U>.IsZero(alpha))
                        for (int l = 0; l < k; l++)
                            sum = Add(sum, Mul(OpElement(transA, a, i, l), OpElement(transB, b, l, j)));
                    U cij = Operations<U>.IsZero(beta) ? Operations<U>.Zero : Mul(beta, c[i, j]);
                    c[i, j] = Add(cij, Mul(alpha, sum));
                }
        }

        /// <summary>C := alpha*A*B + beta*C (left) or alpha*B*A + beta*C (right) for the symmetric or Hermitian A.</summary>
        private static void Symm<U>(MatrixOperationSide side, MatrixTriangle triangle, int m, int n, U alpha, Array2D<U> a, Array2D<U> b, U beta, Array2D<U> c, bool hermitian)
        {
            U[] result = new U[m * n];
            for (int j = 0; j < n; j++)
                for (int i = 0; i < m; i++)
                {
                    U sum = Operations<U>.Zero;
                    if (side == MatrixOperationSide.Left)
                        for (int l = 0; l < m; l++)
                            sum = Add(sum, Mul(SymElement(triangle, a, i, l, hermitian), b[l, j]));
                    else
                        for (int l = 0; l < n; l++)
                            sum = Add(sum, Mul(b[i, l], SymElement(triangle, a, l, j, hermitian)));
                    result[i + j * m] = sum;
                }
            for (int j = 0; j < n; j++)
                for (int i = 0; i < m; i++)
                {
                    U cij = Operations<U>.IsZero(beta) ? Operations<U>.Zero : Mul(beta, c[i, j]);
                    c[i, j] = Add(cij, Mul(alpha, result[i + j * m]));
                }
        }

        private static bool InTriangle(MatrixTriangle triangle, int i, int j)
        {
            return triangle == MatrixTriangle.Upper ? i <= j : i >= j;
        }

        /// <summary>
        /// The storage triangle of C := alpha*x*op(y) + alpha2*y*op(x) + A, where op conjugates for the
        /// Hermitian updates; second is false for the rank-1 update alpha*x*op(x).
        /// </summary>
        private static void RankUpdateK<U>(MatrixTriangle triangle, int n, U alpha, ArraySlice<U> x, ArraySlice<U> y, bool second, U alpha2, bool conjugate, Array2D<U> a)
        {
            for (int j = 0; j < n; j++)
                for (int i = 0; i < n; i++)
                {
                    if (!InTriangle(triangle, i, j)) continue;
                    U yj = conjugate ? Conj(y[j]) : y[j];
                    U v = Mul(alpha, Mul(x[i], yj));
                    if (second)
                    {
                        U xj = conjugate ? Conj(x[j]) : x[j];
                        v = Add(v, Mul(alpha2, Mul(y[i], xj)));
                    }
                    a[i, j] = Add(a[i, j], v);
                }
        }

        /// <summary>
        /// The storage triangle of C := alpha*op(A)*op(B)ᵀ + alpha2*op(B)*op(A)ᵀ + beta*C (ᵀ conjugates
        /// when conjugate is set), op(A) n-by-k; second is false for alpha*op(A)*op(A)ᵀ + beta*C.
        /// </summary>
        private static void Syrk<U>(MatrixTriangle triangle, TransposeOperation trans, int n, int k, U alpha, Array2D<U> a, Array2D<U> b, bool second, U alpha2, U beta, bool conjugate, Array2D<U> c)
        {
            bool none = trans == TransposeOperation.None;
            // For the Hermitian updates op(A) = A^H conjugates as it transposes.
            Func<Array2D<U>, int, int, U> el = (x, i, l) => none ? x[i, l] : (conjugate ? Conj(x[l, i]) : x[l, i]);
            for (int j = 0; j < n; j++)
                for (int i = 0; i < n; i++)
                {
                    if (!InTriangle(triangle, i, j)) continue;
                    U sum = Operations<U>.Zero;
                    for (int l = 0; l < k; l++)
                    {
                        U bj = el(b, j, l);
                        sum = Add(sum, Mul(alpha, Mul(el(a, i, l), conjugate ? Conj(bj) : bj)));
                        if (second)
                        {
                            U aj = el(a, j, l);
                            sum = Add(sum, Mul(alpha2, Mul(el(b, i, l), conjugate ? Conj(aj) : aj)));
                        }
                    }
                    U cij = Operations<U>.IsZero(beta) ? Operations<U>.Zero : Mul(beta, c[i, j]);
                    c[i, j] = Add(cij, sum);
                }
        }

        private static void CopyTriangle<U>(MatrixTriangle triangle, int m, int n, Array2D<U> a, Array2D<U> b)
        {
            for (int j = 0; j < n; j++)
                for (int i = 0; i < m; i++)
                    if (InTriangle(triangle, i, j))
                        b[i, j] = a[i, j];
        }

        /// <summary>The norm of the m-by-n matrix whose element (i,j) element gives.</summary>
        private static T MatrixNormK<U>(MatrixNorm norm, int m, int n, Func<int, int, U> element, Func<U, T> abs)
        {
            if (m == 0 || n == 0) return Operations<T>.Zero;
            T result = Operations<T>.Zero;
            switch (norm)
            {
                case MatrixNorm.OneNorm:
                    for (int j = 0; j < n; j++)
                    {
                        T sum = Operations<T>.Zero;
                        for (int i = 0; i < m; i++) sum = Operations<T>.Add(sum, abs(element(i, j)));
                        result = Operations<T>.Max(result, sum);
                    }
                    return result;
                case MatrixNorm.InfinityNorm:
                    for (int i = 0; i < m; i++)
                    {
                        T sum = Operations<T>.Zero;
                        for (int j = 0; j < n; j++) sum = Operations<T>.Add(sum, abs(element(i, j)));
                        result = Operations<T>.Max(result, sum);
                    }
                    return result;
                case MatrixNorm.Maximum:
                    for (int j = 0; j < n; j++)
                        for (int i = 0; i < m; i++)
                            result = Operations<T>.Max(result, abs(element(i, j)));
                    return result;
                default:
                    {
                        T scale = MatrixNormK(MatrixNorm.Maximum, m, n, element, abs);
                        if (Operations<T>.IsZero(scale)) return scale;
                        for (int j = 0; j < n; j++)
                            for (int i = 0; i < m; i++)
                            {
                                T r = Operations<T>.Divide(abs(element(i, j)), scale);
                                result = Operations<T>.Add(result, Operations<T>.Multiply(r, r));
                            }
                        return Operations<T>.Multiply(scale, Operations<T>.Sqrt(result));
                    }
            }
        }

        /// <summary>The modified Givens transformation H of param applied to the pairs (x[i], y[i]).</summary>
        private static void ApplyModifiedRotation(int n, ArraySlice<T> x, ArraySlice<T> y, T[] param)
        {
            T flag = param[0];
            T h11, h12, h21, h22;
            int f = Operations<T>.ToInt32(flag);
            if (f == -2) return;
            if (f == -1) { h11 = param[1]; h21 = param[2]; h12 = param[3]; h22 = param[4]; }
            else if (f == 0) { h11 = Operations<T>.One; h21 = param[2]; h12 = param[3]; h22 = Operations<T>.One; }
            else { h11 = param[1]; h21 = Operations<T>.MinusOne; h12 = Operations<T>.One; h22 = param[4]; }
            for (int i = 0; i < n; i++)
            {
                T w = x[i], z = y[i];
                x[i] = Add(Mul(w, h11), Mul(z, h12));
                y[i] = Add(Mul(w, h21), Mul(z, h22));
            }
        }

        #endregion

        #region Real operations

        public override void MultiplyInPlace(int n, T alpha, ArraySlice<T> x) { Scale(n, alpha, x); }
        public override void MultiplyAndAddInPlace(int n, T alpha, ArraySlice<T> x, ArraySlice<T> y) { Axpy(n, alpha, x, y); }
        public override void Swap(int n, ArraySlice<T> x, ArraySlice<T> y) { SwapK(n, x, y); }
        public override void Copy(int n, ArraySlice<T> x, ArraySlice<T> y) { CopyK(n, x, y); }
        public override T TwoNorm(int n, ArraySlice<T> x) { return Norm2<T>(n, x, AbsReal); }
        public override T OneNorm(int n, ArraySlice<T> x) { return SumAbs<T>(n, x, AbsReal); }
        public override int AbsoluteMaxIndex(int n, ArraySlice<T> x) { return MaxIndex<T>(n, x, AbsReal); }
        public override T DotProduct(int n, ArraySlice<T> x, ArraySlice<T> y) { return Dot(n, x, y, false); }
        public override void Rotate(int n, ArraySlice<T> x, ArraySlice<T> y, T c, T s) { RotateK(n, x, y, c, s); }

        /// <summary>The plane rotation [c s; -s c] that zeroes b; a returns r and b returns z, as in the double version.</summary>
        public override void CreateGivensRotation(ref T a, ref T b, ref T c, ref T s)
        {
            T absA = Operations<T>.Abs(a), absB = Operations<T>.Abs(b);
            T sign = Operations<T>.GreaterThan(absA, absB) ? a : b;
            T scale = Operations<T>.Add(absA, absB);
            T r, z;
            if (!Operations<T>.IsZero(scale))
            {
                T aScaled = Operations<T>.Divide(a, scale), bScaled = Operations<T>.Divide(b, scale);
                r = Operations<T>.Multiply(scale, Operations<T>.Sqrt(Operations<T>.Add(Mul(aScaled, aScaled), Mul(bScaled, bScaled))));
                if (Operations<T>.LessThan(sign, Operations<T>.Zero)) r = Operations<T>.Negate(r);
                c = Operations<T>.Divide(a, r);
                s = Operations<T>.Divide(b, r);
                z = Operations<T>.One;
                if (Operations<T>.GreaterThan(absA, absB)) z = s;
                if (Operations<T>.GreaterThanOrEqual(absB, absA) && !Operations<T>.IsZero(c)) z = Operations<T>.Reciprocal(c);
            }
            else
            {
                c = Operations<T>.One;
                s = Operations<T>.Zero;
                z = Operations<T>.Zero;
                r = Operations<T>.Zero;
            }
            a = r;
            b = z;
        }

        /// <summary>
        /// The modified Givens transformation that zeroes the second component of (sqrt(d1)*x1, sqrt(d2)*y1),
        /// with the flag and H in param as the double version writes them (without its rescaling of d1 and d2).
        /// </summary>
        public override void CreateModifiedGivensRotation(ref T d1, ref T d2, ref T x1, T y1, T[] param)
        {
            if (ReferenceEquals(param, null))
                throw new ArgumentNullException("param");
            if (param.Length < 5)
                throw new DimensionMismatchException(DimensionType.Length, "param");
            T zero = Operations<T>.Zero, one = Operations<T>.One;
            if (Operations<T>.LessThan(d1, zero))
            {
                param[0] = Operations<T>.MinusOne;
                param[1] = param[2] = param[3] = param[4] = d1 = d2 = x1 = zero;
                return;
            }
            T p2 = Mul(d2, y1);
            if (Operations<T>.IsZero(p2))
            {
                param[0] = Operations<T>.FromInt32(-2);
                return;
            }
            T p1 = Mul(d1, x1), q2 = Mul(p2, y1), q1 = Mul(p1, x1);
            T h11 = zero, h12 = zero, h21 = zero, h22 = zero, u;
            int flag;
            if (Operations<T>.GreaterThan(Operations<T>.Abs(q1), Operations<T>.Abs(q2)))
            {
                h21 = Operations<T>.Negate(Operations<T>.Divide(y1, x1));
                h12 = Operations<T>.Divide(p2, p1);
                u = Operations<T>.Subtract(one, Mul(h12, h21));
                if (!Operations<T>.GreaterThan(u, zero))
                {
                    param[0] = Operations<T>.MinusOne;
                    param[1] = param[2] = param[3] = param[4] = d1 = d2 = x1 = zero;
                    return;
                }
                flag = 0;
                d1 = Operations<T>.Divide(d1, u);
                d2 = Operations<T>.Divide(d2, u);
                x1 = Mul(x1, u);
            }
            else
            {
                if (Operations<T>.LessThan(q2, zero))
                {
                    param[0] = Operations<T>.MinusOne;
                    param[1] = param[2] = param[3] = param[4] = d1 = d2 = x1 = zero;
                    return;
                }
                flag = 1;
                h11 = Operations<T>.Divide(p1, p2);
                h22 = Operations<T>.Divide(x1, y1);
                u = Add(one, Mul(h11, h22));
                T temp = Operations<T>.Divide(d2, u);
                d2 = Operations<T>.Divide(d1, u);
                d1 = temp;
                x1 = Mul(y1, u);
            }
            param[0] = Operations<T>.FromInt32(flag);
            if (flag == 0) { param[2] = h21; param[3] = h12; }
            else { param[1] = h11; param[4] = h22; }
        }

        public override void ApplyModifiedGivensRotation(int n, ArraySlice<T> x, ArraySlice<T> y, T[] param) { ApplyModifiedRotation(n, x, y, param); }

        public override void MultiplyAndAddInPlace(TransposeOperation transA, int m, int n, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y) { Gemv(transA, m, n, alpha, a, x, beta, y); }
        public override void TriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<T> a, ArraySlice<T> x) { Trmv(storageTriangle, transA, diag, n, Full(a), x); }
        public override void TriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<T> a, ArraySlice<T> x) { Trsv(storageTriangle, transA, diag, n, Full(a), x); }
        public override void SymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y) { Symv(storageTriangle, n, alpha, a, x, beta, y, false); }

        public override void RankUpdate(int m, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a)
        {
            for (int j = 0; j < n; j++)
            {
                T t = Mul(alpha, y[j]);
                for (int i = 0; i < m; i++)
                    a[i, j] = Add(a[i, j], Mul(x[i], t));
            }
        }

        public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, Array2D<T> a) { RankUpdateK(storageTriangle, n, alpha, x, x, false, alpha, false, a); }
        public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a) { RankUpdateK(storageTriangle, n, alpha, x, y, true, alpha, false, a); }
        public override void BandMultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int kl, int ku, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y) { Gbmv(transA, m, n, kl, ku, alpha, a, x, beta, y); }

        public override void BandSymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, int k, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y)
        {
            T[] result = new T[n];
            for (int i = 0; i < n; i++)
            {
                T sum = Operations<T>.Zero;
                for (int j = Math.Max(0, i - k); j <= Math.Min(n - 1, i + k); j++)
                    sum = Add(sum, Mul(BandSymElement(storageTriangle, k, a, i, j), x[j]));
                result[i] = sum;
            }
            for (int i = 0; i < n; i++)
            {
                T yi = Operations<T>.IsZero(beta) ? Operations<T>.Zero : Mul(beta, y[i]);
                y[i] = Add(yi, Mul(alpha, result[i]));
            }
        }

        public override void BandTriangularMultiplyInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<T> a, ArraySlice<T> x) { Trmv(storageTriangle, transA, diag, n, Band(storageTriangle, k, a), x); }
        public override void BandTriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, int k, Array2D<T> a, ArraySlice<T> x) { Trsv(storageTriangle, transA, diag, n, Band(storageTriangle, k, a), x); }
        public override void MultiplyAndAddInPlace(TransposeOperation transA, TransposeOperation transB, int m, int n, int k, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c) { Gemm(transA, transB, m, n, k, alpha, a, b, beta, c); }
        public override void SymmetricMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c) { Symm(side, storageTriangle, m, n, alpha, a, b, beta, c, false); }
        public override void TriangularMultiplyInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, T alpha, Array2D<T> a, Array2D<T> b) { Trmm(side, storageTriangle, transA, diag, m, n, alpha, a, b, false); }
        public override void TriangularSolveInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int m, int n, T alpha, Array2D<T> a, Array2D<T> b) { Trmm(side, storageTriangle, transA, diag, m, n, alpha, a, b, true); }
        public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, T beta, Array2D<T> c) { Syrk(storageTriangle, trans, n, k, alpha, a, a, false, alpha, beta, false, c); }
        public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c) { Syrk(storageTriangle, trans, n, k, alpha, a, b, true, alpha, beta, false, c); }
        public override void Copy(MatrixTriangle storageTriangle, int m, int n, Array2D<T> a, Array2D<T> b) { CopyTriangle(storageTriangle, m, n, a, b); }
        public override T FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<T> a) { return MatrixNormK<T>(norm, m, n, Full(a), AbsReal); }
        public override T TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<T> a) { return MatrixNormK<T>(norm, m, n, (i, j) => TriElement(storageTriangle, diag, Full(a), i, j), AbsReal); }
        public override T SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<T> a) { return MatrixNormK<T>(norm, n, n, (i, j) => SymElement(storageTriangle, a, i, j, false), AbsReal); }

        #endregion

        #region Complex operations

        public override void MultiplyInPlace(int n, T alpha, ArraySlice<Complex<T>> x) { Scale(n, ToComplex(alpha), x); }
        public override void MultiplyInPlace(int n, Complex<T> alpha, ArraySlice<Complex<T>> x) { Scale(n, alpha, x); }
        public override void MultiplyAndAddInPlace(int n, Complex<T> alpha, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y) { Axpy(n, alpha, x, y); }
        public override void Swap(int n, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y) { SwapK(n, x, y); }
        public override void Copy(int n, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y) { CopyK(n, x, y); }
        public override T TwoNorm(int n, ArraySlice<Complex<T>> x) { return Norm2<Complex<T>>(n, x, AbsComplex); }
        public override T RealOneNorm(int n, ArraySlice<Complex<T>> x) { return SumAbs<Complex<T>>(n, x, AbsSumComplex); }
        public override int AbsoluteMaxIndex(int n, ArraySlice<Complex<T>> x) { return MaxIndex<Complex<T>>(n, x, AbsSumComplex); }
        public override void Rotate(int n, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y, T c, T s) { RotateK(n, x, y, ToComplex(c), ToComplex(s)); }
        public override Complex<T> DotProduct(int n, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y) { return Dot(n, x, y, false); }
        public override Complex<T> ConjugateDotProduct(int n, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y) { return Dot(n, x, y, true); }
        public override void TriangularSolveInPlace(MatrixTriangle storageTriangle, TransposeOperation transA, MatrixDiagonal diag, int n, Array2D<Complex<T>> a, ArraySlice<Complex<T>> x) { Trsv(storageTriangle, transA, diag, n, Full(a), x); }
        public override void HermitianMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, Complex<T> alpha, Array2D<Complex<T>> a, ArraySlice<Complex<T>> x, Complex<T> beta, ArraySlice<Complex<T>> y) { Symv(storageTriangle, n, alpha, a, x, beta, y, true); }
        public override void HermitianRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<Complex<T>> x, Array2D<Complex<T>> a) { RankUpdateK(storageTriangle, n, ToComplex(alpha), x, x, false, ToComplex(alpha), true, a); }
        public override void HermitianRankUpdate(MatrixTriangle storageTriangle, int n, Complex<T> alpha, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y, Array2D<Complex<T>> a) { RankUpdateK(storageTriangle, n, alpha, x, y, true, Conj(alpha), true, a); }
        public override void BandMultiplyAndAddInPlace(TransposeOperation transA, int m, int n, int kl, int ku, Complex<T> alpha, Array2D<Complex<T>> a, ArraySlice<Complex<T>> x, Complex<T> beta, ArraySlice<Complex<T>> y) { Gbmv(transA, m, n, kl, ku, alpha, a, x, beta, y); }
        public override void SymmetricMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, Complex<T> alpha, Array2D<Complex<T>> a, Array2D<Complex<T>> b, Complex<T> beta, Array2D<Complex<T>> c) { Symm(side, storageTriangle, m, n, alpha, a, b, beta, c, false); }
        public override void HermitianMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, Complex<T> alpha, Array2D<Complex<T>> a, Array2D<Complex<T>> b, Complex<T> beta, Array2D<Complex<T>> c) { Symm(side, storageTriangle, m, n, alpha, a, b, beta, c, true); }
        public override void SymmetricRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, Complex<T> alpha, Array2D<Complex<T>> a, Array2D<Complex<T>> b, Complex<T> beta, Array2D<Complex<T>> c) { Syrk(storageTriangle, trans, n, k, alpha, a, b, true, alpha, beta, false, c); }
        public override void HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<Complex<T>> a, T beta, Array2D<Complex<T>> c) { Syrk(storageTriangle, trans, n, k, ToComplex(alpha), a, a, false, ToComplex(alpha), ToComplex(beta), true, c); }
        public override void HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, Complex<T> alpha, Array2D<Complex<T>> a, Array2D<Complex<T>> b, T beta, Array2D<Complex<T>> c) { Syrk(storageTriangle, trans, n, k, alpha, a, b, true, Conj(alpha), ToComplex(beta), true, c); }
        public override void Copy(MatrixTriangle storageTriangle, int m, int n, Array2D<Complex<T>> a, Array2D<Complex<T>> b) { CopyTriangle(storageTriangle, m, n, a, b); }
        public override T FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<Complex<T>> a) { return MatrixNormK<Complex<T>>(norm, m, n, Full(a), AbsComplex); }
        public override T TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<Complex<T>> a) { return MatrixNormK<Complex<T>>(norm, m, n, (i, j) => TriElement(storageTriangle, diag, Full(a), i, j), AbsComplex); }
        public override T SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a) { return MatrixNormK<Complex<T>>(norm, n, n, (i, j) => SymElement(storageTriangle, a, i, j, false), AbsComplex); }
        public override T HermitianMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a) { return MatrixNormK<Complex<T>>(norm, n, n, (i, j) => SymElement(storageTriangle, a, i, j, true), AbsComplex); }

        #endregion

        #region ILinearAlgebraOperations<T>: conjugation changes nothing for real elements

        T ILinearAlgebraOperations<T>.ConjugateDotProduct(int n, ArraySlice<T> x, ArraySlice<T> y) { return DotProduct(n, x, y); }
        void ILinearAlgebraOperations<T>.ConjugateRankUpdate(int m, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a) { RankUpdate(m, n, alpha, x, y, a); }
        T ILinearAlgebraOperations<T>.HermitianMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<T> a) { return SymmetricMatrixNorm(norm, storageTriangle, n, a); }
        void ILinearAlgebraOperations<T>.HermitianMultiplyAndAddInPlace(MatrixOperationSide side, MatrixTriangle storageTriangle, int m, int n, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c) { SymmetricMultiplyAndAddInPlace(side, storageTriangle, m, n, alpha, a, b, beta, c); }
        void ILinearAlgebraOperations<T>.HermitianMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, T alpha, Array2D<T> a, ArraySlice<T> x, T beta, ArraySlice<T> y) { SymmetricMultiplyAndAddInPlace(storageTriangle, n, alpha, a, x, beta, y); }
        void ILinearAlgebraOperations<T>.HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, Array2D<T> b, T beta, Array2D<T> c) { SymmetricRankUpdate(storageTriangle, trans, n, k, alpha, a, b, beta, c); }
        void ILinearAlgebraOperations<T>.HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, T alpha, Array2D<T> a, T beta, Array2D<T> c) { SymmetricRankUpdate(storageTriangle, trans, n, k, alpha, a, beta, c); }
        void ILinearAlgebraOperations<T>.HermitianRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, Array2D<T> a) { SymmetricRankUpdate(storageTriangle, n, alpha, x, a); }
        void ILinearAlgebraOperations<T>.HermitianRankUpdate(MatrixTriangle storageTriangle, int n, T alpha, ArraySlice<T> x, ArraySlice<T> y, Array2D<T> a) { SymmetricRankUpdate(storageTriangle, n, alpha, x, y, a); }
        T ILinearAlgebraOperations<T>.RealOneNorm(int n, ArraySlice<T> x) { return OneNorm(n, x); }

        #endregion

        #region ILinearAlgebraOperations<Complex<T>>: real results as complex values with a zero imaginary part

        void ILinearAlgebraOperations<Complex<T>>.CreateGivensRotation(ref Complex<T> a, ref Complex<T> b, ref Complex<T> c, ref Complex<T> s) { throw new NotSupportedException(); }
        void ILinearAlgebraOperations<Complex<T>>.HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, Complex<T> alpha, Array2D<Complex<T>> a, Array2D<Complex<T>> b, Complex<T> beta, Array2D<Complex<T>> c) { HermitianRankUpdate(storageTriangle, trans, n, k, alpha, a, b, beta.Re, c); }
        void ILinearAlgebraOperations<Complex<T>>.HermitianRankUpdate(MatrixTriangle storageTriangle, TransposeOperation trans, int n, int k, Complex<T> alpha, Array2D<Complex<T>> a, Complex<T> beta, Array2D<Complex<T>> c) { HermitianRankUpdate(storageTriangle, trans, n, k, alpha.Re, a, beta.Re, c); }
        void ILinearAlgebraOperations<Complex<T>>.HermitianRankUpdate(MatrixTriangle storageTriangle, int n, Complex<T> alpha, ArraySlice<Complex<T>> x, Array2D<Complex<T>> a) { HermitianRankUpdate(storageTriangle, n, alpha.Re, x, a); }
        Complex<T> ILinearAlgebraOperations<Complex<T>>.OneNorm(int n, ArraySlice<Complex<T>> x) { return ToComplex(RealOneNorm(n, x)); }
        void ILinearAlgebraOperations<Complex<T>>.Rotate(int n, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y, Complex<T> c, Complex<T> s) { Rotate(n, x, y, c.Re, s.Re); }
        void ILinearAlgebraOperations<Complex<T>>.SymmetricMultiplyAndAddInPlace(MatrixTriangle storageTriangle, int n, Complex<T> alpha, Array2D<Complex<T>> a, ArraySlice<Complex<T>> x, Complex<T> beta, ArraySlice<Complex<T>> y) { Symv(storageTriangle, n, alpha, a, x, beta, y, false); }
        void ILinearAlgebraOperations<Complex<T>>.SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, Complex<T> alpha, ArraySlice<Complex<T>> x, Array2D<Complex<T>> a) { RankUpdateK(storageTriangle, n, alpha, x, x, false, alpha, false, a); }
        void ILinearAlgebraOperations<Complex<T>>.SymmetricRankUpdate(MatrixTriangle storageTriangle, int n, Complex<T> alpha, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y, Array2D<Complex<T>> a) { RankUpdateK(storageTriangle, n, alpha, x, y, true, alpha, false, a); }
        Complex<T> ILinearAlgebraOperations<Complex<T>>.FullMatrixNorm(MatrixNorm norm, int m, int n, Array2D<Complex<T>> a) { return ToComplex(FullMatrixNorm(norm, m, n, a)); }
        Complex<T> ILinearAlgebraOperations<Complex<T>>.HermitianMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a) { return ToComplex(HermitianMatrixNorm(norm, storageTriangle, n, a)); }
        Complex<T> ILinearAlgebraOperations<Complex<T>>.RealOneNorm(int n, ArraySlice<Complex<T>> x) { return ToComplex(RealOneNorm(n, x)); }
        Complex<T> ILinearAlgebraOperations<Complex<T>>.SymmetricMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, int n, Array2D<Complex<T>> a) { return ToComplex(SymmetricMatrixNorm(norm, storageTriangle, n, a)); }
        Complex<T> ILinearAlgebraOperations<Complex<T>>.TriangularMatrixNorm(MatrixNorm norm, MatrixTriangle storageTriangle, MatrixDiagonal diag, int m, int n, Array2D<Complex<T>> a) { return ToComplex(TriangularMatrixNorm(norm, storageTriangle, diag, m, n, a)); }
        Complex<T> ILinearAlgebraOperations<Complex<T>>.TwoNorm(int n, ArraySlice<Complex<T>> x) { return ToComplex(TwoNorm(n, x)); }

        #endregion
    }
}
