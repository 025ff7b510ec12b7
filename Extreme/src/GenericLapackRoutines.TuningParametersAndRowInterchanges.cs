namespace Extreme
{
    using System;
    using Extreme.Collections;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra.Implementation;

    internal partial class GenericLapackRoutines<A>
    {
        /// <summary>
        /// Returns 1 when the arithmetic of A produces correctly signed infinities from division by
        /// zero, keeps the sign of a negative zero, and, when checkNaN is nonzero, produces values
        /// that are unequal to themselves from the undefined operations; otherwise returns 0. Each
        /// check returns at its first failure, so a later test never runs on a value that already
        /// failed.
        /// </summary>
        public static int Ieeeck(int checkNaN, A zero, A one)
        {
            var result = 0;
            var nan1 = Operations<A>.Zero;
            var nan2 = Operations<A>.Zero;
            var nan3 = Operations<A>.Zero;
            var nan4 = Operations<A>.Zero;
            var nan5 = Operations<A>.Zero;
            var negInf = Operations<A>.Zero;
            var nan6 = Operations<A>.Zero;
            var negZero = Operations<A>.Zero;
            var newZero = Operations<A>.Zero;
            var posInf = Operations<A>.Zero;

            result = 1;
            posInf = Operations<A>.Divide.Invoke(one, zero);
            if (Operations<A>.LessThanOrEqual.Invoke(posInf, one))
            {
                result = 0;
                return result;
            }

            negInf = Operations<A>.Negate.Invoke(Operations<A>.Divide.Invoke(one, zero));
            if (Operations<A>.GreaterThanOrEqual.Invoke(negInf, zero))
            {
                result = 0;
                return result;
            }

            // One over negative infinity gives a zero that should still compare equal to zero; its
            // sign is checked next by dividing one by it.
            negZero = Operations<A>.Divide.Invoke(one,
                Operations<A>.Add.Invoke(negInf,
                    one));
            if (Operations<A>.NotEqualTo.Invoke(negZero, zero))
            {
                result = 0;
                return result;
            }

            // Dividing by the zero from above must give negative infinity, which shows the sign of
            // zero was kept.
            negInf = Operations<A>.Divide.Invoke(one, negZero);
            if (Operations<A>.GreaterThanOrEqual.Invoke(negInf, zero))
            {
                result = 0;
                return result;
            }

            // Adding a positive zero to a negative zero must give a zero whose reciprocal is
            // positive.
            newZero = Operations<A>.Add.Invoke(negZero, zero);
            if (Operations<A>.NotEqualTo.Invoke(newZero, zero))
            {
                result = 0;
                return result;
            }

            posInf = Operations<A>.Divide.Invoke(one, newZero);
            if (Operations<A>.LessThanOrEqual.Invoke(posInf, one))
            {
                result = 0;
                return result;
            }

            negInf = Operations<A>.Multiply.Invoke(negInf, posInf);
            if (Operations<A>.GreaterThanOrEqual.Invoke(negInf, zero))
            {
                result = 0;
                return result;
            }

            posInf = Operations<A>.Multiply.Invoke(posInf, posInf);
            if (Operations<A>.LessThanOrEqual.Invoke(posInf, one))
            {
                result = 0;
                return result;
            }

            // With checkNaN equal to zero, only the infinity and signed zero behavior is required.
            if (checkNaN == 0)
            {
                return result;
            }

            nan1 = Operations<A>.Add.Invoke(posInf, negInf);
            nan2 = Operations<A>.Divide.Invoke(posInf, negInf);
            nan3 = Operations<A>.Divide.Invoke(posInf, posInf);
            nan4 = Operations<A>.Multiply.Invoke(posInf, zero);
            nan5 = Operations<A>.Multiply.Invoke(negInf, negZero);
            // Every NaN candidate must fail equality with itself; a value that compares equal to
            // itself means NaN is not supported.
            nan6 = Operations<A>.Multiply.Invoke(nan5, zero);
            if (Operations<A>.EqualTo.Invoke(nan1, nan1))
            {
                result = 0;
                return result;
            }

            if (Operations<A>.EqualTo.Invoke(nan2, nan2))
            {
                result = 0;
                return result;
            }

            if (Operations<A>.EqualTo.Invoke(nan3, nan3))
            {
                result = 0;
                return result;
            }

            if (Operations<A>.EqualTo.Invoke(nan4, nan4))
            {
                result = 0;
                return result;
            }

            if (Operations<A>.EqualTo.Invoke(nan5, nan5))
            {
                result = 0;
                return result;
            }

            if (Operations<A>.EqualTo.Invoke(nan6, nan6))
            {
                result = 0;
                return result;
            }

            return result;
        }

        /// <summary>
        /// Returns tuning values for the shifted eigenvalue routines, keyed by spec. The shift
        /// count is computed only for specs 13, 15 and 16 and depends on the active size high - low
        /// + 1.
        /// </summary>
        public static int Iparmq(int spec, string name, string options, int n, int low, int high, int workLength)
        {
            var result = 0;
            var size = 0;
            var shiftCount = 0;

            if (spec == 15 || spec == 13 || spec == 16)
            {
                size = high - low + 1;
                shiftCount = 2;
                if (size >= 30)
                {
                    shiftCount = 4;
                }

                if (size >= 60)
                {
                    shiftCount = 10;
                }

                if (size >= 150)
                {
                    // From 150 up the count grows as size divided by a value of log2(size);
                    // 0.6931471805599453 is ln 2, so the division turns the natural log into a
                    // base-2 log.
                    shiftCount = Math.Max(10,
                        size /
                        ManagedLapack.RoundToInt32(Math.Log(size) /
                                         0.6931471805599453));
                }

                if (size >= 590)
                {
                    shiftCount = 64;
                }

                if (size >= 3000)
                {
                    shiftCount = 128;
                }

                if (size >= 6000)
                {
                    shiftCount = 256;
                }

                // The shift count is forced to be even and at least 2; for example, 11 becomes 10
                // and 1 becomes 2.
                shiftCount = Math.Max(2,
                    shiftCount - shiftCount % 2);
            }

            if (spec == 12)
            {
                result = 75;
            }
            else if (spec == 14)
            {
                result = 14;
            }
            else if (spec == 15)
            {
                result = shiftCount;
            }
            else if (spec == 13)
            {
                if (size <= 500)
                {
                    result = shiftCount;
                }
                else
                {
                    // Above 500 the returned value is half again the shift count; for a shift
                    // count of 64 this gives 96.
                    result = 3 * shiftCount /
                             2;
                }
            }
            else if (spec == 16)
            {
                result = 0;
                // Both tests use the same bound, so the result is 2 whenever shiftCount is at
                // least 14 and 0 otherwise; the value 1 is never returned.
                if (shiftCount >= 14)
                {
                    result = 1;
                }

                if (shiftCount >= 14)
                {
                    result = 2;
                }
            }
            else
            {
                // Any other spec gives -1.
                result = -1;
            }

            return result;
        }

        /// <summary>
        /// Returns a tuning value for the routine named by name. spec 1 gives the block size, spec
        /// 2 the minimum block size and spec 3 the crossover point; specs 4 through 11 return fixed
        /// or computed values directly, and specs 12 through 16 are handled by Iparmq. Any other spec
        /// gives -1.
        /// </summary>
        public static int Ilaenv(int spec, string name, string options, int n1, int n2, int n3, int n4)
        {
            var result = 0;
            var index = 0;
            var code = 0;
            var codeZ = 0;
            var blockSize = 0;
            var minBlockSize = 0;
            var crossover = 0;
            var isComplex = false;
            var isReal = false;
            var precision = '\0';
            var matrixType = new string(' ',
                2);
            var operationTail = new string(' ',
                2);
            var operation = new string(' ',
                3);
            var subName = new string(' ',
                6);

            switch (spec)
            {
                case 1:
                case 2:
                case 3:
                    break;
                case 4:
                    result = 6;
                    return result;
                case 5:
                    result = 2;
                    return result;
                case 6:
                    // For spec 6, the value is 1.6 times the smaller of n1 and n2, truncated
                    // toward zero; for example, n1=10 and n2=7 give 11.
                    result = (int)(Math.Min(n1,
                                       n2) * 1.6f);
                    return result;
                case 7:
                    result = 1;
                    return result;
                case 8:
                    result = 50;
                    return result;
                case 9:
                    result = 25;
                    return result;
                case 10:
                    result = 1;
                    if (result == 1)
                    {
                        // Specs 10 and 11 report whether infinities work, with spec 10 also
                        // requiring NaN support.
                        result = GenericLapackRoutines<A>.Ieeeck(1,
                            Operations<A>.Zero,
                            Operations<A>.One);
                    }

                    return result;
                case 11:
                    result = 1;
                    if (result == 1)
                    {
                        result = GenericLapackRoutines<A>.Ieeeck(0,
                            Operations<A>.Zero,
                            Operations<A>.One);
                    }

                    return result;
                case 12:
                case 13:
                case 14:
                case 15:
                case 16:
                    result = GenericLapackRoutines<A>.Iparmq(spec,
                        name,
                        options,
                        n1,
                        n2,
                        n3,
                        n4);
                    return result;
                default:
                    result = -1;
                    return result;
            }

            result = 1;
            subName = name;
            // The name must have at least six characters, because the loops below read positions 1
            // through 6 and the substrings read up to index 5.
            code = subName[0];
            codeZ = 90;
            // codeZ is fixed at 90, so only the first branch runs: ASCII lowercase letters in the
            // first six characters are changed to uppercase. The matching below compares against
            // uppercase strings only.
            if (codeZ == 90 || codeZ == 122)
            {
                // Case conversion of the rest of the name happens only when the first character is
                // lowercase; an uppercase first character leaves later characters unchanged.
                if (code >= 97 &&
                    code <= 122)
                {
                    subName = ManagedLapack.ReplaceCharacter(subName, 0,
                        (char)(code - 32));
                    for (index = 2; index <= 6; index++)
                    {
                        code = subName[index - 1];
                        if (code >= 97 &&
                            code <= 122)
                        {
                            subName = ManagedLapack.ReplaceCharacter(subName, index - 1,
                                (char)(code - 32));
                        }
                    }
                }
            }
            else if (codeZ == 233 || codeZ == 169)
            {
                if ((code >= 129 && code <= 137) ||
                    (code >= 145 && code <= 153) ||
                    (code >= 162 && code <= 169))
                {
                    subName = ManagedLapack.ReplaceCharacter(subName, 0,
                        (char)(code + 64));
                    for (index = 2; index <= 6; index++)
                    {
                        code = subName[index - 1];
                        if ((code >= 129 && code <= 137) ||
                            (code >= 145 && code <= 153) ||
                            (code >= 162 && code <= 169))
                        {
                            subName = ManagedLapack.ReplaceCharacter(subName, index - 1,
                                (char)(code + 64));
                        }
                    }
                }
            }
            else if (codeZ == 218 || codeZ == 250)
            {
                if (code >= 225 &&
                    code <= 250)
                {
                    subName = ManagedLapack.ReplaceCharacter(subName, 0,
                        (char)(code - 32));
                    for (index = 2; index <= 6; index++)
                    {
                        code = subName[index - 1];
                        if (code >= 225 &&
                            code <= 250)
                        {
                            subName = ManagedLapack.ReplaceCharacter(subName, index - 1,
                                (char)(code - 32));
                        }
                    }
                }
            }

            precision = subName[0];
            isReal = precision == 'S' || precision == 'D';
            isComplex = precision == 'C' || precision == 'Z';
            // Names that do not begin with S, D, C or Z return 1 for specs 1 through 3.
            if (!isComplex && !isReal)
            {
                return result;
            }

            // The name is split as one precision letter, two letters for the matrix type and three
            // for the operation; operationTail is the last two letters of the operation.
            matrixType = subName.Substring(1,
                2);
            operation = subName.Substring(3,
                3);
            operationTail = operation.Substring(1,
                2);

            if (spec != 2 && spec != 3)
            {
                // Any combination not listed gets a block size of 1.
                blockSize = 1;
                if (matrixType == "GE")
                {
                    if (operation == "TRF")
                    {
                        if (isReal)
                        {
                            blockSize = 64;
                        }
                        else
                        {
                            blockSize = 64;
                        }
                    }
                    else if (operation == "QRF" || operation == "RQF" || operation == "LQF" ||
                             operation == "QLF")
                    {
                        if (isReal)
                        {
                            blockSize = 32;
                        }
                        else
                        {
                            blockSize = 32;
                        }
                    }
                    else if (operation == "HRD")
                    {
                        if (isReal)
                        {
                            blockSize = 32;
                        }
                        else
                        {
                            blockSize = 32;
                        }
                    }
                    else if (operation == "BRD")
                    {
                        if (isReal)
                        {
                            blockSize = 32;
                        }
                        else
                        {
                            blockSize = 32;
                        }
                    }
                    else if (operation == "TRI")
                    {
                        if (isReal)
                        {
                            blockSize = 64;
                        }
                        else
                        {
                            blockSize = 64;
                        }
                    }
                }
                else if (matrixType == "PO")
                {
                    if (operation == "TRF")
                    {
                        if (isReal)
                        {
                            blockSize = 64;
                        }
                        else
                        {
                            blockSize = 64;
                        }
                    }
                }
                else if (matrixType == "SY")
                {
                    if (operation == "TRF")
                    {
                        if (isReal)
                        {
                            blockSize = 64;
                        }
                        else
                        {
                            blockSize = 64;
                        }
                    }
                    else if (isReal && operation == "TRD")
                    {
                        blockSize = 32;
                    }
                    else if (isReal && operation == "GST")
                    {
                        blockSize = 64;
                    }
                }
                else if (isComplex && matrixType == "HE")
                {
                    if (operation == "TRF")
                    {
                        blockSize = 64;
                    }
                    else if (operation == "TRD")
                    {
                        blockSize = 32;
                    }
                    else if (operation == "GST")
                    {
                        blockSize = 64;
                    }
                }
                else if (isReal && matrixType == "OR")
                {
                    if (operation[0] == 'G')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            blockSize = 32;
                        }
                    }
                    else if (operation[0] == 'M')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            blockSize = 32;
                        }
                    }
                }
                else if (isComplex && matrixType == "UN")
                {
                    if (operation[0] == 'G')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            blockSize = 32;
                        }
                    }
                    else if (operation[0] == 'M')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            blockSize = 32;
                        }
                    }
                }
                else if (matrixType == "GB")
                {
                    if (operation == "TRF")
                    {
                        if (isReal)
                        {
                            // For the banded types the block size depends on a band-width
                            // argument: n4 for GB and n2 for PB. Widths up to 64 give 1, and wider
                            // bands give 32.
                            if (n4 <= 64)
                            {
                                blockSize = 1;
                            }
                            else
                            {
                                blockSize = 32;
                            }
                        }
                        else
                        {
                            if (n4 <= 64)
                            {
                                blockSize = 1;
                            }
                            else
                            {
                                blockSize = 32;
                            }
                        }
                    }
                }
                else if (matrixType == "PB")
                {
                    if (operation == "TRF")
                    {
                        if (isReal)
                        {
                            if (n2 <= 64)
                            {
                                blockSize = 1;
                            }
                            else
                            {
                                blockSize = 32;
                            }
                        }
                        else
                        {
                            if (n2 <= 64)
                            {
                                blockSize = 1;
                            }
                            else
                            {
                                blockSize = 32;
                            }
                        }
                    }
                }
                else if (matrixType == "TR")
                {
                    if (operation == "TRI")
                    {
                        if (isReal)
                        {
                            blockSize = 64;
                        }
                        else
                        {
                            blockSize = 64;
                        }
                    }
                }
                else if (matrixType == "LA")
                {
                    if (operation == "UUM")
                    {
                        if (isReal)
                        {
                            blockSize = 64;
                        }
                        else
                        {
                            blockSize = 64;
                        }
                    }
                }
                else if (isReal && matrixType == "ST")
                {
                    if (operation == "EBZ")
                    {
                        blockSize = 1;
                    }
                }

                result = blockSize;
                return result;
            }

            if (spec == 2)
            {
                // Unlisted combinations get a minimum block size of 2.
                minBlockSize = 2;
                if (matrixType == "GE")
                {
                    if (operation == "QRF" || operation == "RQF" || operation == "LQF" ||
                        operation == "QLF")
                    {
                        if (isReal)
                        {
                            minBlockSize = 2;
                        }
                        else
                        {
                            minBlockSize = 2;
                        }
                    }
                    else if (operation == "HRD")
                    {
                        if (isReal)
                        {
                            minBlockSize = 2;
                        }
                        else
                        {
                            minBlockSize = 2;
                        }
                    }
                    else if (operation == "BRD")
                    {
                        if (isReal)
                        {
                            minBlockSize = 2;
                        }
                        else
                        {
                            minBlockSize = 2;
                        }
                    }
                    else if (operation == "TRI")
                    {
                        if (isReal)
                        {
                            minBlockSize = 2;
                        }
                        else
                        {
                            minBlockSize = 2;
                        }
                    }
                }
                else if (matrixType == "SY")
                {
                    if (operation == "TRF")
                    {
                        if (isReal)
                        {
                            minBlockSize = 8;
                        }
                        else
                        {
                            minBlockSize = 8;
                        }
                    }
                    else if (isReal && operation == "TRD")
                    {
                        minBlockSize = 2;
                    }
                }
                else if (isComplex && matrixType == "HE")
                {
                    if (operation == "TRD")
                    {
                        minBlockSize = 2;
                    }
                }
                else if (isReal && matrixType == "OR")
                {
                    if (operation[0] == 'G')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            minBlockSize = 2;
                        }
                    }
                    else if (operation[0] == 'M')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            minBlockSize = 2;
                        }
                    }
                }
                else if (isComplex && matrixType == "UN")
                {
                    if (operation[0] == 'G')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            minBlockSize = 2;
                        }
                    }
                    else if (operation[0] == 'M')
                    {
                        if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                            operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                            operationTail == "BR")
                        {
                            minBlockSize = 2;
                        }
                    }
                }

                result = minBlockSize;
                return result;
            }

            // Unlisted combinations get a crossover of 0.
            crossover = 0;
            if (matrixType == "GE")
            {
                if (operation == "QRF" || operation == "RQF" || operation == "LQF" ||
                    operation == "QLF")
                {
                    if (isReal)
                    {
                        crossover = 128;
                    }
                    else
                    {
                        crossover = 128;
                    }
                }
                else if (operation == "HRD")
                {
                    if (isReal)
                    {
                        crossover = 128;
                    }
                    else
                    {
                        crossover = 128;
                    }
                }
                else if (operation == "BRD")
                {
                    if (isReal)
                    {
                        crossover = 128;
                    }
                    else
                    {
                        crossover = 128;
                    }
                }
            }
            else if (matrixType == "SY")
            {
                if (isReal && operation == "TRD")
                {
                    crossover = 32;
                }
            }
            else if (isComplex && matrixType == "HE")
            {
                if (operation == "TRD")
                {
                    crossover = 32;
                }
            }
            else if (isReal && matrixType == "OR")
            {
                if (operation[0] == 'G')
                {
                    if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                        operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                        operationTail == "BR")
                    {
                        crossover = 128;
                    }
                }
            }
            else if (isComplex && matrixType == "UN")
            {
                if (operation[0] == 'G')
                {
                    if (operationTail == "QR" || operationTail == "RQ" || operationTail == "LQ" ||
                        operationTail == "QL" || operationTail == "HR" || operationTail == "TR" ||
                        operationTail == "BR")
                    {
                        crossover = 128;
                    }
                }
            }

            result = crossover;
            return result;
        }

        /// <summary>
        /// Applies the row interchanges recorded in pivots to rows first through last of the
        /// matrix, in order when increment is positive and in reverse when negative. The order
        /// matters because the swaps are done in sequence and do not commute.
        /// </summary>
        public static void O(int columns, Array2D<A> matrix, int first, int last, Array1D<int> pivots, int increment)
        {
            var row = 0;
            var rowStart = 0;
            var rowEnd = 0;
            var rowStep = 0;
            var pivotRow = 0;
            var pivotIndex = 0;
            var pivotStart = 0;
            var column = 0;
            var blockedColumns = 0;
            ArraySlice<A> rowSlice;

            if (increment > 0)
            {
                pivotStart = first;
                rowStart = first;
                rowEnd = last;
                rowStep = 1;
            }
            else if (increment < 0)
            {
                // With a negative increment the pivot entries are read from the far end backwards;
                // for first=1, last=4, increment=-1 the start is (1-4)*(-1)+1 = 4, so row 4 uses
                // the fourth pivot entry and row 1 uses the first.
                pivotStart = (1 - last) * increment + 1;
                rowStart = last;
                rowEnd = first;
                rowStep = -1;
            }
            else
            {
                // A zero increment means no interchanges are applied and the matrix is left as is.
                return;
            }

            // Columns are processed in whole blocks of 32 first; for columns=70 this gives 64, and
            // the last 6 columns are left for the remainder pass.
            blockedColumns = columns / 32 *
                32;
            if (blockedColumns != 0)
            {
                for (column = 0; column < blockedColumns; column += 32)
                {
                    // The pivot position restarts for every column block, because each block
                    // applies the same full sequence of row interchanges.
                    pivotIndex = pivotStart - 1;
                    // Rows run 1-based from rowStart to rowEnd, shifted by one; the loop test
                    // flips with the direction so both ascending and descending walks include the
                    // end row.
                    for (row = rowStart - 1;
                         rowStep > 0 ? row <= rowEnd - 1 : row >= rowEnd - 1;
                         row += rowStep)
                    {
                        rowSlice = matrix.Row(row);
                        // Pivot entries are 1-based row numbers, while matrix rows here are
                        // 0-based.
                        pivotRow = pivots[pivotIndex] - 1;
                        // A row whose pivot is itself needs no swap, so the copy is skipped.
                        if (pivotRow != row)
                        {
                            ArrayKernels.AB<A>(32,
                                rowSlice.From(column),
                                matrix.RowFrom(pivotRow,
                                    column));
                        }

                        pivotIndex += increment;
                    }
                }
            }

            if (blockedColumns != columns)
            {
                // The remainder pass covers columns blockedColumns+1 through columns in 1-based
                // terms; for columns=70 the blocked part is 64, and the tail swaps 70-65+1 = 6
                // entries starting at zero-based column 64.
                blockedColumns = blockedColumns + 1;
                pivotIndex = pivotStart - 1;
                for (row = rowStart - 1;
                     rowStep > 0 ? row <= rowEnd - 1 : row >= rowEnd - 1;
                     row += rowStep)
                {
                    rowSlice = matrix.Row(row);
                    pivotRow = pivots[pivotIndex] - 1;
                    if (pivotRow != row)
                    {
                        ArrayKernels.AB<A>(columns - blockedColumns + 1,
                            rowSlice.From(blockedColumns - 1),
                            matrix.RowFrom(pivotRow,
                                blockedColumns - 1));
                    }

                    pivotIndex += increment;
                }
            }
        }
    }
}
