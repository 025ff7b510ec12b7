/*
 * Complex-valued versions of the scale, dot and add kernels, working on strided slices of
 * Complex<T> and using that type's operators for arithmetic. They use the same index walking as
 * the generic kernels. ConjugateDot obtains its products through Operations.ConjugateMultiply.
 */
using Extreme.Mathematics;
using Extreme.Collections;

namespace Extreme
{
    internal static partial class BlasKernels<T>
    {
        /// <summary>
        /// A scalar of one returns early, and a scalar of zero stores Zero directly instead of
        /// multiplying. Any other scalar multiplies each element in place, with element i at Offset
        /// + i·Stride.
        /// </summary>
        public static void Scale(int n, Complex<T> scalar, ArraySlice<Complex<T>> array)
        {
            if (Operations<Complex<T>>.IsOne(scalar)) return;

            Complex<T>[] v = array.Values;

            int o = array.Offset;
            int s = array.Stride;

            if (Operations<Complex<T>>.IsZero(scalar))
            {
                for (int i = 0; i < n; i++)
                {
                    v[o + i * s] = Operations<Complex<T>>.Zero;
                }
            }
            else
            {
                for (int i = 0; i < n; i++)
                {
                    v[o + i * s] *= scalar;
                }
            }
        }

        /// <summary>
        /// Plain, unconjugated sum of the products a[i]·b[i]; a's index moves by its own stride
        /// while the loop is bounded on b.
        /// </summary>
        public static Complex<T> Dot(int n, ArraySlice<Complex<T>> a, ArraySlice<Complex<T>> b)
        {
            Complex<T>[] av = a.Values;
            int si = a.Offset;
            int ai = a.Stride;

            Complex<T>[] bv = b.Values;
            int bi = b.Offset;
            int bs = b.Stride;

            int bl = bi + (n * bs);
            Complex<T> sum = Operations<Complex<T>>.Zero;

            for (; bi != bl; bi += bs)
            {
                sum += av[si] * bv[bi];
                si += ai;
            }

            return sum;
        }

        /// <summary>
        /// Walks the slices the same way as Dot, but each term comes from
        /// Operations.ConjugateMultiply, which conjugates one operand as that helper defines.
        /// </summary>
        public static Complex<T> ConjugateDot(int n, ArraySlice<Complex<T>> a, ArraySlice<Complex<T>> b)
        {
            Complex<T>[] av = a.Values;
            int si = a.Offset;
            int ai = a.Stride;

            Complex<T>[] bv = b.Values;
            int bi = b.Offset;
            int bs = b.Stride;

            int bl = bi + (n * bs);
            Complex<T> sum = Operations<Complex<T>>.Zero;

            for (; bi != bl; bi += bs)
            {
                sum += Operations<Complex<T>>.ConjugateMultiply(av[si], bv[bi]);
                si += ai;
            }

            return sum;
        }

        /// <summary>
        /// Adds y into x in place; y is only read.
        /// </summary>
        public static void Add(int n, ArraySlice<Complex<T>> x, ArraySlice<Complex<T>> y)
        {
            Complex<T>[] yv = y.Values;
            int yi = y.Offset;
            int ys = y.Stride;

            Complex<T>[] xv = x.Values;
            int si = x.Offset;
            int ss = x.Stride;

            for (int sc = si + n * ss; si != sc; si += ss)
            {
                xv[si] += yv[yi];
                yi += ys;
            }
        }

        /// <summary>
        /// x[i] becomes x[i] + alpha·y[i], with the complex multiply done by Complex&lt;T&gt;'s
        /// operator.
        /// </summary>
        public static void AddScaled(int n, ArraySlice<Complex<T>> x, Complex<T> alpha, ArraySlice<Complex<T>> y)
        {
            Complex<T>[] yv = y.Values;
            int yi = y.Offset;
            int ys = y.Stride;

            Complex<T>[] xv = x.Values;
            int si = x.Offset;
            int ss = x.Stride;

            for (int sc = si + n * ss; si != sc; si += ss)
            {
                xv[si] += alpha * yv[yi];
                yi += ys;
            }
        }
    }
}
