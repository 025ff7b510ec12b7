Namespace Charting
Partial Module ChartStructures


#Region "Common Dialog Structures"


   Partial Public Structure BorderDotPlotType
      Implements ICloneable

      Dim Version As Integer
      Dim Active As Integer
      Dim DotFill As FillStructure
      Dim DotColorSource As Integer
      Dim DotTransparency As Integer
      Dim DotSize As Integer
      Dim DotStyle As Integer
      Dim Fill As FillStructure
      Dim FillTransparency As Integer
      Dim Frame As LineGroupsStructure
      Dim FrameAddEnds As LineAddEndsType
      Dim GroupType As Integer
      Dim MarginInside As Integer
      Dim MarginOutside As Integer
      Dim Position As Integer
      Dim Space As Integer
      Dim ShowFill As Integer
      Dim ShowFrame As Integer
      Dim VertHort As Integer
      Dim Width As Integer

#Region "Methods"

      ''' <summary>
      ''' Fields are read in a fixed order starting at E(1), and E(0) is never read. The order must
      ''' match Serialize. It also differs from the declaration order: DotColorSource comes before
      ''' DotFill, and ShowFill and ShowFrame come before Space.
      ''' </summary>
      Friend Sub Parse(ByVal S As String)

         Dim E() As String = {""}

         Dim Ec As Integer = LineParser.ParseFields(S, ReportSettings.GVDelimiter, E)
         ' Text with fewer than 20 fields parses nothing and falls back to SetDefaults(1).
         If Ec < 20 Then SetDefaults(1) : Exit Sub

         Dim NVer As Integer = 0

         ' CInt rounds a fractional value to the nearest even integer, so 2.5 gives 2 and 3.5
         ' gives 4.
         NVer += 1 : Version = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Active = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : DotColorSource = CInt(ColorConversion.ToDouble2(E(NVer)))
         ' DotFill, Fill, Frame and FrameAddEnds each take one whole field and read it with their
         ' own parse routine.
         NVer += 1 : DotFill.ParseText(E(NVer))
         NVer += 1 : DotTransparency = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : DotSize = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : DotStyle = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Fill.ParseText(E(NVer))
         NVer += 1 : FillTransparency = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Frame.Parse(E(NVer))
         NVer += 1 : FrameAddEnds.Deserialize(E(NVer))
         NVer += 1 : GroupType = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : MarginInside = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : MarginOutside = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Position = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : ShowFill = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : ShowFrame = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Space = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : VertHort = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Width = CInt(ColorConversion.ToDouble2(E(NVer)))

      End Sub

      ''' <summary>
      ''' Writes 20 fields joined by GVDelimiter, in exactly the order Parse reads them. Adding or
      ''' moving a field here needs the same change in Parse.
      ''' </summary>
      Friend Function Serialize() As String

         Dim D As String = ReportSettings.GVDelimiter

         Dim S As String
         S = Version.ToString & D & Active.ToString
         S = S & D & DotColorSource.ToString
         S = S & D & DotFill.Serialize
         S = S & D & DotTransparency.ToString
         S = S & D & DotSize.ToString
         S = S & D & DotStyle.ToString
         S = S & D & Fill.Serialize
         S = S & D & FillTransparency.ToString
         S = S & D & Frame.Serialize
         S = S & D & FrameAddEnds.Serialize
         S = S & D & GroupType.ToString
         S = S & D & MarginInside.ToString
         S = S & D & MarginOutside.ToString
         S = S & D & Position.ToString
         S = S & D & ShowFill.ToString
         S = S & D & ShowFrame.ToString
         S = S & D & Space.ToString
         S = S & D & VertHort.ToString
         S = S & D & Width.ToString

         Return S

      End Function

#End Region

   End Structure


   ''' <summary>
   ''' Assigning this structure copies only the array references, so both copies would share
   ''' GroupName, iGroup, Count and the other arrays. Clone gives the copy arrays of its own.
   ''' </summary>
   <Serializable()> _
  Public Structure MosaicDataType
      Implements ICloneable
      Dim Version As Integer
      Dim LegendFactorNo As Integer  'Factor number for legend
      Dim NumFactors As Integer  'Number of grouping variables, to get NumGroups
      Dim NumGroups As Integer  'Number of unique groups. (, and by). 'This is total number of categories in all factors.
      Dim NumGrp1s As Integer  'Number of categories for Factor1 in the row direction.
      Dim NumGrp2s As Integer  'Number of categories for Factor2
      Dim NumGrp3s As Integer  'Number of categories for Factor3 in column direction
      Dim NumGrp4s As Integer  'Number of categories for Factor4 in column direction
      Dim NumRows As Integer  'Number of rows
      Dim GroupName() As String   'Names of the groups (0..NumGroups_1). Each category of each factor Factor1 category1, Factor 2 literacy category2
      Dim Grp1Name() As String   'Names of the Group1s (0..NumGrp1s_1). Category name of factor 1
      Dim Grp2Name() As String   'Names of the Group2s (0..NumGrp2s_1). Category name of factor 2
      Dim Grp3Name() As String   'Names of the Group3s (0..NumGrp3s_1)
      Dim Grp4Name() As String   'Names of the Group4s (0..NumGrp4s_1)
      Dim iGrp1() As Integer  ' ilist to use for finding the label. for any row the value in iGrp1 tells you which index in Grp1Name() holds the information for it.
      Dim iGrp2() As Integer   ' ilist to use for finding the label. NEW one, Cells of a treemap
      Dim iGrp3() As Integer   ' ilist to use for finding the label. NEW one, Cells of a treemap
      Dim iGrp4() As Integer   ' ilist to use for finding the label. NEW one, Cells of a treemap
      Dim iGroup(,,,) As Integer   ' ilist to use for finding the label. NEW one, Cells of a treemap
      Dim Count(,,,) As Double     ' sum for each cell that we want to make a rectangle for

#Region "Cloning Functions"

      ''' <summary>
      ''' Array.Clone copies elements one level deep. That is a full copy here because the elements
      ''' are strings and numbers. A Nothing array stays Nothing in the copy.
      ''' </summary>
      Friend Function Clone() As Object Implements System.ICloneable.Clone

         Dim C As MosaicDataType
         With C
            .Version = Version
            .LegendFactorNo = LegendFactorNo
            .NumFactors = NumFactors
            .NumGroups = NumGroups
            .NumGrp1s = NumGrp1s
            .NumGrp2s = NumGrp2s
            .NumGrp3s = NumGrp3s
            .NumGrp4s = NumGrp4s
            .NumRows = NumRows
            If Not GroupName Is Nothing Then .GroupName = CType(GroupName.Clone, String())
            If Not Grp1Name Is Nothing Then .Grp1Name = CType(Grp1Name.Clone, String())
            If Not Grp2Name Is Nothing Then .Grp2Name = CType(Grp2Name.Clone, String())
            If Not Grp3Name Is Nothing Then .Grp3Name = CType(Grp3Name.Clone, String())
            If Not Grp4Name Is Nothing Then .Grp4Name = CType(Grp4Name.Clone, String())
            If Not iGrp1 Is Nothing Then .iGrp1 = CType(iGrp1.Clone, Integer())
            If Not iGrp2 Is Nothing Then .iGrp2 = CType(iGrp2.Clone, Integer())
            If Not iGrp3 Is Nothing Then .iGrp3 = CType(iGrp3.Clone, Integer())
            If Not iGrp4 Is Nothing Then .iGrp4 = CType(iGrp4.Clone, Integer())
            If Not iGroup Is Nothing Then .iGroup = CType(iGroup.Clone, Integer(,,,))
            If Not Count Is Nothing Then .Count = CType(Count.Clone, Double(,,,))
         End With
         Return C

      End Function

#End Region

   End Structure

   'Box and Whisker plot data structure
   <Serializable()> _
  Public Structure BoxDataType
      Implements ICloneable
      Dim Version As Integer
      Dim NumGroups As Integer  'Number of unique groups. (, and by). 'This is total number of categories in everything
      Dim NumGrp1s As Integer  'Number of categories for Factor1 in the row direction.
      Dim NumGrp2s As Integer  'Number of categories for Factor2 in column direction
      Dim NumRows As Integer  'Number of rows
      Dim GroupName() As String   'Names of the groups (0..NumGroups_1). Each category of each factor Factor1 category1, Factor 2 literacy category2
      Dim Grp1Name() As String   'Names of the Group1s (0..NumGrp1s_1). Category name of factor 1
      Dim Grp2Name() As String   'Names of the Group2s (0..NumGrp2s_1). Category name of factor 2
      Dim iGrp1() As Integer  ' ilist to use for finding the label. for any row the value in iGrp1 tells you which index in Grp1Name() holds the information for it.
      Dim iGrp2() As Integer   ' ilist to use for finding the label. NEW one, Cells of a treemap
      Dim iGroup(,) As Integer   ' ilist to use for finding the label. NEW one, Cells of a treemap
      Dim Sum(,) As Double     ' sum for each cell that we want to make a rectangle for
      Dim NegSum(,) As Double  ' sum for negative part of each cell that we want to make a rectangle for
      Dim NumParetoBars As Integer

#Region "Cloning Functions"

      ''' <summary>
      ''' Follows the same copying rule as MosaicDataType.Clone: each array that is not Nothing gets
      ''' its own copy, and Nothing stays Nothing.
      ''' </summary>
      Friend Function Clone() As Object Implements System.ICloneable.Clone

         Dim C As BoxDataType
         With C
            .Version = Version
            .NumGroups = NumGroups
            .NumGrp1s = NumGrp1s
            .NumGrp2s = NumGrp2s
            .NumRows = NumRows
            If Not GroupName Is Nothing Then .GroupName = CType(GroupName.Clone, String())
            If Not Grp1Name Is Nothing Then .Grp1Name = CType(Grp1Name.Clone, String())
            If Not Grp2Name Is Nothing Then .Grp2Name = CType(Grp2Name.Clone, String())
            If Not iGrp1 Is Nothing Then .iGrp1 = CType(iGrp1.Clone, Integer())
            If Not iGrp2 Is Nothing Then .iGrp2 = CType(iGrp2.Clone, Integer())
            If Not iGroup Is Nothing Then .iGroup = CType(iGroup.Clone, Integer(,))
            If Not Sum Is Nothing Then .Sum = CType(Sum.Clone, Double(,))
            If Not NegSum Is Nothing Then .NegSum = CType(NegSum.Clone, Double(,))
            .NumParetoBars = NumParetoBars
         End With
         Return C

      End Function

#End Region

  End Structure

   <Serializable()> _
   Public Structure BrushType
      Implements ICloneable

      Dim Version As Integer
      Dim Brush As Integer
      Dim Color As Integer  'argb. backcompatibility
      Dim ColorX As Drawing.Color
      Dim Pattern As Integer

#Region "Methods"

      ''' <summary>
      ''' Text with fewer than 5 fields resets to black with Brush and Pattern at 0. Otherwise
      ''' fields 1 to 5 are read in order. Color and ColorX come from separate fields, so they can
      ''' hold different colors.
      ''' </summary>
      Friend Sub Parse(ByVal S As String)

         Dim E() As String = {""}

         Dim Ec As Integer = LineParser.ParseFields(S, ReportSettings.BrushDelimiter, E)
         If Ec < 5 Then
            Version = 0
            Brush = 0
            Color = Drawing.Color.Black.ToArgb
            ' Both the default and the parsed ColorX come from FromArgb, so both are unnamed
            ' colors. Color.Equals treats an unnamed color as different from the named
            ' Drawing.Color.Black even when the ARGB value is the same.
            ColorX = Drawing.Color.FromArgb(Drawing.Color.Black.ToArgb)
            Pattern = 0
            Exit Sub
         End If

         Dim NVer As Integer = 0

         NVer += 1 : Version = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Brush = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : Color = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : ColorX = Drawing.Color.FromArgb(CInt(ColorConversion.ToDouble2(E(NVer))))
         NVer += 1 : Pattern = CInt(ColorConversion.ToDouble2(E(NVer)))

      End Sub

      ''' <summary>
      ''' The five fields joined with BrushDelimiter in the order Parse reads them.
      ''' </summary>
      Friend Function GetValues() As String
         Dim D As String = ReportSettings.BrushDelimiter
         Return Version.ToString & D & Brush.ToString & D & Color.ToString & D & ColorX.ToArgb.ToString & D & Pattern.ToString
      End Function


#End Region


       ''' <summary>
       ''' Returns a boxed copy that callers cast back to BrushType. Structure fields go through their own
       ''' Clone and arrays are copied, so the copy shares nothing with the original.
       ''' </summary>
       Friend Function Clone() As Object Implements ICloneable.Clone
           Dim Copy As New BrushType
           With Copy
               .Version = Version
               .Brush = Brush
               .Color = Color
               .ColorX = ColorX
               .Pattern = Pattern
           End With
           Return Copy
       End Function
   End Structure

   <Serializable()> _
   Public Structure ConnectingLinesType
      Implements ICloneable

      Dim Version As Integer
      Dim Active As Integer
      Dim GLine() As ConnectingLineGroupType
      Dim ShowGroups As Integer
      Dim NumGLab As Integer
      Dim NumGroups As Integer

#Region "Methods"

      ''' <summary>
      ''' The text holds five header fields, then 11 fields for each of the NumGLab + 1 line groups.
      ''' With NumGLab = 2 that is 5 + 3 * 11 = 38 fields. Only the five header fields are checked
      ''' against Ec.
      ''' </summary>
      Friend Sub Parse(ByVal S As String)

         Dim E() As String = {""}

         Dim Ec As Integer = LineParser.ParseFields(S, ReportSettings.LinesDelimiter, E)

         If Ec < 5 Then   'defaults

            Version = 0
            Active = 0
            ' NumGLab is an upper bound, not a count: ReDim GLine(100) makes 101 groups, indices 0
            ' to 100.
            NumGLab = 100
            ReDim GLine(NumGLab)
            Dim I As Integer
            For I = 0 To NumGLab
               With GLine(I)
                  .Show = 1
                  .CustomFormat = 1
                  .LineFormat.Parse(Chr(4))
                  .CustomStart = 0
                  .StartReference = 0
                  .ShiftStartX = 0
                  .ShiftStartY = 0
                  .CustomEnd = 0
                  .EndReference = 0
                  .ShiftEndX = 0
                  .ShiftEndY = 0
               End With
            Next
            ShowGroups = 1
            NumGroups = 1

         Else

            Dim NVer As Integer
            Dim I As Integer
            NVer = 0
            NVer += 1 : Version = CInt(ColorConversion.ToDouble2(E(NVer)))
            NVer += 1 : Active = CInt(ColorConversion.ToDouble2(E(NVer)))
            NVer += 1 : ShowGroups = CInt(ColorConversion.ToDouble2(E(NVer)))
            NVer += 1 : NumGLab = CInt(ColorConversion.ToDouble2(E(NVer)))
            NVer += 1 : NumGroups = CInt(ColorConversion.ToDouble2(E(NVer)))
            ReDim GLine(NumGLab)
            For I = 0 To NumGLab
               With GLine(I)
                  NVer += 1 : .Show = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .CustomFormat = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .LineFormat.Parse(E(NVer))
                  NVer += 1 : .CustomStart = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .StartReference = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .ShiftStartX = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .ShiftStartY = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .CustomEnd = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .EndReference = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .ShiftEndX = CInt(ColorConversion.ToDouble2(E(NVer)))
                  NVer += 1 : .ShiftEndY = CInt(ColorConversion.ToDouble2(E(NVer)))
               End With
            Next

         End If

      End Sub

      ''' <summary>
      ''' GLine must hold at least NumGLab + 1 entries, because the loop runs to NumGLab whatever
      ''' the array's length. The field order matches Parse: the header first, then 11 fields per
      ''' group.
      ''' </summary>
      Friend Function Serialize() As String

         Dim D As String = ReportSettings.LinesDelimiter

         Dim S As String
         S = Version.ToString & D & Active.ToString
         S = S & D & ShowGroups.ToString
         S = S & D & NumGLab.ToString
         S = S & D & NumGroups.ToString

         Dim I As Integer
         For I = 0 To NumGLab
            With GLine(I)
               S = S & D & .Show.ToString
               S = S & D & .CustomFormat.ToString
               S = S & D & .LineFormat.Serialize
               S = S & D & .CustomStart.ToString
               S = S & D & .StartReference.ToString
               S = S & D & .ShiftStartX.ToString
               S = S & D & .ShiftStartY.ToString
               S = S & D & .CustomEnd.ToString
               S = S & D & .EndReference.ToString
               S = S & D & .ShiftEndX.ToString
               S = S & D & .ShiftEndY.ToString
            End With
         Next

         Return S

      End Function

#End Region

#Region "Cloning Functions"

      ''' <summary>
      ''' A Nothing GLine stays Nothing in the copy. The new array is sized from GLine's own upper
      ''' bound, not from NumGLab, so the two can differ in the copy just as they can in the source.
      ''' </summary>
      Friend Function Clone() As Object Implements System.ICloneable.Clone

         Dim C As ConnectingLinesType
         With C

            .Version = Version
            .Active = Active

            Dim UB As Integer
            Dim L As Integer
            If Not GLine Is Nothing Then
               UB = GLine.GetUpperBound(0)
               ReDim .GLine(UB)
               For L = 0 To UB
                  .GLine(L) = CType(GLine(L).Clone, ConnectingLineGroupType)
               Next L
            End If

            .ShowGroups = ShowGroups
            .NumGLab = NumGLab
            .NumGroups = NumGroups

         End With
         Return C

      End Function

#End Region

   End Structure

   '=========================================================================
   <Serializable()> _
   Public Structure ConnectingLineGroupType
      Implements ICloneable

      Dim Show As Integer
      Dim CustomFormat As Integer
      Dim LineFormat As LineGroupsStructure
      Dim CustomStart As Integer
      Dim StartReference As Integer
      Dim ShiftStartX As Integer
      Dim ShiftStartY As Integer
      Dim CustomEnd As Integer
      Dim EndReference As Integer
      Dim ShiftEndX As Integer
      Dim ShiftEndY As Integer

#Region "Cloning Functions"

      Friend Function Clone() As Object Implements System.ICloneable.Clone

         Dim C As ConnectingLineGroupType
         With C

            .Show = Show
            .CustomFormat = CustomFormat
            ' LineFormat is copied through its own Clone. Every other field is an Integer and is
            ' copied by value.
            .LineFormat = CType(LineFormat.Clone, LineGroupsStructure)
            .CustomStart = CustomStart
            .StartReference = StartReference
            .ShiftStartX = ShiftStartX
            .ShiftStartY = ShiftStartY
            .CustomEnd = CustomEnd
            .EndReference = EndReference
            .ShiftEndX = ShiftEndX
            .ShiftEndY = ShiftEndY

         End With
         Return C

      End Function

#End Region

   End Structure
   '=========================================================================

   Public Structure PointBuffer
      Dim PointCount As Integer
      Dim Values() As Single

      ''' <summary>
      ''' Values holds X and Y interleaved, and PointCount counts coordinates, not points. N = 3
      ''' gives PointCount 6 and Values X1, Y1, X2, Y2, X3, Y3. Arguments past the Nth pair are
      ''' ignored.
      ''' </summary>
      Friend Sub SetValues(ByVal N As Integer, ByVal X1 As Single, ByVal Y1 As Single, ByVal X2 As Single, ByVal Y2 As Single, _
                           ByVal X3 As Single, ByVal Y3 As Single, ByVal X4 As Single, ByVal Y4 As Single, _
                           ByVal X5 As Single, ByVal Y5 As Single, ByVal X6 As Single, ByVal Y6 As Single, _
                           ByVal X7 As Single, ByVal Y7 As Single, ByVal X8 As Single, ByVal Y8 As Single)
         PointCount = N + N
         ' An N outside 0 to 8 matches no case. Values then keeps its previous array while
         ' PointCount still becomes 2N.
         Select Case N
            Case 0
               ' ReDim Values(0) makes a one-element array, so Values.Length is 1 while PointCount
               ' is 0.
               ReDim Values(PointCount)
            Case 1
               Values = New Single() {X1, Y1}
            Case 2
               Values = New Single() {X1, Y1, X2, Y2}
            Case 3
               Values = New Single() {X1, Y1, X2, Y2, X3, Y3}
            Case 4
               Values = New Single() {X1, Y1, X2, Y2, X3, Y3, X4, Y4}
            Case 5
               Values = New Single() {X1, Y1, X2, Y2, X3, Y3, X4, Y4, X5, Y5}
            Case 6
               Values = New Single() {X1, Y1, X2, Y2, X3, Y3, X4, Y4, X5, Y5, X6, Y6}
            Case 7
               Values = New Single() {X1, Y1, X2, Y2, X3, Y3, X4, Y4, X5, Y5, X6, Y6, X7, Y7}
            Case 8
               Values = New Single() {X1, Y1, X2, Y2, X3, Y3, X4, Y4, X5, Y5, X6, Y6, X7, Y7, X8, Y8}
         End Select
      End Sub
   End Structure
#End Region

End Module
End Namespace
