using System;
using System.Text;
using Extreme.Statistics.Distributions;

namespace Extreme.Statistics
{
    /// <summary>
    /// The analysis of variance of a model: one row for each model term, a row for the error
    /// (residual) and a row for the total.
    /// </summary>
    public class AnovaTable
    {
        private readonly AnovaModelRow[] modelRows;
        private AnovaRow errorRow;
        private AnovaRow totalRow;

        /// <summary>
        /// Initializes a table with the given number of rows: the model rows, then the error and
        /// the total row.
        /// </summary>
        public AnovaTable(int rowCount)
        {
            if (rowCount < 2)
                throw new ArgumentOutOfRangeException("rowCount");
            modelRows = new AnovaModelRow[rowCount - 2];
        }

        /// <summary>
        /// Gets the model row at an index, or sets a row: a model row goes to the index, an error
        /// or total row to its own place whatever the index.
        /// </summary>
        public AnovaRow this[int index]
        {
            get { return modelRows[index]; }
            set
            {
                if (value == null)
                    throw new ArgumentNullException("value");
                switch (value.RowType)
                {
                    case AnovaRowType.Error: errorRow = value; break;
                    case AnovaRowType.Total: totalRow = value; break;
                    default:
                        AnovaModelRow modelRow = value as AnovaModelRow;
                        if (modelRow == null)
                            modelRow = new AnovaModelRow(this, value.Caption, value.DegreesOfFreedom, value.SumOfSquares);
                        modelRows[index] = modelRow;
                        break;
                }
            }
        }

        /// <summary>Gets the model row at an index.</summary>
        public AnovaModelRow GetModelRow(int index)
        {
            return modelRows[index];
        }

        /// <summary>Gets the error (residual) row.</summary>
        public AnovaRow ErrorRow
        {
            get { return errorRow; }
        }

        /// <summary>Gets the total row.</summary>
        public AnovaRow TotalRow
        {
            get { return totalRow; }
        }

        /// <summary>Gets a row for the model as a whole: the sums of the model rows.</summary>
        public AnovaModelRow CompleteModelRow
        {
            get
            {
                if (modelRows.Length == 1)
                    return modelRows[0];
                double degreesOfFreedom = 0.0, sumOfSquares = 0.0;
                foreach (AnovaModelRow row in modelRows)
                {
                    degreesOfFreedom += row.DegreesOfFreedom;
                    sumOfSquares += row.SumOfSquares;
                }
                return new AnovaModelRow(this, StringResources.GetString("cModel"), degreesOfFreedom, sumOfSquares);
            }
        }

        /// <summary>Returns the table as text, one row to a line.</summary>
        public override string ToString()
        {
            StringBuilder result = new StringBuilder();
            result.AppendLine(string.Format("{0,-20}{1,8}{2,16}{3,16}{4,12}{5,12}", "Source", "df", "SS", "MS", "F", "p"));
            foreach (AnovaModelRow row in modelRows)
                if (row != null)
                    result.AppendLine(string.Format("{0,-20}{1,8}{2,16:G6}{3,16:G6}{4,12:G5}{5,12:G5}", row.Caption, row.DegreesOfFreedom, row.SumOfSquares, row.MeanSquare, row.FStatistic, row.PValue));
            foreach (AnovaRow row in new AnovaRow[] { errorRow, totalRow })
                if (row != null)
                    result.AppendLine(string.Format("{0,-20}{1,8}{2,16:G6}{3,16:G6}", row.Caption, row.DegreesOfFreedom, row.SumOfSquares, row.MeanSquare));
            return result.ToString();
        }
    }

    /// <summary>
    /// A row of an <see cref="AnovaTable"/>: a source of variation with its degrees of freedom and
    /// sum of squares.
    /// </summary>
    public class AnovaRow
    {
        private readonly AnovaTable table;
        private readonly string caption;
        private readonly double degreesOfFreedom;
        private readonly double sumOfSquares;
        private readonly AnovaRowType rowType;

        /// <summary>Initializes a row of the given table.</summary>
        public AnovaRow(AnovaTable table, string caption, double degreesOfFreedom, double sumOfSquares, AnovaRowType rowType)
        {
            this.table = table;
            this.caption = caption;
            this.degreesOfFreedom = degreesOfFreedom;
            this.sumOfSquares = sumOfSquares;
            this.rowType = rowType;
        }

        /// <summary>Gets the table the row belongs to.</summary>
        public AnovaTable Table { get { return table; } }

        /// <summary>Gets the name of the source of variation.</summary>
        public string Caption { get { return caption; } }

        /// <summary>Gets the degrees of freedom.</summary>
        public double DegreesOfFreedom { get { return degreesOfFreedom; } }

        /// <summary>Gets the sum of squares.</summary>
        public double SumOfSquares { get { return sumOfSquares; } }

        /// <summary>Gets the mean square: the sum of squares over the degrees of freedom.</summary>
        public double MeanSquare { get { return sumOfSquares / degreesOfFreedom; } }

        /// <summary>Gets what the row stands for.</summary>
        public AnovaRowType RowType { get { return rowType; } }
    }

    /// <summary>
    /// A model row of an <see cref="AnovaTable"/>, with the F test of the term against the error
    /// row.
    /// </summary>
    public class AnovaModelRow : AnovaRow
    {
        /// <summary>Initializes a model row of the given table.</summary>
        public AnovaModelRow(AnovaTable table, string caption, double degreesOfFreedom, double sumOfSquares)
            : base(table, caption, degreesOfFreedom, sumOfSquares, AnovaRowType.Model) { }

        /// <summary>Gets the F statistic: the mean square over the error mean square.</summary>
        public double FStatistic
        {
            get { return MeanSquare / Table.ErrorRow.MeanSquare; }
        }

        /// <summary>Gets the probability of an F statistic at least as large under the null hypothesis.</summary>
        public double PValue
        {
            get { return new FDistribution(DegreesOfFreedom, Table.ErrorRow.DegreesOfFreedom).SurvivorDistributionFunction(FStatistic); }
        }
    }
}
