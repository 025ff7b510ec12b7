Namespace Charting
Partial Module TestResultTypes

    ''' <summary>
    ''' The working state of a multivariate or regression analysis: the variables and rows it
    ''' uses, how missing values and weights are handled, the factor and rotation methods, the
    ''' iteration and matrix flags, and the level sums of the current group.
    ''' </summary>
    <Serializable()> _
    Public Structure AnalysisState
        Public correlation_mode As Integer
        Public current_series As Integer
        Public DirtyNumber As Integer
        Public eigen_sum As Double
        Public factor_method As Integer
        Public factor_selection_method As Integer
        Public factor_selection_value As Double
        Public Finished As Integer
        Public GrandTotal As Double
        Public icol_var As Integer
        Public impute_flag As Integer
        Public inverse_ready As Integer
        Public iteration As Integer
        Public Level_Count As Double
        Public Level_mx2 As Double
        Public Level_SS As Double
        Public Level_Sum As Double
        Public Level_Wt As Double
        Public Level_Wt2 As Double
        Public Level_WtFirst As Double
        Public LevelNo As Integer
        Public log_determinant As Double
        Public matrix_input_type As Integer
        Public max_series_order_values As Integer
        Public max_vars As Integer
        Public n_count As Double
        Public n_count_used As Double
        Public n_data_rows_use_in_order As Integer
        Public n_factors As Integer
        Public n_first_row_to_use_from_data_base As Integer
        Public n_iterations As Integer
        Public n_missing_skip_row As Integer
        Public n_nonmissing As Integer
        Public NumberOfRows As Integer
        Public NumberOfRowsX As Integer
        Public positive_definite As Integer
        Public rms_off_diagonal As Double
        Public robust_flag As Integer
        Public rotation_method As Integer
        Public RowLast As Integer
        Public SampleSizeM As Double
        Public skipmiss As Integer
        Public sum_weights As Double
        Public use_correlation As Integer
        Public weight As Double
        Public weight_df As Double
        Public weight_sum As Double
    End Structure

End Module
End Namespace
