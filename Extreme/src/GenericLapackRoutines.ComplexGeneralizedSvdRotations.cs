namespace Extreme
{
    using System;
    using Collections;
    using Mathematics;

    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Builds the rotations for a 2x2 upper (or lower) triangular pair A = [a1 a2; 0 a3], B =
        /// [b1 b2; 0 b3] with real diagonals and complex off-diagonals. The rotations are chosen so
        /// the same zero appears in U^H*A*Q and V^H*B*Q; "upper" selects which off-diagonal is
        /// zeroed.
        /// </summary>
        public static void O(bool upper, A a1, Complex<A> a2, A a3, A b1, Complex<A> b2, A b3,
            out A csu, out Complex<A> snu, out A csv, out Complex<A> snv, out A csq, out Complex<A> snq)
        {
            Func<Complex<A>, A> abs1 = Cabs1;
            A ssmin, ssmax, snr, csr, snl, csl;
            Complex<A> r;

            // a*d is the product of the diagonals of the real 2x2 triangle A*adj(B) whose SVD
            // fixes the rotations. For example, a1=2, b3=3 gives a=6.
            A a = Operations<A>.Multiply(a1, b3);
            A d = Operations<A>.Multiply(a3, b1);
            // d1 is the unit phase of the complex off-diagonal, and it stays 1 when that entry is
            // exactly zero. This keeps the division by zero out and lets V work on a purely real
            // triangle.
            Complex<A> d1 = new Complex<A>(Operations<A>.One);

            if (upper)
            {
                // b is the off-diagonal of A*adj(B), a2*b1 - a1*b2, and fb its modulus. For
                // example, b = 3+4i gives fb = 5 and d1 = 0.6+0.8i.
                Complex<A> b = Operations<Complex<A>>.Subtract(
                    Operations<Complex<A>>.Multiply(a2, new Complex<A>(b1)),
                    Operations<Complex<A>>.Multiply(new Complex<A>(a1), b2));
                A fb = Complex<A>.Abs(b);
                if (Operations<A>.NotEqualTo(fb, Operations<A>.Zero))
                    d1 = Operations<Complex<A>>.Divide(b, new Complex<A>(fb));

                // V returns the real 2x2 triangular SVD, with left rotation (csl, snl) and right
                // rotation (csr, snr). Their roles are swapped between the upper and lower
                // branches.
                V(a, fb, d, out ssmin, out ssmax, out snr, out csr, out snl, out csl);

                // The cosine-dominant case uses the first rows of the rotated matrices. Otherwise
                // the second rows are used, so the row feeding Q is not built from a tiny cosine
                // that would lose accuracy.
                if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csl), Operations<A>.Abs(snl))
                    || Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csr), Operations<A>.Abs(snr)))
                {
                    A ua11r = Operations<A>.Multiply(csl, a1);
                    Complex<A> ua12 = Operations<Complex<A>>.Add(
                        Operations<Complex<A>>.Multiply(new Complex<A>(csl), a2),
                        Operations<Complex<A>>.Multiply(Operations<Complex<A>>.Multiply(d1, new Complex<A>(snl)), new Complex<A>(a3)));
                    A vb11r = Operations<A>.Multiply(csr, b1);
                    Complex<A> vb12 = Operations<Complex<A>>.Add(
                        Operations<Complex<A>>.Multiply(new Complex<A>(csr), b2),
                        Operations<Complex<A>>.Multiply(Operations<Complex<A>>.Multiply(d1, new Complex<A>(snr)), new Complex<A>(b3)));
                    // aua12 and avb12 are magnitude sums without cancellation. Dividing them by
                    // the norm of the computed row gives a relative cancellation measure, and the
                    // row with less cancellation (the smaller ratio) is the one passed to the
                    // Givens routine.
                    A aua12 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(csl), abs1(a2)),
                        Operations<A>.Multiply(Operations<A>.Abs(snl), Operations<A>.Abs(a3)));
                    A avb12 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(csr), abs1(b2)),
                        Operations<A>.Multiply(Operations<A>.Abs(snr), Operations<A>.Abs(b3)));
                    A uaNorm = Operations<A>.Add(Operations<A>.Abs(ua11r), abs1(ua12));
                    A vbNorm = Operations<A>.Add(Operations<A>.Abs(vb11r), abs1(vb12));

                    // If one rotated row is exactly zero, it carries no direction, so the other
                    // row decides Q regardless of the ratio test.
                    if (Operations<A>.EqualTo(uaNorm, Operations<A>.Zero))
                        O(Operations<Complex<A>>.Negate(new Complex<A>(vb11r)), Complex<A>.Conjugate(vb12), out csq, out snq, out r);
                    else if (Operations<A>.EqualTo(vbNorm, Operations<A>.Zero))
                        O(Operations<Complex<A>>.Negate(new Complex<A>(ua11r)), Complex<A>.Conjugate(ua12), out csq, out snq, out r);
                    else if (Operations<A>.LessThanOrEqual(Operations<A>.Divide(aua12, uaNorm), Operations<A>.Divide(avb12, vbNorm)))
                        O(Operations<Complex<A>>.Negate(new Complex<A>(ua11r)), Complex<A>.Conjugate(ua12), out csq, out snq, out r);
                    else
                        O(Operations<Complex<A>>.Negate(new Complex<A>(vb11r)), Complex<A>.Conjugate(vb12), out csq, out snq, out r);

                    // The U and V sines carry the phase d1 so that the real rotations from V apply
                    // to the original complex matrices.
                    csu = csl;
                    snu = Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(d1, new Complex<A>(snl)));
                    csv = csr;
                    snv = Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(d1, new Complex<A>(snr)));
                }
                else
                {
                    Complex<A> conjD1 = Complex<A>.Conjugate(d1);
                    Complex<A> ua21 = Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(
                        Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snl)), new Complex<A>(a1)));
                    Complex<A> ua22 = Operations<Complex<A>>.Add(
                        Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(
                            Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snl)), a2)),
                        new Complex<A>(Operations<A>.Multiply(csl, a3)));
                    Complex<A> vb21 = Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(
                        Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snr)), new Complex<A>(b1)));
                    Complex<A> vb22 = Operations<Complex<A>>.Add(
                        Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(
                            Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snr)), b2)),
                        new Complex<A>(Operations<A>.Multiply(csr, b3)));
                    A aua22 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(snl), abs1(a2)),
                        Operations<A>.Multiply(Operations<A>.Abs(csl), Operations<A>.Abs(a3)));
                    A avb22 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(snr), abs1(b2)),
                        Operations<A>.Multiply(Operations<A>.Abs(csr), Operations<A>.Abs(b3)));
                    A uaNorm = Operations<A>.Add(abs1(ua21), abs1(ua22));

                    if (Operations<A>.EqualTo(uaNorm, Operations<A>.Zero))
                        O(Operations<Complex<A>>.Negate(Complex<A>.Conjugate(vb21)), Complex<A>.Conjugate(vb22), out csq, out snq, out r);
                    else if (Operations<A>.EqualTo(Operations<A>.Add(abs1(vb21), Complex<A>.Abs(vb22)), Operations<A>.Zero))
                        O(Operations<Complex<A>>.Negate(Complex<A>.Conjugate(ua21)), Complex<A>.Conjugate(ua22), out csq, out snq, out r);
                    else if (Operations<A>.LessThanOrEqual(
                        Operations<A>.Divide(aua22, uaNorm),
                        Operations<A>.Divide(avb22, Operations<A>.Add(abs1(vb21), abs1(vb22)))))
                        O(Operations<Complex<A>>.Negate(Complex<A>.Conjugate(ua21)), Complex<A>.Conjugate(ua22), out csq, out snq, out r);
                    else
                        O(Operations<Complex<A>>.Negate(Complex<A>.Conjugate(vb21)), Complex<A>.Conjugate(vb22), out csq, out snq, out r);

                    // In the sine-dominant case the rows are swapped, so the cosine takes the
                    // sine's value and the sine takes the cosine's value times the phase.
                    csu = snl;
                    snu = Operations<Complex<A>>.Multiply(d1, new Complex<A>(csl));
                    csv = snr;
                    snv = Operations<Complex<A>>.Multiply(d1, new Complex<A>(csr));
                }
            }
            else
            {
                // For the lower triangular form the phase comes from a2*b3 - a3*b2, and the left
                // and right rotations of V swap roles relative to the upper case.
                Complex<A> c = Operations<Complex<A>>.Subtract(
                    Operations<Complex<A>>.Multiply(a2, new Complex<A>(b3)),
                    Operations<Complex<A>>.Multiply(new Complex<A>(a3), b2));
                A fc = Complex<A>.Abs(c);
                if (Operations<A>.NotEqualTo(fc, Operations<A>.Zero))
                    d1 = Operations<Complex<A>>.Divide(c, new Complex<A>(fc));

                V(a, fc, d, out ssmin, out ssmax, out snr, out csr, out snl, out csl);

                Complex<A> conjD1 = Complex<A>.Conjugate(d1);
                if (Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csr), Operations<A>.Abs(snr))
                    || Operations<A>.GreaterThanOrEqual(Operations<A>.Abs(csl), Operations<A>.Abs(snl)))
                {
                    Complex<A> ua21 = Operations<Complex<A>>.Add(
                        Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(
                            Operations<Complex<A>>.Multiply(d1, new Complex<A>(snr)), new Complex<A>(a1))),
                        Operations<Complex<A>>.Multiply(new Complex<A>(csr), a2));
                    A ua22r = Operations<A>.Multiply(csr, a3);
                    Complex<A> vb21 = Operations<Complex<A>>.Add(
                        Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(
                            Operations<Complex<A>>.Multiply(d1, new Complex<A>(snl)), new Complex<A>(b1))),
                        Operations<Complex<A>>.Multiply(new Complex<A>(csl), b2));
                    A vb22r = Operations<A>.Multiply(csl, b3);
                    A aua21 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(snr), Operations<A>.Abs(a1)),
                        Operations<A>.Multiply(Operations<A>.Abs(csr), abs1(a2)));
                    A avb21 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(snl), Operations<A>.Abs(b1)),
                        Operations<A>.Multiply(Operations<A>.Abs(csl), abs1(b2)));
                    A uaNorm = Operations<A>.Add(abs1(ua21), Operations<A>.Abs(ua22r));
                    A vbNorm = Operations<A>.Add(abs1(vb21), Operations<A>.Abs(vb22r));

                    // Here the Givens routine receives the diagonal and the off-diagonal in that
                    // order, without conjugation, because in the lower form the zero is created in
                    // a different position.
                    if (Operations<A>.EqualTo(uaNorm, Operations<A>.Zero))
                        O(new Complex<A>(vb22r), vb21, out csq, out snq, out r);
                    else if (Operations<A>.EqualTo(vbNorm, Operations<A>.Zero))
                        O(new Complex<A>(ua22r), ua21, out csq, out snq, out r);
                    else if (Operations<A>.LessThanOrEqual(Operations<A>.Divide(aua21, uaNorm), Operations<A>.Divide(avb21, vbNorm)))
                        O(new Complex<A>(ua22r), ua21, out csq, out snq, out r);
                    else
                        O(new Complex<A>(vb22r), vb21, out csq, out snq, out r);

                    csu = csr;
                    snu = Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snr)));
                    csv = csl;
                    snv = Operations<Complex<A>>.Negate(Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snl)));
                }
                else
                {
                    Complex<A> ua11 = Operations<Complex<A>>.Add(
                        new Complex<A>(Operations<A>.Multiply(csr, a1)),
                        Operations<Complex<A>>.Multiply(Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snr)), a2));
                    Complex<A> ua12 = Operations<Complex<A>>.Multiply(
                        Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snr)), new Complex<A>(a3));
                    Complex<A> vb11 = Operations<Complex<A>>.Add(
                        new Complex<A>(Operations<A>.Multiply(csl, b1)),
                        Operations<Complex<A>>.Multiply(Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snl)), b2));
                    Complex<A> vb12 = Operations<Complex<A>>.Multiply(
                        Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(snl)), new Complex<A>(b3));
                    A aua11 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(csr), Operations<A>.Abs(a1)),
                        Operations<A>.Multiply(Operations<A>.Abs(snr), abs1(a2)));
                    A avb11 = Operations<A>.Add(
                        Operations<A>.Multiply(Operations<A>.Abs(csl), Operations<A>.Abs(b1)),
                        Operations<A>.Multiply(Operations<A>.Abs(snl), abs1(b2)));
                    A uaNorm = Operations<A>.Add(abs1(ua11), abs1(ua12));
                    A vbNorm = Operations<A>.Add(abs1(vb11), abs1(vb12));

                    if (Operations<A>.EqualTo(uaNorm, Operations<A>.Zero))
                        O(vb12, vb11, out csq, out snq, out r);
                    else if (Operations<A>.EqualTo(vbNorm, Operations<A>.Zero))
                        O(ua12, ua11, out csq, out snq, out r);
                    else if (Operations<A>.LessThanOrEqual(Operations<A>.Divide(aua11, uaNorm), Operations<A>.Divide(avb11, vbNorm)))
                        O(ua12, ua11, out csq, out snq, out r);
                    else
                        O(vb12, vb11, out csq, out snq, out r);

                    csu = snr;
                    snu = Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(csr));
                    csv = snl;
                    snv = Operations<Complex<A>>.Multiply(conjD1, new Complex<A>(csl));
                }
            }
        }

        /// <summary>
        /// Returns the smaller singular value of the n-by-2 matrix [x y]. It is 0 when n &lt;= 1
        /// because the matrix then has at most one row. Both x and y are overwritten.
        /// </summary>
        public static void O(int n, ArraySlice<Complex<A>> x, ArraySlice<Complex<A>> y, out A ssmin)
        {
            ssmin = Operations<A>.Zero;
            // xValues and yValues are indexed directly by stride below. This assumes the slices
            // share their array views with x and y, so that writes are visible through the BLAS
            // calls.
            Array1D<Complex<A>> xValues = x.AsArray1D();
            int incX = x.Stride;
            Array1D<Complex<A>> yValues = y.AsArray1D();
            int incY = y.Stride;
            if (n <= 1)
            {
                ssmin = Operations<A>.Zero;
            }
            else
            {
                Complex<A> tau;
                // A Householder reflector H = I - tau*v*v^H maps x to (beta, 0, ..., 0). Beta is
                // left in x[0] and v(2:n) in the rest of x.
                V(n, ref xValues.Values[x.GetIndex(0)], xValues.From(incX, incX), out tau);
                // Beta is saved before x[0] is set to 1, so that x holds the complete vector v for
                // the dot product and the update.
                Complex<A> a11 = xValues[0];
                xValues[0] = Complex<A>.One;
                // This applies H^H to y: y -= conj(tau)*(v^H*y)*v. It must run while x[0] is still
                // 1.
                Complex<A> c = Operations<Complex<A>>.Negate(Complex<A>.ConjugateMultiply(tau,
                    Mathematics.Generic.CoreImplementations<A>.Blas.ConjugateDotProduct(n, x, y)));
                Mathematics.Generic.CoreImplementations<A>.Blas.MultiplyAndAddInPlace(n, c, x, y);
                // A second reflector on y(2:n) reduces [x y] to the upper triangle [a11 a12; 0
                // a22]. Its singular values match those of the original matrix.
                V(n - 1, ref yValues.Values[y.GetIndex(incY)], yValues.From(2 * incY, incY), out tau);
                Complex<A> a12 = yValues[0];
                Complex<A> a22 = yValues[incY];
                A ssmax;
                // Only moduli are passed. A 2x2 complex triangle has the same singular values as
                // the real triangle of its moduli, because diagonal unitary scalings remove the
                // phases.
                DLAS2(Complex<A>.Abs(a11), Complex<A>.Abs(a12), Complex<A>.Abs(a22), out ssmin, out ssmax);
            }
        }
    }
}
