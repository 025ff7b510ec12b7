Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _toolBarsFrm As BRAVATRO.ToolBarsFrm
        Private _selectRENLEVOFrm As BRAVATRO.SelectRENLEVOFrm
        Private _richTextBoxForm As BRAVATRO.RichTextBoxForm
        Private _fontForm As BRAVATRO.FontFrm
        Private _fillDataForm As BRAVATRO.FillDataFrm
        Private _spreadUnStackForm As BRAVATRO.SpreadUnStackDataFrm
        Private _createContrastForm As BRAVATRO.SpreadCreateContrastFrm
        Private _optionsForm As BRAVATRO.OptionsFrm

        ''' <summary>The floating tool window of the data window; a new one when none is open.</summary>
        Public ReadOnly Property ToolBarsFrm As BRAVATRO.ToolBarsFrm
            Get
                If _toolBarsFrm Is Nothing OrElse _toolBarsFrm.IsDisposed Then _toolBarsFrm = New BRAVATRO.ToolBarsFrm
                Return _toolBarsFrm
            End Get
        End Property

        ''' <summary>The floating selection window; a new one when none is open.</summary>
        Public ReadOnly Property SelectRENLEVOFrm As BRAVATRO.SelectRENLEVOFrm
            Get
                If _selectRENLEVOFrm Is Nothing OrElse _selectRENLEVOFrm.IsDisposed Then _selectRENLEVOFrm = New BRAVATRO.SelectRENLEVOFrm
                Return _selectRENLEVOFrm
            End Get
        End Property

        ''' <summary>The rich text window; a new one when none is open.</summary>
        Public ReadOnly Property RichTextBoxForm As BRAVATRO.RichTextBoxForm
            Get
                If _richTextBoxForm Is Nothing OrElse _richTextBoxForm.IsDisposed Then _richTextBoxForm = New BRAVATRO.RichTextBoxForm
                Return _richTextBoxForm
            End Get
        End Property

        ''' <summary>The If-Then and Recode transformation editor; a new one for each call (it disposes itself).</summary>
        Public ReadOnly Property LogTrans As BRAVATRO.TransformIfThenFrm
            Get
                Return New BRAVATRO.TransformIfThenFrm
            End Get
        End Property

        ''' <summary>The formula editor of a transformation; a new one for each call (it disposes itself).</summary>
        Public ReadOnly Property TransInfo As BRAVATRO.TransformEditFrm
            Get
                Return New BRAVATRO.TransformEditFrm
            End Get
        End Property

        ''' <summary>The list of value label lists (the value label dialog in its list mode); a new one for each call.</summary>
        Public Function GetLabelsListForm() As BRAVATRO.ValueLabelFrm
            Return New BRAVATRO.ValueLabelFrm(GetMainForm())
        End Function

        ''' <summary>The font dialog of the data window, the same one until it is disposed.</summary>
        Public Function GetFontForm() As BRAVATRO.FontFrm
            If _fontForm Is Nothing OrElse _fontForm.IsDisposed Then _fontForm = New BRAVATRO.FontFrm
            Return _fontForm
        End Function

        ''' <summary>The fill dialog of the data window, the same one until it is disposed.</summary>
        Public Function GetFillDataForm() As BRAVATRO.FillDataFrm
            If _fillDataForm Is Nothing OrElse _fillDataForm.IsDisposed Then _fillDataForm = New BRAVATRO.FillDataFrm
            Return _fillDataForm
        End Function

        ''' <summary>The unstack-data window, kept between uses.</summary>
        Public Function GetSpreadUnStackForm() As BRAVATRO.SpreadUnStackDataFrm
            If _spreadUnStackForm Is Nothing OrElse _spreadUnStackForm.IsDisposed Then _spreadUnStackForm = New BRAVATRO.SpreadUnStackDataFrm
            Return _spreadUnStackForm
        End Function

        Public Sub SetSpreadUnStackForm(ByVal Form As BRAVATRO.SpreadUnStackDataFrm)
            _spreadUnStackForm = Form
        End Sub

        ''' <summary>The create-contrast-variables window, kept between uses.</summary>
        Public Function GetCreateContrastForm() As BRAVATRO.SpreadCreateContrastFrm
            If _createContrastForm Is Nothing OrElse _createContrastForm.IsDisposed Then _createContrastForm = New BRAVATRO.SpreadCreateContrastFrm
            Return _createContrastForm
        End Function

        Public Sub SetCreateContrastForm(ByVal Form As BRAVATRO.SpreadCreateContrastFrm)
            _createContrastForm = Form
        End Sub

        ''' <summary>The options dialog, the same one until it is disposed.</summary>
        Public Function GetOptionsForm() As BRAVATRO.OptionsFrm
            If _optionsForm Is Nothing OrElse _optionsForm.IsDisposed Then _optionsForm = New BRAVATRO.OptionsFrm
            Return _optionsForm
        End Function

        Public Sub SetOptionsForm(ByVal Form As BRAVATRO.OptionsFrm)
            _optionsForm = Form
        End Sub

        ''' <summary>Tells the print headers and footers that the page setup lists from custom ones.</summary>
        Public Function HeaderFooterHelper() As Charting.HeaderFooterHelper
            Return New Charting.HeaderFooterHelper
        End Function
    End Class
End Module
End Namespace
