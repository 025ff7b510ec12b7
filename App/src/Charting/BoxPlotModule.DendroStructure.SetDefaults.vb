Imports BRAVATRO.Enums

Namespace Charting
Partial Module BoxPlotModule

    Partial Public Structure DendroStructure
        Implements ICloneable

        ''' <summary>
        ''' Resets every field to the dendrogram defaults and resizes all arrays. Calling it again
        ''' discards any earlier settings and array contents.
        ''' </summary>
        Friend Sub SetDefaults()

            Legend.ShowGroups = 1
            Legend.Active = 0
            LegendBP.Active = 0

            ChartHelpers.InitializeAxes(3, Axis)   'default for all XY plots

            ' Index 0 holds the vertical grid line and index 1 the horizontal one, as set further
            ' down; both start inactive.
            ReDim GridLine1(1)
            ReDim GridLine2(1) 'reinitialize because change on number of lines

            Legend.Initialize()
            Labs.SetDefaults()
            PlotData.Initialize()
            Meta.Initialize()

            DendroLimits.Version = 0
            DendroLimits.NumRows = 20
            DendroLimits.Cutoff = 20
            DendroLimits.LinkType = 4

            Dim s As String
            Dim m As Integer = 0

            DendrogramTypes.SetDefault(Dendro)

            ' s keeps this text only until the main title takes it below; s is reassigned for the
            ' legend label later, so the title must be set before that reassignment.
            s = StringTable2.GetText(532393)
            PlotData.Orientation = 1

            NumOrder = 15
            ' ReDim takes the upper bound, so Order has 16 slots, 0 to 15. Each slot starts as its
            ' own index, so display order equals column order.
            ReDim Order(NumOrder)
            Order(0) = 0     'initialize order numbers (do not change value of order(0)=0
            Order(1) = 1
            Order(2) = 2
            Order(3) = 3
            Order(4) = 4
            Order(5) = 5
            Order(6) = 6
            Order(7) = 7
            Order(8) = 8
            Order(9) = 9
            Order(10) = 10
            Order(11) = 11
            Order(12) = 12
            Order(13) = 13
            Order(14) = 14
            Order(15) = 15
            ' ExtraLineAddEnds is sized the same, 1001 entries (0 to 1000), so each extra line has
            ' its add-ends entry at the same index.
            ReDim ExtraLines(1000)            'set number of Lines
            ReDim ExtraLineAddEnds(1000)

            PlotData.DataWidth = 500
            PlotData.DataHeight = 500

            PlotData.BackgroundFrame.DefinePen(_ObjectNumType.One, _LineDirection.Diagonal, 4, Color.Black)
            PlotData.BackgroundFrameAddEnds.DefineAddEnds(0)

            PlotData.BackgroundFill.DefineBrush(Color.White)
            PlotData.InteriorFill.DefineBrush(Color.White)
            PlotData.BackgroundTransparency = 0
            PlotData.InteriorTransparency = 0
            PlotData.ShowBackgroundFill = 1
            ' The background frame pen is defined above but stays hidden while this is 0; setting
            ' it to 1 draws the frame with that pen.
            PlotData.ShowBackgroundFrame = 0
            PlotData.ShowInteriorFill = 1

            ' NumSyms sizes Legend.GroupOrder and Legend.GLab further down, so it must be set
            ' before the legend section.
            NumSyms = ReportSettings.DefaultNumSyms       'one group
            LineRenderer.InitializeSymbolGroups(1, 1, ExtraSymbols) 'initialize symbols (1)

            'Set default margins
            PlotData.Margin(2) = 12      'top
            ' Margin indices run left, right, top, bottom (0 to 3), not in the order they are
            ' assigned here.
            PlotData.Margin(3) = 12      'bottom
            PlotData.Margin(0) = 12      'left
            PlotData.Margin(1) = 30      'right

            'Main Title
            Labs.Title1(2).SetText(1, s) '2=MainTitle
            Labs.Title1(2).ApplyStyle(13)

            'Middle Left Title
            Labs.Title2(2).SetText(0, "")
            Labs.Title2(2).ApplyStyle(2)

            ReportTitleLayout.BuildDefaultTitles(Labs)

            LegendBP.Version = 0
            LegendBP.DisplayAs = 0             '0=Columns as random variables (default)  1=rows as random variables
            LegendBP.LabColorSource = 0  '0=Legend graphs in default colors   1=use label colors
            LegendBP.NumLab = 15
            ' ReDim with NumLab = 15 gives 16 entries, 0 to 15, and the loop below fills every one
            ' of them, including index 0.
            ReDim LegendBP.Lab(LegendBP.NumLab)

            'don't load colors here, Initialize() will assign colors
            For i = 0 To LegendBP.NumLab
                With LegendBP.Lab(i)
                    ' Each entry text ends with its index, so entry 3 reads the base text followed
                    ' by "3".
                    .TxT.SetEntryText(1, StringTable2.GetText(532428) & CStr(i))
                    .Title.SetLabelText(1, StringTable2.GetText(95529))
                    .TxT.ApplyStyle(2)
                    .Title.ApplyStyle(2)
                    .SymbolSize = 100
                    .Width = 100
                    .Show = 1
                    .CustomFont = 0
                    .CustomSize = 0
                    .CustomLength = 0
                    .CustomLayout = 0
                    .CustomTitle = 0
                    .Length = 20
                    .ShowByGroups = 0
                    .LabelOrder = 0
                    .CombiningText = StringTable2.GetText(279486)
                    .ShowSymbols = 0
                    .NewColumn = 0
                    .ShowVertSpace = 0
                    .VerticalSpace = 10
                End With
            Next i


            '----LegendType structure-----------------------------------------------------------
            'Legend global variables
            Legend.ActiveOnlyIfMultiGroups = 1
            Legend.NumColumns = 0            'Default number of columns (computed in main program)
            Legend.EntryDirection = 0        'sort vertically
            Legend.NumEntryOrder = 2
            ' NumEntryOrder = 2 gives three entries, which start as 0, 1, 2, so entries keep their
            ' natural order.
            ReDim Legend.EntryOrder(Legend.NumEntryOrder)
            For i = 0 To Legend.NumEntryOrder
                Legend.EntryOrder(i) = i
            Next i

            Legend.Fill.DefineBrush(Color.White)
            Legend.Frame.DefinePen(_ObjectNumType.One, _LineDirection.Diagonal, 1, Color.Black)
            Legend.FrameAddEnds.DefineAddEnds(0)

            s = StringTable2.GetText(531658)
            Legend.Label.SetLabelText(1, s)
            Legend.Label.ApplyStyle(5)
            Legend.Label2.SetLabelText(0, StringTable2.GetText(24828))
            Legend.Label2.ApplyStyle(5)
            Legend.ShiftH = 0
            Legend.ShiftV = 0
            Legend.Width = 200
            Legend.Height = 200
            Legend.Inside = 0      'display outside
            ' The fill and frame defined above stay hidden until these flags are set to 1.
            Legend.ShowFill = 0          'Hide the fill
            Legend.ShowFrame = 0         'Hide the frame

            'Legend margin should always be the same unless changing font type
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


            Legend.Order = 0           'Lab 1-based
            Legend.Position = 10
            Legend.Inside = 0           'not inside plot
            Legend.Transparency = 0
            Legend.GLabColorSource = 0                    '0=Groups colors
            ' The array has NumSyms + 1 slots, but the loop starts at 1, so GroupOrder(0) stays 0
            ' and group order is 1-based. With NumSyms = 1 the result is {0, 1}.
            Legend.GroupOrder = New Integer(NumSyms) {} 'initialize for default number of sym groups
            For i = 1 To NumSyms
                Legend.GroupOrder(i) = i
            Next i

            'Group Labels (ShowGroups=True)
            Legend.NumGLab = NumSyms  'Number of group labels  (number of symbols=groups in this program)
            ' GLab also has NumSyms + 1 slots. Unlike GroupOrder, the loop below styles index 0 as
            ' well.
            ReDim Legend.GLab(Legend.NumGLab)
            For i = 0 To Legend.NumGLab
                ChartHelpers.ApplyLegendGroupStyle(1, i, Legend.GLab(i))
            Next i
            Legend.GLabUseActualSymSize = 1      '0=use custom (legend) row symbol size   (Group labels)
            Legend.VertSpacingType = 1           '0=actual row height (bad)  1=text distance between groups (good)
            Legend.GLabSymDisplayType = 0         '0=display symbols only   1=symbols and correl coef (bivariate means only)

            'Top labels
            Legend.TLabColorSource = 0        '0=use defaults
            Legend.TLabWidthSource = 0         '0=use label string width (rather than fixed space in middle)

            Legend.NumTLab = 4
            ' NumTLab = 4 gives five top labels, 0 to 4, and all of them are styled.
            ReDim Legend.TLab(Legend.NumTLab)
            For i = 0 To Legend.NumTLab
                ChartHelpers.ApplyLegendGroupStyle(2, i, Legend.TLab(i))
            Next i

            'Bottom Labels
            Legend.VLabColorSource = 0      '0=use defaults
            Legend.VLabWidthSource = 0

            Legend.NumVLab = 1             '0 is variables '1 is lower rows label
            ' NumVLab = 1 gives two bottom labels: index 0 and index 1.
            ReDim Legend.VLab(Legend.NumVLab)
            For i = 0 To Legend.NumVLab
                ChartHelpers.ApplyLegendGroupStyle(3, i, Legend.VLab(i))
            Next i

            'Symbol Label (sym)
            Legend.SLabColorSource = 0            '0=use default color
            Legend.SLabUseActualSymSize = 1
            Legend.SLabDisplayAsSquares = 0       '1 display symbol groups as squares rather than symbols
            Legend.NumSLab = 1                   'symbols are variables
            ' NumSLab = 1 gives two symbol labels, 0 and 1, and both are styled.
            ReDim Legend.SLab(Legend.NumSLab)
            For i = 0 To Legend.NumSLab
                ChartHelpers.ApplyLegendGroupStyle(4, i, Legend.SLab(i))
            Next i
            '-------------------------------------------------------------------------------

            NumLines = 1

            'Lines
            ReDim Line(NumLines)
            For i = 1 To NumLines
                With Line(i)
                    .Initialize(0, 1, 2, 0, 0, 1, 1, Color.Red, "", "", "", "")
                End With
            Next i

            'Grid Lines with title
            With GridLine1(1)
                .Active = _ActivateType.Inactive
                .Txt = ""
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.DefineAddEnds(1)
            End With

            With GridLine2(1)
                .Active = _ActivateType.Inactive
                .Txt = ""
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Horizontal, 1, Color.DarkBlue)
                .LineAddEnds.DefineAddEnds(1)
            End With

            'Vertical grid lines
            With GridLine1(0)
                .Active = _ActivateType.Inactive
                .Txt = ""
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.DefineAddEnds(1)
            End With

            With GridLine2(0)
                .Active = _ActivateType.Inactive
                .Txt = ""
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.DarkRed)
                .LineAddEnds.DefineAddEnds(1)
            End With

            '--------------!!--!!--!!-------------------------------------------
            Meta.iExtend(0) = 0
            Meta.iExtend(1) = 0
            Meta.iExtendActive(0) = _ActiveType.Active     'show new extended variables
            Meta.iExtendActive(1) = _ActiveType.Active     'show new extended variables
            Meta.iExtend(2) = 0
            Meta.iExtend(3) = 0
            Meta.iExtendActive(2) = _ActiveType.Active     'show new extended variables
            Meta.iExtendActive(3) = _ActiveType.Active     'show new extended variables

            'Left scale
            With Axis(0)
                .Active = _ActiveType.Active
                .CrossesAxis = "" 'Show defaults to empty text (scales will be aligned with plot area)
                .TickMajor.DefineTick(_ActiveType.Active, 1, 6, 0, Color.Black)
                .TickMinor.DefineTick(0, 1, 3, 0, Color.Black)
                .Scale = 1         'scale in percent of data Min to data Max
                .LogBaseId = 8    'base 2
                .LogFormat = 0
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.DefineAddEnds(1)
                .Line.Active = _ActiveType.Active
            End With

            'right axis
            With Axis(1)
                .Active = 0
                .CrossesAxis = "" 'default
                .TickMajor.DefineTick(0, 1, 6, 0, Color.Black)
                .TickMinor.DefineTick(0, 1, 3, 0, Color.Black)
                .Scale = 1         'scale in percent of data Min to data Max
                .LogBaseId = 8    'base 2
                .LogFormat = 0
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.DefineAddEnds(1)
                .Line.Active = _ActivateType.Inactive
            End With

            'Top Axis
            With Axis(2)
                .Active = 0
                .CrossesAxis = "" 'Empty means based on Scale
                .TickMajor.DefineTick(0, 1, 6, 0, Color.Black)
                .TickMinor.DefineTick(0, 1, 3, 0, Color.Black)
                .Scale = 0
                .LogBaseId = 8    'base 2
                .LogFormat = 0
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.DefineAddEnds(1)
                .Line.Active = _ActivateType.Inactive
            End With

            'Bottom axis
            With Axis(3)
                .Active = _ActiveType.Active
                .CrossesAxis = "" 'default
                .TickMajor.DefineTick(_ActiveType.Active, 1, 6, 0, Color.Black)
                .TickMinor.DefineTick(0, 1, 3, 0, Color.Black)
                .Scale = 0
                .LogBaseId = 8    'base 2
                .LogFormat = 0
                .Line.DefineLine(_ObjectNumType.One, _LineDirection.Vertical, 1, Color.Black)
                .LineAddEnds.DefineAddEnds(1)
                .Line.Active = _ActiveType.Active
            End With

            DendrogramTypes.InitAxisParms(Me)        'initialize things that won't writeout (axistype.back and .pos)

            'default axis titles
            Axis(0).Label.SetText(1, StringTable2.GetText(339243))
            Axis(0).Label.ApplyStyle(8)
            Axis(0).Label.ApplyStyle(6)

            Axis(1).Label.SetText(0, StringTable2.GetText(339243))
            Axis(1).Label.ApplyStyle(8)
            Axis(1).Label.ApplyStyle(7)

            Axis(2).Label.SetText(0, StringTable2.GetText(531658))
            Axis(2).Label.ApplyStyle(7)
            Axis(2).Label.ApplyStyle(8)

            Axis(3).Label.SetText(1, StringTable2.GetText(531658))
            Axis(3).Label.ApplyStyle(6)
            Axis(3).Label.ApplyStyle(8)

            With Axis(0)
                .Ref.Active = _ActiveType.Active
                .Ref.MajorType = 0       '0=not input 1=number   2=list of numbers
                .Ref.MajorList = ""      'Major unit list
                .Ref.MajorCountIn = 5    'number of major units
                .Ref.MajorUnitIn = 10
                .Ref.MajorUnitType = 1       '0=none 1=auto 2=input
                .Ref.MajorList = ""
                .Ref.MinorType = 0
                .Ref.MinorCountIn = 1
                .Ref.MinorList = ""
                .Ref.ExtendMinorTicks = 1
                .Ref.MinHold = ""
                .Ref.MaxHold = ""
                .Ref.MaxLineStr = ""
                .Ref.MaxRefPtStr = ""
                .Ref.MinLineStr = ""
                .Ref.MinRefPtStr = ""
                .Ref.Label.ResetText(1, "")
                .Ref.Label.ApplyStyle(3)
                .Ref.Label.ApplyStyle(4)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ' With NumRefs = 0 both arrays still hold one slot, index 0, which is set to zero
                ' and to empty text below.
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With

            ' This must follow the finished Axis(0) block, because the right axis copies all
            ' left-axis reference settings and then changes only alignment and visibility.
            Axis(1).Ref = CType(Axis(0).Ref.Clone, ChartStructures.RefStructure)
            Axis(1).Ref.Label.HortAlign(0) = 0
            Axis(1).Ref.Label.HortAlign(1) = 1
            Axis(1).Ref.Active = _ActivateType.Inactive
            Axis(1).Ref.Label.Active = _ActivateType.Inactive

            With Axis(3)
                .Ref.Active = _ActiveType.Active
                .Ref.MajorType = 0       '0=not input 1=number   2=list of numbers
                .Ref.MajorList = ""      'Major unit list
                .Ref.MajorCountIn = 5    'number of major units
                .Ref.MajorUnitIn = 10
                .Ref.MajorUnitType = 1       '0=none 1=auto 2=input
                .Ref.MinorType = 1
                .Ref.MinorCountIn = 1
                .Ref.MinorList = ""
                .Ref.ExtendMinorTicks = 1
                .Ref.MinHold = ""
                .Ref.MaxHold = ""
                .Ref.MaxLineStr = ""
                .Ref.MaxRefPtStr = ""
                .Ref.MinLineStr = ""
                .Ref.MinRefPtStr = ""
                .Ref.Label.ResetText(1, "")
                .Ref.Label.ApplyStyle(4)
                .Ref.Label.ApplyStyle(3)
                .Ref.Format.ResetDefaults(0)
                .Ref.Characters = 8
                .Ref.NumRefs = 0
                ' Same single placeholder slot as on the left axis: NumRefs = 0 still leaves index
                ' 0 in both arrays.
                ReDim .Ref.RefValue(.Ref.NumRefs)
                ReDim .Ref.RefLab(.Ref.NumRefs)
                .Ref.RefValue(0) = 0
                .Ref.RefLab(0) = ""
            End With

            ' As with the right axis, the top axis copies the bottom-axis reference settings, so
            ' the Axis(3) block must run first.
            Axis(2).Ref = CType(Axis(3).Ref.Clone, ChartStructures.RefStructure)
            With Axis(2)
                .Ref.Active = _ActivateType.Inactive
                .Ref.Label.Active = _ActivateType.Inactive
                .Ref.Label.HortAlign(0) = 0
                .Ref.Label.HortAlign(1) = 1
            End With

            'Grid lines to off and x and y
            Axis(0).GridMajor.DefinePen(_ActivateType.Inactive)
            Axis(0).GridMinor.DefinePen(_ActivateType.Inactive)
            Axis(1).GridMajor.DefinePen(_ActivateType.Inactive)
            Axis(1).GridMinor.DefinePen(_ActivateType.Inactive)
            ' Grid lines are on for the top and bottom axes and off for the left and right axes.
            Axis(2).GridMajor.DefinePen(_ActiveType.Active)
            Axis(2).GridMinor.DefinePen(_ActiveType.Active)
            Axis(3).GridMajor.DefinePen(_ActiveType.Active)
            Axis(3).GridMinor.DefinePen(_ActiveType.Active)

        End Sub

    End Structure

End Module
End Namespace
