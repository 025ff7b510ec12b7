' Declares the placement field and the working fields of the dot-plot border settings, and gives
' the structure a copy method and a default reset. Clone copies every stored setting and every
' working value into a new structure, with the fill and frame members passing through their own
' Clone. SetDefaults rewrites only the stored settings for a chosen orientation.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures
    <Serializable()> Partial Public Structure BorderDotPlotType
        Implements ICloneable
        ''' <summary>
        ''' LeftOrTop is copied by Clone but not set by SetDefaults, so it keeps its prior value
        ''' after a reset.
        ''' </summary>
        Public LeftOrTop As Integer

        'Not Stored
        Public N As Integer
        Public XMin As Double
        Public XMax As Double
        Public Bound1 As Integer
        Public Bound2 As Integer
        ''' <summary>
        ''' WhoOpenedMe and FrameWidth are working values like the others after the Not Stored mark;
        ''' Clone copies them and SetDefaults leaves them alone.
        ''' </summary>
        Public WhoOpenedMe As Integer
        Public BottomEdge As Integer
        Public LeftEdge As Integer
        Public RightEdge As Integer
        Public TopEdge As Integer
        Public FrameWidth As Integer

        Friend Function Clone() As Object Implements ICloneable.Clone
            'This procedure clones this object.

            Dim U_BorderDotPlot As New BorderDotPlotType

            ' DotFill, Fill, Frame and FrameAddEnds are taken from their own Clone and cast back;
            ' all other fields are assigned directly.
            With U_BorderDotPlot
                .Version = Version
                .Active = Active
                .DotFill = DirectCast(DotFill.Clone, FillStructure)
                .DotColorSource = DotColorSource
                .DotTransparency = DotTransparency
                .DotSize = DotSize
                .DotStyle = DotStyle
                .Fill = DirectCast(Fill.Clone, FillStructure)
                .FillTransparency = FillTransparency
                .Frame = DirectCast(Frame.Clone, LineGroupsStructure)
                .FrameAddEnds = DirectCast(FrameAddEnds.Clone, LineAddEndsType)
                .GroupType = GroupType
                .LeftOrTop = LeftOrTop
                .MarginInside = MarginInside
                .MarginOutside = MarginOutside
                .Position = Position
                .Space = Space
                .ShowFill = ShowFill
                .ShowFrame = ShowFrame
                .VertHort = VertHort
                .Width = Width

                .N = N
                .XMin = XMin
                .XMax = XMax
                .Bound1 = Bound1
                .Bound2 = Bound2
                .WhoOpenedMe = WhoOpenedMe
                .BottomEdge = BottomEdge
                .LeftEdge = LeftEdge
                .RightEdge = RightEdge
                .TopEdge = TopEdge
                .FrameWidth = FrameWidth

            End With
            Return U_BorderDotPlot
        End Function

        Friend Sub SetDefaults(ByVal S_VertHort As Integer)
            'This procedure sets all variables for this
            'parameter to their initial (default) value.
            Dim Temp As Integer
            ' 1 selects a vertical frame direction and 0 a horizontal one; any other value matches
            ' no case and leaves Temp at 0.
            Select Case S_VertHort
                Case 1
                    Temp = _LineDirection.Verticle
                Case 0
                    Temp = _LineDirection.Horizontal
            End Select

            With Me
                .Version = 0
                .Active = 0
                .Position = 1
                .VertHort = S_VertHort
                .DotColorSource = 1
                .DotTransparency = 0
                .DotSize = 4
                .DotStyle = 0
                .GroupType = 0
                ' The dot-plot frame starts as one blue line group with 1 as its third argument,
                ' unlike the trace and histogram frames, which use 2 and black.
                .Frame.Initialize(_ObjectNumType.One, _
                                  CType(Temp, _LineDirection), 1, Color.Blue)
                .FrameAddEnds.Initialize(0)
                .Fill.Initialize(Color.White)
                .DotFill.Initialize(Color.Black)
                .FillTransparency = 0
                .MarginInside = 10
                .MarginOutside = 10
                .ShowFill = 1
                .ShowFrame = 1
                .Space = 5
                .Width = 20
            End With
        End Sub

    End Structure
End Module
End Namespace
