' Holds the histogram border settings together with values worked out while drawing, and converts
' the stored part to and from a 25-field text record. SetDefaults resets the stored settings for
' one orientation, and Serialize joins them with FieldSeparator2. LoadFromString splits a record
' on the same separator and reads the fields back in the same order, calling SetDefaults(1) when
' 20 or fewer fields arrive. Clone copies both the stored settings and the working values, taking
' the nested frame, add-ends and fill members from their own Clone.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures
    ''' <summary>
    ''' Fields from Version to Width are the stored settings, all written by Serialize except
    ''' LeftOrTop; those after the Not Stored mark exist only in memory and only Clone carries them.
    ''' </summary>
    <Serializable()> Public Structure BorderHistoType
        Implements ICloneable
        Public Version As Integer
        Public Active As Integer
        Public Faces As Integer
        Public FillColorSource As Integer
        Public LineColorSource As Integer
        Public HistoType As Integer
        Public HistoFrame As LineGroupsStructure
        Public HistoFrameAddEnds As LineAddEndsType
        Public HistoFill As FillStructure
        Public HistoFillTransparency As Integer
        Public LeftOrTop As Integer
        Public MarginInside As Integer
        Public MarginOutside As Integer
        ''' <summary>
        ''' NumBars is kept as text rather than a number, and it is written and read back unchanged,
        ''' with no numeric conversion on load.
        ''' </summary>
        Public NumBars As String
        Public PlotFrame As LineGroupsStructure
        Public PlotFrameAddEnds As LineAddEndsType
        Public PlotFill As FillStructure
        Public PlotFillTransparency As Integer
        Public Position As Integer
        Public ShowFrameBaseOnly As Integer
        Public ShowHistoFrame As Integer
        Public ShowHistoFill As Integer
        Public ShowPlotFrame As Integer
        Public ShowPlotFill As Integer
        Public VertHort As Integer
        Public Width As Integer

        'Not Stored 
        Public N As Integer
        Public NumGroups As Integer
        Public NumGroupsActive As Integer
        Public Bound1 As Integer
        Public Bound2 As Integer
        Public XMin As Double
        Public XMax As Double
        ''' <summary>
        ''' NumBinsStr, NumBins and BinWidth are working values beside the stored NumBars; they are
        ''' never written to the record, and only Clone carries them.
        ''' </summary>
        Public NumBinsStr As String
        Public NumBins As Integer
        Public BinWidth As Double
        Public MaxCount As Integer
        Public MaxCountX As Double

        Public BottomEdge As Integer
        Public LeftEdge As Integer
        Public RightEdge As Integer
        Public TopEdge As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            'This procedure clones this object.

            Dim U_BorderHisto As New BorderHistoType

            ' All stored fields and working values are copied, so a clone keeps its computed bin
            ' counts, bounds and edges.
            With U_BorderHisto
                .Version = Version
                .Active = Active
                .Faces = Faces
                .FillColorSource = FillColorSource
                .LineColorSource = LineColorSource
                .HistoType = HistoType
                .HistoFrame = DirectCast(HistoFrame.Clone, LineGroupsStructure)
                .HistoFrameAddEnds = DirectCast(HistoFrameAddEnds.Clone, LineAddEndsType)
                .HistoFill = DirectCast(HistoFill.Clone, FillStructure)
                .HistoFillTransparency = HistoFillTransparency
                .LeftOrTop = LeftOrTop
                .MarginInside = MarginInside
                .MarginOutside = MarginOutside
                .NumBars = NumBars
                .PlotFrame = DirectCast(PlotFrame.Clone, LineGroupsStructure)
                .PlotFrameAddEnds = DirectCast(PlotFrameAddEnds.Clone, LineAddEndsType)
                .PlotFill = DirectCast(PlotFill.Clone, FillStructure)
                .PlotFillTransparency = PlotFillTransparency
                .Position = Position
                .ShowFrameBaseOnly = ShowFrameBaseOnly
                .ShowHistoFrame = ShowHistoFrame
                .ShowHistoFill = ShowHistoFill
                .ShowPlotFrame = ShowPlotFrame
                .ShowPlotFill = ShowPlotFill
                .VertHort = VertHort
                .Width = Width

                'Not Stored 
                .N = N
                .NumGroups = NumGroups
                .NumGroupsActive = NumGroupsActive
                .Bound1 = Bound1
                .Bound2 = Bound2
                .XMin = XMin
                .XMax = XMax
                .NumBinsStr = NumBinsStr
                .NumBins = NumBins
                .BinWidth = BinWidth
                .MaxCount = MaxCount
                .MaxCountX = MaxCountX
                .BottomEdge = BottomEdge
                .LeftEdge = LeftEdge
                .RightEdge = RightEdge
                .TopEdge = TopEdge
            End With
            Return U_BorderHisto
        End Function

        ''' <summary>
        ''' Resets only the stored settings; LeftOrTop and the working values keep their prior
        ''' contents. 1 gives vertical frames and 0 horizontal ones, and any other value leaves Temp
        ''' at 0 while VertHort still takes the passed value.
        ''' </summary>
        Friend Sub SetDefaults(ByVal S_VertHort As Integer)
            'This procedure sets all variables for this
            'parameter to their initial (default) value.
            Dim Temp As Integer
            Select Case S_VertHort
                Case 1
                    Temp = _LineDirection.Verticle
                Case 0
                    Temp = _LineDirection.Horizontal
            End Select

            With Me
                .Version = 0
                .Position = 1
                .Active = 0
                .VertHort = S_VertHort
                .Faces = 1
                .FillColorSource = 1
                .LineColorSource = 1
                ' The histogram and plot frames share the same initial arguments, the chosen
                ' direction, 2 and black. The histogram fill starts light salmon at transparency
                ' 70 and the plot fill white at 0.
                .HistoFrame.Initialize(_ObjectNumType.One, _
                                    CType(Temp, _LineDirection), 2, Color.Black)
                .HistoFrameAddEnds.Initialize(0)
                .PlotFrame.Initialize(_ObjectNumType.One, _
                                    CType(Temp, _LineDirection), 2, Color.Black)
                .PlotFrameAddEnds.Initialize(0)
                .HistoFill.Initialize(Color.LightSalmon)
                .PlotFill.Initialize(Color.White)

                .HistoFillTransparency = 70
                .HistoType = 0
                .PlotFillTransparency = 0
                .MarginInside = 10
                .MarginOutside = 10
                ' The default bar setting is text taken from the string table, in keeping with
                ' NumBars being stored as a string.
                .NumBars = StringTable2.GetText(28059)
                .ShowFrameBaseOnly = 0
                .ShowHistoFill = 1
                .ShowHistoFrame = 1
                .ShowPlotFill = 1
                .ShowPlotFrame = 1
                .Width = 100
            End With
        End Sub

        ''' <summary>
        ''' The record has to be split on FieldSeparator2, the separator Serialize uses here; the
        ''' trace settings use FieldSeparator instead, so the two record formats are not
        ''' interchangeable.
        ''' </summary>
        Friend Sub LoadFromString(ByVal S_BorderHisto As String)
            'This function sets all the parameters for this structure
            '    based on the passed string.  The passed string is generally
            '    the string used to save this parameter to the database (see
            '    Serialize).
            Dim Values() As String = New String(0) {StringTable2.GetText(2624)}
            Dim NumberOfItems As Integer = LineParser.ParseFields(S_BorderHisto, _
                                                             ReportSettings.FieldSeparator2, Values)
            ' A record of 20 or fewer fields is treated as incomplete and replaced by vertical
            ' defaults; a full record from Serialize has 25.
            If NumberOfItems <= 20 Then
                'All is not here, set to default values.
                SetDefaults(1)
            Else
                ' i is raised before each read, so field 1 comes from Values(1) and Width, field
                ' 25, from Values(25); Values(0) is not read.
                Dim i As Integer = 0
                i += 1 : Version = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : Active = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : Faces = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : FillColorSource = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : LineColorSource = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : HistoFrame.Parse(Values(i))
                i += 1 : HistoFrameAddEnds.Deserialize(Values(i))
                i += 1 : HistoFill.Set_Fill(Values(i))
                i += 1 : HistoFillTransparency = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : HistoType = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : MarginInside = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : MarginOutside = CInt(ColorConversion.ToDouble2(Values(i)))
                ' NumBars takes the raw field text, so whatever string was written comes back as
                ' it was, including one that is not a number.
                i += 1 : NumBars = Values(i)
                i += 1 : PlotFrame.Parse(Values(i))
                i += 1 : PlotFrameAddEnds.Deserialize(Values(i))
                i += 1 : PlotFill.Set_Fill(Values(i))
                i += 1 : PlotFillTransparency = CInt(ColorConversion.ToDouble2(Values(i)))
                ' Position is field 18, and the reads after it follow the order of Serialize down
                ' to Width.
                i += 1 : Position = _
                     CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowFrameBaseOnly = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowHistoFrame = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowHistoFill = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowPlotFrame = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowPlotFill = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : VertHort = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : Width = CInt(ColorConversion.ToDouble2(Values(i)))
            End If
        End Sub


        ''' <summary>
        ''' Builds the record in the numbered order below, with FieldSeparator2 between fields.
        ''' LoadFromString depends on this exact order and count, so a new field has to go at the
        ''' same index in both methods.
        ''' </summary>
        Friend Function Serialize() As String

            Dim Sep As String = ReportSettings.FieldSeparator2
            '
            '        1)Version As Integer
            '        2)Active As Integer
            '        3)Faces As Integer
            '        4)FillColorSource As Integer
            '        5)LineColorSource As Integer
            '        6)HistoFrame As LineGroupsStructure
            '        7)HistoFrameAddEnds As LineAddEndsType
            '        8)HistoFill As FillStructure
            '        9)HistoFillTransparency As Integer
            '        10)HistoType As Integer
            '        11)MarginInside As Integer
            '        12)MarginOutside As Integer
            '        13)NumBars As String
            '        14)PlotFrame As LineGroupsStructure
            '        15)PlotFrameAddEnds As LineAddEndsType
            '        16)PlotFill As FillStructure
            '        17)PlotFillTransparency As Integer
            '        18)Position As Integer
            '        19)ShowFrameBaseOnly as integer
            '        20)ShowHistoFrame As Integer
            '        21)ShowHistoFill As Integer
            '        22)ShowPlotFrame As Integer
            '        23)ShowPlotFill As Integer
            '        24)VertHort As Integer
            '        25)Width As Integer
            '
            With Me
                ' Version is written first with no leading separator, and each later field is
                ' prefixed by Sep.
                Dim S_BorderHisto As String = .Version.ToString
                S_BorderHisto &= Sep & .Active.ToString
                S_BorderHisto &= Sep & .Faces.ToString
                S_BorderHisto &= Sep & .FillColorSource.ToString
                S_BorderHisto &= Sep & .LineColorSource.ToString
                S_BorderHisto &= Sep & .HistoFrame.Serialize
                S_BorderHisto &= Sep & .HistoFrameAddEnds.Serialize
                S_BorderHisto &= Sep & .HistoFill.Serialize
                S_BorderHisto &= Sep & .HistoFillTransparency.ToString
                S_BorderHisto &= Sep & .HistoType.ToString
                S_BorderHisto &= Sep & .MarginInside.ToString
                S_BorderHisto &= Sep & .MarginOutside.ToString
                ' NumBars is appended as it stands, with no ToString or formatting, since it is
                ' already text.
                S_BorderHisto &= Sep & .NumBars
                S_BorderHisto &= Sep & .PlotFrame.Serialize
                S_BorderHisto &= Sep & .PlotFrameAddEnds.Serialize
                S_BorderHisto &= Sep & .PlotFill.Serialize
                S_BorderHisto &= Sep & .PlotFillTransparency.ToString
                S_BorderHisto &= Sep & .Position.ToString
                S_BorderHisto &= Sep & .ShowFrameBaseOnly.ToString
                S_BorderHisto &= Sep & .ShowHistoFrame.ToString
                S_BorderHisto &= Sep & .ShowHistoFill.ToString
                S_BorderHisto &= Sep & .ShowPlotFrame.ToString
                S_BorderHisto &= Sep & .ShowPlotFill.ToString
                S_BorderHisto &= Sep & .VertHort.ToString
                ' Width closes the record as field 25; the working values and LeftOrTop are never
                ' written.
                S_BorderHisto &= Sep & .Width.ToString
                Return S_BorderHisto
            End With
        End Function

    End Structure
End Module
End Namespace
