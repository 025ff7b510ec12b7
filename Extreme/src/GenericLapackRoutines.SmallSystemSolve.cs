using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Solves (coefficient*op(matrix) - (realShift + i*imaginaryShift)*diag(diagonal1,
        /// diagonal2)) * X = scale * rightHandSide for a 1x1 or 2x2 matrix. size picks the order;
        /// width 1 means a real shift and a real right-hand side, otherwise column 0 holds real
        /// parts and column 1 imaginary parts. scale is never above one and is chosen so no part of
        /// the solution overflows. info is 1 when the system had to be perturbed to at least sMin
        /// to stay solvable, else 0.
        /// </summary>
        public static void O(bool transpose,
                             int size,
                             int width,
                             A minimumSingular,
                             A coefficient,
                             Array2D<A> matrix,
                             A diagonal1,
                             A diagonal2,
                             Array2D<A> rightHandSide,
                             A realShift,
                             A imaginaryShift,
                             Array2D<A> solution,
                             out A scale,
                             out A solutionNorm,
                             out int info)
        {
            scale = Operations<A>.Zero;
            solutionNorm = Operations<A>.Zero;
            info = 0;
            int pivot = 0;
            int index = 0;
            A bound = Operations<A>.Zero;
            A bi1 = Operations<A>.Zero;
            A bi2 = Operations<A>.Zero;
            A bigNumber = Operations<A>.Zero;
            A bNorm = Operations<A>.Zero;
            A br1 = Operations<A>.Zero;
            A br2 = Operations<A>.Zero;
            A ci21 = Operations<A>.Zero;
            A ci22 = Operations<A>.Zero;
            A cMax = Operations<A>.Zero;
            A cNorm = Operations<A>.Zero;
            A cr21 = Operations<A>.Zero;
            A cr22 = Operations<A>.Zero;
            A csi = Operations<A>.Zero;
            A csr = Operations<A>.Zero;
            A li21 = Operations<A>.Zero;
            A lr21 = Operations<A>.Zero;
            A sMin = Operations<A>.Zero;
            A smallNumber = Operations<A>.Zero;
            A temp = Operations<A>.Zero;
            A u22Abs = Operations<A>.Zero;
            A ui11 = Operations<A>.Zero;
            A ui11r = Operations<A>.Zero;
            A ui12 = Operations<A>.Zero;
            A ui12s = Operations<A>.Zero;
            A ui22 = Operations<A>.Zero;
            A ur11 = Operations<A>.Zero;
            A ur11r = Operations<A>.Zero;
            A ur12 = Operations<A>.Zero;
            A ur12s = Operations<A>.Zero;
            A ur22 = Operations<A>.Zero;
            A xi2 = Operations<A>.Zero;
            A xi1 = Operations<A>.Zero;
            A xr2 = Operations<A>.Zero;
            A xr1 = Operations<A>.Zero;
            Array1D<bool> rowSwap = new Array1D<bool>(4);
            Array1D<bool> resultSwap = new Array1D<bool>(4);
            Array2D<int> pivots = new Array2D<int>(4, 4);
            Array2D<A> ci = new Array2D<A>(2, 2);
            Array1D<A> ciValues = ci.AsArray1D();
            Array2D<A> cr = new Array2D<A>(2, 2);
            Array1D<A> crValues = cr.AsArray1D();
            int matrixStride = matrix.LeadingDimension;
            int rightHandSideStride = rightHandSide.LeadingDimension;
            int solutionStride = solution.LeadingDimension;
            // resultSwap is set for pivots in the second column, so the two unknowns come back in
            // swapped order. rowSwap is set for pivots in the second row, so the right-hand side
            // rows are read in swapped order.
            resultSwap = new bool[] { false, false, true, true };
            rowSwap = new bool[] { false, true, false, true };
            // Row k of this table lists, in crValues order, which entry becomes the pivot, the one
            // below it, the one beside it and the opposite one after a swap that brings element
            // k+1 to the top left. The values are one-based, so every lookup subtracts 1.
            pivots = new Array2D<int>(new int[] { 1, 2, 3, 4, 2, 1, 4, 3, 3, 4, 1, 2, 4, 3, 2, 1 }, 0, 4);
            // smallNumber and bigNumber are reciprocals. They are the thresholds for every
            // overflow test below. sMin is never below smallNumber, so dividing by a perturbed
            // pivot stays finite.
            smallNumber = Operations<A>.Multiply(Operations<A>.FromInt32(2), DLAMCH('S'));
            bigNumber = Operations<A>.Divide(Operations<A>.One, smallNumber);
            sMin = Operations<A>.Max(minimumSingular, smallNumber);
            info = 0;
            scale = Operations<A>.One;
            if (size == 1)
            {
                if (width == 1)
                {
                    csr = Operations<A>.Subtract(Operations<A>.Multiply(coefficient, matrix[0, 0]), Operations<A>.Multiply(realShift, diagonal1));
                    cNorm = Operations<A>.Abs(csr);
                    // A near-zero shifted coefficient is replaced by sMin, so the division below
                    // cannot blow up. The replacement sets info to 1.
                    if (Operations<A>.LessThan(cNorm, sMin))
                    {
                        csr = sMin;
                        cNorm = sMin;
                        info = 1;
                    }
                    bNorm = Operations<A>.Abs(rightHandSide[0, 0]);
                    // Scaling is only possible when a right-hand side above 1 is divided by a
                    // pivot below 1. In that case a scale of 1/bNorm bounds the result by 1/cNorm,
                    // which is at most 1/sMin.
                    if (Operations<A>.LessThan(cNorm, Operations<A>.One) && Operations<A>.GreaterThan(bNorm, Operations<A>.One))
                    {
                        if (Operations<A>.GreaterThan(bNorm, Operations<A>.Multiply(bigNumber, cNorm)))
                            scale = Operations<A>.Divide(Operations<A>.One, bNorm);
                    }
                    solution[0, 0] = Operations<A>.Divide(Operations<A>.Multiply(rightHandSide[0, 0], scale), csr);
                    solutionNorm = Operations<A>.Abs(solution[0, 0]);
                }
                else
                {
                    csr = Operations<A>.Subtract(Operations<A>.Multiply(coefficient, matrix[0, 0]), Operations<A>.Multiply(realShift, diagonal1));
                    csi = Operations<A>.Negate(Operations<A>.Multiply(imaginaryShift, diagonal1));
                    // The size of a complex value is measured as |re| + |im| throughout. This
                    // needs no square root and is at most 1.42 times the true modulus.
                    cNorm = Operations<A>.Add(Operations<A>.Abs(csr), Operations<A>.Abs(csi));
                    // The perturbed value is real, so its imaginary part is cleared.
                    if (Operations<A>.LessThan(cNorm, sMin))
                    {
                        csr = sMin;
                        csi = Operations<A>.Zero;
                        cNorm = sMin;
                        info = 1;
                    }
                    bNorm = Operations<A>.Add(Operations<A>.Abs(rightHandSide[0, 0]), Operations<A>.Abs(rightHandSide[0, 1]));
                    if (Operations<A>.LessThan(cNorm, Operations<A>.One) && Operations<A>.GreaterThan(bNorm, Operations<A>.One))
                    {
                        if (Operations<A>.GreaterThan(bNorm, Operations<A>.Multiply(bigNumber, cNorm)))
                            scale = Operations<A>.Divide(Operations<A>.One, bNorm);
                    }
                    DLADIV(Operations<A>.Multiply(scale, rightHandSide[0, 0]),
                      Operations<A>.Multiply(scale, rightHandSide[0, 1]),
                      csr,
                      csi,
                      out solution.Values[solution.GetIndex(0, 0)],
                      out solution.Values[solution.GetIndex(0, 1)]);
                    solutionNorm = Operations<A>.Add(Operations<A>.Abs(solution[0, 0]), Operations<A>.Abs(solution[0, 1]));
                }
            }
            else
            {
                cr[0, 0] = Operations<A>.Subtract(Operations<A>.Multiply(coefficient, matrix[0, 0]), Operations<A>.Multiply(realShift, diagonal1));
                cr[1, 1] = Operations<A>.Subtract(Operations<A>.Multiply(coefficient, matrix[1, 1]), Operations<A>.Multiply(realShift, diagonal2));
                // The transpose is formed by swapping the off-diagonal entries, so the rest of the
                // solver handles only one orientation.
                if (transpose)
                {
                    cr[0, 1] = Operations<A>.Multiply(coefficient, matrix[1, 0]);
                    cr[1, 0] = Operations<A>.Multiply(coefficient, matrix[0, 1]);
                }
                else
                {
                    cr[1, 0] = Operations<A>.Multiply(coefficient, matrix[1, 0]);
                    cr[0, 1] = Operations<A>.Multiply(coefficient, matrix[0, 1]);
                }
                if (width == 1)
                {
                    cMax = Operations<A>.Zero;
                    pivot = -1;
                    // Full pivoting: the largest entry by magnitude becomes the pivot, so the
                    // multiplier lr21 never exceeds 1 in magnitude. Ties keep the first index
                    // found.
                    for (index = 0; index <= 3; index++)
                    {
                        if (Operations<A>.GreaterThan(Operations<A>.Abs(crValues[index]), cMax))
                        {
                            cMax = Operations<A>.Abs(crValues[index]);
                            pivot = index;
                        }
                    }
                    // Every entry is below sMin, so the matrix is treated as sMin times the
                    // identity and the right-hand side is divided by sMin directly. There is no
                    // factorization and the method returns early.
                    if (Operations<A>.LessThan(cMax, sMin))
                    {
                        bNorm = Operations<A>.Max(Operations<A>.Abs(rightHandSide[0, 0]), Operations<A>.Abs(rightHandSide[1, 0]));
                        if (Operations<A>.LessThan(sMin, Operations<A>.One) && Operations<A>.GreaterThan(bNorm, Operations<A>.One))
                        {
                            if (Operations<A>.GreaterThan(bNorm, Operations<A>.Multiply(bigNumber, sMin)))
                                scale = Operations<A>.Divide(Operations<A>.One, bNorm);
                        }
                        temp = Operations<A>.Divide(scale, sMin);
                        solution[0, 0] = Operations<A>.Multiply(temp, rightHandSide[0, 0]);
                        solution[1, 0] = Operations<A>.Multiply(temp, rightHandSide[1, 0]);
                        solutionNorm = Operations<A>.Multiply(temp, bNorm);
                        info = 1;
                        return;
                    }
                    ur11 = crValues[pivot];
                    cr21 = crValues[pivots[1, pivot] - 1];
                    ur12 = crValues[pivots[2, pivot] - 1];
                    cr22 = crValues[pivots[3, pivot] - 1];
                    ur11r = Operations<A>.Divide(Operations<A>.One, ur11);
                    lr21 = Operations<A>.Multiply(ur11r, cr21);
                    ur22 = Operations<A>.Subtract(cr22, Operations<A>.Multiply(ur12, lr21));
                    // A tiny second pivot is lifted to sMin rather than divided by. The result
                    // then solves a nearby system, and info records this.
                    if (Operations<A>.LessThan(Operations<A>.Abs(ur22), sMin))
                    {
                        ur22 = sMin;
                        info = 1;
                    }
                    if (rowSwap[pivot])
                    {
                        br1 = rightHandSide[1, 0];
                        br2 = rightHandSide[0, 0];
                    }
                    else
                    {
                        br1 = rightHandSide[0, 0];
                        br2 = rightHandSide[1, 0];
                    }
                    br2 = Operations<A>.Subtract(br2, Operations<A>.Multiply(lr21, br1));
                    // bound estimates the largest value the back substitution can reach before
                    // dividing by ur22. Multiplying br1 by ur22*ur11r keeps the first unknown on
                    // the same footing as br2/ur22.
                    bound = Operations<A>.Max(Operations<A>.Abs(Operations<A>.Multiply(br1, Operations<A>.Multiply(ur22, ur11r))), Operations<A>.Abs(br2));
                    // Scaling is needed only if dividing a value above 1 by a pivot below 1 could
                    // pass bigNumber. Example: with bigNumber 1e300, |ur22| = 1e-10 and bound =
                    // 1e295, bound >= 1e290, so scale = 1e-295 and xr2 stays near 1e10.
                    if (Operations<A>.GreaterThan(bound, Operations<A>.One) && Operations<A>.LessThan(Operations<A>.Abs(ur22), Operations<A>.One))
                    {
                        if (Operations<A>.GreaterThanOrEqual(bound, Operations<A>.Multiply(bigNumber, Operations<A>.Abs(ur22))))
                            scale = Operations<A>.Divide(Operations<A>.One, bound);
                    }
                    xr2 = Operations<A>.Divide(Operations<A>.Multiply(br2, scale), ur22);
                    xr1 = Operations<A>.Subtract(Operations<A>.Multiply(Operations<A>.Multiply(scale, br1), ur11r), Operations<A>.Multiply(xr2, Operations<A>.Multiply(ur11r, ur12)));
                    if (resultSwap[pivot])
                    {
                        solution[0, 0] = xr2;
                        solution[1, 0] = xr1;
                    }
                    else
                    {
                        solution[0, 0] = xr1;
                        solution[1, 0] = xr2;
                    }
                    solutionNorm = Operations<A>.Max(Operations<A>.Abs(xr1), Operations<A>.Abs(xr2));
                    // The solution is shrunk once more when multiplying it by the largest entry
                    // could overflow. This keeps solutionNorm*cMax at or below bigNumber. scale is
                    // multiplied by the same factor so that the solution and the right-hand side
                    // scale together.
                    if (Operations<A>.GreaterThan(solutionNorm, Operations<A>.One) && Operations<A>.GreaterThan(cMax, Operations<A>.One))
                    {
                        if (Operations<A>.GreaterThan(solutionNorm, Operations<A>.Divide(bigNumber, cMax)))
                        {
                            temp = Operations<A>.Divide(cMax, bigNumber);
                            solution[0, 0] = Operations<A>.Multiply(temp, solution[0, 0]);
                            solution[1, 0] = Operations<A>.Multiply(temp, solution[1, 0]);
                            solutionNorm = Operations<A>.Multiply(temp, solutionNorm);
                            scale = Operations<A>.Multiply(temp, scale);
                        }
                    }
                }
                else
                {
                    // The shift touches only the diagonal, so the off-diagonal imaginary entries
                    // are always zero.
                    ci[0, 0] = Operations<A>.Negate(Operations<A>.Multiply(imaginaryShift, diagonal1));
                    ci[1, 0] = Operations<A>.Zero;
                    ci[0, 1] = Operations<A>.Zero;
                    ci[1, 1] = Operations<A>.Negate(Operations<A>.Multiply(imaginaryShift, diagonal2));
                    cMax = Operations<A>.Zero;
                    pivot = -1;
                    for (index = 0; index <= 3; index++)
                    {
                        if (Operations<A>.GreaterThan(Operations<A>.Add(Operations<A>.Abs(crValues[index]), Operations<A>.Abs(ciValues[index])), cMax))
                        {
                            cMax = Operations<A>.Add(Operations<A>.Abs(crValues[index]), Operations<A>.Abs(ciValues[index]));
                            pivot = index;
                        }
                    }
                    // This mirrors the real case: a negligible matrix is replaced by sMin times
                    // the identity.
                    if (Operations<A>.LessThan(cMax, sMin))
                    {
                        bNorm = Operations<A>.Max(Operations<A>.Add(Operations<A>.Abs(rightHandSide[0, 0]), Operations<A>.Abs(rightHandSide[0, 1])),
                                                  Operations<A>.Add(Operations<A>.Abs(rightHandSide[1, 0]), Operations<A>.Abs(rightHandSide[1, 1])));
                        if (Operations<A>.LessThan(sMin, Operations<A>.One) && Operations<A>.GreaterThan(bNorm, Operations<A>.One))
                        {
                            if (Operations<A>.GreaterThan(bNorm, Operations<A>.Multiply(bigNumber, sMin)))
                                scale = Operations<A>.Divide(Operations<A>.One, bNorm);
                        }
                        temp = Operations<A>.Divide(scale, sMin);
                        solution[0, 0] = Operations<A>.Multiply(temp, rightHandSide[0, 0]);
                        solution[1, 0] = Operations<A>.Multiply(temp, rightHandSide[1, 0]);
                        solution[0, 1] = Operations<A>.Multiply(temp, rightHandSide[0, 1]);
                        solution[1, 1] = Operations<A>.Multiply(temp, rightHandSide[1, 1]);
                        solutionNorm = Operations<A>.Multiply(temp, bNorm);
                        info = 1;
                        return;
                    }
                    ur11 = crValues[pivot];
                    ui11 = ciValues[pivot];
                    cr21 = crValues[pivots[1, pivot] - 1];
                    ci21 = ciValues[pivots[1, pivot] - 1];
                    ur12 = crValues[pivots[2, pivot] - 1];
                    ui12 = ciValues[pivots[2, pivot] - 1];
                    cr22 = crValues[pivots[3, pivot] - 1];
                    ci22 = ciValues[pivots[3, pivot] - 1];
                    // Only the diagonal entries (pivot 0 or 3) carry an imaginary part. When one
                    // of them is the pivot, the other three entries used below are real, which is
                    // why ci21 and ui12 drop out of this branch. An off-diagonal pivot is purely
                    // real, so its reciprocal is a plain division.
                    if ((pivot + 1 == 1) || (pivot + 1 == 4))
                    {
                        if (Operations<A>.GreaterThan(Operations<A>.Abs(ur11), Operations<A>.Abs(ui11)))
                        {
                            temp = Operations<A>.Divide(ui11, ur11);
                            // Forms 1/(ur11 + i*ui11) by dividing through by the larger part, so
                            // no square of a large part is taken. Example: 3 + 4i gives temp =
                            // 4/3, ur11r = 1/(3*25/9) = 0.12 and ui11r = -0.16, which is (3 -
                            // 4i)/25.
                            ur11r = Operations<A>.Divide(Operations<A>.One, Operations<A>.Multiply(ur11, Operations<A>.Add(Operations<A>.One, Operations<A>.Pow(temp, 2))));
                            ui11r = Operations<A>.Negate(Operations<A>.Multiply(temp, ur11r));
                        }
                        else
                        {
                            temp = Operations<A>.Divide(ur11, ui11);
                            ui11r = Operations<A>.Negate(Operations<A>.Divide(Operations<A>.One, Operations<A>.Multiply(ui11, Operations<A>.Add(Operations<A>.One, Operations<A>.Pow(temp, 2)))));
                            ur11r = Operations<A>.Negate(Operations<A>.Multiply(temp, ui11r));
                        }
                        lr21 = Operations<A>.Multiply(cr21, ur11r);
                        li21 = Operations<A>.Multiply(cr21, ui11r);
                        ur12s = Operations<A>.Multiply(ur12, ur11r);
                        ui12s = Operations<A>.Multiply(ur12, ui11r);
                        ur22 = Operations<A>.Subtract(cr22, Operations<A>.Multiply(ur12, lr21));
                        ui22 = Operations<A>.Subtract(ci22, Operations<A>.Multiply(ur12, li21));
                    }
                    else
                    {
                        ur11r = Operations<A>.Divide(Operations<A>.One, ur11);
                        ui11r = Operations<A>.Zero;
                        lr21 = Operations<A>.Multiply(cr21, ur11r);
                        li21 = Operations<A>.Multiply(ci21, ur11r);
                        ur12s = Operations<A>.Multiply(ur12, ur11r);
                        ui12s = Operations<A>.Multiply(ui12, ur11r);
                        ur22 = Operations<A>.Add(Operations<A>.Subtract(cr22, Operations<A>.Multiply(ur12, lr21)), Operations<A>.Multiply(ui12, li21));
                        ui22 = Operations<A>.Subtract(Operations<A>.Negate(Operations<A>.Multiply(ur12, li21)), Operations<A>.Multiply(ui12, lr21));
                    }
                    u22Abs = Operations<A>.Add(Operations<A>.Abs(ur22), Operations<A>.Abs(ui22));
                    // The perturbed second pivot is made real, like the 1x1 case.
                    if (Operations<A>.LessThan(u22Abs, sMin))
                    {
                        ur22 = sMin;
                        ui22 = Operations<A>.Zero;
                        info = 1;
                    }
                    if (rowSwap[pivot])
                    {
                        br2 = rightHandSide[0, 0];
                        br1 = rightHandSide[1, 0];
                        bi2 = rightHandSide[0, 1];
                        bi1 = rightHandSide[1, 1];
                    }
                    else
                    {
                        br1 = rightHandSide[0, 0];
                        br2 = rightHandSide[1, 0];
                        bi1 = rightHandSide[0, 1];
                        bi2 = rightHandSide[1, 1];
                    }
                    // Forward elimination with the complex multiplier (lr21 + i*li21), applied to
                    // both parts of the right-hand side.
                    br2 = Operations<A>.Add(Operations<A>.Subtract(br2, Operations<A>.Multiply(lr21, br1)), Operations<A>.Multiply(li21, bi1));
                    bi2 = Operations<A>.Subtract(Operations<A>.Subtract(bi2, Operations<A>.Multiply(li21, br1)), Operations<A>.Multiply(lr21, bi1));
                    bound = Operations<A>.Max(Operations<A>.Multiply(Operations<A>.Add(Operations<A>.Abs(br1), Operations<A>.Abs(bi1)),
                                                                     Operations<A>.Multiply(u22Abs, Operations<A>.Add(Operations<A>.Abs(ur11r), Operations<A>.Abs(ui11r)))),
                                              Operations<A>.Add(Operations<A>.Abs(br2), Operations<A>.Abs(bi2)));
                    // Unlike the real branch, the scale is applied here to the eliminated
                    // right-hand side itself, because DLADIV receives br2 and bi2 unscaled by any later
                    // factor.
                    if (Operations<A>.GreaterThan(bound, Operations<A>.One) && Operations<A>.LessThan(u22Abs, Operations<A>.One))
                    {
                        if (Operations<A>.GreaterThanOrEqual(bound, Operations<A>.Multiply(bigNumber, u22Abs)))
                        {
                            scale = Operations<A>.Divide(Operations<A>.One, bound);
                            br1 = Operations<A>.Multiply(scale, br1);
                            bi1 = Operations<A>.Multiply(scale, bi1);
                            br2 = Operations<A>.Multiply(scale, br2);
                            bi2 = Operations<A>.Multiply(scale, bi2);
                        }
                    }
                    DLADIV(br2, bi2, ur22, ui22, out xr2, out xi2);
                    // Back substitution for the first unknown: (b1 - u12*x2)/u11, using the
                    // reciprocal and the u12/u11 quotients computed earlier.
                    xr1 = Operations<A>.Add(Operations<A>.Subtract(Operations<A>.Subtract(Operations<A>.Multiply(ur11r, br1), Operations<A>.Multiply(ui11r, bi1)), Operations<A>.Multiply(ur12s, xr2)), Operations<A>.Multiply(ui12s, xi2));
                    xi1 = Operations<A>.Subtract(Operations<A>.Subtract(Operations<A>.Add(Operations<A>.Multiply(ui11r, br1), Operations<A>.Multiply(ur11r, bi1)), Operations<A>.Multiply(ui12s, xr2)), Operations<A>.Multiply(ur12s, xi2));
                    if (resultSwap[pivot])
                    {
                        solution[0, 0] = xr2;
                        solution[1, 0] = xr1;
                        solution[0, 1] = xi2;
                        solution[1, 1] = xi1;
                    }
                    else
                    {
                        solution[0, 0] = xr1;
                        solution[1, 0] = xr2;
                        solution[0, 1] = xi1;
                        solution[1, 1] = xi2;
                    }
                    solutionNorm = Operations<A>.Max(Operations<A>.Add(Operations<A>.Abs(xr1), Operations<A>.Abs(xi1)), Operations<A>.Add(Operations<A>.Abs(xr2), Operations<A>.Abs(xi2)));
                    // This is the same final overflow guard as the real 2x2 case, applied to all
                    // four parts.
                    if (Operations<A>.GreaterThan(solutionNorm, Operations<A>.One) && Operations<A>.GreaterThan(cMax, Operations<A>.One))
                    {
                        if (Operations<A>.GreaterThan(solutionNorm, Operations<A>.Divide(bigNumber, cMax)))
                        {
                            temp = Operations<A>.Divide(cMax, bigNumber);
                            solution[0, 0] = Operations<A>.Multiply(temp, solution[0, 0]);
                            solution[1, 0] = Operations<A>.Multiply(temp, solution[1, 0]);
                            solution[0, 1] = Operations<A>.Multiply(temp, solution[0, 1]);
                            solution[1, 1] = Operations<A>.Multiply(temp, solution[1, 1]);
                            solutionNorm = Operations<A>.Multiply(temp, solutionNorm);
                            scale = Operations<A>.Multiply(temp, scale);
                        }
                    }
                }
            }
        }
    }
}
