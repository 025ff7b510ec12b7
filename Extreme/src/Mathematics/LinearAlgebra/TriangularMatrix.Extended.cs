using Extreme.Mathematics.Implementation;

namespace Extreme.Mathematics.LinearAlgebra
{
	/// <summary>
	/// The <see cref="TriangularMatrix"/> class.
	/// </summary>
	public sealed partial class TriangularMatrix
	{

        /// <summary>
        /// For use by debugger only.
        /// </summary>
		private class DebugView
		{
			/// <summary>
			/// The view holds the matrix itself, so the debugger always shows its current values.
			/// </summary>
			private TriangularMatrix matrix;

			public DebugView(TriangularMatrix matrix)
			{
				this.matrix = matrix;
			}

            /// <summary>
            /// Gets a collection of rows.
            /// </summary>
			public RowCollection Rows => matrix.Rows;

            /// <summary>
            /// Gets a collection of columns.
            /// </summary>
			public ColumnCollection Columns => matrix.Columns;

            /// <summary>
            /// Gets a value indicating whether the matrix has unit diagonal.
            /// </summary>
			public bool UnitDiagonal => matrix.IsUnitDiagonal;

            /// <summary>
            /// Gets a value indicating whether the matrix is upper triangular.
            /// </summary>
			public bool UpperTriangular => matrix.IsUpperTriangular;

            /// <summary>
            /// Gets a value indicating whether the matrix is lower triangular.
            /// </summary>
			public bool LowerTriangular => matrix.IsLowerTriangular;

            /// <summary>
            /// Gets the triangle mode of the matrix.
            /// </summary>
			public MatrixTriangle TriangleMode => matrix.TriangleMode;
		}
	}
}
