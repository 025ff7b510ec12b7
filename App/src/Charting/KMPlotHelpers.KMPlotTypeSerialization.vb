' Converts the plot settings held in this structure to and from one string whose fields are joined
' by the report parameter delimiter. Serialize appends scalar counts, axes, grid lines, titles,
' legend, metadata, order entries, plot dimensions, per-line settings, two plot-line groups,
' symbols and reference lines in a fixed sequence. Deserialize splits that string and steps a
' running index through the same sequence. NumOrder and NumLines are read early and decide how
' many order and line fields follow, so the two methods must change together.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module KMPlotHelpers
    Partial Friend Structure KMPlotType : Implements ICloneable

        '7/12/05 added to facilitate plots reflecting requested order
        'issue raise when a subject of second step function group was tied at the diagnosis (event) time from the first group

        'NOTE: Line 2 is the "Line" parm family in the DS.
        'Line 1: NumOrder +1; Line 2: NumLines; Line 3: NumGroupLines

        'NOTE: these symbols are used only for 1. walk-around censor symbol side issue
        'and 2. for a special case of numorder of one when the data symbols are
        'plotted on top of the censor symbols

        'to save user preferences for base line plot.

        '7/11/05
        ''' <summary>
        ''' Fields must be read in the exact order Serialize writes them. Counts read early decide
        ''' how many later fields are consumed, so one wrong count shifts every field after it.
        ''' </summary>
        Friend Sub Deserialize(ByVal PVS As String)

            Dim Parsed() As String

            ' Parsed starts as a one-element array holding a string-table text; ParseFields then
            ' fills it from PVS and its return value is the field count.
            Parsed = New String() {StringTable2.GetText(2624)}
            Dim NParsed As Integer
            NParsed = LineParser.ParseFields(PVS, ReportSettings.ParmDelimiter, Parsed)
            ' Ten or fewer fields are treated as an unusable string, and the defaults are applied
            ' instead of parsing.
            If NParsed <= 10 Then
                InitializeDefaults()

            Else

                Dim I, J As Integer

                I = 0

                ' Axes, grid lines, legend, titles, dimensions and metadata are reset first so
                ' that nothing from earlier settings survives into the parsed result.
                ChartHelpers.InitializeAxes(3, Axis)
                ReDim GridLine1(1)
                ReDim GridLine2(1)

                With Me
                    .Legend.Initialize()
                    .Labs.Clear()
                    ResetPlotDimensions(.PD)
                    .Meta.Initialize()

                    I += 1
                    ' Version is stored but the reads below do not branch on it.
                    .Version = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    I = I + 1
                    .NumItems = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    I = I + 1
                    .NumLines = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    I = I + 1
                    .NumOrder = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    I = I + 1
                    .NumGroupLines = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    I = I + 1
                    .NumSymRefs = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    ' Axes are stored in the order 2, 3, 0, 1, which Serialize follows.
                    I = I + 1
                    .Axis(2).ParseFromString(Parsed(I))

                    I = I + 1
                    .Axis(3).ParseFromString(Parsed(I))

                    I = I + 1
                    .Axis(0).ParseFromString(Parsed(I))

                    I = I + 1
                    .Axis(1).ParseFromString(Parsed(I))

                    I = I + 1
                    .GridLine1(0).Parse(Parsed(I))

                    I = I + 1
                    .GridLine1(1).Parse(Parsed(I))

                    I = I + 1
                    .GridLine2(0).Parse(Parsed(I))

                    I = I + 1
                    .GridLine2(1).Parse(Parsed(I))

                    I = I + 1
                    .Labs.ParseFourTitles(Parsed(I))

                    I = I + 1
                    .Legend.Initialize(3, Parsed(I), 17)

                    I = I + 1
                    .LegendLineSymSource = CType(CInt(ColorConversion.ToDouble2(Parsed(I))), LegendSymbolSource)

                    I = I + 1
                    .Meta.Parse(Parsed(I))

                    ' Order runs from 0 to NumOrder, so NumOrder + 1 fields are consumed; with
                    ' NumOrder = 2, three fields are read.
                    ReDim .Order(.NumOrder)
                    For J = 0 To .NumOrder
                        I = I + 1
                        .Order(J) = CInt(ColorConversion.ToDouble2(Parsed(I)))
                    Next J

                    ' The sub-order is rebuilt from Order at once, before any later field is
                    ' parsed.
                    .ComputeSubOrder()

                    I = I + 1
                    .PD.ParseSettings(Parsed(I))

                    ' Line is used from index 1; index 0 is allocated but not filled, and NumLines
                    ' = 0 reads no fields.
                    ReDim .Line(.NumLines)
                    For J = 1 To .NumLines
                        I = I + 1
                        .Line(J).ParseFromString(Parsed(I))
                    Next J

                    I = I + 1
                    .ExtraSymbols.Deserialize(Parsed(I))

                    I = I + 1
                    .Ex.Parse(Parsed(I))

                    ' Only PlotLines(1) and PlotLines(2) are filled, each taking four fields, so
                    ' this block consumes eight.
                    ReDim .PlotLines(2)

                    For J = 1 To 2
                        With .PlotLines(J)
                            I = I + 1
                            .PlotLine.Parse(Parsed(I))
                            I = I + 1
                            .PlotLineShade.ParseText(Parsed(I))
                            I = I + 1
                            .CLLine.Parse(Parsed(I))
                            I = I + 1
                            .CLShade.ParseText(Parsed(I))
                        End With
                    Next J

                    I = I + 1
                    .CensorTick.ParseTickmark(Parsed(I))

                    I = I + 1
                    .CensorSymbols.Deserialize(Parsed(I))

                    I = I + 1
                    .DataSymbols.Deserialize(Parsed(I))

                    I = I + 1
                    .CensorSymShift = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    I = I + 1
                    .DataSymShift = CInt(ColorConversion.ToDouble2(Parsed(I)))

                    I = I + 1
                    .XRefValsLine.Parse(Parsed(I))
                    I = I + 1
                    .YRefValsLine.Parse(Parsed(I))

                    I = I + 1
                    .XRefValsLabs.ParseSettings(Parsed(I))
                    I = I + 1
                    .YRefValsLabs.ParseSettings(Parsed(I))

                    I = I + 1
                    .RefLineSingle.Parse(Parsed(I))

                End With

            End If

        End Sub

        Friend Function Serialize() As String

            Dim Delim As String
            Dim S As String
            Dim DS As String
            Dim I, J As Integer

            Delim = ReportSettings.ParmDelimiter

            With Me

                ' Version goes first with no leading delimiter; Deserialize reads it as the first
                ' field it uses.
                DS = .Version.ToString
                S = DS & Delim & .NumItems.ToString & Delim & .NumLines.ToString & Delim & .NumOrder.ToString & Delim & .NumGroupLines.ToString & Delim & .NumSymRefs.ToString & Delim & .Axis(2).Serialize & Delim & .Axis(3).Serialize & Delim & _
                     .Axis(0).Serialize & Delim & .Axis(1).Serialize & Delim & _
                    .GridLine1(0).Serialize & Delim & .GridLine1(1).Serialize & Delim & _
                    .GridLine2(0).Serialize & Delim & .GridLine2(1).Serialize & Delim & _
                    .Labs.Serialize & Delim & .Legend.Serialize & Delim & CInt(.LegendLineSymSource).ToString & Delim & .Meta.Serialize

                ' The displayed sub-order is written back into Order at the positions held in
                ' SubOrderIndexes before Order is emitted, so this call changes Order. For
                ' example, SubOrderIndexes(0) = 3 and SubOrder(0) = 1 set Order(3) to 1.
                For J = 0 To .NumOrderDisplayed
                    .Order(.SubOrderIndexes(J)) = .SubOrder(J)
                Next J

                ' Exactly NumOrder + 1 entries are written, matching the loop in Deserialize.
                For J = 0 To .NumOrder
                    S = S & Delim & .Order(J).ToString
                Next J

                ' From here on each piece is followed by a delimiter, so the next piece starts
                ' without one. RefLineSingle, written last, has no delimiter after it.
                S = S & Delim & .PD.Serialize & Delim

                ' When NumLines is zero no line fields are written, and Deserialize reads none
                ' either.
                For I = 1 To .NumLines
                    S = S & .Line(I).Serialize & Delim
                Next I

                S = S & .ExtraSymbols.Serialize & Delim & .Ex.Serialize & Delim
                For J = 1 To 2
                    With .PlotLines(J)
                        S = S & .PlotLine.Serialize & Delim & .PlotLineShade.Serialize & _
                        Delim & .CLLine.Serialize & Delim & .CLShade.Serialize & Delim
                    End With
                Next J
                ' This tail follows the exact read order in Deserialize: tickmark, censor symbols,
                ' data symbols, the two shifts, the X and Y reference lines, their label settings,
                ' then the single reference line.
                S = S & .CensorTick.SerializeTickmark & Delim & _
                .CensorSymbols.Serialize & Delim & .DataSymbols.Serialize & Delim & _
                .CensorSymShift.ToString & Delim & .DataSymShift.ToString & Delim & _
                .XRefValsLine.Serialize & Delim & .YRefValsLine.Serialize & Delim & _
                .XRefValsLabs.ToSettingsString & Delim & .YRefValsLabs.ToSettingsString & Delim & .RefLineSingle.Serialize

            End With

            Return S

        End Function

    End Structure

End Module
End Namespace
