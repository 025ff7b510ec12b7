' Wraps each chart-settings dialog in a modal edit routine that follows one pattern. It snapshots
' the caller's ByRef value with Clone and gives the form its own clone, along with ValueCount and
' any header or label texts. It then shows the form with ShowDialog and either copies the form's
' result back or restores the snapshot, and finally disposes the form. Every form comes from a
' property of AppContext.ChartFormFactory rather than being constructed here. The button-taking
' fill and gradient routines also pass the button to ApplyFillStyle or ApplyGradientStyle after an
' accepted edit, and EditColor reuses EditFill by converting a colour to a solid fill and back.
Namespace Charting
Partial Module ChartHelpers
    ''' <summary>
    ''' Edits a dot-plot border in BorderDotFrm; border is replaced in place, with the dialog's
    ''' result on accept or the pre-edit snapshot otherwise.
    ''' </summary>
    Sub EditBorderDotPlot(ByVal caption As String, ByVal btn As System.Windows.Forms.Button, ByRef border As ChartStructures.BorderDotPlotType, ByVal count As Integer)

        ' Snapshot taken before the form sees anything, so a cancelled edit can put back exactly
        ' what the caller passed.
        Dim original As ChartStructures.BorderDotPlotType = border.Clone
        Dim frm As BRAVATRO.BorderDotFrm = AppContext.ChartFormFactory.BorderDotFrm
        Dim forms As AppContext.GrdSheetHost = AppContext.ChartFormFactory
        ' The border and bar dialogs are DPI-scaled before showing; the fill, gradient, values and
        ' shape dialogs are shown without this call.
        DpiScaler.ScaleForm(forms.BorderDotFrm, False)
        ' The header is a text-table prefix followed by the caller's caption.
        frm.HeaderText = StringTable2.GetText(77529) + caption
        ' The form edits its own clone, so changes made inside the dialog do not reach the
        ' caller's value until the accept branch copies them back.
        frm.BorderDotPlot = border.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        ' The edited copy is kept only when Cancelled is False; any other value puts a clone of
        ' the snapshot back into the caller's reference.
        If frm.Cancelled = False Then
            border = frm.BorderDotPlot.Clone
        Else
            border = original.Clone
        End If
        ' The form is disposed on both outcomes, after its result has been cloned out; reading
        ' frm.BorderDotPlot after this point is not relied on.
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' Same snapshot, edit and restore sequence as EditBorderDotPlot, applied to a BorderDTraceType
    ''' through BorderDTraceFrm.
    ''' </summary>
    Sub EditBorderDTrace(ByVal caption As String, ByVal btn As System.Windows.Forms.Button, ByRef border As ChartStructures.BorderDTraceType, ByVal count As Integer)

        Dim original As ChartStructures.BorderDTraceType = border.Clone
        Dim frm As BRAVATRO.BorderDTraceFrm = AppContext.ChartFormFactory.BorderDTraceFrm
        Dim forms As AppContext.GrdSheetHost = AppContext.ChartFormFactory
        DpiScaler.ScaleForm(forms.BorderDTraceFrm, False)
        frm.HeaderText = StringTable2.GetText(77529) + caption
        frm.BorderDTrace = border.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        If frm.Cancelled = False Then
            border = frm.BorderDTrace.Clone
        Else
            border = original.Clone
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' Same sequence as EditBorderDotPlot, applied to a BorderHistoType through BorderHistoFrm.
    ''' </summary>
    Sub EditBorderHisto(ByVal caption As String, ByVal btn As System.Windows.Forms.Button, ByRef border As ChartStructures.BorderHistoType, ByVal count As Integer)

        Dim original As ChartStructures.BorderHistoType = border.Clone
        Dim frm As BRAVATRO.BorderHistoFrm = AppContext.ChartFormFactory.BorderHistoFrm
        Dim forms As AppContext.GrdSheetHost = AppContext.ChartFormFactory
        DpiScaler.ScaleForm(forms.BorderHistoFrm, False)
        frm.HeaderText = StringTable2.GetText(77529) + caption
        frm.BorderHisto = border.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        If frm.Cancelled = False Then
            border = frm.BorderHisto.Clone
        Else
            border = original.Clone
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' Same sequence as the border editors, but also tells BarsFrm which bar is being edited
    ''' through barNumber.
    ''' </summary>
    Sub EditBars(ByVal barNumber As Integer, ByRef btn As System.Windows.Forms.Button, ByRef bars As ChartStructures.BarType, ByVal caption As String, ByVal count As Integer)

        Dim original As ChartStructures.BarType = bars.Clone
        Dim frm As BRAVATRO.BarsFrm = AppContext.ChartFormFactory.BarsFrm
        Dim forms As AppContext.GrdSheetHost = AppContext.ChartFormFactory
        DpiScaler.ScaleForm(forms.BarsFrm, False)
        frm.HeaderText = StringTable2.GetText(77529) + caption
        ' BarNumber is set before Bars, so the form already knows the bar index when it receives
        ' the bar data.
        frm.BarNumber = barNumber
        frm.Bars = bars.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        If frm.Cancelled = False Then
            bars = frm.Bars.Clone
        Else
            bars = original.Clone
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' Edits a fill in FillColorFrm; unlike the border editors, this does not DPI-scale the form or
    ''' set a header.
    ''' </summary>
    Sub EditFill(ByRef btn As System.Windows.Forms.Button, ByRef fill As ChartStructures.FillStructure, ByVal count As Integer)

        Dim frm As BRAVATRO.FillColorFrm = AppContext.ChartFormFactory.FillColorFrm
        Dim original As ChartStructures.FillStructure = fill.Clone
        frm.Fill = fill.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        If frm.Cancelled = False Then
            fill = frm.Fill.Clone
            ' Only an accepted fill is passed on to ApplyFillStyle with btn, so a cancelled dialog
            ' leaves the button untouched.
            ApplyFillStyle(1, 0, btn, fill)
        Else
            fill = original.Clone
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' EditFill for a single colour: the colour is edited as a solid fill and comes back as that
    ''' fill's colour; on Cancel it stays as passed in.
    ''' </summary>
    Sub EditColor(ByRef btn As System.Windows.Forms.Button, ByRef color As System.Drawing.Color, ByVal count As Integer)

        ' Declared without New and then set through Initialize(color), so the fill starts out
        ' built from the incoming colour alone.
        Dim fill As ChartStructures.FillStructure
        fill.Initialize(color)
        EditFill(btn, fill, count)
        ' The colour is read back on both outcomes; on Cancel, EditFill has restored the clone
        ' made from the incoming colour.
        color = fill.SolidColor

    End Sub
    ''' <summary>
    ''' Gradient counterpart of EditFill: accepted gradients go to ApplyGradientStyle with btn, and
    ''' cancelled ones are restored from the snapshot.
    ''' </summary>
    Sub EditGradient(ByRef btn As System.Windows.Forms.Button, ByRef gradient As ChartStructures.GradientStructure, ByVal count As Integer)

        Dim frm As BRAVATRO.GradientFrm = AppContext.ChartFormFactory.GradientFrm
        Dim original As ChartStructures.GradientStructure = gradient.Clone
        frm.Gradient = gradient.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        If frm.Cancelled = False Then
            gradient = frm.Gradient.Clone
            ApplyGradientStyle(1, 0, btn, gradient)
        Else
            gradient = original.Clone
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' Same as the button overload of EditFill, but it also reports the outcome through cancelled,
    ''' which is written on both branches.
    ''' </summary>
    Sub EditFill(ByRef btn As System.Windows.Forms.Button, ByRef fill As ChartStructures.FillStructure, ByVal count As Integer, ByRef cancelled As Boolean)

        Dim frm As BRAVATRO.FillColorFrm = AppContext.ChartFormFactory.FillColorFrm
        Dim original As ChartStructures.FillStructure = fill.Clone
        frm.Fill = fill.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        If frm.Cancelled = False Then
            fill = frm.Fill.Clone
            ApplyFillStyle(1, 0, btn, fill)
            cancelled = False
        Else
            fill = original.Clone
            cancelled = True
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' Overload with no button: it reports the outcome through cancelled and makes no
    ''' ApplyFillStyle call, so nothing on screen is updated here.
    ''' </summary>
    Sub EditFill(ByRef fill As ChartStructures.FillStructure, ByVal count As Integer, ByRef cancelled As Boolean)

        Dim frm As BRAVATRO.FillColorFrm = AppContext.ChartFormFactory.FillColorFrm
        Dim original As ChartStructures.FillStructure = fill.Clone
        frm.Fill = fill.Clone
        frm.ValueCount = count
        frm.ShowDialog()
        If frm.Cancelled = False Then
            fill = frm.Fill.Clone
            cancelled = False
        Else
            fill = original.Clone
            cancelled = True
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    ''' <summary>
    ''' Edits value groups in ValuesFrm; index is passed to the form as ValueIndex and also chooses
    ''' which set of radio, caption and field-label texts is loaded.
    ''' </summary>
    Sub EditValueGroups(ByVal valueText As String, ByVal titleText As String, ByRef groups As ChartStructures.ValueGroupsStructure, ByVal count As Integer, ByVal index As Integer)

        Dim frm As BRAVATRO.ValuesFrm = AppContext.ChartFormFactory.ValuesFrm
        Dim original As ChartStructures.ValueGroupsStructure = groups.Clone
        frm.ValueText = valueText
        frm.ValueGroups = groups.Clone
        frm.TitleText = titleText
        frm.ValueCount = count
        frm.ValueIndex = index
        ' Only index 1 and 2 load text-table labels; any other index shows the form with whatever
        ' label texts it already has.
        Select Case index
            Case 1
                frm.ConstantRadio.Text = StringTable2.GetText(538172)
                frm.DataRadio.Text = StringTable2.GetText(538253)
                frm.CaptionLabel.Text = StringTable2.GetText(496141)
                frm.FirstValueEdit.Label.Text = StringTable2.GetText(538354)
                frm.SecondValueEdit.Label.Text = StringTable2.GetText(538377)
                frm.ThirdValueEdit.Label.Text = StringTable2.GetText(538420)
            Case 2
                frm.ConstantRadio.Text = StringTable2.GetText(538465)
                frm.DataRadio.Text = StringTable2.GetText(538538)
                frm.CaptionLabel.Text = StringTable2.GetText(64366)
                frm.FirstValueEdit.Label.Text = StringTable2.GetText(538631)
                frm.SecondValueEdit.Label.Text = StringTable2.GetText(538650)
                frm.ThirdValueEdit.Label.Text = StringTable2.GetText(538689)
        End Select
        frm.ShowDialog()
        If frm.Cancelled = False Then
            groups = frm.ValueGroups.Clone
        Else
            groups = original.Clone
        End If
        frm.Dispose()
        frm = Nothing

    End Sub
    Sub EditShape(ByRef btn As System.Windows.Forms.Button, ByRef shape As ChartStructures.ShapeStructure, ByVal title As String, ByVal count As Integer)

        Dim original As ChartStructures.ShapeStructure = shape.Clone
        ' Works through the factory property each time instead of a local variable, so every line
        ' addresses whatever ShapeFrm returns.
        AppContext.ChartFormFactory.ShapeFrm.Text = title
        AppContext.ChartFormFactory.ShapeFrm.Symbol.Shape = shape.Clone
        AppContext.ChartFormFactory.ShapeFrm.ValueCount = count
        ' These symbol settings are applied after the shape has been set, so radius, 100 percent
        ' size and a black fill are forced regardless of the caller's shape.
        With AppContext.ChartFormFactory.ShapeFrm
            .Symbol.Radius = ReportSettings.DefaultRadius
            .Symbol.PcntSize = 100
            ' The Initialized flag is cleared first, and then Initialize(Color.Black) is called on
            ' the symbol fill.
            .Symbol.Fill.Initialized = False
            .Symbol.Fill.Initialize(Color.Black)
        End With
        AppContext.ChartFormFactory.ShapeFrm.ShowDialog()
        If AppContext.ChartFormFactory.ShapeFrm.Cancelled = False Then
            ' Only Symbol.Shape is copied back to the caller; the radius, size and fill set above
            ' stay on the form.
            shape = AppContext.ChartFormFactory.ShapeFrm.Symbol.Shape.Clone
        Else
            shape = original.Clone
        End If
        ' Disposed through the factory property; unlike the other routines, no local reference is
        ' set to Nothing.
        AppContext.ChartFormFactory.ShapeFrm.Dispose()

    End Sub
End Module
End Namespace
