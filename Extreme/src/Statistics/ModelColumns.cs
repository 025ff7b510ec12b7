using System;
using Extreme.Collections;
using Extreme.Mathematics;
using Extreme.Mathematics.Generic;
using Extreme.Mathematics.LinearAlgebra;

namespace Extreme.Statistics
{
    /// <summary>
    /// The columns a model reads from a data frame: the response, the features (in the order
    /// given) and the optional weights.
    /// </summary>
    internal sealed class ModelColumns
    {
        private readonly string response;
        private readonly string[] features;
        private readonly bool addConstant;
        private readonly string weights;

        private ModelColumns(string response, string[] features, bool addConstant, string weights)
        {
            this.response = response;
            this.features = features;
            this.addConstant = addConstant;
            this.weights = weights;
        }

        /// <summary>
        /// The description of a model on the columns of <paramref name="data"/>: the response
        /// column, the feature columns, whether a constant column comes first, and the weight
        /// column (none when <see langword="null"/>). Every named column must exist.
        /// </summary>
        public static ModelColumns Create(IDataFrame data, string response, string[] features, bool addConstant, string weights)
        {
            if (ReferenceEquals(data, null))
                throw new ArgumentNullException("data");
            if (ReferenceEquals(features, null))
                throw new ArgumentNullException("features");
            data.GetColumn(response);
            foreach (var name in features)
                data.GetColumn(name);
            if (weights != null)
                data.GetColumn(weights);
            return new ModelColumns(response, (string[])features.Clone(), addConstant, weights);
        }

        /// <summary>The number of columns of the feature matrix.</summary>
        public int V
        {
            get { return features.Length + (addConstant ? 1 : 0); }
        }

        /// <summary>
        /// Reads the response, the feature matrix (one column for each feature) and the weights
        /// (<see langword="null"/> without a weight column) from <paramref name="data"/>.
        /// </summary>
        public void ReadColumns(IDataFrame data, ref Vector<double> responseData, ref Matrix<double> featureData, ref Vector<double> weightData)
        {
            int n = data.RowCount;
            responseData = data.GetColumn(response).As<double>();
            int offset = addConstant ? 1 : 0;
            var values = new double[n * V];
            if (addConstant)
                for (int i = 0; i < n; i++)
                    values[i] = 1.0;
            for (int j = 0; j < features.Length; j++)
            {
                var column = data.GetColumn(features[j]).As<double>();
                for (int i = 0; i < n; i++)
                    values[(j + offset) * n + i] = column[i];
            }
            featureData = Matrix<double>.Create(n, V, values, MatrixElementOrder.ColumnMajor);
            weightData = weights == null ? null : data.GetColumn(weights).As<double>();
        }
    }

    /// <summary>
    /// Views of generic double vectors and matrices as the double-only types.
    /// </summary>
    internal static class DoubleConversions
    {
        /// <summary>A double-only copy of the vector's values.</summary>
        public static Mathematics.Vector AsDoubleVector(this Vector<double> vector)
        {
            return Mathematics.Vector.Create(vector.ToArray(), true);
        }

        /// <summary>A double-only copy of the matrix's values.</summary>
        public static Mathematics.Matrix AsDoubleMatrix(this Matrix<double> matrix)
        {
            return Mathematics.Matrix.Create(matrix.RowCount, matrix.ColumnCount, matrix.ToArray(MatrixElementOrder.ColumnMajor), MatrixElementOrder.ColumnMajor);
        }
    }
}
