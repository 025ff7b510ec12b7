using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;

namespace Extreme
{
    /// <summary>
    /// The dqds steps that DLASQ2 (GenericLapackRoutines.DqdsDriver) calls: DLASQ3 (deflation, shift and one step),
    /// DLASQ4 (the shift), DLASQ5 (one shifted dqds step) and DLASQ6 (one unshifted dqd step that
    /// guards against underflow). I0, N0 and PP are the one-based values of the published
    /// routines; z(k) below is the Fortran Z(K), that is Z[k - 1].
    /// </summary>
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// DLASQ3: checks the block I0..N0 for deflation, chooses a shift and takes one dqds step;
        /// sigma accumulates the shifts (desig holds the rounding error of the sum).
        /// </summary>
        public static void DLASQ3(int I0, ref int N0, Array1D<A> Z, ref int PP, ref A DMin, ref A Sigma, ref A Desig, A QMax, ref int NFail, ref int Iter, ref int NDiv, bool Ieee, ref int TType, ref A DMin1, ref A DMin2, ref A DN, ref A DN1, ref A DN2, ref A G, ref A Tau)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan, ge = Operations<A>.GreaterThanOrEqual;
            A zero = Operations<A>.Zero, one = Operations<A>.One, half = Operations<A>.FromDouble(0.5);
            A cbias = Operations<A>.FromDouble(1.5), qurtr = Operations<A>.FromDouble(0.25);
            A z(int k) => Z[k - 1];
            void set(int k, A v) => Z[k - 1] = v;
            int n0in = N0;
            A eps = DLAMCH('P');
            A tol = mul(eps, Operations<A>.FromInt32(100));
            A tol2 = mul(tol, tol);
            A s, t, temp;
            int nn;
            // Check for deflation.
            while (true)
            {
                if (N0 < I0) return;
                bool deflateOne = N0 == I0;
                nn = 4 * N0 + PP;
                if (!deflateOne && N0 != I0 + 1)
                {
                    // Check whether E(N0-1) is negligible, 1 eigenvalue.
                    if (gt(z(nn - 5), mul(tol2, add(Sigma, z(nn - 3)))) && gt(z(nn - 2 * PP - 4), mul(tol2, z(nn - 7))))
                    {
                        // Check whether E(N0-2) is negligible, 2 eigenvalues.
                        if (gt(z(nn - 9), mul(tol2, Sigma)) && gt(z(nn - 2 * PP - 8), mul(tol2, z(nn - 11))))
                            break;
                    }
                    else
                        deflateOne = true;
                }
                if (deflateOne)
                {
                    set(4 * N0 - 3, add(z(4 * N0 + PP - 3), Sigma));
                    N0--;
                    continue;
                }
                // Two eigenvalues.
                if (gt(z(nn - 3), z(nn - 7)))
                {
                    s = z(nn - 3);
                    set(nn - 3, z(nn - 7));
                    set(nn - 7, s);
                }
                t = mul(half, add(sub(z(nn - 7), z(nn - 3)), z(nn - 5)));
                if (gt(z(nn - 5), mul(z(nn - 3), tol2)) && !Operations<A>.EqualTo(t, zero))
                {
                    s = mul(z(nn - 3), div(z(nn - 5), t));
                    if (le(s, t))
                        s = mul(z(nn - 3), div(z(nn - 5), mul(t, add(one, Operations<A>.Sqrt(add(one, div(s, t)))))));
                    else
                        s = mul(z(nn - 3), div(z(nn - 5), add(t, mul(Operations<A>.Sqrt(t), Operations<A>.Sqrt(add(t, s))))));
                    t = add(z(nn - 7), add(s, z(nn - 5)));
                    set(nn - 3, mul(z(nn - 3), div(z(nn - 7), t)));
                    set(nn - 7, t);
                }
                set(4 * N0 - 7, add(z(nn - 7), Sigma));
                set(4 * N0 - 3, add(z(nn - 3), Sigma));
                N0 -= 2;
            }
            if (PP == 2) PP = 0;
            // Reverse the qd-array, if warranted.
            if (le(DMin, zero) || N0 < n0in)
            {
                if (lt(mul(cbias, z(4 * I0 + PP - 3)), z(4 * N0 + PP - 3)))
                {
                    int ipn4 = 4 * (I0 + N0);
                    for (int j4 = 4 * I0; j4 <= 2 * (I0 + N0 - 1); j4 += 4)
                    {
                        temp = z(j4 - 3); set(j4 - 3, z(ipn4 - j4 - 3)); set(ipn4 - j4 - 3, temp);
                        temp = z(j4 - 2); set(j4 - 2, z(ipn4 - j4 - 2)); set(ipn4 - j4 - 2, temp);
                        temp = z(j4 - 1); set(j4 - 1, z(ipn4 - j4 - 5)); set(ipn4 - j4 - 5, temp);
                        temp = z(j4); set(j4, z(ipn4 - j4 - 4)); set(ipn4 - j4 - 4, temp);
                    }
                    if (N0 - I0 <= 4)
                    {
                        set(4 * N0 + PP - 1, z(4 * I0 + PP - 1));
                        set(4 * N0 - PP, z(4 * I0 - PP));
                    }
                    DMin2 = Operations<A>.Min(DMin2, z(4 * N0 + PP - 1));
                    set(4 * N0 + PP - 1, Operations<A>.Min(z(4 * N0 + PP - 1), Operations<A>.Min(z(4 * I0 + PP - 1), z(4 * I0 + PP + 3))));
                    set(4 * N0 - PP, Operations<A>.Min(z(4 * N0 - PP), Operations<A>.Min(z(4 * I0 - PP), z(4 * I0 - PP + 4))));
                    QMax = Operations<A>.Max(QMax, Operations<A>.Max(z(4 * I0 + PP - 3), z(4 * I0 + PP + 1)));
                    DMin = Operations<A>.Negate(zero);
                }
            }
            // Choose a shift.
            DLASQ4(I0, N0, Z, PP, n0in, DMin, DMin1, DMin2, DN, DN1, DN2, ref Tau, ref TType, ref G);
            bool safe = false;
            // Call dqds until DMin > 0.
            while (true)
            {
                DLASQ5(I0, N0, Z, PP, Tau, ref DMin, ref DMin1, ref DMin2, ref DN, ref DN1, ref DN2, Ieee);
                NDiv += N0 - I0 + 2;
                Iter++;
                if (ge(DMin, zero) && ge(DMin1, zero))
                    break;   // Success.
                if (lt(DMin, zero) && gt(DMin1, zero) && lt(z(4 * (N0 - 1) - PP), mul(tol, add(Sigma, DN1))) && lt(Operations<A>.Abs(DN), mul(tol, Sigma)))
                {
                    // Convergence hidden by negative DN.
                    set(4 * (N0 - 1) - PP + 2, zero);
                    DMin = zero;
                    break;
                }
                if (lt(DMin, zero))
                {
                    // Tau too big. Select new Tau and try again.
                    NFail++;
                    if (TType < -22)
                        Tau = zero;   // Failed twice. Play it safe.
                    else if (gt(DMin1, zero))
                    {
                        // Late failure. Gives excellent shift.
                        Tau = mul(add(Tau, DMin), sub(one, mul(Operations<A>.FromInt32(2), eps)));
                        TType -= 11;
                    }
                    else
                    {
                        // Early failure. Divide by 4.
                        Tau = mul(qurtr, Tau);
                        TType -= 12;
                    }
                    continue;
                }
                if (Operations<A>.IsNaN(DMin) && !Operations<A>.EqualTo(Tau, zero))
                {
                    Tau = zero;
                    continue;
                }
                // NaN with a zero shift, or possible underflow: play it safe.
                safe = true;
                break;
            }
            if (safe)
            {
                // Risk of underflow.
                DLASQ6(I0, N0, Z, PP, ref DMin, ref DMin1, ref DMin2, ref DN, ref DN1, ref DN2);
                NDiv += N0 - I0 + 2;
                Iter++;
                Tau = zero;
            }
            if (lt(Tau, Sigma))
            {
                Desig = add(Desig, Tau);
                t = add(Sigma, Desig);
                Desig = sub(Desig, sub(t, Sigma));
            }
            else
            {
                t = add(Sigma, Tau);
                Desig = add(sub(Sigma, sub(t, Tau)), Desig);
            }
            Sigma = t;
        }

        /// <summary>
        /// DLASQ4: an approximation tau to the smallest eigenvalue of the block, from the d's of
        /// the last dqds step; tType records which case gave it. Where a case finds no bound,
        /// tau keeps its value.
        /// </summary>
        public static void DLASQ4(int I0, int N0, Array1D<A> Z, int PP, int N0In, A DMin, A DMin1, A DMin2, A DN, A DN1, A DN2, ref A Tau, ref int TType, ref A G)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan, le = Operations<A>.LessThanOrEqual, gt = Operations<A>.GreaterThan;
            Func<A, A, bool> eq = Operations<A>.EqualTo;
            A zero = Operations<A>.Zero, one = Operations<A>.One, two = Operations<A>.FromInt32(2), hundrd = Operations<A>.FromInt32(100);
            A cnst1 = Operations<A>.FromDouble(0.563), cnst2 = Operations<A>.FromDouble(1.01), cnst3 = Operations<A>.FromDouble(1.05);
            A qurtr = Operations<A>.FromDouble(0.25), third = Operations<A>.FromDouble(0.333), half = Operations<A>.FromDouble(0.5);
            A z(int k) => Z[k - 1];
            A s = zero, a2, b1, b2, gam, gap1, gap2;
            int nn, np;
            // A negative DMin forces the shift to take that absolute value.
            if (le(DMin, zero))
            {
                Tau = Operations<A>.Negate(DMin);
                TType = -1;
                return;
            }
            nn = 4 * N0 + PP;
            if (N0In == N0)
            {
                // No eigenvalues deflated.
                if (eq(DMin, DN) || eq(DMin, DN1))
                {
                    b1 = mul(Operations<A>.Sqrt(z(nn - 3)), Operations<A>.Sqrt(z(nn - 5)));
                    b2 = mul(Operations<A>.Sqrt(z(nn - 7)), Operations<A>.Sqrt(z(nn - 9)));
                    a2 = add(z(nn - 7), z(nn - 5));
                    if (eq(DMin, DN) && eq(DMin1, DN1))
                    {
                        // Cases 2 and 3.
                        gap2 = sub(sub(DMin2, a2), mul(DMin2, qurtr));
                        if (gt(gap2, zero) && gt(gap2, b2))
                            gap1 = sub(sub(a2, DN), mul(div(b2, gap2), b2));
                        else
                            gap1 = sub(sub(a2, DN), add(b1, b2));
                        if (gt(gap1, zero) && gt(gap1, b1))
                        {
                            s = Operations<A>.Max(sub(DN, mul(div(b1, gap1), b1)), mul(half, DMin));
                            TType = -2;
                        }
                        else
                        {
                            s = zero;
                            if (gt(DN, b1)) s = sub(DN, b1);
                            if (gt(a2, add(b1, b2))) s = Operations<A>.Min(s, sub(a2, add(b1, b2)));
                            s = Operations<A>.Max(s, mul(third, DMin));
                            TType = -3;
                        }
                    }
                    else
                    {
                        // Case 4.
                        TType = -4;
                        s = mul(qurtr, DMin);
                        if (eq(DMin, DN))
                        {
                            gam = DN;
                            a2 = zero;
                            if (gt(z(nn - 5), z(nn - 7))) return;
                            b2 = div(z(nn - 5), z(nn - 7));
                            np = nn - 9;
                        }
                        else
                        {
                            np = nn - 2 * PP;
                            gam = DN1;
                            if (gt(z(np - 4), z(np - 2))) return;
                            a2 = div(z(np - 4), z(np - 2));
                            if (gt(z(nn - 9), z(nn - 11))) return;
                            b2 = div(z(nn - 9), z(nn - 11));
                            np = nn - 13;
                        }
                        // Approximate contribution to norm squared from I < NN-1.
                        a2 = add(a2, b2);
                        for (int i4 = np; i4 >= 4 * I0 - 1 + PP; i4 -= 4)
                        {
                            if (eq(b2, zero)) break;
                            b1 = b2;
                            if (gt(z(i4), z(i4 - 2))) return;
                            b2 = mul(b2, div(z(i4), z(i4 - 2)));
                            a2 = add(a2, b2);
                            if (lt(mul(hundrd, Operations<A>.Max(b2, b1)), a2) || lt(cnst1, a2)) break;
                        }
                        a2 = mul(cnst3, a2);
                        // Rayleigh quotient residual bound.
                        if (lt(a2, cnst1))
                            s = div(mul(gam, sub(one, Operations<A>.Sqrt(a2))), add(one, a2));
                    }
                }
                else if (eq(DMin, DN2))
                {
                    // Case 5.
                    TType = -5;
                    s = mul(qurtr, DMin);
                    // Compute contribution to norm squared from I > NN-2.
                    np = nn - 2 * PP;
                    b1 = z(np - 2);
                    b2 = z(np - 6);
                    gam = DN2;
                    if (gt(z(np - 8), b2) || gt(z(np - 4), b1)) return;
                    a2 = mul(div(z(np - 8), b2), add(one, div(z(np - 4), b1)));
                    // Approximate contribution to norm squared from I < NN-2.
                    if (N0 - I0 > 2)
                    {
                        b2 = div(z(nn - 13), z(nn - 15));
                        a2 = add(a2, b2);
                        for (int i4 = nn - 17; i4 >= 4 * I0 - 1 + PP; i4 -= 4)
                        {
                            if (eq(b2, zero)) break;
                            b1 = b2;
                            if (gt(z(i4), z(i4 - 2))) return;
                            b2 = mul(b2, div(z(i4), z(i4 - 2)));
                            a2 = add(a2, b2);
                            if (lt(mul(hundrd, Operations<A>.Max(b2, b1)), a2) || lt(cnst1, a2)) break;
                        }
                        a2 = mul(cnst3, a2);
                    }
                    if (lt(a2, cnst1))
                        s = div(mul(gam, sub(one, Operations<A>.Sqrt(a2))), add(one, a2));
                }
                else
                {
                    // Case 6, no information to guide us.
                    if (TType == -6)
                        G = add(G, mul(third, sub(one, G)));
                    else if (TType == -18)
                        G = mul(qurtr, third);
                    else
                        G = qurtr;
                    s = mul(G, DMin);
                    TType = -6;
                }
            }
            else if (N0In == N0 + 1)
            {
                // One eigenvalue just deflated. Use DMin1, DN1 for DMin and DN.
                if (eq(DMin1, DN1) && eq(DMin2, DN2))
                {
                    // Cases 7 and 8.
                    TType = -7;
                    s = mul(third, DMin1);
                    if (gt(z(nn - 5), z(nn - 7))) return;
                    b1 = div(z(nn - 5), z(nn - 7));
                    b2 = b1;
                    if (!eq(b2, zero))
                    {
                        for (int i4 = 4 * N0 - 9 + PP; i4 >= 4 * I0 - 1 + PP; i4 -= 4)
                        {
                            a2 = b1;
                            if (gt(z(i4), z(i4 - 2))) return;
                            b1 = mul(b1, div(z(i4), z(i4 - 2)));
                            b2 = add(b2, b1);
                            if (lt(mul(hundrd, Operations<A>.Max(b1, a2)), b2)) break;
                        }
                    }
                    b2 = Operations<A>.Sqrt(mul(cnst3, b2));
                    a2 = div(DMin1, add(one, mul(b2, b2)));
                    gap2 = sub(mul(half, DMin2), a2);
                    if (gt(gap2, zero) && gt(gap2, mul(b2, a2)))
                        s = Operations<A>.Max(s, mul(a2, sub(one, mul(mul(mul(cnst2, a2), div(b2, gap2)), b2))));
                    else
                    {
                        s = Operations<A>.Max(s, mul(a2, sub(one, mul(cnst2, b2))));
                        TType = -8;
                    }
                }
                else
                {
                    // Case 9.
                    s = mul(qurtr, DMin1);
                    if (eq(DMin1, DN1)) s = mul(half, DMin1);
                    TType = -9;
                }
            }
            else if (N0In == N0 + 2)
            {
                // Two eigenvalues deflated. Use DMin2, DN2 for DMin and DN.
                if (eq(DMin2, DN2) && lt(mul(two, z(nn - 5)), z(nn - 7)))
                {
                    // Cases 10 and 11.
                    TType = -10;
                    s = mul(third, DMin2);
                    if (gt(z(nn - 5), z(nn - 7))) return;
                    b1 = div(z(nn - 5), z(nn - 7));
                    b2 = b1;
                    if (!eq(b2, zero))
                    {
                        for (int i4 = 4 * N0 - 9 + PP; i4 >= 4 * I0 - 1 + PP; i4 -= 4)
                        {
                            if (gt(z(i4), z(i4 - 2))) return;
                            b1 = mul(b1, div(z(i4), z(i4 - 2)));
                            b2 = add(b2, b1);
                            if (lt(mul(hundrd, b1), b2)) break;
                        }
                    }
                    b2 = Operations<A>.Sqrt(mul(cnst3, b2));
                    a2 = div(DMin2, add(one, mul(b2, b2)));
                    gap2 = sub(sub(add(z(nn - 7), z(nn - 9)), mul(Operations<A>.Sqrt(z(nn - 11)), Operations<A>.Sqrt(z(nn - 9)))), a2);
                    if (gt(gap2, zero) && gt(gap2, mul(b2, a2)))
                        s = Operations<A>.Max(s, mul(a2, sub(one, mul(mul(mul(cnst2, a2), div(b2, gap2)), b2))));
                    else
                        s = Operations<A>.Max(s, mul(a2, sub(one, mul(cnst2, b2))));
                }
                else
                {
                    s = mul(qurtr, DMin2);
                    TType = -11;
                }
            }
            else if (N0In > N0 + 2)
            {
                // Case 12, more than two eigenvalues deflated. No information.
                s = zero;
                TType = -12;
            }
            Tau = s;
        }

        /// <summary>
        /// DLASQ5: one dqds step with shift tau on the block I0..N0 (ping-pong half PP); dMin is
        /// the smallest d, dMin1 that without the last d, dMin2 that without the last two; dn,
        /// dnm1 and dnm2 the last three d's. Without IEEE arithmetic the step stops at the first
        /// negative d.
        /// </summary>
        public static void DLASQ5(int I0, int N0, Array1D<A> Z, int PP, A Tau, ref A DMin, ref A DMin1, ref A DMin2, ref A DN, ref A DNm1, ref A DNm2, bool Ieee)
        {
            Func<A, A, A> add = Operations<A>.Add, sub = Operations<A>.Subtract, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            A z(int k) => Z[k - 1];
            void set(int k, A v) => Z[k - 1] = v;
            if (N0 - I0 - 1 <= 0) return;
            int j4 = 4 * I0 + PP - 3;
            A emin = z(j4 + 4);
            A d = sub(z(j4), Tau);
            DMin = d;
            DMin1 = Operations<A>.Negate(z(j4));
            // One step of the transform at j4 (Fortran J4 of the PP = 0 loop): the new q goes to
            // j4-2-PP, the new e to j4-PP; it reads e at j4-1+PP and the next q at j4+1+PP.
            for (j4 = 4 * I0; j4 <= 4 * (N0 - 1); j4 += 4)
            {
                if (j4 == 4 * (N0 - 2))
                {
                    // The last two steps: keep the d's and minima they start from.
                    DNm2 = d;
                    DMin2 = DMin;
                }
                else if (j4 == 4 * (N0 - 1))
                {
                    DNm1 = d;
                    DMin1 = DMin;
                }
                int q = j4 - 2 - PP, e = j4 - 1 + PP, qn = j4 + 1 + PP, en = j4 - PP;
                set(q, add(d, z(e)));
                if (Ieee)
                {
                    A temp = div(z(qn), z(q));
                    d = sub(mul(d, temp), Tau);
                    set(en, mul(z(e), temp));
                }
                else
                {
                    if (Operations<A>.LessThan(d, Operations<A>.Zero)) return;
                    set(en, mul(z(qn), div(z(e), z(q))));
                    d = sub(mul(z(qn), div(d, z(q))), Tau);
                }
                DMin = Operations<A>.Min(DMin, d);
                if (j4 <= 4 * (N0 - 3)) emin = Operations<A>.Min(z(en), emin);
            }
            DN = d;
            set(4 * (N0 - 1) - PP + 2, DN);
            set(4 * N0 - PP, emin);
        }

        /// <summary>
        /// DLASQ6: one dqd step (no shift) on the block I0..N0, in the form that avoids underflow;
        /// a zero new q restarts the running d from the next q.
        /// </summary>
        public static void DLASQ6(int I0, int N0, Array1D<A> Z, int PP, ref A DMin, ref A DMin1, ref A DMin2, ref A DN, ref A DNm1, ref A DNm2)
        {
            Func<A, A, A> add = Operations<A>.Add, mul = Operations<A>.Multiply, div = Operations<A>.Divide;
            Func<A, A, bool> lt = Operations<A>.LessThan;
            A zero = Operations<A>.Zero;
            A z(int k) => Z[k - 1];
            void set(int k, A v) => Z[k - 1] = v;
            if (N0 - I0 - 1 <= 0) return;
            A safmin = DLAMCH('S');
            int j4 = 4 * I0 + PP - 3;
            A emin = z(j4 + 4);
            A d = z(j4);
            DMin = d;
            for (j4 = 4 * I0; j4 <= 4 * (N0 - 1); j4 += 4)
            {
                if (j4 == 4 * (N0 - 2))
                {
                    DNm2 = d;
                    DMin2 = DMin;
                }
                else if (j4 == 4 * (N0 - 1))
                {
                    DNm1 = d;
                    DMin1 = DMin;
                }
                int q = j4 - 2 - PP, e = j4 - 1 + PP, qn = j4 + 1 + PP, en = j4 - PP;
                set(q, add(d, z(e)));
                if (Operations<A>.EqualTo(z(q), zero))
                {
                    set(en, zero);
                    d = z(qn);
                    DMin = d;
                    emin = zero;
                }
                else if (lt(mul(safmin, z(qn)), z(q)) && lt(mul(safmin, z(q)), z(qn)))
                {
                    A temp = div(z(qn), z(q));
                    set(en, mul(z(e), temp));
                    d = mul(d, temp);
                }
                else
                {
                    set(en, mul(z(qn), div(z(e), z(q))));
                    d = mul(z(qn), div(d, z(q)));
                }
                DMin = Operations<A>.Min(DMin, d);
                if (j4 <= 4 * (N0 - 3)) emin = Operations<A>.Min(emin, z(en));
            }
            DN = d;
            set(4 * (N0 - 1) - PP + 2, DN);
            set(4 * N0 - PP, emin);
        }
    }
}
