' Builds the filtered drawing order for a plot and holds two deep-copyable plot records, one of
' which round-trips through a delimited text form. ComputeSubOrder walks the codes in Order, keeps
' those the current display flags call for, and records each kept code with its position in Order.
' KMPlotInType and KMPlotDataType implement ICloneable so copies share no arrays or nested records
' with the original. KMPlotDataType.ParseSettings must read fields in exactly the order Serialize
' writes them, so a field added to or moved in one must be changed in the other.
Option Strict Off
Option Explicit On
Namespace Charting
Partial Module KMPlotHelpers
    Partial Friend Structure KMPlotType : Implements ICloneable

        ''' <summary>
        ''' Fills SubOrder with the kept codes from Order(0..NumOrder) and SubOrderIndexes with
        ''' their positions in Order. NumOrderDisplayed is left as the upper bound, not the count.
        ''' For example, with Order = {18, 13, 26}, HasMainLineFill False and HasLegend True, the
        ''' result is SubOrder = {18, 26}, SubOrderIndexes = {0, 2} and NumOrderDisplayed = 1.
        ''' </summary>
        Friend Sub ComputeSubOrder()

            Dim i, j As Integer
            Dim Include As Boolean
            ' j is the last filled slot, so -1 means nothing kept yet; if no code is kept, both
            ' arrays end up empty and NumOrderDisplayed is -1.
            j = -1
            ' Sized for the worst case of every code being kept, then trimmed after the loop.
            ReDim SubOrder(NumOrder)
            ReDim SubOrderIndexes(NumOrder)
            ' Runs before the loop, so any change it makes to the flags tested below applies to
            ' this ordering.
            ApplyPlotTypeSettings()
            For i = 0 To NumOrder
                Include = False
                Select Case Order(i)


                    ' Code 18 is always kept, as is any code not listed here (Case Else).
                    Case 18
                        Include = True

                    Case 13
                        Include = Me.HasMainLineFill

                    Case 10, 15
                        ' Kept only when exactly two plot lines are displayed and the fit band
                        ' flag is set; one or three lines drop these codes.
                        Include = ((Me.NumPlotLinesDisplayed = 2) And Me.HasFitCI)

                    Case 11, 16
                        Include = (Me.NumPlotLinesDisplayed = 2)

                    Case 12, 17
                        Include = (Me.HasMainCI)


                    Case 14
                        Include = (Me.HasRefLineSingle)


                    Case 19, 20
                        Include = Me.HasCensorSyms


                    Case 21
                        Include = Me.HasDataSyms

                    Case 22
                        Include = Me.HasRefLines

                    Case 26
                        Include = Me.HasLegend

                    Case Else
                        Include = True

                End Select
                If Include Then
                    j = j + 1
                    Me.SubOrderIndexes(j) = i
                    Me.SubOrder(j) = Me.Order(i)
                End If
            Next i
            ' Trims both arrays to the j + 1 kept entries while keeping their contents.
            ReDim Preserve Me.SubOrderIndexes(j)
            ReDim Preserve Me.SubOrder(j)
            Me.NumOrderDisplayed = j

        End Sub

    End Structure

    ''' <summary>
    ''' Deep copy: each LineData element and SpInParms are copied through their own Clone, so edits
    ''' to the copy do not reach the source.
    ''' </summary>
    <Serializable()>
    Friend Structure KMPlotInType
        Implements ICloneable
        Dim Version As Integer
        Dim InString As String
        Dim SpInParms As ChartStructures.SpInParmsType
        Dim MaxDataIndex As Integer
        Dim LineData() As ChartStructures.LinePlotLineDataType

        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim i, j As Integer
            Dim Result As KMPlotInType
            Result.Version = Me.Version
            Result.InString = Me.InString
            Result.SpInParms = DirectCast(Me.SpInParms.Clone, ChartStructures.SpInParmsType)
            Result.MaxDataIndex = Me.MaxDataIndex
            ' A Nothing LineData stays Nothing in the copy, not an empty array.
            If Me.LineData IsNot Nothing Then
                j = Me.LineData.GetUpperBound(0)
                ReDim Result.LineData(j)
                For i = 0 To j
                    Result.LineData(i) = DirectCast(Me.LineData(i).Clone, ChartStructures.LinePlotLineDataType)
                Next i
            End If
            ' The structure is boxed as Object; callers DirectCast it back to KMPlotInType.
            Return Result

        End Function

    End Structure

    ''' <summary>
    ''' Layout, background and axis settings for a plot. Flag fields such as ShowBackgroundFill are
    ''' Integers holding 0 or 1.
    ''' </summary>
    <Serializable()>
    Friend Structure KMPlotDataType
        Implements ICloneable
        Dim Version As Integer
        ''' <summary>
        ''' ParseSettings and Serialize index Margin(0) to Margin(3) without resizing it, so the
        ''' array must already hold at least four elements.
        ''' </summary>
        Dim Margin() As Integer
        Dim DataHeight As Integer
        Dim DataWidth As Integer
        Dim Orientation As Integer
        Dim SampleCount As Integer
        Dim ShowBackgroundFill As Integer

        Dim ShowInteriorFill As Integer
        Dim ShowBackgroundFrame As Integer
        Dim BackgroundFrame As ChartStructures.LineGroupsStructure
        Dim BackgroundFrameAddEnds As ChartStructures.LineAddEndsType
        Dim BackgroundFill As ChartStructures.FillStructure
        Dim BackgroundTransparency As Integer
        Dim InteriorTransparency As Integer
        Dim InteriorFill As ChartStructures.FillStructure
        ''' <summary>
        ''' Copied by Clone but not written by Serialize or read by ParseSettings.
        ''' </summary>
        Dim LogScale() As Integer
        Dim XIndex As Integer
        Dim YIndex As Integer
        Dim XMin As Double
        Dim XMax As Double
        Dim YMin As Double
        Dim YMax As Double
        Dim XAxisSet As Integer
        Dim YAxisSet As Integer
        ''' <summary>
        ''' The grid line arrays are indexed at 0 and 1 without resizing, so each must already hold
        ''' at least two elements.
        ''' </summary>
        Dim iGridLine1() As Integer
        Dim iGridLine2() As Integer
        Dim NumGroups As Integer
        Dim NumGroupVars As Integer
        Dim MaxGroupVars As Integer
        ''' <summary>
        ''' Sized to NumGroupVars + 1; element 0 is not part of the text form, and values live in 1
        ''' to NumGroupVars.
        ''' </summary>
        Dim GroupVars() As Integer
        Friend Function Clone() As Object Implements ICloneable.Clone
            Dim Result As KMPlotDataType
            Result.Version = Me.Version
            ' Integer arrays are copied with Array.Clone, which gives a fully independent copy
            ' because the elements are value types; a Nothing array stays Nothing.
            If Me.Margin IsNot Nothing Then Result.Margin = CType(Me.Margin.Clone, Integer())
            Result.DataHeight = Me.DataHeight
            Result.DataWidth = Me.DataWidth
            Result.Orientation = Me.Orientation
            Result.SampleCount = Me.SampleCount
            Result.ShowBackgroundFill = Me.ShowBackgroundFill
            Result.ShowInteriorFill = Me.ShowInteriorFill
            Result.ShowBackgroundFrame = Me.ShowBackgroundFrame
            Result.BackgroundFrame = DirectCast(Me.BackgroundFrame.Clone, ChartStructures.LineGroupsStructure)
            Result.BackgroundFrameAddEnds = DirectCast(Me.BackgroundFrameAddEnds.Clone, ChartStructures.LineAddEndsType)
            Result.BackgroundFill = DirectCast(Me.BackgroundFill.Clone, ChartStructures.FillStructure)
            Result.BackgroundTransparency = Me.BackgroundTransparency
            Result.InteriorTransparency = Me.InteriorTransparency
            Result.InteriorFill = DirectCast(Me.InteriorFill.Clone, ChartStructures.FillStructure)
            ' Is and = have equal precedence and evaluate left to right, so this reads (LogScale
            ' Is Nothing) = False, meaning the array exists.
            If Me.LogScale Is Nothing = False Then Result.LogScale = CType(Me.LogScale.Clone, Integer())
            Result.XIndex = Me.XIndex
            Result.YIndex = Me.YIndex
            Result.XMin = Me.XMin
            Result.XMax = Me.XMax
            Result.YMin = Me.YMin
            Result.YMax = Me.YMax
            Result.XAxisSet = Me.XAxisSet
            Result.YAxisSet = Me.YAxisSet
            If Me.iGridLine1 Is Nothing = False Then Result.iGridLine1 = CType(Me.iGridLine1.Clone, Integer())
            If Me.iGridLine2 Is Nothing = False Then Result.iGridLine2 = CType(Me.iGridLine2.Clone, Integer())
            Result.NumGroups = Me.NumGroups
            Result.NumGroupVars = Me.NumGroupVars
            Result.MaxGroupVars = Me.MaxGroupVars
            If Me.GroupVars Is Nothing = False Then Result.GroupVars = CType(Me.GroupVars.Clone, Integer())
            Return Result
        End Function

        ''' <summary>
        ''' Fills this record from one delimited line written by Serialize. The line holds 30 fixed
        ''' fields and then NumGroupVars group values, so a record with two group variables has 32
        ''' fields. The first value is taken from linesplit(1), and element 0 is never read.
        ''' </summary>
        Friend Sub ParseSettings(ByVal InStr As String)

            Dim linesplit() As String = New String(0) {}
            Dim ns, i, k, n As Integer
            ns = LineParser.ParseFields(InStr, Tolerances.Delimiter, linesplit)
            ' A short or empty line falls back to a full set of defaults instead of reading
            ' fields.
            If ns <= 10 Then
                i = 0
                Me.Version = 0
                Me.Margin(2) = 12
                Me.Margin(3) = 12
                Me.Margin(0) = 12
                Me.Margin(1) = 12
                Me.DataWidth = 500
                Me.DataHeight = 500
                Me.Orientation = 0
                Me.SampleCount = 100
                Me.BackgroundFill.Deserialize("Pattern14")
                Me.BackgroundTransparency = 0
                Me.InteriorTransparency = 0
                Me.ShowBackgroundFill = 1
                Me.ShowBackgroundFrame = 0
                Me.ShowInteriorFill = 1
                ' The frame uses Parse while both fills use Deserialize, matching the non-default
                ' branch below.
                Me.BackgroundFrame.Parse("Pattern14")
                Me.InteriorFill.Deserialize("Pattern14")
                Me.XMin = 0.0#
                Me.XMax = 0.0#
                Me.YMin = 0.0#
                Me.YMax = 0.0#
                Me.XAxisSet = 0
                Me.YAxisSet = 0
                Me.iGridLine1(1) = 0
                Me.iGridLine2(1) = 0
                Me.iGridLine1(0) = 0
                Me.iGridLine2(0) = 0
                Me.NumGroups = 0
                Me.NumGroupVars = 0
                Me.MaxGroupVars = 0
                ' With NumGroupVars at 0 this leaves a single element, GroupVars(0) = 0.
                ReDim Me.GroupVars(Me.NumGroupVars)
                For n = 0 To Me.NumGroupVars
                    Me.GroupVars(n) = 0
                Next n


            Else
                ' k walks linesplit one field at a time; each increment must match one value in
                ' Serialize, or every later field shifts.
                k = 0
                'version
                k = k + 1
                Me.Version = CInt(ColorConversion.ToDouble2(linesplit(k)))
                'margins
                k = k + 1
                ' Margins are stored in the order 2, 3, 0, 1, which Serialize mirrors.
                Me.Margin(2) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.Margin(3) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.Margin(0) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.Margin(1) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                'datawidth, dataheight, orientation
                k = k + 1
                ' DataHeight comes before DataWidth, the reverse of the field declarations and of
                ' the comment above.
                Me.DataHeight = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.DataWidth = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.Orientation = CInt(ColorConversion.ToDouble2(linesplit(k)))
                'N
                k = k + 1
                Me.SampleCount = CInt(ColorConversion.ToDouble2(linesplit(k)))

                'show background fill
                k = k + 1
                Me.ShowBackgroundFill = CInt(ColorConversion.ToDouble2(linesplit(k)))
                'show background frame
                k = k + 1
                Me.ShowBackgroundFrame = CInt(ColorConversion.ToDouble2(linesplit(k)))
                'show interior fill
                k = k + 1
                Me.ShowInteriorFill = CInt(ColorConversion.ToDouble2(linesplit(k)))

                k = k + 1
                Me.BackgroundFrame.Parse(linesplit(k))
                k = k + 1
                Me.BackgroundFill.Deserialize(linesplit(k))
                k = k + 1
                Me.BackgroundTransparency = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.InteriorTransparency = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.InteriorFill.Deserialize(linesplit(k))

                k = k + 1
                Me.XMin = ColorConversion.ToDouble2(linesplit(k))
                k = k + 1
                Me.XMax = ColorConversion.ToDouble2(linesplit(k))
                k = k + 1
                Me.YMin = ColorConversion.ToDouble2(linesplit(k))
                k = k + 1
                Me.YMax = ColorConversion.ToDouble2(linesplit(k))
                k = k + 1
                Me.XAxisSet = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.YAxisSet = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                ' The second grid entry (index 1) of each array is stored before the first (index
                ' 0).
                Me.iGridLine1(1) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.iGridLine2(1) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.iGridLine1(0) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.iGridLine2(0) = CInt(ColorConversion.ToDouble2(linesplit(k)))

                k = k + 1
                Me.NumGroups = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.NumGroupVars = CInt(ColorConversion.ToDouble2(linesplit(k)))
                k = k + 1
                Me.MaxGroupVars = CInt(ColorConversion.ToDouble2(linesplit(k)))

                ' ReDim clears GroupVars, so element 0 is 0 and only indices 1 to NumGroupVars are
                ' read from the line.
                ReDim Me.GroupVars(Me.NumGroupVars)
                For n = 1 To Me.NumGroupVars
                    k = k + 1
                    Me.GroupVars(n) = CInt(ColorConversion.ToDouble2(linesplit(k)))
                Next n
            End If

        End Sub

        ''' <summary>
        ''' Joins the fields with Tolerances.Delimiter in the order ParseSettings expects. It builds
        ''' the result by assigning to the function name, which serves as its return value. Margin,
        ''' iGridLine1 and iGridLine2 must be allocated, and GroupVars must reach index
        ''' NumGroupVars.
        ''' </summary>
        Friend Function Serialize() As String

            Dim delim As String = Tolerances.Delimiter
            Serialize = Me.Version.ToString
            Serialize = Serialize & delim & Me.Margin(2).ToString
            Serialize = Serialize & delim & Me.Margin(3).ToString
            Serialize = Serialize & delim & Me.Margin(0).ToString
            Serialize = Serialize & delim & Me.Margin(1).ToString
            Serialize = Serialize & delim & Me.DataHeight.ToString
            Serialize = Serialize & delim & Me.DataWidth.ToString
            Serialize = Serialize & delim & Me.Orientation.ToString
            Serialize = Serialize & delim & Me.SampleCount.ToString
            Serialize = Serialize & delim & Me.ShowBackgroundFill.ToString
            Serialize = Serialize & delim & Me.ShowBackgroundFrame.ToString
            Serialize = Serialize & delim & Me.ShowInteriorFill.ToString
            Serialize = Serialize & delim & Me.BackgroundFrame.Serialize
            Serialize = Serialize & delim & Me.BackgroundFill.Serialize
            Serialize = Serialize & delim & Me.BackgroundTransparency.ToString
            Serialize = Serialize & delim & Me.InteriorTransparency.ToString
            Serialize = Serialize & delim & Me.InteriorFill.Serialize
            ' Doubles are written with the default ToString format.
            Serialize = Serialize & delim & Me.XMin.ToString
            Serialize = Serialize & delim & Me.XMax.ToString
            Serialize = Serialize & delim & Me.YMin.ToString
            Serialize = Serialize & delim & Me.YMax.ToString
            Serialize = Serialize & delim & Me.XAxisSet.ToString
            Serialize = Serialize & delim & Me.YAxisSet.ToString
            Serialize = Serialize & delim & Me.iGridLine1(1).ToString
            Serialize = Serialize & delim & Me.iGridLine2(1).ToString
            Serialize = Serialize & delim & Me.iGridLine1(0).ToString
            Serialize = Serialize & delim & Me.iGridLine2(0).ToString
            Serialize = Serialize & delim & Me.NumGroups.ToString
            Serialize = Serialize & delim & Me.NumGroupVars.ToString
            Serialize = Serialize & delim & Me.MaxGroupVars.ToString
            Dim n As Integer
            ' When NumGroupVars is 0 the loop body does not run, and the string ends after
            ' MaxGroupVars.
            For n = 1 To Me.NumGroupVars
                Serialize = Serialize & delim & Me.GroupVars(n).ToString
            Next n

        End Function

    End Structure
End Module
End Namespace
