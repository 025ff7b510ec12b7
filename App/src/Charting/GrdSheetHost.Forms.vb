Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _filterOpt As BRAVATRO.FilterEditFrmNew
        Private _dataFormatForm As BRAVATRO.DataTypeFormatFrm
        Private _noteForm As BRAVATRO.NoteFrm
        Private _findReplaceForm As BRAVATRO.SpreadFindReplaceFrm
        Private _spreadStackForm As BRAVATRO.SpreadStackDataFrm

        ''' <summary>The filter editor; a new one when none is open.</summary>
        Public ReadOnly Property FilterOpt As BRAVATRO.FilterEditFrmNew
            Get
                If _filterOpt Is Nothing OrElse _filterOpt.IsDisposed Then _filterOpt = New BRAVATRO.FilterEditFrmNew
                Return _filterOpt
            End Get
        End Property

        ''' <summary>The data type and format dialog.</summary>
        Public Function GetDataFormatForm() As BRAVATRO.DataTypeFormatFrm
            If _dataFormatForm Is Nothing OrElse _dataFormatForm.IsDisposed Then _dataFormatForm = New BRAVATRO.DataTypeFormatFrm
            Return _dataFormatForm
        End Function

        ''' <summary>The note dialog: a variable's note or the data set's description.</summary>
        Public Function GetDataNoteMeta() As BRAVATRO.NoteFrm
            If _noteForm Is Nothing OrElse _noteForm.IsDisposed Then _noteForm = New BRAVATRO.NoteFrm
            Return _noteForm
        End Function

        ''' <summary>The find and replace window of the data sheet.</summary>
        Public Function GetVarInfoEditForm() As BRAVATRO.SpreadFindReplaceFrm
            If _findReplaceForm Is Nothing OrElse _findReplaceForm.IsDisposed Then _findReplaceForm = New BRAVATRO.SpreadFindReplaceFrm
            Return _findReplaceForm
        End Function

        ''' <summary>The stack-data window, kept between uses.</summary>
        Public Function GetSpreadStackForm() As BRAVATRO.SpreadStackDataFrm
            If _spreadStackForm Is Nothing OrElse _spreadStackForm.IsDisposed Then _spreadStackForm = New BRAVATRO.SpreadStackDataFrm
            Return _spreadStackForm
        End Function

        Private _sortDialog As BRAVATRO.SortFrm

        ''' <summary>The sort dialog; a new one after the last was disposed.</summary>
        Public Function SortDialog() As BRAVATRO.SortFrm
            If _sortDialog Is Nothing OrElse _sortDialog.IsDisposed Then _sortDialog = New BRAVATRO.SortFrm
            Return _sortDialog
        End Function

        Public Sub SetSpreadStackForm(ByVal Form As BRAVATRO.SpreadStackDataFrm)
            _spreadStackForm = Form
        End Sub
    End Class
End Module
End Namespace
