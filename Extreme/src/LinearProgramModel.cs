/*
 * Holds a linear program as arrays and sparse matrices for a simplex solver. These are the cost
 * array amn, the bound arrays amo and amp (column entries first, row entries after them), the
 * constraint matrix by column (amt) and/or by row (amu), and a solution vector amx of the combined
 * length. A model is built either from a LinearProgram, which negates costs for maximization and
 * rounds integer bounds inward, or from raw arrays. BuildAuxiliaryProgram, WithBoundColumns and
 * Branch derive new models; Branch shares most state with its parent through a shallow copy. Row
 * and column vector views are built lazily and cached, and ClearCachedMatrices drops the
 * column-side ones.
 */
using System;
using System.Collections.Generic;
using Extreme.Mathematics.Optimization;
using LP = Extreme.Mathematics.Optimization.LinearProgram;
using LPV = Extreme.Mathematics.Optimization.LinearProgramVariable;
using Extreme.Mathematics.LinearAlgebra;


namespace Extreme
{
    /// <summary>
    /// A class for a linear programm. For performance purposes all public parameters are
    /// to be seen readonly, just to avoid unecessary clone calls..
    /// </summary>
    internal class LinearProgramModel
    {
        /// <summary>
        /// A small epperturbation to test wheter floating point numbers are close enough..
        /// </summary>
        const double IntegralityTolerance = 1E-07;

        #region Fields

        internal double amm;

        /// <summary>
        /// Cost per column. The LinearProgram constructor fills it by variable Position and negates
        /// every entry for a maximum, so a maximum is handled as a minimum of the negated costs.
        /// </summary>
        internal double[] amn;
        /// <summary>
        /// The lower-bound side: raised to a ceiling by integer rounding and by Branch when
        /// isAbove. The first constructor stores its upperBoundArray argument here, and every
        /// caller in this file passes lower bounds in that slot.
        /// </summary>
        internal double[] amo;
        /// <summary>
        /// The upper-bound side: lowered to a floor by integer rounding and by Branch when isAbove
        /// is false.
        /// </summary>
        internal double[] amp;

        internal double amq;

        internal DenseVector amr; // The negative upper bounds of the constraints.

        internal DenseVector ams; // The negative lower bounds of the constraints.

        internal SparseCompressedColumnMatrix amt; // In column-major order.

        internal SparseCompressedColumnMatrix amu; // The transposed constraint matrix.

        internal Extreme.Mathematics.Vector[] amv; // The constraint matrix in row-major order.

        internal Extreme.Mathematics.Vector[] amw; // The columns of the constraint matrix followed by the slack columns.

        /// <summary>
        /// Solution values, columnCount + rowCount long. Branch reads it to choose the new bound,
        /// and dpx rounds its integer entries.
        /// </summary>
        internal DenseVector amx;

        internal DenseVector AB;

        private int rowCount;

        private int columnCount;

        /// <summary>
        /// Set only by the LinearProgram constructor.
        /// </summary>
        private int originalRowCount;

        private int originalColumnCount;

        #endregion

        #region Construction

        /// <summary>
        /// Stores the given arrays without copying, so later writes through amn, amo and amp reach
        /// the caller's arrays. No matrix is set here; callers in this file assign amt right after.
        /// </summary>
        internal LinearProgramModel(int rowCount, int columnCount, double[] objectiveFunctionArray, double[] upperBoundArray, double[] lowerBoundArray)
        {
            amq = 1;
            this.rowCount = rowCount;
            this.columnCount = columnCount;
            amn = objectiveFunctionArray;
            amo = upperBoundArray;
            amp = lowerBoundArray;

            amr = Extreme.Mathematics.Vector.Create(rowCount, upperBoundArray, columnCount, 1);
            ams = Extreme.Mathematics.Vector.Create(rowCount, lowerBoundArray, columnCount, 1);

            amx = Extreme.Mathematics.Vector.Create(columnCount + rowCount);
            this.AB = Extreme.Mathematics.Vector.Create(rowCount);
        }

        internal LinearProgramModel(LP linearProgram)
        {
            amq = 1;
            amm = linearProgram.alp;
            rowCount = linearProgram.Constraints.Count;
            columnCount = linearProgram.Variables.Count;
            originalRowCount = rowCount;
            originalColumnCount = columnCount;
            int size = rowCount + columnCount;
            amn = new double[size];
            amp = new double[size];
            amo = new double[size];
            // With no constraints, empty vectors are created directly instead of from the bound
            // arrays.
            if (rowCount == 0)
            {
                amr = Extreme.Mathematics.Vector.Create(0);
                ams = Extreme.Mathematics.Vector.Create(0);
            }
            else
            {
                amr = Extreme.Mathematics.Vector.Create(rowCount, amo, columnCount, 1);
                ams = Extreme.Mathematics.Vector.Create(rowCount, amp, columnCount, 1);
            }
            // Only one of amu and amt is set here; each consumer transposes the other on demand.
            if (linearProgram.Constraints.get_ByRow())
                amu = linearProgram.Constraints.dpm();
            else
                amt = (SparseCompressedColumnMatrix)linearProgram.Constraints.GetConstraintMatrix();

            foreach (DecisionVariable variable in linearProgram.Variables)
            {
                LPV lpVariable = variable as LPV;
                int position = variable.Position;
                // Variables that are not LinearProgramVariable contribute cost 0.
                amn[position] = object.ReferenceEquals(lpVariable, null) ? 0.0 : lpVariable.Cost;
                amo[position] = variable.LowerBound;
                amp[position] = variable.UpperBound;
                // Integer variables are recorded and their bounds rounded inward; for example,
                // bounds 2.3 and 7.8 become 3 and 7.
                if (variable.IsInteger)
                {
                    // ane starts as the shared static empty list, so a fresh list replaces it
                    // before the first Add rather than adding to the shared one.
                    if (ane.Count == 0)
                        ane = new List<int>(1);
                    ane.Add(position);
                    amo[position] = Math.Ceiling(amo[position]);
                    amp[position] = Math.Floor(amp[position]);
                }
            }

            if (linearProgram.alg == ExtremumType.Maximum)
            {
                for (int i = 0; i < amn.Length; ++i)
                    amn[i] *= -1;
            }

            foreach (LinearConstraint constraint in linearProgram.Constraints)
            {
                int position = constraint.Position;
                // Stored negated, so V and Z return the plain upper and lower bounds.
                amr[position] = -constraint.UpperBound;
                ams[position] = -constraint.LowerBound;
            }

            amx = Extreme.Mathematics.Vector.Create(columnCount + rowCount);
            this.AB = Extreme.Mathematics.Vector.Create(rowCount);
        }

        /// <summary>
        /// An empty <see cref="List&lt;Int32&gt;"/> to avoid potential null references..
        /// </summary>
        private static List<int> emptyIndices = new List<int>(0);


        #endregion

        #region Public Functions

        /// <summary>
        /// Wraps ane in a new read-only view on every access.
        /// </summary>
        public System.Collections.ObjectModel.ReadOnlyCollection<int> IntegerVariables
        {
            get { return new System.Collections.ObjectModel.ReadOnlyCollection<int>(ane); }
        }

        public int RowCount
        {
            get { return rowCount; }
        }

        public int ColumnCount
        {
            get { return columnCount; }
        }

        /// <summary>
        /// Builds a program whose columns come in pairs. Column j holds original column j
        /// restricted to the rows in basicIndices, plus +1 in an identity row; column columnCount +
        /// j holds its negation, with -1 in the same identity row. All 2 * columnCount paired
        /// columns cost 1 and have bounds 0 and +infinity. Example: columnCount 2, rowCount 3 and
        /// basicIndices {2, 0} map rows 2 and 0 to new rows 0 and 1, with identity rows 2 and 3.
        /// This gives a 4 x 4 matrix and bound arrays of length 8.
        /// </summary>
        public LinearProgramModel BuildAuxiliaryProgram(Extreme.Mathematics.Vector newLowerBounds,
            System.Collections.Generic.IEnumerable<int> basicIndices)
        {
            // Maps each original row to its new row, or to -1 for rows left out. basicIndices must
            // lie in 0..rowCount-1.
            int[] columnReplacements = new int[rowCount];
            for (int i = 0; i < columnReplacements.Length; ++i)
            {
                columnReplacements[i] = -1;
            }
            int basicCount = 0;
            foreach (int c in basicIndices)
            { 
                columnReplacements[c] = basicCount++;
            }
            // First create new constraint matrix and bounds,
            // we fill the content further below.
            int newRowCount = basicCount;
            if (object.ReferenceEquals(amt, null))
                amt = (SparseCompressedColumnMatrix)amu.Transpose();
            // Row activities at newLowerBounds, one per original row, used to shift the row bounds
            // below.
            Extreme.Mathematics.Vector lastLP = (Extreme.Mathematics.Matrix)amt * newLowerBounds;
            var cm = Extreme.Mathematics.Matrix.CreateSparse(newRowCount + columnCount,
                2 * columnCount, 2 * columnCount + 2 * amt.NonzeroCount);
            // Each array covers the 2 * columnCount columns followed by one slack per new row
            // (newRowCount + columnCount), giving newRowCount + 3 * columnCount entries.
            double[] newLowerBoundArray = new double[newRowCount + 3 * columnCount];
            double[] newObjectArray = new double[newRowCount + 3 * columnCount];
            for (int i = 0; i < 2 * columnCount; i++)
            {
                newObjectArray[i] = 1;
            }
            double[] newRightHandSideArray = new double[newRowCount + 3 * columnCount];

            cm.BeginFill();
            // First the structural variables.
            int count = 0;
            foreach (var column in amt.Columns)
            {
                var mcb = (ISparseVector<double>)column;
                var mcbro = mcb.GetStoredEntries();
                for (int k = mcbro.Beg; k < mcbro.End; ++k)
                {
                    int nrf = columnReplacements[mcbro.Indexes[k]];
                    if (nrf >= 0)
                        cm.SetValueAtFilling(mcbro.Values[k], nrf, count);
                }
                cm.SetValueAtFilling(1, newRowCount + count, count);
                ++count;
            }
            foreach (var column in amt.Columns)
            {
                var mcb = (ISparseVector<double>)column;
                var mcbro = mcb.GetStoredEntries();
                for (int k = mcbro.Beg; k < mcbro.End; ++k)
                {
                    int nrf = columnReplacements[mcbro.Indexes[k]];
                    if (nrf >= 0)
                        cm.SetValueAtFilling(-mcbro.Values[k], nrf, count);
                }
                // count - columnCount points the negated copy at the same identity row as its
                // positive partner.
                cm.SetValueAtFilling(-1, newRowCount + count - columnCount, count);
                ++count;
            }

            // Now for the slack variables:
            for (int i = 0; i < 2 * columnCount; i++)
                newRightHandSideArray[i] = double.PositiveInfinity;
            // Kept rows take the original row bounds plus the activity at newLowerBounds. The
            // identity rows take the negated, swapped column bounds plus newLowerBounds[j].
            for (int j = 0; j < rowCount; j++)
            {
                int nrf = columnReplacements[j];
                if (nrf >= 0)
                {
                    newLowerBoundArray[2 * columnCount + nrf] = amo[columnCount + j] + lastLP[j];
                    newRightHandSideArray[2 * columnCount + nrf] = amp[columnCount + j] + lastLP[j];
                }
            }
            for (int j = 0; j < columnCount; j++)
            {
                newLowerBoundArray[2 * columnCount + newRowCount + j] = -amp[j] + newLowerBounds[j];
                newRightHandSideArray[2 * columnCount + newRowCount + j] = -amo[j] + newLowerBounds[j];                
            }
            // newLowerBoundArray goes into the slot that becomes amo, and newRightHandSideArray
            // into the one that becomes amp.
            LinearProgramModel lp = new LinearProgramModel(cm.RowCount, cm.ColumnCount,
               newObjectArray, newLowerBoundArray, newRightHandSideArray);
            lp.amt = cm;

            return lp;
        }

        /// <summary>
        /// Creates a program with an additional column for each finite constraint bound.
        /// </summary>
        public virtual LinearProgramModel WithBoundColumns()
        {
            // di lists rows with a finite lower bound (Z) and dj rows with a finite upper bound
            // (V). Each listed row gets one extra column, with all di columns placed before all dj
            // columns.
            var di = new System.Collections.Generic.List<int>();
            var dj = new System.Collections.Generic.List<int>();

            for (int i = 0; i < rowCount; ++i)
            {
                if (Extreme.Mathematics.Elementary.IsFinite(this.Z(i)))
                    di.Add(i);
                if (Extreme.Mathematics.Elementary.IsFinite(this.V(i)))
                    dj.Add(i);
            }

            // The arrays hold the original columns, then the extra columns, then the row entries
            // moved up by di.Count + dj.Count. Example: two rows, where row 0 has both bounds
            // finite and row 1 only an upper bound, give di = [0], dj = [0, 1] and three extra
            // columns.
            int num = rowCount + columnCount + di.Count + dj.Count;

            double[] lowerBounds = new double[num];
            System.Array.Copy(amo, lowerBounds, columnCount);
            System.Array.Copy(amo, columnCount, lowerBounds, columnCount + di.Count + dj.Count, rowCount);

            double[] upperBounds = new double[num];
            System.Array.Copy(amp, upperBounds, columnCount);

            // Extra columns get lower bound 0 (the array default), upper bound +infinity and cost
            // 1; all original columns cost 0.
            for (int i = columnCount; i < columnCount + di.Count + dj.Count; ++i)
            {
                upperBounds[i] = Double.PositiveInfinity;
            }

            System.Array.Copy(amp, columnCount, upperBounds, columnCount + di.Count + dj.Count, rowCount);

            double[] objective = new double[num];
            for (int i = columnCount; i < columnCount + di.Count + dj.Count; ++i)
                objective[i] = 1;
            var cmp = new LinearProgramModel(rowCount, columnCount + di.Count + dj.Count,
               objective, lowerBounds, upperBounds);

            SparseCompressedColumnMatrix matrix2;
            // The matrix is cloned or freshly transposed before columns are appended to it.
            if (object.ReferenceEquals(amt, null))
                matrix2 = (SparseCompressedColumnMatrix)amu.Transpose();
            else
                matrix2 = (SparseCompressedColumnMatrix)amt.Clone();
            SparseCompressedColumnMatrix resizableMatrix = matrix2;

            for (int i = 0; i < di.Count; ++i)
            {
                // Appends a -e_i column for each finite lower bound and a +e_i column for each
                // finite upper bound, in the same order as the bound arrays.
                resizableMatrix.AppendColumn(
                    Extreme.Mathematics.Vector.CreateSparseUnitVector(rowCount, di[i]).MultiplyInPlace(-1));
            }
            for (int i = 0; i < dj.Count; ++i)
            {
                resizableMatrix.AppendColumn(
                    Extreme.Mathematics.Vector.CreateSparseUnitVector(rowCount, dj[i]));
            }
            cmp.amt = matrix2;

            return cmp;
        }

        /// <summary>
        /// Drops the column matrix and the dpv cache, while amu and amv stay. dpv later rebuilds
        /// amt from amu.
        /// </summary>
        internal void ClearCachedMatrices()
        {
            amt = null;
            amw = null;
        }

        /// <summary>
        /// Branches the current mixed-integer-program into a suspnded slave with a smaller
        /// feasible domain..
        /// </summary>
        /// <param name="id">The ID of the variable that shall be constrained.</param>
        /// <param name="isAbove">Whether the slave's domain shall be requrired to exceed the current real-valued
        /// solution for the variable with the given <paramref name="id"/> or whether it's
        /// domain shall be constrainted to a smaller value..</param>
        internal LinearProgramModel Branch(int id, bool isAbove)
        {
            // Example: amx[id] = 3.4 gives a child with lower bound 4 when isAbove (null if the
            // upper bound is below 4), and a child with upper bound 3 otherwise. An integral value
            // such as 3 yields bound 3 on both sides.
            LinearProgramModel ft;
            double value;
            lock (syncRoot)
            {
                if (isAbove)
                {
                    value = Math.Ceiling(amx[id]);
                    if (value > amp[id])
                        return null;    // This is not a valid branch..
                    // MemberwiseClone shares every field with the parent, including the matrices,
                    // amn, ane and syncRoot. Only the bound array being changed is cloned first;
                    // the other bound array stays shared.
                    ft = (LinearProgramModel)this.MemberwiseClone();
                    ft.amo = (double[])ft.amo.Clone();
                    ft.amo[id] = value;
                }
                else
                {
                    value = Math.Floor(amx[id]);
                    if (value < amo[id])
                        return null;    // This is not a valid branch..
                    ft = (LinearProgramModel)this.MemberwiseClone();
                    ft.amp = (double[])ft.amp.Clone();
                    ft.amp[id] = value;
                }
                // The child gets amx.ToDenseVector() instead of the parent's reference.
                ft.amx = amx.ToDenseVector();
                return ft;
            }
        }

        /// <summary>
        /// Undoes the negation stored in amr and ams: V gives a row's upper bound and Z its lower
        /// bound.
        /// </summary>
        internal double V(int id)
        {
            return -amr[id];
        }

        internal double Z(int id)
        {
            return -ams[id];
        }
        #endregion

        /// <summary>
        /// Replaces the matrix and the cost and bound arrays, takes the row and column counts from
        /// the matrix, and resets amx and AB to fresh vectors before compacting amt.
        /// </summary>
        internal void SetData(SparseCompressedColumnMatrix objectFunction, double[] constraints, double[] upperBounds, double[] lowerBounds)
        {
            amt = objectFunction;
            rowCount = objectFunction.RowCount;
            columnCount = objectFunction.ColumnCount;
            amn = constraints;
            amo = upperBounds;
            amp = lowerBounds;
            amr = Extreme.Mathematics.Vector.Create(rowCount, upperBounds, columnCount, 1);
            ams = Extreme.Mathematics.Vector.Create(rowCount, lowerBounds, columnCount, 1);

            amx = Extreme.Mathematics.Vector.Create(columnCount + rowCount);
            this.AB = Extreme.Mathematics.Vector.Create(rowCount);
            amt.Compact();
        }

        /// <summary>
        /// Caches the vectors of the constraint-matrix..
        /// </summary>
        public Extreme.Mathematics.Vector[] dpv()
        {
            // Built once. Entries 0..columnCount-1 are the columns of amt, followed by one sparse
            // unit vector per row for the slacks. For example, 5 columns and 3 rows give 8
            // vectors, with entry 6 being the unit vector for row 1.
            if (object.ReferenceEquals(amw, null))
            {
                if (object.ReferenceEquals(amt, null))
                    amt = (SparseCompressedColumnMatrix)amu.Transpose();
                int rows = rowCount, columns = columnCount;
                amw = new Extreme.Mathematics.Vector[columns + rows];

                for (int i = 0; i < columns; ++i)
                {
                    amw[i] = amt.GetColumn(i);
                }
                for (int i = 0; i < rows; ++i)
                    amw[columns + i] = Extreme.Mathematics.Vector.CreateSparseUnitVector(rows, i);
            }
            return amw;
        }

        /// <summary>
        /// Row vectors of the constraint matrix, taken as the columns of amu and cached in amv. amu
        /// is transposed from amt when missing.
        /// </summary>
        public Extreme.Mathematics.Vector[] Z()
        {
            if (object.ReferenceEquals(amv, null))
            {
                int rows = rowCount;
                if (object.ReferenceEquals(amu, null))
                    amu = (SparseCompressedColumnMatrix)amt.Transpose();
                amv = new Extreme.Mathematics.Vector[rows];
                for (int i = 0; i < rows; ++i)
                    amv[i] = amu.GetColumn(i);
            }
            return amv;
        }

        /// <summary>
        /// Created on the first dpw call and kept for all models.
        /// </summary>
        static System.Converter<Extreme.Mathematics.Vector, SparseArray<double>> storageConverter;

        /// <summary>
        /// Each row vector must implement ISparseVector&lt;double&gt;; otherwise the cast in
        /// ToStorage yields null and GetStoredEntries throws.
        /// </summary>
        public SparseArray<double>[] dpw()
        {
            var vecs = Z();
            if (storageConverter == null)
                storageConverter = new System.Converter<Extreme.Mathematics.Vector, SparseArray<double>>(ToStorage);
            return ArrayHelpers.Map(vecs, storageConverter.Invoke);
        }

        /// <summary>
        /// Converts the values of any variables that shall assume integral values to those integers that are nearest..
        /// </summary>
        internal void dpx()
        {
            foreach (int i in ane)
            {
                double value = amx[i];
                double delta = Math.Min(value - Math.Floor(value), Math.Ceiling(value) - value);
                // Snaps a value to the nearest integer when it lies within IntegralityTolerance
                // times (1 + |value|). For example, 4.99999995 is 5e-8 from 5, under the roughly
                // 6e-7 allowed, so it becomes 5; 4.5 is left alone.
                if (delta < IntegralityTolerance * (1 + Math.Abs(value)))
                {
                    amx[i] = Math.Round(amx[i]);
                }
            }
        }

        private static SparseArray<double> ToStorage(Extreme.Mathematics.Vector vector)
        {
            return (vector as ISparseVector<double>).GetStoredEntries();
        }

        #region Object Model

        // An object whose lock is to be acquired when branching.
        private object syncRoot = new object();

        /// <summary>
        /// Positions of integer variables. Starts as the shared static empty list and is replaced,
        /// not appended to, by the LinearProgram constructor on the first integer variable.
        /// </summary>
        internal System.Collections.Generic.List<int> ane = emptyIndices;

        #endregion
    }
}
