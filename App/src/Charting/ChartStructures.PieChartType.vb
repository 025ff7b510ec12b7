' Holds the settings for a pie chart: axes, grid lines, legend, titles, pie label sets, connecting
' lines, slice formatting, layout sizes and component order. SetDefaults builds a starting
' configuration, and Clone produces a field-by-field copy. SetDefaults must run before the arrays
' are read, because a freshly declared instance has Nothing in every array field. Several
' collections are sized from NumSyms: the legend group order and group labels, the three pie label
' sets and the connecting lines. Because this is a Structure, calling SetDefaults on a copy leaves
' the original unchanged.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures
    Partial Structure PieChartType
        Implements ICloneable
        ''' <summary>
        ''' SetDefaults never assigns this field; Clone carries it across as is.
        ''' </summary>
        Dim Version As Integer
        'Graph Axis Type Structure
        Dim Axis() As AxisParmsType
        'Exact Axis Definer (ExAD)
        Dim Ex As DataLimitsType                   'user specifications for max/min data
        ''' <summary>
        ''' SetDefaults sizes both grid line arrays to two entries. Index 0 is set up as a vertical
        ''' DarkRed line and index 1 as a horizontal DarkBlue line.
        ''' </summary>
        Dim GridLine1() As Line1Type               'Major Grid Lines Specifications
        Dim GridLine2() As Line1Type               'Minor Grid Lines Specifications
        ''' <summary>
        ''' SetDefaults initializes only indices 1 to NumLines, so Line(0) keeps the structure's
        ''' default value.
        ''' </summary>
        Dim Line() As ActiveLineStructure
        'To display labels objects
        Dim Labs As TitlesStructure
        'Variables to set the Legend
        Dim Legend As LegendType                   'Legend type variable structure
        ''' <summary>
        ''' The three label sets are built the same way from NumSyms and differ only in the
        ''' _CustomLabelType they are given.
        ''' </summary>
        Dim LegendLabelsOut As LegendPieLabelType
        Dim LegendLabelsValues As LegendPieLabelType
        Dim LegendLabelsPercents As LegendPieLabelType
        Dim ConnectingLines As ConnectingLinesType
        Dim Meta As MetaType
        'Pie Specific Structures
        Dim NumLines As Integer         'Count of Lines
        ''' <summary>
        ''' Order is dimensioned with NumOrder as its upper bound, so it holds NumOrder + 1 entries.
        ''' </summary>
        Dim NumOrder As Integer         'count of current Order
        ''' <summary>
        ''' Drives the sizing of the legend group arrays, the pie label sets and the connecting
        ''' lines in SetDefaults.
        ''' </summary>
        Dim NumSyms As Integer
        Dim Order() As Integer          'current Order
        Dim PD As PiePlotDataType
        Dim ExtraLines() As ExtraLineStructure
        Dim ExtraLineAddEnds() As LineAddEndsType
        ''' <summary>
        ''' Sized with the literal 100 rather than NumSyms, giving 101 slots that all start as
        ''' Nothing.
        ''' </summary>
        Dim SliceText() As String
        Dim ExtraSymbols As SymbolGroupsStructure
        Dim SliceBorder As LineType
        Dim SliceFill As FillGroupsStructure
        Dim SliceOffset As ValueGroupsStructure
        Dim SliceSize As ValueGroupsStructure

        ''' <summary>
        ''' Rebuilds every array with ReDim, which has no Preserve, so any content already in the
        ''' structure is discarded. Some defaults depend on order: NumSyms is set before the arrays
        ''' sized from it, and Axis(0) and Axis(3) are filled in before Axis(1) and Axis(2) copy
        ''' their reference settings.
        ''' </summary>
        Sub SetDefaults()
            ' The later blocks index Axis(0) through Axis(3), so at least four entries must exist
            ' after this call.
            ChartHelpers.InitializeAxes(3, Axis)
            ' ReDim with an upper bound of 1 gives two slots, 0 and 1; both are configured near
            ' the end of this method.
            ReDim GridLine1(1)
            ReDim GridLine2(1)
            Legend.Initialize()
            LegendLabelsOut.Erase_LegendPieLabelType()
            LegendLabelsValues.Erase_LegendPieLabelType()
            LegendLabelsPercents.Erase_LegendPieLabelType()
            Labs.Erase_TitlesStructure()
            ChartSymbolHelper.Erase_PiePlotDataType(PD)
            Meta.Initialize()
            ' The default limits give both X and Y a range of 0 to 100 with five groups of one
            ' point each. Only the Y integer flag is switched on.
            Ex.Version = 0                          'Special Max/Min Range Structure (All variables Real)
            Ex.NumGroups = 5
            Ex.NumPointsPerGroup = 1
            Ex.Custom = 0
            Ex.XMin = 0
            Ex.XMax = 100
            Ex.XIntsOnly = 0
            Ex.YMin = 0
            Ex.YMax = 100
            Ex.YIntsOnly = 1
            'Order: Chart component order
            NumOrder = 8
            ' ReDim Order(8) gives nine slots. The loop makes them the identity sequence 0, 1, …,
            ' 8.
            ReDim Order(NumOrder)
            Dim I As Integer
            For I = 0 To NumOrder
                Order(I) = I
            Next I
            ' Both arrays get 1001 slots, a fixed size that does not depend on NumLines or
            ' NumSyms.
            ReDim ExtraLines(1000)
            ReDim ExtraLineAddEnds(1000)
            PD.DataWidth = 600
            PD.DataHeight = 500
            PD.StartAngle = 90
            PD.SliceDirection = 0
            PD.ShowSliceBorder = 1
            LineRenderer.Erase_Line(_LineDirection.Horizontal, Color.Black, SliceBorder)
            PD.ShowSliceFill = 1
            SliceFill.Initialize(_ObjectNumType.Group, _ObjectFormatSource.Multiple, Color.LightBlue, 0)
            ValueGroupDefaults.Erase_ValueGroupsStructure(2, 100, 0, 0, SliceOffset)
            ValueGroupDefaults.Erase_ValueGroupsStructure(1, 100, 100, 100, SliceSize)
            PD.BackgroundFrame.Erase_FrameStructure(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
            PD.BackgroundFrameAddEnds.Erase_FrameAddEndsType(0)
            PD.BackgroundFill.Erase_FillStructure(Color.White)
            PD.InteriorFill.Erase_FillStructure(Color.White)
            PD.BackgroundTransparency = 0
            PD.InteriorTransparency = 0
            PD.ShowBackgroundFill = 1
            PD.ShowBackgroundFrame = 0
            PD.ShowInteriorFill = 1
            ExtraSymbols.Initialize(1, _ObjectNumType.One, _ObjectFormatSource.Multiple, 1, Color.Red, 100, 0, 140, 80)
            ' Must be assigned here, before the legend, pie label and connecting line setup below
            ' reads it.
            NumSyms = 100
            ReDim SliceText(100)

            PD.GraphSizeHeight = 7000
            PD.GraphSizeWidth = 10000
            ' All four margin slots, indices 0 to 3, are set, with index 1 slightly larger than
            ' the other three.
            PD.Margin(2) = 12
            PD.Margin(3) = 12
            PD.Margin(0) = 12
            PD.Margin(1) = 15

            With Labs.Title1(2)
                .Erase_LabelText(1, StringTable2.GetText(534224))
                .ResetLayout(2)
            End With
            With Labs.Title2(2)
                .Erase_LabelText(0, "")
                .ResetLayout(2)
            End With

            'Legend Main Structure
            ReportTitleLayout.BuildDefaultTitles(Labs)
            Legend.Active = 0
            Legend.ActiveOnlyIfMultiGroups = 0
            Legend.NumColumns = 0                      '0=auto number
            Legend.EntryDirection = 0                  '0=Rt2Lt, 1=up 2=down
            Legend.NumEntryOrder = 3
            ' NumEntryOrder = 3 gives four slots, and the loop fills them as 0, 1, 2, 3.
            ReDim Legend.EntryOrder(Legend.NumEntryOrder)      'Entry Order on Legend
            For I = 0 To Legend.NumEntryOrder
                Legend.EntryOrder(I) = I
            Next I
            Legend.Fill.Erase_FillStructure(Color.Fuchsia)
            Legend.Frame.Erase_FrameStructure(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Blue)
            Legend.FrameAddEnds.Erase_FrameAddEndsType(0)
            Legend.Label.Erase_TextLineStructure(1, StringTable2.GetText(531665))
            Legend.Label.ResetLayout(5)
            Legend.Label2.Erase_TextLineStructure(0, StringTable2.GetText(24828))
            Legend.Label2.ResetLayout(5)
            Legend.ShiftH = 0
            Legend.ShiftV = 0
            Legend.Width = 200
            Legend.Height = 200
            Legend.Inside = 0
            Legend.ShowFill = 0                    'Show Legend Fill
            Legend.ShowFrame = 0                   'Show Legend Frame 
            Legend.ShowGroups = 1
            Legend.MarginInsideBetweenColumns = 10
            Legend.MarginInsideBetweenSymText = 7
            Legend.MarginInside(3) = 10
            Legend.MarginInside(0) = 10
            Legend.MarginInside(1) = 10
            Legend.MarginInside(2) = 10
            Legend.Margin(3) = 20
            Legend.Margin(0) = 20
            Legend.Margin(1) = 20
            Legend.Margin(2) = 20
            Legend.SpacingAfter = 0
            Legend.SpacingBefore = 5
            Legend.Order = 0             'Legible
            Legend.Position = 10
            Legend.Inside = 0
            Legend.Transparency = 0
            Legend.GLabColorSource = 0   '0 = Color by Groups, 1=Color by Values
            ' GroupOrder gets NumSyms + 1 slots. The loop starts at 1, so with NumSyms = 100 the
            ' entries 1 through 100 map to themselves and slot 0 stays at its zero default.
            ReDim Legend.GroupOrder(NumSyms)    'Group Order for Legend
            For I = 1 To NumSyms               'Start at 1, 0=error
                Legend.GroupOrder(I) = I
            Next I
            Legend.NumGLab = NumSyms
            ' GLab runs from 0 to NumGLab, 101 entries. Unlike GroupOrder, slot 0 is styled too.
            ReDim Legend.GLab(Legend.NumGLab)
            For I = 0 To Legend.NumGLab
                ' The first argument differs for each label family: 1 for GLab, 2 for TLab, 3 for
                ' VLab and 4 for SLab.
                ChartHelpers.ApplyLegendGroupStyle(1, I, Legend.GLab(I))
            Next I
            Legend.GLabUseActualSymSize = 1    'Show Symbols in legend actual size
            Legend.VertSpacingType = 1
            Legend.GLabSymDisplayType = 0 ' show none
            'Text Label
            Legend.TLabColorSource = 0
            Legend.TLabWidthSource = 0
            ' NumTLab = 11 gives twelve entries. Text is assigned to 1 through 11 further down, so
            ' TLab(0) keeps only the styling applied in the loop.
            Legend.NumTLab = 11
            ReDim Legend.TLab(Legend.NumTLab)
            For I = 0 To Legend.NumTLab
                ChartHelpers.ApplyLegendGroupStyle(2, I, Legend.TLab(I))
            Next I
            'Value Labels
            Legend.VLabColorSource = 0  '0 = Color by Groups, 1=Color by Values
            Legend.VLabWidthSource = 0
            Legend.NumVLab = 1   '1 Values
            ReDim Legend.VLab(Legend.NumVLab)
            For I = 0 To Legend.NumVLab
                ChartHelpers.ApplyLegendGroupStyle(3, I, Legend.VLab(I))
            Next I
            'Symbol
            Legend.SLabColorSource = 0  '0 = Color by Groups, 1=Color by Values
            Legend.SLabUseActualSymSize = 1  'Show Symbols in legend actual size
            Legend.SLabDisplayAsSquares = 0
            Legend.NumSLab = 1  '1 Symbols
            ReDim Legend.SLab(Legend.NumSLab)
            For I = 0 To Legend.NumSLab
                ChartHelpers.ApplyLegendGroupStyle(4, I, Legend.SLab(I))
            Next I

            ' These assignments must come after the TLab ReDim, because ReDim without Preserve
            ' would throw away any text set earlier.
            Legend.TLab(1).TxT.Text = StringTable2.GetText(534257)
            Legend.TLab(2).TxT.Text = StringTable2.GetText(534272)
            Legend.TLab(3).TxT.Text = StringTable2.GetText(534283)
            Legend.TLab(4).TxT.Text = StringTable2.GetText(534292)
            Legend.TLab(5).TxT.Text = StringTable2.GetText(534301)
            Legend.TLab(6).TxT.Text = StringTable2.GetText(57072)
            Legend.TLab(7).TxT.Text = StringTable2.GetText(534310)
            Legend.TLab(8).TxT.Text = StringTable2.GetText(10447)
            Legend.TLab(9).TxT.Text = StringTable2.GetText(106658)
            Legend.TLab(10).TxT.Text = StringTable2.GetText(534327)
            Legend.TLab(11).TxT.Text = StringTable2.GetText(534338)

            ' Passing NumSyms keeps each label set the same size as the legend group arrays sized
            ' above.
            LegendLabelsOut.InitializeDefaults(NumSyms, 6, _CustomLabelType.Label) '6 for label name number
            LegendLabelsValues.InitializeDefaults(NumSyms, 6, _CustomLabelType.Value) '6 for value name number
            LegendLabelsPercents.InitializeDefaults(NumSyms, 6, _CustomLabelType.Percent) '6 for percent name number

            ConnectingLines.Active = 1
            ConnectingLines.ShowGroups = 0
            ConnectingLines.NumGLab = NumSyms
            ' GLine runs from 0 to NumGLab, 101 entries, and each gets the same defaults: shown,
            ' no custom format, and start and end shifts of zero.
            ReDim ConnectingLines.GLine(ConnectingLines.NumGLab)
            For I = 0 To ConnectingLines.NumGLab
                ConnectingLines.GLine(I).Show = 1       'Show
                ConnectingLines.GLine(I).CustomFormat = 0 ' set to defaults
                ConnectingLines.GLine(I).LineFormat.InitGroups(_ObjectNumType.One, _ObjectFormatSource.SingleBase, 2, 0, 0, 1, 1, Color.Black)
                ConnectingLines.GLine(I).CustomStart = 0                 'Custum Start False
                ConnectingLines.GLine(I).StartReference = 0                   'XY Start location holder defaults to center
                ConnectingLines.GLine(I).ShiftStartX = 0                   'Default =0 X shift from pie center
                ConnectingLines.GLine(I).ShiftStartY = 0                   'Default =0 Y shift from pie center
                ConnectingLines.GLine(I).CustomEnd = 0                   'Custum End False
                ConnectingLines.GLine(I).EndReference = 0                        'XY end location holder
                ConnectingLines.GLine(I).ShiftEndX = 0                   'Default = 0 X shift from location center
                ConnectingLines.GLine(I).ShiftEndY = 0                   'Default = 0 Y shift from location center
            Next
            NumLines = 1
            ' ReDim Line(1) creates two slots. The loop starts at 1, matching the NumLines count.
            ReDim Line(NumLines)
            For I = 1 To NumLines
                With Line(I)
                    .Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
                End With
            Next I
            'GridLine1
            With GridLine1(1)
                .Active = 0
                .Txt = ""
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Erase_LineAddEndsType(1)
            End With
            With GridLine2(1)
                .Active = 0
                .Txt = ""
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.Erase_LineAddEndsType(1)
            End With
            ' Index 0 of each grid array is the vertical DarkRed counterpart to the horizontal
            ' DarkBlue index 1 set just above.
            With GridLine1(0)
                .Active = 0
                .Txt = ""
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Erase_LineAddEndsType(1)
            End With
            With GridLine2(0)
                .Active = 0
                .Txt = ""
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.Erase_LineAddEndsType(1)
            End With
            'MetaType
            Meta.iExtend(0) = 0      'False
            ' Each of the four slots, 0 to 3, ends with iExtend off and iExtendActive on.
            Meta.iExtend(1) = 0      'False
            Meta.iExtendActive(0) = 1      'True
            Meta.iExtendActive(1) = 1      'True
            Meta.iExtend(2) = 0      'False
            Meta.iExtend(3) = 0      'False
            Meta.iExtendActive(2) = 1      'True
            Meta.iExtendActive(3) = 1      'True
            ' The four axis blocks are identical. Each axis is turned off, and its line's Active
            ' flag is forced to 0 after Erase_LineStructure, so the line stays hidden whatever
            ' that call set.
            With Axis(0)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Erase_TickStructure(0, 1, 6, 0, Color.Black)
                .TickMinor.Erase_TickStructure(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Erase_LineAddEndsType(1)
                .Line.Active = 0
            End With
            With Axis(1)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Erase_TickStructure(0, 1, 6, 0, Color.Black)
                .TickMinor.Erase_TickStructure(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Erase_LineAddEndsType(1)
                .Line.Active = 0
            End With
            With Axis(2)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Erase_TickStructure(0, 1, 6, 0, Color.Black)
                .TickMinor.Erase_TickStructure(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Erase_LineAddEndsType(1)
                .Line.Active = 0
            End With
            With Axis(3)
                .Active = 0
                .CrossesAxis = ""
                .TickMajor.Erase_TickStructure(0, 1, 6, 0, Color.Black)
                .TickMinor.Erase_TickStructure(0, 1, 3, 0, Color.Black)
                .Scale = 1
                .LogBaseId = 8
                .LogFormat = 0
                .Line.Erase_LineStructure(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.Erase_LineAddEndsType(1)
                .Line.Active = 0
            End With
            ' Axes 0 and 1 share one label string, and axes 2 and 3 share another. Each axis gets
            ' its own layout code.
            Axis(0).Label.Erase_LabelText(0, StringTable2.GetText(339243))
            Axis(0).Label.ResetLayout(6)
            Axis(1).Label.Erase_LabelText(0, StringTable2.GetText(339243))
            Axis(1).Label.ResetLayout(7)
            Axis(2).Label.Erase_LabelText(0, StringTable2.GetText(531658))
            Axis(2).Label.ResetLayout(9)
            Axis(3).Label.Erase_LabelText(0, StringTable2.GetText(531658))
            Axis(3).Label.ResetLayout(9)
            'Special Axis Variables
            With Axis(0)
                ' Axis(0).Ref must be complete before the Axis(1) block below, which copies it.
                .Ref.Active = 0                              'No Ref Lines
                .Ref.MajorType = 0                           'Count inputs
                .Ref.MajorCountIn = 5
                .Ref.MajorUnitIn = 10
                .Ref.MajorUnitType = 1
                .Ref.MajorList = ""
                .Ref.MinorType = 0
                .Ref.MinorCountIn = 5
                .Ref.MinorList = ""
                .Ref.ExtendMinorTicks = 1
                .Ref.MinHold = 0
                .Ref.MaxHold = 100
                .Ref.MaxLineStr = ""
                .Ref.MaxRefPtStr = ""
                .Ref.MinLineStr = ""
                .Ref.MinRefPtStr = ""
                .Ref.Label.Erase_TextLineStructure(1, "")
                .Ref.Label.ResetLayout(4)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ' With NumRefs = 0, each ReDim gives a single slot at index 0, which the next two
                ' lines fill explicitly.
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With
            With Axis(1)
                ' Starts from a copy of Axis(0).Ref, then overrides only the alignment and Active
                ' flags. Changing the Axis(0) reference settings therefore changes these too.
                .Ref = Axis(0).Ref.Clone
                .Ref.Label.HortAlign(0) = 0                                                     'HortAlign = center
                .Ref.Label.HortAlign(1) = 0                                                     'VertAlign = center
                .Ref.Active = 0
                .Ref.Label.Active = 0
            End With
            ' Axis(3) is set up before Axis(2) for the same reason Axis(0) comes before Axis(1):
            ' Axis(2) copies this Ref.
            With Axis(3)
                .Ref.Active = 0
                .Ref.MajorType = 0                           'Count inputs
                .Ref.MajorCountIn = 5
                .Ref.MajorUnitIn = 10
                .Ref.MajorUnitType = 1
                .Ref.MinorType = 0
                .Ref.MinorCountIn = 5
                .Ref.MinorList = ""
                .Ref.ExtendMinorTicks = 1
                .Ref.MinHold = 0
                .Ref.MaxHold = 100
                .Ref.MaxLineStr = ""
                .Ref.MaxRefPtStr = ""
                .Ref.MinLineStr = ""
                .Ref.MinRefPtStr = ""
                .Ref.Label.Erase_TextLineStructure(1, "")
                .Ref.Label.ResetLayout(12)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With
            With Axis(2)
                ' Copies Axis(3).Ref and then disables both the reference lines and their label.
                .Ref = Axis(3).Ref.Clone
                .Ref.Active = 0
                .Ref.Label.Active = 0
            End With
            'Turn off Grids Major and Minor
            Axis(0).GridMajor.Erase_FrameStructure(0)
            ' Axes 0 and 1 pass 0 to Erase_FrameStructure and axes 2 and 3 pass 1. The major grids
            ' of all four axes are then forced inactive; the minor grids keep whatever the erase
            ' call set.
            Axis(0).GridMinor.Erase_FrameStructure(0)
            Axis(1).GridMajor.Erase_FrameStructure(0)
            Axis(1).GridMinor.Erase_FrameStructure(0)
            Axis(2).GridMajor.Erase_FrameStructure(1)
            Axis(2).GridMinor.Erase_FrameStructure(1)
            Axis(3).GridMajor.Erase_FrameStructure(1)
            Axis(3).GridMinor.Erase_FrameStructure(1)
            Axis(0).GridMajor.Active = 0
            Axis(1).GridMajor.Active = 0
            Axis(2).GridMajor.Active = 0
            Axis(3).GridMajor.Active = 0
        End Sub

        ''' <summary>
        ''' Returns a boxed copy that callers cast back to PieChartType. Structure fields go through their own
        ''' Clone and arrays are copied, so the copy shares nothing with the original.
        ''' </summary>
        Friend Function Clone() As Object Implements ICloneable.Clone
            ' A new PieChartType starts with zeroed scalars and Nothing arrays. Each If guard
            ' skips a source array that is Nothing, so the copy keeps Nothing in the same place.
            Dim Copy As New PieChartType
            With Copy
                .Version = Version
                If Axis IsNot Nothing Then
                    ' The copy is given the same upper bound, and each element goes through its
                    ' own Clone before the DirectCast back to the element type.
                    ReDim .Axis(Axis.GetUpperBound(0))
                    For I As Integer = 0 To Axis.GetUpperBound(0)
                        .Axis(I) = DirectCast(Axis(I).Clone(), AxisParmsType)
                    Next
                End If
                .Ex = DirectCast(Ex.Clone(), DataLimitsType)
                If GridLine1 IsNot Nothing Then
                    ReDim .GridLine1(GridLine1.GetUpperBound(0))
                    For I As Integer = 0 To GridLine1.GetUpperBound(0)
                        .GridLine1(I) = DirectCast(GridLine1(I).Clone(), Line1Type)
                    Next
                End If
                If GridLine2 IsNot Nothing Then
                    ReDim .GridLine2(GridLine2.GetUpperBound(0))
                    For I As Integer = 0 To GridLine2.GetUpperBound(0)
                        .GridLine2(I) = DirectCast(GridLine2(I).Clone(), Line1Type)
                    Next
                End If
                If Line IsNot Nothing Then
                    ReDim .Line(Line.GetUpperBound(0))
                    For I As Integer = 0 To Line.GetUpperBound(0)
                        .Line(I) = DirectCast(Line(I).Clone(), ActiveLineStructure)
                    Next
                End If
                .Labs = DirectCast(Labs.Clone(), TitlesStructure)
                .Legend = DirectCast(Legend.Clone(), LegendType)
                .LegendLabelsOut = DirectCast(LegendLabelsOut.Clone(), LegendPieLabelType)
                .LegendLabelsValues = DirectCast(LegendLabelsValues.Clone(), LegendPieLabelType)
                .LegendLabelsPercents = DirectCast(LegendLabelsPercents.Clone(), LegendPieLabelType)
                .ConnectingLines = DirectCast(ConnectingLines.Clone(), ConnectingLinesType)
                .Meta = DirectCast(Meta.Clone(), MetaType)
                .NumLines = NumLines
                .NumOrder = NumOrder
                .NumSyms = NumSyms
                ' Order and SliceText use Array.Clone, which gives the copy its own array;
                ' Integers and immutable Strings need nothing more.
                If Order IsNot Nothing Then .Order = DirectCast(Order.Clone(), Integer())
                .PD = DirectCast(PD.Clone(), PiePlotDataType)
                ' Array.Clone places each ExtraLineStructure value into a new array without
                ' calling the element's own Clone, unlike the structure arrays handled above.
                If ExtraLines IsNot Nothing Then .ExtraLines = DirectCast(ExtraLines.Clone(), ExtraLineStructure())
                If ExtraLineAddEnds IsNot Nothing Then
                    ReDim .ExtraLineAddEnds(ExtraLineAddEnds.GetUpperBound(0))
                    For I As Integer = 0 To ExtraLineAddEnds.GetUpperBound(0)
                        .ExtraLineAddEnds(I) = DirectCast(ExtraLineAddEnds(I).Clone(), LineAddEndsType)
                    Next
                End If
                If SliceText IsNot Nothing Then .SliceText = DirectCast(SliceText.Clone(), String())
                .ExtraSymbols = DirectCast(ExtraSymbols.Clone(), SymbolGroupsStructure)
                .SliceBorder = DirectCast(SliceBorder.Clone(), LineType)
                .SliceFill = DirectCast(SliceFill.Clone(), FillGroupsStructure)
                .SliceOffset = DirectCast(SliceOffset.Clone(), ValueGroupsStructure)
                .SliceSize = DirectCast(SliceSize.Clone(), ValueGroupsStructure)
                ' These scalar fields are not declared in this block but belong to the structure,
                ' and they are copied by plain assignment.
                .NumItems = NumItems
                .NumSymRefs = NumSymRefs
                .Xfactor = Xfactor
                .Yfactor = Yfactor
            End With
            Return Copy
        End Function
    End Structure

End Module
End Namespace
