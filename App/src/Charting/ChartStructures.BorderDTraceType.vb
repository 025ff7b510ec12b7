' Keeps one set of chart border trace settings and moves them between memory and a flat text
' record. SetDefaults fills the stored settings for a vertical or horizontal orientation.
' Serialize joins 27 stored fields with FieldSeparator, and LoadFromString splits a record on that
' separator and reads the fields back in the same order, calling SetDefaults(1) when too few
' arrive. Clone builds a new structure that also carries the working values kept after the Not
' Stored mark, which the text record leaves out.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures
    Partial Public Structure BorderDTraceType
        Implements ICloneable

        'Not Stored

        Friend Function Clone() As Object Implements ICloneable.Clone
            'This procedure clones this object.


            Dim U_BorderDTrace As New BorderDTraceType 'Needed to Clone Object.
            ' The copy takes both the stored settings and the working values, so a clone made
            ' after layout still carries its edges, bounds and counts.
            With U_BorderDTrace
                .Version = Version
                .Active = Active
                ' Frame, add-ends and fill members are assigned from what their own Clone returns,
                ' cast back to their type, rather than by plain assignment; the plot frame,
                ' add-ends and fill further down are handled the same way.
                .DTFrame = DirectCast(DTFrame.Clone, LineGroupsStructure)
                .DTFrameAddEnds = DirectCast(DTFrameAddEnds.Clone, LineAddEndsType)
                .DTFill = DirectCast(DTFill.Clone, FillStructure)
                .DTFillTransparency = DTFillTransparency
                .DTraceType = DTraceType
                .Faces = Faces
                .FillColorSource = FillColorSource
                .LeftOrTop = LeftOrTop
                .LineColorSource = LineColorSource
                .MarginInside = MarginInside
                .MarginOutside = MarginOutside
                .NumCalcs = NumCalcs
                .PcntData = PcntData
                .PlotFrame = DirectCast(PlotFrame.Clone, LineGroupsStructure)
                .PlotFrameAddEnds = DirectCast(PlotFrameAddEnds.Clone, LineAddEndsType)
                .PlotFill = DirectCast(PlotFill.Clone, FillStructure)
                .PlotFillTransparency = PlotFillTransparency
                .PolygonFillType = PolygonFillType
                .Position = Position
                .ShowFrameBaseOnly = ShowFrameBaseOnly
                .ShowDTFrame = ShowDTFrame
                .ShowDTFill = ShowDTFill
                .ShowPlotFrame = ShowPlotFrame
                .ShowPlotFill = ShowPlotFill
                .VertHort = VertHort
                .Width = Width
                'Not Stored
                .N = N
                ' These working values are never written by Serialize or read by LoadFromString;
                ' Clone is the only method here that carries them over.
                .NumGroups = NumGroups
                .Bound1 = Bound1
                .Bound2 = Bound2
                .XMin = XMin
                .XMax = XMax
                .MaxCount = MaxCount
                .MaxCountX = MaxCountX
                .BottomEdge = BottomEdge
                .LeftEdge = LeftEdge
                .RightEdge = RightEdge
                .TopEdge = TopEdge

            End With
            ' Returned as Object to satisfy ICloneable, so callers cast it back to
            ' BorderDTraceType.
            Return U_BorderDTrace
        End Function

        ''' <summary>
        ''' S_VertHort picks the orientation: 1 gives a vertical line direction for both frames, 0 a
        ''' horizontal one. Only the stored settings are reset; LeftOrTop and the working values
        ''' keep whatever they held.
        ''' </summary>
        Friend Sub SetDefaults(ByVal S_VertHort As Integer)
            'This procedure sets all variables for this
            'parameter to their initial (default) value.
            Dim Temp As Integer
            ' A value other than 0 or 1 matches no case and leaves Temp at its initial 0, while
            ' VertHort below still takes the passed value.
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
                ' Both frames get the same initial arguments: one object, the chosen direction, 2
                ' and black; their add-ends start at 0.
                .DTFrame.Initialize(_ObjectNumType.One, _
                                    CType(Temp, _LineDirection), 2, Color.Black)
                .DTFrameAddEnds.Initialize(0)
                .PlotFrame.Initialize(_ObjectNumType.One, _
                                      CType(Temp, _LineDirection), 2, Color.Black)
                .PlotFrameAddEnds.Initialize(0)
                .DTFill.Initialize(Color.Orange)
                .PlotFill.Initialize(Color.White)

                ' The trace fill gets transparency 70 and the plot fill 0. Every Show flag starts
                ' at 1 except ShowFrameBaseOnly, which starts at 0.
                .DTFillTransparency = 70
                .DTraceType = 0
                .FillColorSource = 1
                .LineColorSource = 1
                .PlotFillTransparency = 0
                .PolygonFillType = 1
                .MarginInside = 10
                .MarginOutside = 10
                .NumCalcs = 50
                .PcntData = 30
                .ShowFrameBaseOnly = 0
                .ShowDTFrame = 1
                .ShowDTFill = 1
                .ShowPlotFill = 1
                .ShowPlotFrame = 1
                .Width = 100
            End With
        End Sub

        ''' <summary>
        ''' Fields are read in exactly the order Serialize writes them, so adding, removing or
        ''' moving a field has to be done in both methods, with the 27 threshold kept in step.
        ''' </summary>
        Friend Sub LoadFromString(ByVal S_BorderDTrace As String)
            'This function sets all the parameters for this structure
            '    based on the passed string.  The passed string is generally
            '    the string used to save this parameter to the database (see
            '    Serialize).
            Dim Values() As String = New String(0) {StringTable2.GetText(2624)}
            ' ParseFields splits the record on FieldSeparator and returns how many fields it
            ' found; Values starts as a one-element array holding a string-table entry and is read
            ' afterwards at indexes up to 27.
            Dim NumberOfItems As Integer = LineParser.ParseFields(S_BorderDTrace, _
                                                         ReportSettings.FieldSeparator, Values)
            ' A line of fewer than 27 fields falls back to vertical defaults, whatever VertHort held
            ' before. A full line carries 27 fields.
            If NumberOfItems < 27 Then
                'All is not here, set to default values.
                SetDefaults(1)
            Else
                ' i starts at 0 and is raised before every read, so the first field comes from
                ' Values(1) and the 27th from Values(27); Values(0) is never read.
                Dim i As Integer = 0
                i += 1 : Version = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : Active = CInt(ColorConversion.ToDouble2(Values(i)))
                ' Nested members parse their own text: frames through Parse, add-ends through
                ' Deserialize and fills through Set_Fill, each taking one whole field.
                i += 1 : DTFrame.Parse(Values(i))
                i += 1 : DTFrameAddEnds.Deserialize(Values(i))
                i += 1 : DTFill.Set_Fill(Values(i))
                i += 1 : DTFillTransparency = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : DTraceType = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : Faces = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : FillColorSource = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : LineColorSource = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : MarginInside = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : MarginOutside = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : NumCalcs = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : PcntData = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : PlotFrame.Parse(Values(i))
                i += 1 : PlotFrameAddEnds.Deserialize(Values(i))
                i += 1 : PlotFill.Set_Fill(Values(i))
                i += 1 : PlotFillTransparency = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : PolygonFillType = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : Position = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowFrameBaseOnly = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowDTFrame = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowDTFill = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowPlotFrame = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : ShowPlotFill = CInt(ColorConversion.ToDouble2(Values(i)))
                i += 1 : VertHort = CInt(ColorConversion.ToDouble2(Values(i)))
                ' Width is field 27, the last one Serialize writes; LeftOrTop and the working
                ' values are not touched here.
                i += 1 : Width = CInt(ColorConversion.ToDouble2(Values(i)))
            End If
        End Sub

        ''' <summary>
        ''' Writes the 27 stored fields numbered below, in that order, separated by FieldSeparator;
        ''' each nested member contributes whatever its own Serialize returns as a single field.
        ''' </summary>
        Friend Function Serialize() As String

            Dim S_BorderDTrace As String
            Dim Sep As String = ReportSettings.FieldSeparator
            '        1)Version As Integer
            '        2)Active As Integer
            '        3)DTFrame As LineGroupsStructure
            '        4)DTFrameAddEnds As LineAddEndsType
            '        5)DTFill As FillStructure
            '        6)DTFillTransparency As Integer
            '        7)DTraceType As Integer
            '        8)Faces As Integer
            '        9)FillColorSource as integer
            '        10)LineColorSource As Integer
            '        11)MarginInside As Integer
            '        12)MarginOutside As Integer
            '        13)NumCalcs As Integer
            '        14)PcntData As Integer
            '        15)PlotFrame As LineGroupsStructure
            '        16)PlotFrameAddEnds As LineAddEndsType
            '        17)PlotFill As FillStructure
            '        18)PlotFillTransparency As Integer
            '        19)PolygonFillType As Integer
            '        20)Position As Integer
            '        21)ShowFrameBaseOnly as integer
            '        22)ShowDTFrame As Integer
            '        23)ShowDTFill As Integer
            '        24)ShowPlotFrame As Integer
            '        25)ShowPlotFill As Integer
            '        26)VertHort As Integer
            '        27)Width As Integer
            '
            With Me
                ' Version leads with no separator before it, and every later field is prefixed by
                ' Sep.
                S_BorderDTrace = .Version.ToString
                S_BorderDTrace &= Sep & .Active.ToString
                S_BorderDTrace &= Sep & .DTFrame.Serialize
                S_BorderDTrace &= Sep & .DTFrameAddEnds.Serialize
                S_BorderDTrace &= Sep & .DTFill.Serialize
                S_BorderDTrace &= Sep & .DTFillTransparency.ToString
                S_BorderDTrace &= Sep & .DTraceType.ToString
                S_BorderDTrace &= Sep & .Faces.ToString
                S_BorderDTrace &= Sep & .FillColorSource.ToString
                S_BorderDTrace &= Sep & .LineColorSource.ToString
                S_BorderDTrace &= Sep & .MarginInside.ToString
                S_BorderDTrace &= Sep & .MarginOutside.ToString
                S_BorderDTrace &= Sep & .NumCalcs.ToString
                S_BorderDTrace &= Sep & .PcntData.ToString
                S_BorderDTrace &= Sep & .PlotFrame.Serialize
                S_BorderDTrace &= Sep & .PlotFrameAddEnds.Serialize
                S_BorderDTrace &= Sep & .PlotFill.Serialize
                S_BorderDTrace &= Sep & .PlotFillTransparency.ToString
                S_BorderDTrace &= Sep & .PolygonFillType.ToString
                S_BorderDTrace &= Sep & .Position.ToString
                S_BorderDTrace &= Sep & .ShowFrameBaseOnly.ToString
                S_BorderDTrace &= Sep & .ShowDTFrame.ToString
                S_BorderDTrace &= Sep & .ShowDTFill.ToString
                S_BorderDTrace &= Sep & .ShowPlotFrame.ToString
                S_BorderDTrace &= Sep & .ShowPlotFill.ToString
                S_BorderDTrace &= Sep & .VertHort.ToString
                S_BorderDTrace &= Sep & .Width.ToString
                Return S_BorderDTrace
            End With
        End Function

    End Structure
End Module
End Namespace
