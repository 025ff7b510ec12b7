' Prepares one QC chart for a panel: it appends a note to the panel's notes box, reserves a new
' metafile name, fills the input parameters and, if asked, lets the user edit the chart definition
' in a modal dialog before handing everything to CreateQCPlot. The definition string lives in
' COLS(RowNum).Data(0). The dialog may rewrite that string before plotting reads it, so an
' accepted edit applies to this plot and stays in the caller's column data. QCPlotType bundles the
' per-chart axis, grid, line, symbol, label and metafile settings.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module AxisLayoutModule

    ''' <summary>
    ''' Every argument is ByRef, so the caller sees the incremented MetaFileCnt, the grown
    ''' MetaFileName array and any definition string the dialog rewrote. Item selects the column
    ''' whose first value decides interactive editing, and RowNum selects the column that holds the
    ''' definition string. When PlotNum is zero or negative the note is still written, but no
    ''' metafile is reserved and nothing is plotted.
    ''' </summary>
    Friend Sub EditQCPlot(ByRef PlotType As QCPlotKind,
                          ByRef PlotNum As Integer,
                          ByRef SPLIN As QCPlotLineDataType(),
                          ByRef AxisDefs As ChartStructures.LabelSubstitutesType,
                          ByRef RowNum As Integer,
                          ByRef Item As Integer,
                          ByRef MetaFileCnt As Integer,
                          ByRef MetaFileName() As String,
                          ByRef NumStages As Integer,
                          ByRef StageString As String,
                          ByRef COLS As PlotData.VariableInfo(),
                          ByRef PF As BRAVATRO.PanelFrm,
                          Optional ByRef SingleValFlag As Integer = 0)

        Dim QCPF As BRAVATRO.QCPlotFrm 'Form for QC Charts

        Dim tmpString As String
        ' The note text is built from two string-table entries placed around the axis title.
        tmpString = StringTable2.GetText(535043) &
                    AxisDefs.T &
                    StringTable2.GetText(358477)
        Dim sp As ChartStructures.SpInParmsType

        ' The substitution ignores case, so the fragment is replaced however it is cased in the
        ' assembled text, title included.
        tmpString = FormatHelpers.ReplaceIgnoreCase(tmpString, StringTable2.GetText(535095), StringTable2.GetText(131526))
        RichTextHelper.AppendNote(PF.RichTextBox_Notes, tmpString)

        'Dimension the MetaFileName
        If PlotNum > 0 Then

            sp.Labels = AxisDefs.Clone
            ' Metafile slots are 1-based: with MetaFileCnt at 2 the count becomes 3, and the array
            ' is regrown to upper bound 3 keeping entries 1 and 2. Slot 3 then gets the new name.
            MetaFileCnt = MetaFileCnt + 1
            ReDim Preserve MetaFileName(MetaFileCnt)

            MetaFileName(MetaFileCnt) = FileHelpers.MakeMetaFileName(StringTable2.GetText(536434), StringTable2.GetText(531842))
            sp.MetaFileName = MetaFileName(MetaFileCnt)
            ' A non-zero first value in column Item turns on the edit dialog below, unless
            ' defaults are being reset.
            sp.EditInteractive = COLS(Item).Data(0)
            sp.Formtype = BRAVATRO.Enums._FormType.QCPlotFrm
            sp.GraphicsInitType = 2

            'Bring up the form for QC Charts
            If sp.EditInteractive <> 0 And Not ReportSettings.ResetDefaults Then
                ' The plot kind is set on the factory's form before its inputs are loaded. The
                ' dialog is given clones of sp and SPLIN, and the only value read back afterwards
                ' is the definition string.
                AppContext.ChartFormFactory.GetQCPlotFrm().LineData.PlotType = PlotType
                QCPF = AppContext.ChartFormFactory.GetQCPlotFrm()
                QCPF.InFm.SPL = sp.Clone
                QCPF.InFm.InString = COLS(RowNum).Data(0)
                QCPF.InFm.LineData = SPLIN.Clone
                QCPF.InFm.NumStages = NumStages
                QCPF.InFm.StageString = StageString
                QCPF.InFm.SingleValFlag = SingleValFlag
                AppContext.ChartFormFactory.GetQCPlotFrm().ShowDialog()
                ' The edited string is copied back only when the dialog was not cancelled; after a
                ' cancel, plotting uses the original definition.
                If AppContext.ChartFormFactory.GetQCPlotFrm().Cancelled = False Then
                    COLS(RowNum).Data(0) = QCPF.InFm.InString
                End If
                ' The form is disposed right after its result is read, and nothing below touches
                ' it again.
                AppContext.ChartFormFactory.GetQCPlotFrm().Dispose()
            End If

            'Do all the plotting
            CreateQCPlot(PlotType,
                         sp,
                         SPLIN,
                         COLS(RowNum).Data(0),
                         NumStages,
                         StageString,
                         SingleValFlag)

        End If

    End Sub

    <Serializable()>
    Partial Friend Structure QCPlotType
        Implements System.ICloneable
        ''' <summary>
        ''' This is a value type with array fields, so a plain assignment copies the array
        ''' references rather than the arrays. That is why it implements ICloneable for copying.
        ''' </summary>
        Public Version As Integer
        Public Axis() As ChartStructures.AxisParmsType           'Axis Parms
        Public Ex As ChartStructures.DataLimitsType               'Data Bounds
        Public GridLine1() As ChartStructures.Line1Type          'Primary Grid Line
        Public GridLine2() As ChartStructures.Line1Type          'Secondary Grid Line
        Public GridLineStage() As ChartStructures.Line1Type      'Stages Grid Lines
        Public Line() As ChartStructures.ActiveLineStructure
        Public Labs As ChartStructures.TitlesStructure            'labels
        Public Legend As ChartStructures.LegendType               'Structure for legends
        Public Meta As ChartStructures.MetaType                   'Storage for meta file structure
        Public MF As Imaging.Metafile             'Storage for the meta file
        Public MFName As String                   'Storage for meta file name
        Public NumItems As Integer                       'How many data items on plot
        Public NumLines As Integer                       'Number of lines used for connecting section means
        Public NumOrder As Integer
        Public NumSyms As Integer                        'Number of overplotting symbols
        Public NumSymRefs As Integer                     'Keeps count of symbols being used
        Public Order() As Integer
        Public SubOrderIndexes() As Integer              'This will hold the SUBORDER defined by j and k index values
        Public SubOrder() As Integer
        Public PD As QCPlotDataType
        Public NumExtraLines As Integer
        Public ExtraLines() As ChartStructures.ExtraLineStructure
        Public ExtraLineAddEnds() As ChartStructures.LineAddEndsType
        Public ExtraSymbols As ChartStructures.SymbolGroupsStructure
        'Some new fields specifically for QC Charts
        Public NumPlotLines As Integer
        Public PlotLines() As ChartStructures.LinePlotLineType
        Public InControlSymbol As ChartStructures.SymbolStructure
        Public OutofControlSymbol As ChartStructures.SymbolStructure
        Public RawDataSymbol As ChartStructures.SymbolStructure
        Public ShowMeanSymbols As _YesNo
        Public ShowRawDataSymbols As _YesNo
        Public DataLabel As ChartStructures.TextLineStructure
        Public DataLabelPosition As LabelPosition
        Public DataPointLabel As ChartStructures.TextLineStructure
        Public DataPointLabelPosition As LabelPosition
        Public ShowLabelOutsideLimits As _YesNo
        Public ShowLabelRuns As _YesNo
        Public LineValLabs As ChartStructures.RefValsStructure

        Public PlotType As QCPlotKind
        Public DataType As DataKind
        Public MaxDataIndex As Integer
        Public NumOrderDisplayed As Integer
        Public SmallDataSyms As Boolean
        Public DataBounds As ChartStructures.DataLimitsType
        Public YNumFormat As _NumFormatCategory
        Public XNumFormat As _NumFormatCategory
        Public ActiveLines() As Integer
        Public XDisplayIndexes As Boolean
    End Structure

End Module
End Namespace
