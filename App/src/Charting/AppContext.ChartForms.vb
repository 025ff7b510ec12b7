Namespace Charting
Partial Module AppContext
    Partial Public Class GrdSheetHost
        Private _borderDotFrm As BRAVATRO.BorderDotFrm
        Private _borderDTraceFrm As BRAVATRO.BorderDTraceFrm
        Private _borderHistoFrm As BRAVATRO.BorderHistoFrm
        Private _barsFrm As BRAVATRO.BarsFrm
        Private _fillColorFrm As BRAVATRO.FillColorFrm
        Private _gradientFrm As BRAVATRO.GradientFrm
        Private _borderBoxFrm As BRAVATRO.BorderBoxFrm
        Private _shapeFrm As BRAVATRO.ShapeFrm
        Private _symbolFrm As BRAVATRO.SymbolFrm
        Private _valuesFrm As BRAVATRO.ValuesFrm

        ''' <summary>The BorderDotFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property BorderDotFrm As BRAVATRO.BorderDotFrm
            Get
                If _borderDotFrm Is Nothing OrElse _borderDotFrm.IsDisposed Then _borderDotFrm = New BRAVATRO.BorderDotFrm
                Return _borderDotFrm
            End Get
        End Property

        ''' <summary>The BorderDTraceFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property BorderDTraceFrm As BRAVATRO.BorderDTraceFrm
            Get
                If _borderDTraceFrm Is Nothing OrElse _borderDTraceFrm.IsDisposed Then _borderDTraceFrm = New BRAVATRO.BorderDTraceFrm
                Return _borderDTraceFrm
            End Get
        End Property

        ''' <summary>The BorderHistoFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property BorderHistoFrm As BRAVATRO.BorderHistoFrm
            Get
                If _borderHistoFrm Is Nothing OrElse _borderHistoFrm.IsDisposed Then _borderHistoFrm = New BRAVATRO.BorderHistoFrm
                Return _borderHistoFrm
            End Get
        End Property

        ''' <summary>The BarsFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property BarsFrm As BRAVATRO.BarsFrm
            Get
                If _barsFrm Is Nothing OrElse _barsFrm.IsDisposed Then _barsFrm = New BRAVATRO.BarsFrm
                Return _barsFrm
            End Get
        End Property

        ''' <summary>The FillColorFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property FillColorFrm As BRAVATRO.FillColorFrm
            Get
                If _fillColorFrm Is Nothing OrElse _fillColorFrm.IsDisposed Then _fillColorFrm = New BRAVATRO.FillColorFrm
                Return _fillColorFrm
            End Get
        End Property

        ''' <summary>The GradientFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property GradientFrm As BRAVATRO.GradientFrm
            Get
                If _gradientFrm Is Nothing OrElse _gradientFrm.IsDisposed Then _gradientFrm = New BRAVATRO.GradientFrm
                Return _gradientFrm
            End Get
        End Property

        ''' <summary>The BorderBoxFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property BorderBoxFrm As BRAVATRO.BorderBoxFrm
            Get
                If _borderBoxFrm Is Nothing OrElse _borderBoxFrm.IsDisposed Then _borderBoxFrm = New BRAVATRO.BorderBoxFrm
                Return _borderBoxFrm
            End Get
        End Property

        ''' <summary>The ShapeFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property ShapeFrm As BRAVATRO.ShapeFrm
            Get
                If _shapeFrm Is Nothing OrElse _shapeFrm.IsDisposed Then _shapeFrm = New BRAVATRO.ShapeFrm
                Return _shapeFrm
            End Get
        End Property

        ''' <summary>The SymbolFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property SymbolFrm As BRAVATRO.SymbolFrm
            Get
                If _symbolFrm Is Nothing OrElse _symbolFrm.IsDisposed Then _symbolFrm = New BRAVATRO.SymbolFrm
                Return _symbolFrm
            End Get
        End Property

        ''' <summary>The ValuesFrm dialog; a new one is made when none is open.</summary>
        Public ReadOnly Property ValuesFrm As BRAVATRO.ValuesFrm
            Get
                If _valuesFrm Is Nothing OrElse _valuesFrm.IsDisposed Then _valuesFrm = New BRAVATRO.ValuesFrm
                Return _valuesFrm
            End Get
        End Property

        ''' <summary>The fill color dialog (the same as FillColorFrm).</summary>
        Public Function GetFillColorFrm() As BRAVATRO.FillColorFrm
            Return FillColorFrm
        End Function

        ''' <summary>A new fill color dialog for each call.</summary>
        Public Function CreateFillColorForm() As BRAVATRO.FillColorFrm
            Return New BRAVATRO.FillColorFrm
        End Function

        ''' <summary>A new fill format dialog for each call.</summary>
        Public Function CreateFillFormatForm() As BRAVATRO.FillFormatFrm
            Return New BRAVATRO.FillFormatFrm
        End Function
    End Class
End Module
End Namespace
