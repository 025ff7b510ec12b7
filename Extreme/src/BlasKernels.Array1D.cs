/*
 * Level-1 vector kernels for a generic element type T. They work on raw arrays seen either as
 * contiguous runs from an offset (Array1D) or as offset-and-stride views (ArraySlice). Each kernel
 * copies Values, Offset and Stride into locals once, walks the indices itself, and does all
 * arithmetic through Operations<T>. Copy and Swap write their targets as named, while Scale, Add,
 * AddScaled, ScaleAndAdd and AddScaledAndDot overwrite x in place. Some kernels delegate to
 * others: Scale calls Fill, the strided Fill calls the contiguous Fill, and ScaleAndAdd calls
 * AddScaled. The class holds no state.
 */
using Extreme.Mathematics;
using Extreme.Collections;

namespace Extreme
{
    internal static partial class BlasKernels<T>
    {
        /// <summary>
        /// Small factory helpers that build the two view types the kernels below take as arguments.
        /// </summary>
        public static ArraySlice<T> CreateSlice(T[] a, int offset, int length)
        {
            return new ArraySlice<T>(a, offset, length);
        }

        public static Array1D<T> CreateArray1D(T[] a, int offset)
        {
            return new Array1D<T>(a, offset);
        }

        /// <summary>
        /// Writes alpha into the n consecutive elements starting at Offset; n = 0 writes nothing.
        /// </summary>
        public static void Fill(int n, T alpha, Array1D<T> x)
        {
            T[] xv = x.Values;
            int xi = x.Offset;

            for (int i = 0; i < n; i++) xv[xi + i] = alpha;
        }

        public static void Fill(int n, T alpha, ArraySlice<T> x)
        {
            T[] xv = x.Values;
            int xi = x.Offset;

            // A unit stride means the elements are contiguous, so the work is handed to the
            // Array1D overload, which indexes without a stride multiply.
            if (x.Stride == 1)
            {
                BlasKernels<T>.Fill(n, alpha, new Array1D<T>(x.Values, x.Offset));
            }
            else
            {
                int xs = x.Stride;

                for (int i = 0; i < n; i++)
                {
                    xv[xi + (i * xs)] = alpha;
                }
            }
        }

        /// <summary>
        /// Copies n strided elements of x into consecutive elements of y.
        /// </summary>
        public static void Copy(int n, ArraySlice<T> x, Array1D<T> y)
        {
            // The counter runs from -n up to 0 and yi is shifted up by n, so yi + c walks y from
            // its Offset: with n = 3 and Offset 5, yi is 8 and the writes go to 5, 6, 7.
            int c = -n;
            int yi = y.Offset - c;

            int xi = x.Offset;
            int xs = x.Stride;

            T[] xv = x.Values;
            T[] yv = y.Values;

            while (c != 0)
            {
                yv[yi + c] = xv[xi];

                c++;
                xi += xs;
            }
        }

        /// <summary>
        /// Mirror of the previous overload: contiguous x is read through the same negative counter,
        /// and y is written with its own stride.
        /// </summary>
        public static void Copy(int n, Array1D<T> x, ArraySlice<T> y)
        {
            int c = -n;
            int xi = x.Offset - c;

            int yi = y.Offset;
            int ys = y.Stride;

            T[] xv = x.Values;
            T[] yv = y.Values;

            while (c != 0)
            {
                yv[yi] = xv[xi + c];

                c++;
                yi += ys;
            }
        }

        public static void Copy(int n, Array1D<T> x, Array1D<T> y)
        {
            T[] xv = x.Values;
            int xi = x.Offset;

            T[] yv = y.Values;
            int yi = y.Offset;

            // i holds the end index in y; yi and xi advance together, one element per step.
            for (int i = yi + n; yi < i; yi++)
            {
                yv[yi] = xv[xi++];
            }
        }

        public static void Copy(int n, ArraySlice<T> x, ArraySlice<T> y)
        {
            int xs = x.Stride;
            // xl is one stride past the last x element, and the loop ends on reaching it exactly;
            // y's index moves in step by its own stride.
            int xl = x.Offset + (n * xs);
            int yi = y.Offset;
            int ys = y.Stride;

            T[] xv = x.Values;
            T[] yv = y.Values;

            for (int xi = x.Offset; xi != xl; xi += xs)
            {
                yv[yi] = xv[xi];
                yi += ys;
            }
        }

        /// <summary>
        /// Exchanges n elements between strided x and contiguous y, using the same negative-counter
        /// indexing as Copy.
        /// </summary>
        public static void Swap(int n, ArraySlice<T> x, Array1D<T> y)
        {
            int c = -n;
            int yi = y.Offset - c;

            int xi = x.Offset;
            int xs = x.Stride;

            T[] xv = x.Values;
            T[] yv = y.Values;

            while (c != 0)
            {
                // Each pair passes through a temporary, so afterwards each vector holds the
                // other's former values.
                T temp = xv[xi];
                xv[xi] = yv[yi + c];
                yv[yi + c] = temp;

                c++;
                xi += xs;
            }
        }

        public static void Swap(int n, Array1D<T> x, ArraySlice<T> y)
        {
            int c = -n;
            int xi = x.Offset - c;
            int yi = y.Offset;
            int ys = y.Stride;

            T[] xv = x.Values;
            T[] yv = y.Values;

            while (c != 0)
            {
                T temp = xv[xi + c];
                xv[xi + c] = yv[yi];
                yv[yi] = temp;

                c++;
                yi += ys;
            }
        }

        public static void Swap(int n, Array1D<T> x, Array1D<T> y)
        {
            T[] xv = x.Values;
            int xi = x.Offset;

            T[] yv = y.Values;
            int yi = y.Offset;

            for (int i = yi + n; yi < i; yi++)
            {
                T temp = xv[xi];
                xv[xi++] = yv[yi];
                yv[yi] = temp;
            }
        }

        /// <summary>
        /// Strided swap; the loop is bounded on x the same way as in the strided Copy.
        /// </summary>
        public static void Swap(int n, ArraySlice<T> x, ArraySlice<T> y)
        {
            int xs = x.Stride;
            int xl = x.Offset + (n * xs);
            int yi = y.Offset;
            int ys = y.Stride;

            T[] xv = x.Values;
            T[] yv = y.Values;

            for (int xi = x.Offset; xi != xl; xi += xs)
            {
                T temp = xv[xi];
                xv[xi] = yv[yi];
                yv[yi] = temp;

                yi += ys;
            }
        }

        public static void Scale(int n, T scalar, ArraySlice<T> x)
        {
            // A scalar of one would leave every element unchanged, so the work is skipped.
            if (Operations<T>.IsOne(scalar)) return;

            T[] xv = x.Values;

            int xi = x.Offset;
            int xs = x.Stride;

            // Zero is stored through Fill rather than by multiplying, so the old contents play no
            // part in the result.
            if (Operations<T>.IsZero(scalar))
            {
                BlasKernels<T>.Fill(n, Operations<T>.Zero, x);
            }
            else
            {
                int xd = xs;
                // xc is one stride past the last element: with n = 4, Offset 1 and stride 2 it is
                // 9, reached after indices 1, 3, 5 and 7.
                int xc = xi + (n * xd);

                for (; xi != xc; xi += xd)
                {
                    xv[xi] = Operations<T>.Multiply(xv[xi], scalar);
                }
            }
        }

        /// <summary>
        /// Sums a[i]·b[i] over n elements. The loop is bounded on b, a's index advances by its own
        /// stride, and n = 0 returns Zero.
        /// </summary>
        public static T Dot(int n, ArraySlice<T> a, ArraySlice<T> b)
        {
            T[] av = a.Values;
            int si = a.Offset;
            int ai = a.Stride;

            T[] bv = b.Values;
            int bi = b.Offset;
            int bs = b.Stride;

            int bl = bi + (n * bs);
            T sum = Operations<T>.Zero;

            for (; bi != bl; bi += bs)
            {
                sum = Operations<T>.Add(sum, Operations<T>.Multiply(av[si], bv[bi]));
                si += ai;
            }

            return sum;
        }

        /// <summary>
        /// Adds y into x element by element; x is overwritten and y is only read.
        /// </summary>
        public static void Add(int n, ArraySlice<T> x, ArraySlice<T> y)
        {
            T[] yv = y.Values;
            int yi = y.Offset;
            int ys = y.Stride;

            T[] xv = x.Values;
            int si = x.Offset;
            int ss = x.Stride;

            for (int sc = si + n * ss; si != sc; si += ss)
            {
                xv[si] = Operations<T>.Add(xv[si], yv[yi]);
                yi += ys;
            }
        }

        /// <summary>
        /// x[i] becomes x[i] + alpha·y[i]; y is only read.
        /// </summary>
        public static void AddScaled(int n, ArraySlice<T> x, T alpha, ArraySlice<T> y)
        {
            T[] yv = y.Values;
            int yi = y.Offset;
            int ys = y.Stride;

            T[] xv = x.Values;
            int si = x.Offset;
            int ss = x.Stride;

            for (int sc = si + n * ss; si != sc; si += ss)
            {
                xv[si] = Operations<T>.Add(xv[si], Operations<T>.Multiply(alpha, yv[yi]));
                yi += ys;
            }
        }

        /// <summary>
        /// x[i] becomes alpha·x[i] + beta·y[i]. When alpha is one this equals AddScaled with beta,
        /// which saves one multiplication per element.
        /// </summary>
        public static void ScaleAndAdd(int n, T alpha, ArraySlice<T> x, T beta, ArraySlice<T> y)
        {
            if (Operations<T>.IsOne(alpha))
            {
                BlasKernels<T>.AddScaled(n, x, beta, y);
                return;
            }

            T[] pk = y.Values;
            int pi = y.Offset;
            int ps = y.Stride;

            T[] qk = x.Values;
            int qi = x.Offset;
            int qs = x.Stride;

            // qm is the index one stride past the last element. For example, with n = 4, offset 2
            // and stride 3, qm = 14.
            int qm = qi + n * qs;

            while (qi != qm)
            {
                qk[qi] = Operations<T>.Add(Operations<T>.Multiply(alpha, qk[qi]), Operations<T>.Multiply(beta, pk[pi]));
                pi += ps;
                qi += qs;
            }
        }

        /// <summary>
        /// Performs x += alpha·y and, in the same pass, returns the sum of y[i]·z[i].
        /// </summary>
        public static T AddScaledAndDot(int n, ArraySlice<T> x, T alpha, ArraySlice<T> y, ArraySlice<T> z)
        {
            T[] yv = y.Values;
            int yi = y.Offset;
            int ys = y.Stride;

            T[] zv = z.Values;
            int zi = z.Offset;
            int zs = z.Stride;

            T[] xv = x.Values;
            int xi = x.Offset;
            int xs = x.Stride;
            int xc = xi + n * xs;

            T sum = Operations<T>.Zero;

            for (; xi != xc; xi += xs)
            {
                // Each y value is read once and used for both the update and the dot product.
                T t = yv[yi];
                xv[xi] = Operations<T>.Add(xv[xi], Operations<T>.Multiply(alpha, t));
                sum = Operations<T>.Add(sum, Operations<T>.Multiply(t, zv[zi]));
                yi += ys;
                zi += zs;
            }

            return sum;
        }

        /// <summary>
        /// Applies a plane rotation with coefficients a0 and b0: a[i] becomes a0·a[i] + b0·b[i],
        /// and b[i] becomes a0·b[i] − b0·a[i].
        /// </summary>
        public static void Rotate(int n, ArraySlice<T> a, ArraySlice<T> b, T a0, T b0)
        {
            T[] av = a.Values;
            int ai = a.Offset;
            int AS = a.Stride;

            T[] bv = b.Values;
            int bi = b.Offset;
            int bs = b.Stride;

            // bm is the index one stride past the last element of b. The loop stops on reaching it
            // exactly.
            int bm = bi + n * bs;

            while (bi != bm)
            {
                // Both old values are read before either write; otherwise the update of b[i] would
                // use the already changed a[i].
                T av1 = av[ai];
                T bv1 = bv[bi];
                av[ai] = Operations<T>.Add(Operations<T>.Multiply(a0, av1), Operations<T>.Multiply(b0, bv1));
                bv[bi] = Operations<T>.Subtract(Operations<T>.Multiply(a0, bv1), Operations<T>.Multiply(b0, av1));
                ai += AS;
                bi += bs;
            }
        }
    }
}
