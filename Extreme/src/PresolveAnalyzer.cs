/*
 * Simplifies a sparse linear model before solving by repeatedly finding rows and columns that can
 * be dropped or bounds that can be tightened, and records every reduction on a postsolve stack
 * shared with the caller. Analyze builds the shared working state (row and column vectors, removal
 * flags, live nonzero counts, row activity bounds) and then runs the reduction methods in a fixed
 * order until a round changes nothing or the status becomes Infeasible or Unbounded. Each removal
 * goes through AddRemoveRowAction or AddRemoveColumnAction, which flag the index, keep the live
 * counts consistent and apply the change. When anything was removed, a final entry compacts the
 * model to the surviving rows and columns, and its Undo maps solutions back to the original size.
 */
using System;
using System.Collections.Generic;
using Extreme.Mathematics;
using Extreme.Mathematics.LinearAlgebra;
using Extreme.Mathematics.Optimization;

namespace Extreme
{
    /// <summary>
    /// Performs analysis of optimization models for identifying simplified problems when possible.
    /// </summary>
    internal class PresolveAnalyzer
    {
        SparseCompressedColumnMatrix matrix;
        SparseLinearModel model;
        /// <summary>
        /// Receives one entry per reduction in the order they are made; the compaction entry, when
        /// present, is pushed last and so sits on top.
        /// </summary>
        Stack<PostsolveInformation> postsolveStack;
        /// <summary>
        /// Counts of flagged rows and columns; Analyze compares them with zero to decide whether
        /// the model must be compacted.
        /// </summary>
        int removedRowCount;
        int removedColumnCount;
        /// <summary>
        /// Removal flags indexed by original row and column; indexes never shift during analysis,
        /// so loops skip flagged entries instead of renumbering.
        /// </summary>
        bool[] removedRows;
        bool[] removedColumns;
        /// <summary>
        /// Live nonzero counts: for row i, its entries whose column is not yet removed, and for
        /// column j, its entries whose row is not yet removed. Removing a column with entries in
        /// rows 2 and 5 lowers both rows' counts by one, which is how rows become empty or
        /// singletons.
        /// </summary>
        int[] nonzeroRowCounts;
        int[] nonzeroColumnCounts;
        /// <summary>
        /// Transpose of the constraint matrix; its columns are the rows of the original, which lets
        /// rows be read as sparse vectors.
        /// </summary>
        SparseCompressedColumnMatrix transpose;
        /// <summary>
        /// Row and column vectors cached once in Analyze from the original matrix; they keep
        /// entries of removed rows and columns, so readers check the removal flags.
        /// </summary>
        Vector[] rowTuples;
        Vector[] columnTuples;
        // Minimum and maximum possible values of each row.
        double[] lower;
        /// <summary>
        /// Filled by ComputeRowActivityBounds; entries of removed or empty rows keep whatever value
        /// they held before, and an infinite variable bound can make the matching entry infinite.
        /// </summary>
        double[] upper;

        /// <summary>
        /// The maximum number of passes over a model being analyzed.
        /// </summary>
        const int MaxNumberOfPasses = 25;

        /// <summary>
        /// Creates a new instance for a stack of postsolve information.
        /// </summary>
        /// <param name="model">The optimization model to analyze.</param>
        /// <param name="postsolveStack">The stack used to keep the postsolve information.</param>
        public PresolveAnalyzer(SparseLinearModel model, Stack<PostsolveInformation> postsolveStack)
        {
            this.model = model;
            this.matrix = model.ConstraintMatrix;
            // A null stack is replaced by a private one, so pushes never fail, but the recorded
            // entries then stay inside this instance.
            this.postsolveStack = postsolveStack ?? new Stack<PostsolveInformation>();
        }

        /// <summary>
        /// Performs problem analysis and possibly simplifies the problem by
        /// eliminating trivial constraints, variables, and bounds.
        /// </summary>
        public OptimizationModelStatus Analyze()
        {
            // The constraint matrix is transposed once so each row can be taken as a column; the
            // cast requires the transpose to be a compressed column matrix.
            transpose = (SparseCompressedColumnMatrix)model.ConstraintMatrix.Transpose();

            rowTuples = new Vector[model.ConstraintMatrix.RowCount];
            for (int i = 0; i < rowTuples.Length; i++)
            {
                rowTuples[i] = transpose.GetColumn(i);
            }

            columnTuples = new Vector[model.ConstraintMatrix.ColumnCount];
            for (int i = 0; i < columnTuples.Length; i++)
            {
                columnTuples[i] = model.ConstraintMatrix.GetColumn(i);
            }

            var status = OptimizationModelStatus.Unknown;
            removedRows = new bool[model.ConstraintMatrix.RowCount];
            removedColumns = new bool[model.ConstraintMatrix.ColumnCount];
            // Row counts come from the matrix and column counts from the cached column vectors;
            // both start equal to the stored nonzeros because nothing is removed yet.
            nonzeroRowCounts = model.ConstraintMatrix.GetRowCounts();
            nonzeroColumnCounts = new int[model.ConstraintMatrix.ColumnCount];
            removedRowCount = 0;
            removedColumnCount = 0;
            for (int j = 0; j < nonzeroColumnCounts.Length; j++)
            {
                nonzeroColumnCounts[j] = columnTuples[j].NonzeroCount;
            }

            // Only a limited number of passes over the model is allowed.

            int pass = 0;
            bool repeat = false;
            
            do
            {
                // Each pass first rounds integer bounds, then runs the inner reduction loop;
                // MaxNumberOfPasses caps the pass count at 25.
                pass++;

                // Round integer variable bounds.
                foreach (int j in model.IntegerColumns)
                {
                    // Rounding inward keeps only integer values: bounds [1.2, 3.7] become [2, 3],
                    // and infinite bounds stay infinite.
                    model.LowerBounds[j] = Math.Ceiling(model.LowerBounds[j]);
                    model.UpperBounds[j] = Math.Floor(model.UpperBounds[j]);
                }

                // One round of reductions: empty rows, empty columns, free rows, singleton rows,
                // fixed variables, then forcing constraints; the round repeats while any step
                // reports a change.
                do
                {
                    repeat = false;

                    // Each step ORs its change flag into repeat and the loop is left as soon as a
                    // step sets a final status, so no later step runs on a model already known to
                    // be infeasible or unbounded.
                    repeat |= AnalyzeForEmptyRows(ref status);
                    if (status != OptimizationModelStatus.Unknown) break;

                    repeat |= AnalyzeForEmptyColumns(ref status);
                    if (status != OptimizationModelStatus.Unknown) break;

                    repeat |= AnalyzeForFreeRows();

                    repeat |= AnalyzeForSingleElementRows(ref status);
                    if (status != OptimizationModelStatus.Unknown) break;

                    repeat |= AnalyzeForFixedVariables();

                    // Activity bounds are recomputed right before the forcing check because the
                    // earlier steps in this round may have removed columns or moved variable
                    // bounds.
                    ComputeRowActivityBounds();

                    // Bound tightening is allowed only when none of the earlier steps in this
                    // round changed anything, so the cheaper reductions settle first.
                    repeat |= AnalyzeForForcingConstraints(ref status, repeat == false);
                    if (status != OptimizationModelStatus.Unknown) break;

                } while (repeat);

                // A final status ends the outer loop as well.
                if (status != OptimizationModelStatus.Unknown) break;

            } while (repeat && status == OptimizationModelStatus.Unknown && pass < MaxNumberOfPasses);

            // Without any removal the model is left as it is and no compaction entry is pushed.
            if (removedRowCount > 0 || removedColumnCount > 0)
            {
                // Apply runs before the push, so the model is already compacted when Analyze
                // returns.
                postsolveStack.Push(new EndPresolvingActionTasks(model, removedRows, removedColumns).Apply());
            }

            return status;
        }

        /// <summary>
        /// Removes a row from the problem and returns the applied action.
        /// </summary>
        /// <param name="rowIndex">The index of the row.</param>
        /// <param name="actionType">The kind of action.</param>
        /// <param name="value">The value kept for postsolving.</param>
        /// <param name="rowTuple">The row's components, if any.</param>
        /// <returns>The applied action.</returns>
        private PostsolveInformation AddRemoveRowAction(int rowIndex, TaskType actionType, double value, SparseVector rowTuple)
        {
            // Flags the row, lowers the live count of every still-present column it touches, then
            // runs the record's Apply. Removed columns are skipped because their counts are no
            // longer read. Example: a row with entries in columns 0, 3 and 5, where column 3 is
            // already removed, lowers the counts of columns 0 and 5 by one. The record is returned
            // rather than pushed so the caller decides where it goes.
            removedRows[rowIndex] = true;
            removedRowCount++;
            var task = new UndoActionTasks(model);
            task.ActionType = actionType;
            task.RowIndex = rowIndex;
            task.Value = value;
            task.Tuple = rowTuple;
            foreach (var element in rowTuples[rowIndex].NonzeroComponents)
            {
                // Update the column non-zero count according to the row deleted.
                if (!removedColumns[element.Index])
                {
                    nonzeroColumnCounts[element.Index]--;
                }
            }
            // For row records Apply changes nothing in the model and only returns the record.
            return task.Apply();
        }

        /// <summary>
        /// Removes a column from the problem and returns the applied action.
        /// </summary>
        /// <param name="columnIndex">The index of the column.</param>
        /// <param name="actionType">The kind of action.</param>
        /// <param name="value">The value of the variable or the value kept for postsolving.</param>
        /// <returns>The applied action.</returns>
        private PostsolveInformation AddRemoveColumnAction(int columnIndex, TaskType actionType, double value)
        {
            // Mirrors AddRemoveRowAction for a column: flags it, lowers the live count of each
            // still-present row it touches, and applies the record; for FixedColumn and
            // EmptyColumn records Apply moves the variable's fixed contribution into the row
            // bounds and objective constant.
            removedColumns[columnIndex] = true;
            removedColumnCount++;
            var task = new UndoActionTasks(model);
            task.ActionType = actionType;
            task.ColumnIndex = columnIndex;
            task.Value = value;
            foreach (var element in columnTuples[columnIndex].NonzeroComponents)
            {
                if (!removedRows[element.Index])
                {
                    nonzeroRowCounts[element.Index]--;
                }
            }
            return task.Apply();
        }

        /// <summary>
        /// Removes rows that are multiples of another row.
        /// </summary>
        /// <param name="status">Set when the model is found to be infeasible.</param>
        bool AnalyzeForDuplicateRows(ref OptimizationModelStatus status)
        {
            // Pairs row i only with later rows of the same live count, and treats them as
            // duplicates when their stored entries share column indexes position by position over
            // the first count entries and every coefficient ratio lies within a relative spread of
            // 1e-12. Example: entries (2, 4) and (1, 2) give ratios 2 and 2, so the factor is 2.
            bool result = false;
            for (int i = 0; i < nonzeroRowCounts.Length; i++)
            {
                if (removedRows[i]) continue;

                int count = nonzeroRowCounts[i];
                if (count == 0) continue;

                var row = ((ISparseVector<double>)rowTuples[i]).GetStoredEntries();
                for (int i2 = i + 1; i2 < nonzeroRowCounts.Length; i2++)
                {
                    if (removedRows[i2]) continue;
                    if (nonzeroRowCounts[i2] != count) continue;

                    var other = ((ISparseVector<double>)rowTuples[i2]).GetStoredEntries();
                    bool proportional = true;
                    double minRatio = double.MaxValue;
                    double maxRatio = double.MinValue;
                    for (int k = 0; k < count; k++)
                    {
                        if (row.Indexes[row.Beg + k] != other.Indexes[other.Beg + k])
                        {
                            proportional = false;
                            break;
                        }
                        double ratio = row.Values[row.Beg + k] / other.Values[other.Beg + k];
                        minRatio = Math.Min(ratio, minRatio);
                        maxRatio = Math.Max(ratio, maxRatio);
                        if (Math.Abs(maxRatio - minRatio) > 1e-12 * (Math.Abs(maxRatio) + Math.Abs(minRatio)))
                        {
                            proportional = false;
                            break;
                        }
                    }

                    if (proportional)
                    {
                        // The averaged ratio maps row i2 onto row i's scale. Example: row i in [0,
                        // 10], row i2 in [1, 3] and factor 2 give [2, 6]; the intersection [2, 6]
                        // becomes row i's range and row i2 is removed. A negative factor reverses
                        // the scaled interval, hence the swap.
                        double factor = 0.5 * (minRatio + maxRatio);
                        double rowLower = model.GetRowLowerBound(i);
                        double rowUpper = model.GetRowUpperBound(i);
                        double otherLower = model.GetRowLowerBound(i2) * factor;
                        double otherUpper = model.GetRowUpperBound(i2) * factor;
                        if (otherUpper < otherLower)
                        {
                            double t = otherUpper;
                            otherUpper = otherLower;
                            otherLower = t;
                        }
                        double newLower = Math.Max(rowLower, otherLower);
                        double newUpper = Math.Min(rowUpper, otherUpper);
                        // An empty intersection means no point satisfies both rows.
                        if (newLower > newUpper)
                        {
                            status = OptimizationModelStatus.Infeasible;
                            return true;
                        }
                        // Row i's slack bounds are stored as the negated row range, so the new
                        // range [2, 6] is written as slack bounds [-6, -2].
                        model.SlackLowerBounds[i] = -newUpper;
                        model.SlackUpperBounds[i] = -newLower;
                        // Row i2 is removed with the factor kept for postsolve; no tuple is saved.
                        postsolveStack.Push(AddRemoveRowAction(i2, TaskType.DuplicateRow, factor, null));
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Removes columns that are multiples of another column.
        /// </summary>
        /// <param name="status">Set when the model is found to be unbounded.</param>
        bool AnalyzeForDuplicateColumns(ref OptimizationModelStatus status)
        {
            // Uses the same proportionality test as AnalyzeForDuplicateRows but on columns read
            // from model.ConstraintMatrix, and handles at most one partner per column j because of
            // the break after a match.
            bool result = false;
            for (int j = 0; j < nonzeroColumnCounts.Length; j++)
            {
                if (removedColumns[j]) continue;

                int count = nonzeroColumnCounts[j];
                if (count == 0) continue;

                var column = ((ISparseVector<double>)model.ConstraintMatrix.GetColumn(j)).GetStoredEntries();
                for (int j2 = j + 1; j2 < nonzeroColumnCounts.Length; j2++)
                {
                    if (removedColumns[j2]) continue;
                    if (nonzeroColumnCounts[j2] != count) continue;

                    var other = ((ISparseVector<double>)model.ConstraintMatrix.GetColumn(j2)).GetStoredEntries();
                    bool proportional = true;
                    double minRatio = double.MaxValue;
                    double maxRatio = double.MinValue;
                    for (int k = 0; k < count; k++)
                    {
                        if (column.Indexes[column.Beg + k] != other.Indexes[other.Beg + k])
                        {
                            proportional = false;
                            break;
                        }
                        double ratio = column.Values[column.Beg + k] / other.Values[other.Beg + k];
                        minRatio = Math.Min(ratio, minRatio);
                        maxRatio = Math.Max(ratio, maxRatio);
                        if (Math.Abs(maxRatio - minRatio) > 1e-12 * (Math.Abs(maxRatio) + Math.Abs(minRatio)))
                        {
                            proportional = false;
                            break;
                        }
                    }

                    if (proportional)
                    {
                        result = true;
                        double factor = 0.5 * (minRatio + maxRatio);
                        // The cost difference decides what happens to column j: zero merges it
                        // into j2, otherwise j is fixed at a bound chosen by the sign of the
                        // difference.
                        double costDifference = model.ObjectiveFunction[j] - factor * model.ObjectiveFunction[j2];
                        if (Math.Abs(costDifference) < 1e-12)
                        {
                            // Merge the column into the other one.
                            if (factor > 0.0)
                            {
                                // Merging widens j2's range by factor times j's range; a negative
                                // factor flips which bound of j feeds which bound of j2. Example:
                                // factor -2, j in [0, 1] and j2 in [0, 5] give j2 in [-2, 5].
                                model.LowerBounds[j2] += factor * model.LowerBounds[j];
                                model.UpperBounds[j2] += factor * model.UpperBounds[j];
                            }
                            else
                            {
                                model.LowerBounds[j2] += factor * model.UpperBounds[j];
                                model.UpperBounds[j2] += factor * model.LowerBounds[j];
                            }
                            postsolveStack.Push(AddRemoveColumnAction(j, TaskType.DuplicateColumn, factor));
                        }
                        else if (costDifference < 0.0)
                        {
                            // A negative difference fixes j at its lower bound; an infinite bound
                            // there ends the analysis as unbounded.
                            double bound = model.LowerBounds[j];
                            if (Elementary.IsInfinite(bound))
                            {
                                status = OptimizationModelStatus.Unbounded;
                                return true;
                            }
                            postsolveStack.Push(AddRemoveColumnAction(j, TaskType.FixedColumn, bound));
                        }
                        else
                        {
                            // A positive difference fixes j at its upper bound under the same
                            // infinite-bound check.
                            double bound = model.UpperBounds[j];
                            if (Elementary.IsInfinite(bound))
                            {
                                status = OptimizationModelStatus.Unbounded;
                                return true;
                            }
                            postsolveStack.Push(AddRemoveColumnAction(j, TaskType.FixedColumn, bound));
                        }
                        break;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Removes all rows without nonzero elements.
        /// </summary>
        /// <param name="status">Set when the model is found to be infeasible.</param>
        /// <returns>Indicates that further reduction is possible.</returns>
        bool AnalyzeForEmptyRows(ref OptimizationModelStatus status)
        {
            bool result = false;
            // Scans from the last row down. A row with no live entries has activity zero, so it is
            // removed when zero lies within its range; otherwise the model is infeasible. Example:
            // bounds [1, 5] with no live entries end the scan as infeasible, while rows already
            // removed in this call stay removed.
            for (int i = nonzeroRowCounts.Length - 1; i >= 0; i--)
            {
                if (removedRows[i]) continue;
                if (nonzeroRowCounts[i] > 0) continue;

                if (model.GetRowLowerBound(i) <= 0.0 && model.GetRowUpperBound(i) >= 0.0)
                {
                    result = true;
                    postsolveStack.Push(AddRemoveRowAction(i, TaskType.EmptyRow, 0.0, null));
                }
                else
                {
                    status = OptimizationModelStatus.Infeasible;
                    return result;
                }
            }
            return result;
        }

        /// <summary>
        /// Removes all columns without nonzero elements by fixing them at their optimal bound.
        /// </summary>
        /// <param name="status">Set when the model is found to be unbounded.</param>
        /// <returns>Indicates that further reduction is possible.</returns>
        bool AnalyzeForEmptyColumns(ref OptimizationModelStatus status)
        {
            bool result = false;
            // A column with no live entries affects only the objective, so it is fixed at the
            // bound that makes its cost term smallest and removed.
            for (int j = 0; j < removedColumns.Length; j++)
            {
                if (removedColumns[j]) continue;
                if (nonzeroColumnCounts[j] > 0) continue;

                result = true;
                double a = model.LowerBounds[j];
                double b = model.UpperBounds[j];
                if (model.ObjectiveFunction[j] == 0.0)
                {
                    // With zero cost any value works: the lower bound if finite, else the upper
                    // bound, else zero.
                    double value = a;
                    if (!Elementary.IsFinite(value)) value = b;
                    if (!Elementary.IsFinite(value)) value = 0.0;
                    postsolveStack.Push(AddRemoveColumnAction(j, TaskType.EmptyColumn, value));
                }
                else if (model.ObjectiveFunction[j] > 0.0)
                {
                    // A positive cost pushes the variable down, so it is fixed at its lower bound;
                    // cost 3 with bounds [-2, infinity) gives -2. An infinite lower bound makes
                    // the model unbounded.
                    if (double.IsInfinity(a))
                    {
                        status = OptimizationModelStatus.Unbounded;
                        return result;
                    }
                    postsolveStack.Push(AddRemoveColumnAction(j, TaskType.EmptyColumn, a));
                }
                else
                {
                    // A negative cost pushes the variable up to its upper bound, with the same
                    // unbounded check.
                    if (double.IsInfinity(b))
                    {
                        status = OptimizationModelStatus.Unbounded;
                        return result;
                    }
                    postsolveStack.Push(AddRemoveColumnAction(j, TaskType.EmptyColumn, b));
                }
            }
            return result;
        }

        /// <summary>
        /// Removes rows without finite bounds.
        /// </summary>
        /// <returns>Indicates that further reduction is possible.</returns>
        bool AnalyzeForFreeRows()
        {
            bool result = false;
            // Scans from the last row down; a row passing the infinity test on its negated bounds
            // is removed, with a sparse copy of its entries kept in the record.
            for (int i = nonzeroRowCounts.Length - 1; i >= 0; i--)
            {
                if (removedRows[i]) continue;

                if (double.IsNegativeInfinity(-model.GetRowLowerBound(i)) && double.IsPositiveInfinity(-model.GetRowUpperBound(i)))
                {
                    result = true;
                    postsolveStack.Push(AddRemoveRowAction(i, TaskType.FreeRow, 0.0, rowTuples[i].ToSparseVector()));
                }
            }
            return result;
        }

        /// <summary>
        /// Eliminates all variables whose lower and upper bounds coincide.
        /// </summary>
        /// <returns>True if at least one column has been removed.</returns>
        bool AnalyzeForFixedVariables()
        {
            // A column counts as fixed when its finite bounds differ by at most 1e-12 times (1 +
            // abs(a + b)). Example: a = 5 and b = 5 + 1e-12 differ by 1e-12, well below 1.1e-11,
            // so the column is fixed at 5. Infinite bounds are skipped before the subtraction.
            bool r = false;
            for (int j = 0; j < removedColumns.Length; j++)
            {
                if (removedColumns[j]) continue;

                double a = model.LowerBounds[j];
                double b = model.UpperBounds[j];

                // We only consider columns with finite bounds.
                if (!Elementary.IsFinite(a) || !Elementary.IsFinite(b)) continue;

                double d = b - a;
                if (d > 1e-12 * (1 + Math.Abs(b + a))) continue;

                r = true;
                // The lower bound is the recorded value; applying the record moves the variable's
                // contribution into the row bounds and objective constant.
                postsolveStack.Push(AddRemoveColumnAction(j, TaskType.FixedColumn, model.LowerBounds[j]));
            }
            return r;
        }

        /// <summary>
        /// Removes single element rows by turning them into variable bounds.
        /// </summary>
        /// <param name="status">Set when the model is found to be infeasible.</param>
        /// <returns>Indicates that further reduction is possible.</returns>
        bool AnalyzeForSingleElementRows(ref OptimizationModelStatus status)
        {
            bool result = false;
            // A row with one live entry bounds a single variable, so its range is turned into
            // bounds on that variable and the row is removed.
            for (int i = 0; i < removedRows.Length; i++)
            {
                if (removedRows[i]) continue;
                if (nonzeroRowCounts[i] == 1)
                {
                    result = true;
                    int k = -1;
                    double a = 0.0;
                    // The stored entries may include removed columns, so the first entry whose
                    // column is still present is the live one.
                    var rowTuple = ((ISparseVector<double>)rowTuples[i]).GetStoredEntries();
                    for (int k1 = rowTuple.Beg; k1 < rowTuple.End; k1++)
                    {
                        if (!removedColumns[rowTuple.Indexes[k1]])
                        {
                            k = rowTuple.Indexes[k1];
                            a = rowTuple.Values[k1];
                            break;
                        }
                    }
                    double ak = model.LowerBounds[k];
                    double bk = model.UpperBounds[k];
                    // Dividing the row range by the coefficient gives the variable's range, and a
                    // negative coefficient reverses it. Example: 2x in [4, 10] gives x in [2, 5],
                    // and -2x in [4, 10] gives [-5, -2] after the swap.
                    double l = model.GetRowLowerBound(i) / a;
                    double u = model.GetRowUpperBound(i) / a;
                    if (a < 0.0)
                    {
                        double t = l;
                        l = u;
                        u = t;
                    }
                    // A range disjoint from the current bounds is infeasible; otherwise the two
                    // ranges are intersected, so [2, 5] with bounds [0, 3] leaves [2, 3].
                    if (l > bk || u < ak)
                    {
                        status = OptimizationModelStatus.Infeasible;
                        return result;
                    }

                    model.LowerBounds[k] = Math.Max(ak, l);
                    model.UpperBounds[k] = Math.Min(bk, u);
                    // Cost over coefficient is kept so that Undo can write it as the row's dual
                    // value.
                    postsolveStack.Push(AddRemoveRowAction(i, TaskType.SingletonRow, model.ObjectiveFunction[k] / a, null));
                }
            }
            return result;
        }

        /// <summary>
        /// Eliminates columns with a single element whose bounds are implied by their row.
        /// </summary>
        /// <param name="status">The status of the model.</param>
        /// <returns>Indicates that further reduction is possible.</returns>
        bool AnalyzeForFreeColumnSingletons(ref OptimizationModelStatus status)
        {
            // Looks at columns with one live entry, in row row with coefficient c, and checks
            // whether that row alone implies bounds on the variable lying inside its own bounds.
            bool result = false;
            for (int j = 0; j < removedColumns.Length; j++)
            {
                if (removedColumns[j]) continue;
                if (nonzeroColumnCounts[j] != 1) continue;

                int row = -1;
                double c = 0.0;
                foreach (var element in columnTuples[j].NonzeroComponents)
                {
                    if (!removedRows[element.Index])
                    {
                        row = element.Index;
                        c = element.Value;
                        break;
                    }
                }
                if (row < 0) continue;

                double low = 0.0;
                double up = 0.0;
                // Minimum and maximum activity of the row over its live columns, the column itself
                // included.
                foreach (var element in rowTuples[row].NonzeroComponents)
                {
                    if (removedColumns[element.Index]) continue;

                    if (element.Value < 0.0)
                    {
                        low += element.Value * model.UpperBounds[element.Index];
                        up += element.Value * model.LowerBounds[element.Index];
                    }
                    else if (element.Value > 0.0)
                    {
                        low += element.Value * model.LowerBounds[element.Index];
                        up += element.Value * model.UpperBounds[element.Index];
                    }
                }

                // a and b are the gaps between each row bound and the opposite extreme activity;
                // with both infinite the row implies nothing and the column is left.
                double a = model.GetRowUpperBound(row) - low;
                double b = model.GetRowLowerBound(row) - up;
                if (Elementary.IsInfinite(a) && Elementary.IsInfinite(b)) continue;

                double u = model.LowerBounds[j];
                double v = model.UpperBounds[j];
                double p;
                double q;
                // For c > 0, q = v + b/c is the lowest value the row allows the variable once the
                // others sit at their extremes, and p = u + a/c the highest; a negative c swaps
                // the roles of a and b. Example: c = 1, row in [2, 4], variable in [0, 5], one
                // other in [0, 1]: low 0, up 6, a = 4, b = -4, so q = 1 and p = 4.
                if (c > 0.0)
                {
                    q = v + b / c;
                    p = u + a / c;
                }
                else
                {
                    q = v + a / c;
                    p = u + b / c;
                }
                // When the implied range [q, p] lies inside the variable's own bounds, those
                // bounds cannot bind, so the column is removed with value 0 and the objective
                // coefficients of the row's other live columns are overwritten with cost over c
                // times their row coefficients.
                if (q >= u && p <= v)
                {
                    postsolveStack.Push(AddRemoveColumnAction(j, TaskType.FreeColumnSingleton, 0.0));
                    double s = model.ObjectiveFunction[j] / c;
                    foreach (var element in rowTuples[row].NonzeroComponents)
                    {
                        if (removedColumns[element.Index])
                            continue;

                        model.ObjectiveFunction[element.Index] = s * element.Value;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Determines the minimum and maximum possible values of each row.
        /// </summary>
        void ComputeRowActivityBounds()
        {
            // The arrays are allocated on the first call and reused; removed and empty rows are
            // skipped, keeping their earlier entries.
            int rowCount = model.RowCount;
            if (lower == null)
            {
                lower = new double[rowCount];
                upper = new double[rowCount];
            }

            for (int i = 0; i < removedRows.Length; i++)
            {
                if (removedRows[i]) continue;
                if (nonzeroRowCounts[i] == 0) continue;

                double low = 0.0;
                double up = 0.0;
                var rowTuple = ((ISparseVector<double>)rowTuples[i]).GetStoredEntries();
                int start = rowTuple.Beg;
                int end = rowTuple.End;
                int[] indices = rowTuple.Indexes;
                double[] values = rowTuple.Values;
                // Minimum activity takes each positive coefficient at its variable's lower bound
                // and each negative one at its upper bound, the maximum the reverse. Example: 2x -
                // y with x in [0, 3] and y in [1, 4] gives low = 0 - 4 = -4 and up = 6 - 1 = 5.
                // Zero coefficients are skipped, so an infinite bound never meets a zero product.
                for (int k = start; k < end; k++)
                {
                    int column = indices[k];
                    if (removedColumns[column])
                        continue;

                    double v = values[k];
                    if (v < 0)
                    {
                        low += v * model.UpperBounds[column];
                        up += v * model.LowerBounds[column];
                    }
                    else if (v > 0)
                    {
                        low += v * model.LowerBounds[column];
                        up += v * model.UpperBounds[column];
                    }
                }
                lower[i] = low;
                upper[i] = up;
            }
        }

        /// <summary>
        /// Detects constraints that force their variables to one of their bounds,
        /// detects infeasible rows, and optionally tightens variable bounds.
        /// </summary>
        /// <param name="status">Set when the model is found to be infeasible.</param>
        /// <param name="tightenBounds">Indicates whether variable bounds may be tightened.</param>
        bool AnalyzeForForcingConstraints(ref OptimizationModelStatus status, bool tightenBounds)
        {
            // Requires lower and upper to be current, which Analyze ensures by calling
            // ComputeRowActivityBounds just before.
            int rowCount = model.RowCount;
            bool result = false;
            for (int i = 0; i < rowCount; i++)
            {
                if (removedRows[i]) continue;

                double rowLower = model.GetRowLowerBound(i);
                double rowUpper = model.GetRowUpperBound(i);
                // l is the row lower bound minus the maximum activity and u the row upper bound
                // minus the minimum activity; u < 0 means even the smallest activity exceeds the
                // upper bound, and l > 0 means even the largest falls short of the lower bound.
                double l = rowLower - upper[i];
                double u = rowUpper - lower[i];
                bool lFinite = Elementary.IsFinite(l);
                bool uFinite = Elementary.IsFinite(u);

                if (uFinite)
                {
                    // u near zero, with relative tolerance 1e-12, means the row holds only with
                    // every variable at its row-minimizing bound. Example: x + y <= 0 with x and y
                    // in [0, infinity) has minimum activity 0, so both are fixed at 0 and the row
                    // is dropped.
                    if (Math.Abs(u) < 1e-12 * (1.0 + Math.Abs(rowUpper)))
                    {
                        // Forcing constraint, the variables need to attain the bounds
                        // that minimize the row. Fix them there and eliminate the row.
                        var rowTuple = ((ISparseVector<double>)rowTuples[i]).GetStoredEntries();
                        for (int k = rowTuple.Beg; k < rowTuple.End; k++)
                        {
                            int column = rowTuple.Indexes[k];
                            if (removedColumns[column])
                                continue;

                            double v = rowTuple.Values[k];
                            if (v < 0)
                            {
                                model.LowerBounds[column] = model.UpperBounds[column];
                            }
                            else if (v > 0)
                            {
                                model.UpperBounds[column] = model.LowerBounds[column];
                            }
                        }
                        // The row's entries are kept in the record; the variables whose bounds now
                        // coincide are removed by AnalyzeForFixedVariables in a later round, since
                        // this call reports a change.
                        postsolveStack.Push(AddRemoveRowAction(i, TaskType.ForcingRow, 0.0, rowTuples[i].ToSparseVector()));
                        result = true;
                        continue;
                    }
                    if (0.0 > u)
                    {
                        status = OptimizationModelStatus.Infeasible;
                        return true;
                    }
                }

                if (lFinite)
                {
                    // The mirror case: l near zero means the row lower bound equals the maximum
                    // activity, so every variable must sit at the bound that maximizes the row.
                    if (Math.Abs(l) < 1e-12 * (1.0 + Math.Abs(rowLower)))
                    {
                        // Forcing constraint, the variables need to attain the bounds
                        // that maximize the row. Fix them there and eliminate the row.
                        var rowTuple = ((ISparseVector<double>)rowTuples[i]).GetStoredEntries();
                        for (int k = rowTuple.Beg; k < rowTuple.End; k++)
                        {
                            int column = rowTuple.Indexes[k];
                            if (removedColumns[column])
                                continue;

                            double v = rowTuple.Values[k];
                            if (v < 0)
                            {
                                model.UpperBounds[column] = model.LowerBounds[column];
                            }
                            else if (v > 0)
                            {
                                model.LowerBounds[column] = model.UpperBounds[column];
                            }
                        }
                        postsolveStack.Push(AddRemoveRowAction(i, TaskType.ForcingRow, 0.0, rowTuples[i].ToSparseVector()));
                        result = true;
                        continue;
                    }
                    if (0.0 < l)
                    {
                        status = OptimizationModelStatus.Infeasible;
                        return true;
                    }
                }

                if (lFinite && uFinite)
                {
                    if (0.0 >= u && 0.0 <= l)
                    {
                        postsolveStack.Push(AddRemoveRowAction(i, TaskType.ForcingRow, 0.0, rowTuples[i].ToSparseVector()));
                        result = true;
                    }
                    else if (tightenBounds)
                    {
                        // Try to tighten variable bounds.
                        var rowTuple = ((ISparseVector<double>)rowTuples[i]).GetStoredEntries();
                        // For v > 0 the row lower bound gives x >= b + l/v and the row upper bound
                        // gives x <= a + u/v; a negative v swaps which of l and u feeds each.
                        // Example: x + y >= 5 with x and y in [0, 3]: maximum activity 6, l = -1,
                        // so x >= 3 - 1 = 2.
                        for (int k = rowTuple.Beg; k < rowTuple.End; k++)
                        {
                            int column = rowTuple.Indexes[k];
                            if (removedColumns[column])
                                continue;

                            double v = rowTuple.Values[k];
                            double a = model.LowerBounds[column];
                            double b = model.UpperBounds[column];
                            double newLower;
                            double newUpper;
                            if (v > 0)
                            {
                                newLower = b + l / v;
                                newUpper = a + u / v;
                            }
                            else
                            {
                                newLower = b + u / v;
                                newUpper = a + l / v;
                            }

                            if (newLower > a + 1e-14 * Math.Abs(a) && newUpper < b - 1e-14 * Math.Abs(b))
                            {
                                model.LowerBounds[column] = double.NegativeInfinity;
                                model.UpperBounds[column] = double.PositiveInfinity;
                            }
                            // A bound is replaced only when it improves on the old one by more
                            // than a relative 1e-14, and a new bound crossing the opposite old
                            // bound ends the analysis as infeasible.
                            if (newLower > a + 1e-14 * Math.Abs(a))
                            {
                                result = true;
                                if (newLower > b)
                                {
                                    status = OptimizationModelStatus.Infeasible;
                                    return true;
                                }
                                model.LowerBounds[column] = newLower;
                            }
                            if (newUpper < b - 1e-14 * Math.Abs(b))
                            {
                                result = true;
                                if (newUpper < a)
                                {
                                    status = OptimizationModelStatus.Infeasible;
                                    return true;
                                }
                                model.UpperBounds[column] = newUpper;
                            }
                        }
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// Tightens variable bounds using the minimum and maximum possible values of each row.
        /// </summary>
        /// <param name="status">Set when the model is found to be infeasible.</param>
        bool TightenVariableBounds(ref OptimizationModelStatus status)
        {
            // Applies the same implied-bound rule as the tightening branch of
            // AnalyzeForForcingConstraints to every live row, without the forcing checks; it reads
            // lower and upper, so ComputeRowActivityBounds must have run with the current bounds.
            int rowCount = model.RowCount;
            bool result = false;
            for (int i = 0; i < rowCount; i++)
            {
                if (removedRows[i]) continue;

                double u = model.GetRowUpperBound(i) - lower[i];
                double l = model.GetRowLowerBound(i) - upper[i];
                // A row whose two gaps are both infinite implies nothing.
                if (Elementary.IsInfinite(u) && Elementary.IsInfinite(l)) continue;

                var rowTuple = ((ISparseVector<double>)rowTuples[i]).GetStoredEntries();
                for (int k = rowTuple.Beg; k < rowTuple.End; k++)
                {
                    int column = rowTuple.Indexes[k];
                    if (removedColumns[column])
                        continue;

                    double v = rowTuple.Values[k];
                    double a = model.LowerBounds[column];
                    double b = model.UpperBounds[column];
                    double newLower;
                    double newUpper;
                    if (v > 0)
                    {
                        newLower = b + l / v;
                        newUpper = a + u / v;
                    }
                    else
                    {
                        newLower = b + u / v;
                        newUpper = a + l / v;
                    }

                    if (newLower > a + 1e-14 * Math.Abs(a))
                    {
                        result = true;
                        if (newLower > b)
                        {
                            status = OptimizationModelStatus.Infeasible;
                            return true;
                        }
                        model.LowerBounds[column] = newLower;
                    }
                    if (newUpper < b - 1e-14 * Math.Abs(b))
                    {
                        result = true;
                        if (newUpper < a)
                        {
                            status = OptimizationModelStatus.Infeasible;
                            return true;
                        }
                        model.UpperBounds[column] = newUpper;
                    }
                }
            }
            return result;
        }

        /// <summary>
        /// One reduction record. Value holds the fixed value for column removals, the scaling
        /// factor for duplicates and cost over coefficient for singleton rows; Tuple holds the
        /// row's entries when the caller saved them.
        /// </summary>
        private class UndoActionTasks : PostsolveInformation
        {
            public TaskType ActionType;
            public int RowIndex;
            public int ColumnIndex;
            public double Value;
            public SparseVector Tuple;

            public UndoActionTasks(SparseLinearModel model) : base(model) {}

            /// <summary>
            /// Applies the action to the model.
            /// </summary>
            /// <returns>This action.</returns>
            public override PostsolveInformation Apply()
            {
                // Only fixing a column changes the model here: each row the column touches gets
                // coefficient times value added to both slack bounds, and the objective constant
                // grows by value times cost, so cost 2 fixed at 3 adds 6. Other kinds return the
                // record unchanged.
                if (ActionType == TaskType.EmptyColumn || ActionType == TaskType.FixedColumn)
                {
                    // Move the contribution of the fixed variable into the row bounds and the objective constant.
                    foreach (var element in model.ConstraintMatrix.GetColumn(ColumnIndex).NonzeroComponents)
                    {
                        // The column is read from the current model matrix, so rows already
                        // removed also receive the shift; those rows are dropped at compaction.
                        model.SlackLowerBounds[element.Index] += element.Value * Value;
                        model.SlackUpperBounds[element.Index] += element.Value * Value;
                    }
                    model.ObjectiveConstant += Value * model.ObjectiveFunction[ColumnIndex];
                }
                return this;
            }

            /// <summary>
            /// Restores the solution values affected by the action.
            /// </summary>
            public override void Undo()
            {
                // Writes the kept value back by original index: a column's value for the three
                // column kinds and a row dual for singleton rows; the other kinds restore nothing.
                // Indexes are original, so SolutionValues and DualSolution must already have
                // original length, as EndPresolvingActionTasks.Undo produces.
                switch (ActionType)
                {
                    case TaskType.FixedColumn:
                        model.SolutionValues[ColumnIndex] = Value;
                        break;
                    case TaskType.EmptyColumn:
                        model.SolutionValues[ColumnIndex] = Value;
                        break;
                    case TaskType.FreeColumnSingleton:
                        model.SolutionValues[ColumnIndex] = Value;
                        break;
                    case TaskType.SingletonRow:
                        model.DualSolution[RowIndex] = Value;
                        break;
                }
            }
        }

        /// <summary>
        /// Finalizes the postsolve information and performs the actual transformation of 
        /// the problem.
        /// </summary>
        private class EndPresolvingActionTasks : PostsolveInformation
        {
            /// <summary>
            /// Counts of surviving rows and columns and maps from original to new index, with -1
            /// for removed entries.
            /// </summary>
            int numberOfRowsAfter;
            int[] rowMap;
            int numberOfColumnsAfter;
            int[] columnMap;

            public EndPresolvingActionTasks(SparseLinearModel model, bool[] rows, bool[] columns) : base(model)
            {
                // Survivors are numbered in original order; removal flags [false, true, false]
                // give the map [0, -1, 1] and two rows after.
                numberOfRowsAfter = 0;
                rowMap = new int[rows.Length];
                for (int i = 0; i < rows.Length; i++)
                {
                    if (rows[i])
                        rowMap[i] = -1;
                    else
                        rowMap[i] = numberOfRowsAfter++;
                }

                numberOfColumnsAfter = 0;
                columnMap = new int[columns.Length];
                for (int j = 0; j < columns.Length; j++)
                {
                    if (columns[j])
                        columnMap[j] = -1;
                    else
                        columnMap[j] = numberOfColumnsAfter++;
                }

                // Renumber the integer columns and drop the removed ones.
                int k = 0;
                // Integer column indices are rewritten in place during construction, before Apply:
                // removed ones are deleted without advancing k, kept ones renumbered. Example:
                // list [1, 3] with column map [0, -1, 1, 2] becomes [2].
                while (k < model.IntegerColumnIndices.Count)
                {
                    int mapped = columnMap[model.IntegerColumnIndices[k]];
                    if (mapped < 0)
                    {
                        model.IntegerColumnIndices.RemoveAt(k);
                    }
                    else
                    {
                        model.IntegerColumnIndices[k] = mapped;
                        k++;
                    }
                }
            }

            /// <summary>
            /// Eliminates rows and columns from the model according to the presolve analysis.
            /// </summary>
            /// <returns>This action.</returns>
            public override PostsolveInformation Apply()
            {
                // The rebuilt objective and bound arrays hold the columns first and one slack per
                // surviving row after them, at offset numberOfColumnsAfter; slack objective
                // entries stay zero.
                var matrix = Matrix.CreateSparse(numberOfRowsAfter, numberOfColumnsAfter);
                var objective = new double[numberOfColumnsAfter + numberOfRowsAfter];
                var lowerBounds = new double[numberOfColumnsAfter + numberOfRowsAfter];
                var upperBounds = new double[numberOfColumnsAfter + numberOfRowsAfter];
                if ((numberOfRowsAfter + numberOfColumnsAfter) > 0)
                {
                    // The matrix is filled column by column in increasing original order, dropping
                    // entries in removed rows; filling is skipped when nothing survives.
                    matrix.BeginFill();
                    for (int j = 0; j < columnMap.Length; j++)
                    {
                        int mappedj = columnMap[j];
                        if (mappedj < 0) continue;

                        objective[mappedj] = model.ObjectiveFunction[j];
                        lowerBounds[mappedj] = model.LowerBounds[j];
                        upperBounds[mappedj] = model.UpperBounds[j];
                        foreach (var element in model.ConstraintMatrix.Columns[j].NonzeroComponents)
                        {
                            int mappedi = rowMap[element.Index];
                            if (mappedi >= 0)
                            {
                                matrix.SetValueAtFilling(element.Value, mappedi, mappedj);
                            }
                        }
                    }

                    for (int i = 0; i < rowMap.Length; i++)
                    {
                        int mappedi = rowMap[i];
                        if (mappedi >= 0)
                        {
                            // Slack bounds are copied as they stand, so shifts made by fixed
                            // columns and by merged duplicate rows carry over.
                            lowerBounds[numberOfColumnsAfter + mappedi] = model.SlackLowerBounds[i];
                            upperBounds[numberOfColumnsAfter + mappedi] = model.SlackUpperBounds[i];
                        }
                    }
                }

                // This replaces the model's matrix, objective and bounds, so later solving works
                // on the reduced sizes.
                model.SetLinearComponents(matrix, objective, lowerBounds, upperBounds);
                return this;
            }

            /// <summary>
            /// Maps the solution of the reduced problem back to the original dimensions.
            /// </summary>
            public override void Undo()
            {
                // Expansion runs only if columns were removed; removed positions start as NaN, and
                // column records' Undo can write their values there.
                if (numberOfColumnsAfter != columnMap.Length)
                {
                    DenseVector solution = Vector.Create(columnMap.Length);
                    for (int j = 0; j < columnMap.Length; j++)
                    {
                        int mapped = columnMap[j];
                        if (mapped >= 0)
                            solution[j] = model.SolutionValues[mapped];
                        else
                            solution[j] = double.NaN;
                    }
                    model.SolutionValues = solution;
                }

                // Duals are expanded the same way, with NaN for removed rows until a singleton-row
                // record fills its entry.
                if (numberOfRowsAfter != rowMap.Length)
                {
                    DenseVector dual = Vector.Create(rowMap.Length);
                    for (int i = 0; i < rowMap.Length; i++)
                    {
                        int mapped = rowMap[i];
                        if (mapped >= 0)
                            dual[i] = model.DualSolution[mapped];
                        else
                            dual[i] = double.NaN;
                    }
                    model.DualSolution = dual;
                }
            }
        }

        /// <summary>
        /// Kinds of reduction a record can describe; the kind selects what Apply changes and what
        /// Undo restores.
        /// </summary>
        internal enum TaskType
        {
            EmptyRow = 0,
            EmptyColumn = 1,
            DuplicateRow = 2,
            DuplicateColumn = 3,
            FreeRow = 4,
            FixedColumn = 5,
            SingletonRow = 6,
            FreeColumnSingleton = 7,
            ForcingRow = 8,
        }
    }
}
