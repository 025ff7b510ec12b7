/*
 * Rescales a linear program's constraint matrix and its related vectors by row and column factors,
 * and later reverses the scaling. Apply gathers the smallest and largest nonzero magnitudes of
 * each row and column, picks whichever direction has the smaller spread to scale first, rounds the
 * first-pass factors to powers of two, and rescales the matrix and bound vectors in that order. It
 * stores the final row and column factors and the order it used. Undo reads those fields and
 * reverses the steps in the opposite order, so Apply must run before Undo.
 */
namespace Extreme {
    using System;
    using Extreme.Mathematics;
    using Extreme.Mathematics.LinearAlgebra;

    /// <summary>
    /// Holds the scale factors between Apply and Undo; both methods read and change the shared
    /// model object in place.
    /// </summary>
    class LinearProgramScaling : LinearProgramTransformation {
        /// <summary>
        /// Power of two nearest the largest absolute entry that the bound vector built from amn
        /// holds at the end of Apply.
        /// </summary>
        double boundScale = 1;
        /// <summary>
        /// Records which direction Apply scaled first, so that Undo can reverse the two passes in
        /// the opposite order.
        /// </summary>
        bool scaleColumnsFirst;
        /// <summary>
        /// Per-row divisors from Apply, taken from the largest nonzero magnitude in each row; an
        /// empty row gets 1.
        /// </summary>
        Vector rowScale;
        Vector columnScale;

        public LinearProgramScaling(LinearProgramModel preprocessedLinearProgram) : base(preprocessedLinearProgram) { }

        /// <summary>
        /// Rounds to the nearest power of two by working on the IEEE 754 bits. The mask
        /// 0xFFF0000000000000 keeps the sign and exponent and clears the mantissa, and bit
        /// 0x0008000000000000 is the top mantissa bit, which is set when the mantissa is at least
        /// 1.5. For example, 5 = 1.25·2² rounds down to 4, while 6 = 1.5·2² gives 2·4 = 8. Dividing
        /// by a power of two changes only the exponent.
        /// </summary>
        private static double RoundToPowerOfTwo(double x) {
            long xi = BitConverter.DoubleToInt64Bits(x);
            //Extract the exponent  
            if ((xi & 0x0008000000000000) != 0)
                return 2.0 * BitConverter.Int64BitsToDouble(xi & unchecked((long)0xFFF0000000000000));
            return BitConverter.Int64BitsToDouble(xi & unchecked((long)0xFFF0000000000000));

        }
        /// <summary>
        /// A model with no rows or no columns is returned unchanged, and Undo returns early in the
        /// same case.
        /// </summary>
        public override LinearProgramTransformation Apply() {
            int dimension = anq.RowCount;
            int n = anq.ColumnCount;
            if (dimension == 0 || n == 0) return this;

            DenseVector rowmin = Vector.Create(dimension);
            rowmin.SetValue(double.MaxValue);
            DenseVector rowmax = Vector.Create(dimension);

            DenseVector colmin = Vector.Create(n);
            colmin.SetValue(double.MaxValue);

            DenseVector colscale = Vector.Create(n);

            // One pass over the nonzeros collects each column's min and max (the max goes into
            // colscale) and each row's min and max, using absolute values and skipping explicit
            // zeros.
            foreach (RowColumnValueTriplet entry in anq.amt.NonzeroComponents)
            {
                double v = Math.Abs(entry.Value);
                if (v == 0)
                    continue;
                //calc col min and max
                if (v < colmin.GetValue(entry.Column))
                    colmin.SetValue(v, entry.Column);
                if (v > colscale.GetValue(entry.Column))
                    colscale.SetValue(v, entry.Column);
                //calc row min and max
                if (v < rowmin[entry.Row])
                    rowmin[entry.Row] = v;
                if (v > rowmax[entry.Row])
                    rowmax[entry.Row] = v;
            }

            // tmp becomes the smallest max/min ratio over all nonempty columns. Columns are scaled
            // first unless some row has an even smaller ratio. For example, column ratios 8 and 4
            // give tmp = 4, and a row with ratio 2 switches the order to rows first.
            scaleColumnsFirst = true;

            double tmp = double.PositiveInfinity;
            for (int index = 0; index < n; index++)
            {
                if (colscale.GetValue(index) == 0)
                    colscale.SetValue(1.0, index);
                else
                {
                    var col = colscale.GetValue(index) / colmin.GetValue(index);
                    if (col < tmp)
                        tmp = col;
                }
            }

            // An empty row keeps rowmin at double.MaxValue and gets rowmax 1, so its ratio is
            // close to zero and it forces rows first.
            for (int index = 0; index < dimension; index++)
            {
                if (rowmax.GetValue(index) == 0)
                    rowmax.SetValue(1.0, index);
                var row = rowmax.GetValue(index) / rowmin.GetValue(index);
                if (row < tmp)
                    scaleColumnsFirst = false;
            }

            // Only the first-pass factors are rounded here. The second-pass factors are computed
            // again after the first pass.
            for (int index = 0; index < n; index++)
                colscale.SetValue(RoundToPowerOfTwo(colscale.GetValue(index)), index);

            for (int index = 0; index < dimension; index++)
                rowmax.SetValue(RoundToPowerOfTwo(rowmax.GetValue(index)), index);

            DenseVector colmin2 = Vector.Create(n, anq.amn, true);
            DenseVector colmax2 = Vector.Create(n, anq.amo, true);
            DenseVector bscale = Vector.Create(n, anq.amp, true);

            // Columns first: divide the columns, then compute the row extremes again on the
            // changed matrix and use each row's new maximum as its factor. Column-indexed vectors
            // are multiplied or divided by colscale, and row-indexed vectors are divided by
            // rowmax.
            if (scaleColumnsFirst)
            {
                var t = rowmin.SetValue(double.PositiveInfinity);
                var u = rowmax.SetValue(0);
                var v = anq.amt.UnscaleColumns(colscale);
                foreach (RowColumnValueTriplet entry in anq.amt.NonzeroComponents)
                {
                    double value = Math.Abs(entry.Value);
                    if (value == 0)
                        continue;
                    if (value < rowmin.GetValue(entry.Row))
                        rowmin.SetValue(value, entry.Row);
                    if (value > rowmax.GetValue(entry.Row))
                        rowmax.SetValue(value, entry.Row);
                }
                Vector q = Vector.Create(n, anq.amn, true).ElementwiseDivideInPlace(colscale);

                Vector cs = colmax2.ElementwiseMultiplyInPlace(colscale);
                Vector cs2 = bscale.ElementwiseMultiplyInPlace(colscale);

                for (int index = 0; index < dimension; index++)
                {
                    if (rowmax.GetValue(index) == 0)
                        rowmax.SetValue(1.0, index);
                }

                var z = anq.amt.UnscaleRows(rowmax);

                Vector rm = anq.ams.ElementwiseDivideInPlace(rowmax);

                Vector v2 = anq.amr.ElementwiseDivideInPlace(rowmax);
            }
            else
            {
                // Rows first: divide the rows and the two row-indexed vectors by rowmax, then
                // compute the column extremes again on the row-scaled matrix. Empty columns get
                // factor 1 before the columns and column vectors are rescaled.
                Vector t = colmin.SetValue(double.PositiveInfinity);
                Vector u = colscale.SetValue(0);
                Matrix v = anq.amt.UnscaleRows(rowmax);
                foreach (RowColumnValueTriplet entry in anq.amt.NonzeroComponents)
                {
                    double value = Math.Abs(entry.Value);
                    if (value == 0)
                        continue;
                    if (value < colmin.GetValue(entry.Column))
                        colmin.SetValue(value, entry.Column);
                    if (value > colscale.GetValue(entry.Column))
                        colscale.SetValue(value, entry.Column);
                }
                Vector q = anq.ams.ElementwiseDivideInPlace(rowmax);
                anq.amr.ElementwiseDivideInPlace(rowmax);
                for (int index = 0; index < n; index++)
                {
                    if (colscale.GetValue(index) == 0)
                        colscale.SetValue(1.0, index);
                }
                Matrix q2 = anq.amt.UnscaleColumns(colscale);
                colmin2.ElementwiseDivideInPlace(colscale);
                Vector m = colmax2.ElementwiseMultiplyInPlace(colscale);
                Vector cs2 = bscale.ElementwiseMultiplyInPlace(colscale);
            }

            // Undo reads these factors, so later changes to rowmax or colscale also change what
            // Undo applies.
            rowScale = rowmax;
            columnScale = colscale;
            boundScale = RoundToPowerOfTwo(colmin2.AbsoluteMax());
            return this;
        }

        /// <summary>
        /// Reverses Apply in the opposite order. Rows are multiplied back by rowScale, the
        /// row-indexed vectors and the row part of amx are multiplied, and AB is divided; columns
        /// are multiplied back, with the column vectors and the column part of amx divided or
        /// multiplied as Apply's inverse requires.
        /// </summary>
        public override void Undo() {
            int rowCount = anq.RowCount;
            int columnCount = anq.ColumnCount;
            if (rowCount == 0 || columnCount == 0)
                return;

            DenseVector colmin = Vector.Create(columnCount, anq.amn, true);
            DenseVector colmax = Vector.Create(columnCount, anq.amo, true);
            DenseVector bscale = Vector.Create(columnCount, anq.amp, true);
            if (scaleColumnsFirst)
            {
                Matrix t = anq.amt.ScaleRows(rowScale);
                Vector u = anq.ams.ElementwiseMultiplyInPlace(rowScale);
                Vector v = anq.amr.ElementwiseMultiplyInPlace(rowScale);

                // amx holds the column entries at indices 0..columnCount−1, followed by rowCount
                // row entries, read here with an inclusive end index.
                Vector w = anq.amx.GetSubvector(columnCount, columnCount + rowCount - 1).ElementwiseMultiplyInPlace(rowScale);
                Vector x = anq.AB.ElementwiseDivideInPlace(rowScale);

                Matrix q = anq.amt.ScaleColumns(columnScale);

                Vector cm = colmin.ElementwiseMultiplyInPlace(columnScale);
                Vector cs = colmax.ElementwiseDivideInPlace(columnScale);
                Vector bs = bscale.ElementwiseDivideInPlace(columnScale);
                Vector tmp = anq.amx.GetSubvector(0, columnCount - 1).ElementwiseDivideInPlace(columnScale);
            }
            else
            {
                // Apply did rows then columns, so the undo does columns first and rows second.
                Matrix t = anq.amt.ScaleColumns(columnScale);
                Vector u = colmin.ElementwiseMultiplyInPlace(columnScale);
                Vector v = colmax.ElementwiseDivideInPlace(columnScale);
                Vector bs = bscale.ElementwiseDivideInPlace(columnScale);
                Vector tmp = anq.amx.GetSubvector(0, columnCount - 1).ElementwiseDivideInPlace(columnScale);

                Matrix q = anq.amt.ScaleRows(rowScale);
                Vector cm = anq.ams.ElementwiseMultiplyInPlace(rowScale);
                Vector qe = anq.amr.ElementwiseMultiplyInPlace(rowScale);
                Vector x = anq.amx.GetSubvector(columnCount, columnCount + rowCount - 1).ElementwiseMultiplyInPlace(rowScale);
                Vector y = anq.AB.ElementwiseDivideInPlace(rowScale);

            }
        }
    }
}
