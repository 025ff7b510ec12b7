' Converts QC plot settings to and from delimited text, and makes deep copies of the input, data
' and line structures. QCPlotType and QCPlotDataType each write their values as one
' delimiter-separated string and rebuild from it, and the reader must consume fields in exactly
' the order the writer emits them. Counts read near the start of a record decide how many repeated
' fields follow. The embedded PD value travels as a single field of the plot record. Records with
' ten or fewer fields are not parsed; defaults are used instead.
#Region " Imports "

Imports BRAVATRO.Enums

#End Region

Namespace Charting
Partial Friend Module AxisLayoutModule

#Region " Plot Structures Version 0 "

    Partial Friend Structure QCPlotType
        Implements ICloneable

        ''' <summary>
        ''' Rebuilds the plot settings from text split on ReportSettings.PlotDelimiter. Any field
        ''' added or moved must change here and in ToDelimitedText in the same way. A full record
        ''' holds 34 + NumOrder + NumLines + 2 × NumPlotLines fields. For example, NumOrder = 2,
        ''' NumLines = 3 and NumPlotLines = 1 give 41 fields.
        ''' </summary>
        Friend Sub LoadFromText(ByVal InString As String)
            Dim s() As String = {StringTable2.GetText(2624)}
            Dim Size As Integer = LineParser.ParseFields(InString, ReportSettings.PlotDelimiter, s)
            ' Ten or fewer fields cannot hold the fixed header, so the structure is reset to
            ' defaults and nothing is parsed.
            If Size <= 10 Then
                ApplyDefaults()
                Exit Sub
            End If
            ' ApplyDefaults also runs on the full path, and the axes, grid-line arrays and
            ' sub-objects are then re-created before any field is read.
            Call ApplyDefaults()

            Dim I As Integer = 0

            ChartHelpers.InitializeAxes(3, Axis)
            ' Each array gets upper bound 1, which gives indexes 0 and 1. Only GridLineStage(0) is
            ' ever filled from the text.
            ReDim GridLine1(1), GridLine2(1), GridLineStage(1)
            Legend.Initialize()
            Labs.Init()
            InitPlotData(PD)
            Meta.Initialize()

            I += 1
            Version = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            NumItems = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            NumLines = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            NumOrder = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            NumSyms = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            NumSymRefs = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            ' Axes are read in the order 2, 3, 0, 1, matching the writer. Reading them 0 to 3
            ' would give each axis another axis's settings.
            Axis(2).ParseFromString(s(I))
            I += 1
            Axis(3).ParseFromString(s(I))
            I += 1
            Axis(0).ParseFromString(s(I))
            I += 1
            Axis(1).ParseFromString(s(I))
            I += 1


            GridLine1(0).Parse(s(I))

            I += 1
            GridLine1(1).Parse(s(I))

            I += 1


            GridLine2(0).Parse(s(I))

            I += 1
            GridLine2(1).Parse(s(I))

            I += 1
            Labs.ParseFourTitles(s(I))

            I += 1
            Legend.Initialize(3, s(I), 17)

            I += 1
            Meta.Parse(s(I))

            ' Order has upper bound NumOrder and is filled from index 0, so NumOrder + 1 values
            ' follow. For example, NumOrder = 2 consumes three fields.
            ReDim Order(NumOrder)
            For J As Integer = 0 To NumOrder
                I += 1
                Order(J) = CInt(ColorConversion.ToDouble2(s(I)))
            Next
            ' SetSubOrder runs once Order holds the loaded values. ToDelimitedText later uses
            ' SubOrder and SubOrderIndexes to write Order back.
            SetSubOrder()
            I += 1
            PD.LoadFromText(s(I))

            ' Line is sized to NumLines but filled from index 1, so Line(0) is never set from the
            ' text. NumLines = 3 consumes three fields.
            ReDim Line(NumLines)
            For J As Integer = 1 To NumLines
                I += 1
                Line(J).ParseFromString(s(I))
            Next J

            I += 1
            ExtraSymbols.Deserialize(s(I))

            I += 1
            Ex.Parse(s(I))

            I += 1
            LineValLabs.ParseSettings(s(I))

            ' NumPlotLines is not read from this text. Its current value decides how many
            ' line/shade pairs are consumed, two fields per plot line, so it must equal the value
            ' in effect when the text was written. Index 0 is left unfilled.
            ReDim PlotLines(NumPlotLines)
            For J As Integer = 1 To NumPlotLines

                With PlotLines(J)

                    I += 1
                    .PlotLine.Parse(s(I))

                    I += 1
                    .PlotLineShade.ParseText(s(I))


                End With

            Next J

            I += 1
            InControlSymbol.ParseFromString(s(I))

            I += 1
            OutofControlSymbol.ParseFromString(s(I))

            I += 1
            RawDataSymbol.ParseFromString(s(I))

            I += 1
            ' Flags and positions are stored as numbers and cast to their enum types. The writer
            ' stores them with CInt, so each field holds the enum's underlying integer.
            ShowMeanSymbols = CType(ColorConversion.ToDouble2(s(I)), _YesNo)
            I += 1
            ShowRawDataSymbols = CType(ColorConversion.ToDouble2(s(I)), _YesNo)
            I += 1
            DataLabel.ParseFromString(s(I))

            I += 1
            DataLabelPosition = CType(ColorConversion.ToDouble2(s(I)), LabelPosition)
            I += 1
            ShowLabelOutsideLimits = CType(ColorConversion.ToDouble2(s(I)), _YesNo)
            I += 1
            ShowLabelRuns = CType(ColorConversion.ToDouble2(s(I)), _YesNo)
            I += 1
            DataPointLabel.ParseFromString(s(I))

            I += 1
            DataPointLabelPosition = CType(ColorConversion.ToDouble2(s(I)), LabelPosition)
            I += 1
            GridLineStage(0).Parse(s(I))


        End Sub

        ''' <summary>
        ''' Produces the text LoadFromText reads. Version comes first with no leading delimiter, and
        ''' every later field is preceded by ReportSettings.PlotDelimiter, so the field count equals
        ''' the number of values written.
        ''' </summary>
        Friend Function ToDelimitedText() As String

            Dim D As String = ReportSettings.PlotDelimiter

            Dim Temp As String = Version.ToString
            Temp &= D & (NumItems.ToString)
            Temp &= D & (NumLines.ToString)
            Temp &= D & (NumOrder.ToString)
            Temp &= D & (NumSyms.ToString)
            Temp &= D & (NumSymRefs.ToString)
            Temp &= D & (Axis(2).Serialize)
            Temp &= D & (Axis(3).Serialize)
            Temp &= D & (Axis(0).Serialize)
            Temp &= D & (Axis(1).Serialize)
            Temp &= D & (GridLine1(0).Serialize)
            Temp &= D & (GridLine1(1).Serialize)
            Temp &= D & (GridLine2(0).Serialize)
            Temp &= D & (GridLine2(1).Serialize)
            Temp &= D & (Labs.Serialize)
            Temp &= D & (Legend.Serialize)
            Temp &= D & (Meta.Serialize)

            'Need to sort Order so that it corresponds to SubOrder
            'This allows the user to sort without effecting the
            'order setting.

            For K As Integer = 0 To NumOrderDisplayed
                ' Besides building text, this loop overwrites entries of the Order field itself,
                ' so serializing changes the structure. For example, SubOrderIndexes(0) = 3 with
                ' SubOrder(0) = 7 sets Order(3) to 7 before Order is written. Entries not named by
                ' SubOrderIndexes keep their values.
                Order(SubOrderIndexes(K)) = SubOrder(K)
            Next K


            ' All NumOrder + 1 entries are written, including any the loop above left alone.
            For J As Integer = 0 To NumOrder
                Temp &= D & (Order(J).ToString)
            Next J

            Temp &= D & (PD.ToDelimitedText)

            ' Line(0) is skipped, mirroring the reader, which starts at index 1.
            For J As Integer = 1 To NumLines
                Temp &= D & (Line(J).Serialize)
            Next J

            Temp &= D & (ExtraSymbols.Serialize)
            Temp &= D & (Ex.Serialize)
            Temp &= D & (LineValLabs.ToSettingsString)

            ' The number of pairs written comes from NumPlotLines, which the text itself does not
            ' record.
            For J As Integer = 1 To NumPlotLines

                With PlotLines(J)

                    Temp &= D & (.PlotLine.Serialize)
                    Temp &= D & (.PlotLineShade.Serialize)

                End With


            Next J


            ' These twelve trailing fields must stay in the same order as the last block of
            ' LoadFromText.
            Temp &= D & (InControlSymbol.SerializeToString)
            Temp &= D & (OutofControlSymbol.SerializeToString)
            Temp &= D & (RawDataSymbol.SerializeToString)
            Temp &= D & (CInt(ShowMeanSymbols)).ToString
            Temp &= D & (CInt(ShowRawDataSymbols)).ToString
            Temp &= D & (DataLabel.SerializeToString)
            Temp &= D & (CInt(DataLabelPosition)).ToString
            Temp &= D & (CInt(ShowLabelOutsideLimits)).ToString
            Temp &= D & (CInt(ShowLabelRuns)).ToString
            Temp &= D & (DataPointLabel.SerializeToString)
            Temp &= D & (CInt(DataPointLabelPosition)).ToString
            Temp &= D & (GridLineStage(0).Serialize)

            Return Temp

        End Function

    End Structure

#End Region

#Region " QCInputsVersion 0 "

    ''' <summary>
    ''' Bundles the inputs for one QC plot. Clone returns a copy whose SPL and LineData entries come
    ''' from their own Clone methods, so the copy's depth depends on those methods.
    ''' </summary>
    <Serializable()>
    Friend Structure QCPlotInType
        Implements ICloneable

        Public Version As Integer
        Public InString As String
        Public SPL As ChartStructures.SpInParmsType
        Public MaxDataIndex As Integer
        Public LineData As QCPlotLineDataType()
        Public NumStages As Integer
        Public StageString As String
        Public SingleValFlag As Integer

        Friend Function Clone() As Object

            Dim Temp As New QCPlotInType
            Temp.Version = Version
            ' Strings are immutable in .NET, so copying the InString and StageString references is
            ' enough.
            Temp.InString = InString
            Temp.SPL = DirectCast(SPL.Clone, ChartStructures.SpInParmsType)
            Temp.MaxDataIndex = MaxDataIndex
            ' A missing LineData array stays Nothing in the copy. Otherwise the copy gets an array
            ' with the same upper bound, and each element is cloned individually.
            If LineData Is Nothing = False Then

                Dim HI As Integer = LineData.GetUpperBound(0)
                ReDim Temp.LineData(HI)

                For I As Integer = 0 To HI

                    Temp.LineData(I) = DirectCast(LineData(I).Clone, QCPlotLineDataType)
                Next I

            End If

            Temp.NumStages = NumStages
            Temp.StageString = StageString
            Temp.SingleValFlag = SingleValFlag
            Return Temp
        End Function

        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

    End Structure

#End Region

#Region " QCDataVersion 0 "

    ''' <summary>
    ''' Holds plot-area layout, fill, range, grid-line and grouping values, with a delimited text
    ''' round trip and a deep copy.
    ''' </summary>
    <Serializable()>
    Friend Structure QCPlotDataType
        Implements ICloneable

        Public Version As Integer
        Public Margin As Integer()
        Public DataHeight As Integer
        Public DataWidth As Integer
        Public Orientation As Integer
        Public N As Integer
        Public ShowBackgroundFill As Integer
        Public ShowInteriorFill As Integer
        Public ShowBackgroundFrame As Integer
        Public BackgroundFrame As ChartStructures.LineGroupsStructure
        Public BackgroundFrameAddEnds As ChartStructures.LineAddEndsType
        Public BackgroundFill As ChartStructures.FillStructure
        Public BackgroundTransparency As Integer
        Public InteriorTransparency As Integer
        Public InteriorFill As ChartStructures.FillStructure
        Public LogScale As Integer()
        Public iX As Integer
        Public iY As Integer
        Public XMin As Double
        Public XMax As Double
        Public YMin As Double
        Public YMax As Double
        Public XAxisSet As Integer
        Public YAxisSet As Integer
        Public iGridLine1 As Integer()
        Public iGridLine2 As Integer()
        Public NumGroups As Integer
        Public NumGroupVars As Integer
        Public MaxGroupVars As Integer
        Public GroupVars As Integer()

        ''' <summary>
        ''' Integer arrays are copied with Array.Clone, which gives the copy its own values. Arrays
        ''' that are Nothing stay Nothing. Frame and fill values are copied through their own Clone.
        ''' </summary>
        Friend Function Clone() As Object

            Dim Temp As New QCPlotDataType
            Temp.Version = Version
            If Margin Is Nothing = False Then
                Temp.Margin = CType(Margin.Clone, Integer())
            End If
            Temp.DataHeight = DataHeight
            Temp.DataWidth = DataWidth
            Temp.Orientation = Orientation
            Temp.N = N
            Temp.ShowBackgroundFill = ShowBackgroundFill
            Temp.ShowInteriorFill = ShowInteriorFill
            Temp.ShowBackgroundFrame = ShowBackgroundFrame
            Temp.BackgroundFrame = DirectCast(BackgroundFrame.Clone, ChartStructures.LineGroupsStructure)
            Temp.BackgroundFrameAddEnds = DirectCast(BackgroundFrameAddEnds.Clone, ChartStructures.LineAddEndsType)
            Temp.BackgroundFill = DirectCast(BackgroundFill.Clone, ChartStructures.FillStructure)
            Temp.BackgroundTransparency = BackgroundTransparency
            Temp.InteriorTransparency = InteriorTransparency
            Temp.InteriorFill = DirectCast(InteriorFill.Clone, ChartStructures.FillStructure)
            If LogScale Is Nothing = False Then
                Temp.LogScale = CType(LogScale.Clone, Integer())
            End If
            Temp.iX = iX
            Temp.iY = iY
            Temp.XMin = XMin
            Temp.XMax = XMax
            Temp.YMin = YMin
            Temp.YMax = YMax
            Temp.XAxisSet = XAxisSet
            Temp.YAxisSet = YAxisSet
            If iGridLine1 Is Nothing = False Then
                Temp.iGridLine1 = CType(iGridLine1.Clone, Integer())
            End If
            If iGridLine2 Is Nothing = False Then
                Temp.iGridLine2 = CType(iGridLine2.Clone, Integer())
            End If
            Temp.NumGroups = NumGroups
            Temp.NumGroupVars = NumGroupVars
            Temp.MaxGroupVars = MaxGroupVars
            If GroupVars Is Nothing = False Then
                Temp.GroupVars = CType(GroupVars.Clone, Integer())
            End If
            Return Temp

        End Function

        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

        ''' <summary>
        ''' Reads the record from text split on ReportSettings.DataDelimiter, in the writer's order,
        ''' starting at s(1). Margin, iGridLine1 and iGridLine2 are written to but never re-created
        ''' here, so they must already exist with upper bounds of at least 3, 1 and 1. LogScale, iX
        ''' and iY are not part of the text and keep their values.
        ''' </summary>
        Friend Sub LoadFromText(ByVal InString As String)
            Dim Size As Integer
            Dim s() As String = {StringTable2.GetText(2624)}
            Size = LineParser.ParseFields(InString, ReportSettings.DataDelimiter, s)
            ' With ten or fewer fields, fixed defaults are set instead: margins of 12, a 500 by
            ' 500 data area, N of 100, both fills shown, no frame, zero ranges and GroupVars as a
            ' single zero entry.
            If Size <= 10 Then
                Version = 0
                Margin(2) = 12
                Margin(3) = 12
                Margin(0) = 12
                Margin(1) = 12
                DataWidth = 500
                DataHeight = 500
                Orientation = 0
                N = 100
                ' BackgroundFill, BackgroundFrame and InteriorFill are all parsed from the same
                ' stored default text.
                BackgroundFill.Parse(StringTable2.GetText(50052))
                BackgroundTransparency = 0
                InteriorTransparency = 0
                ShowBackgroundFill = 1
                ShowBackgroundFrame = 0
                ShowInteriorFill = 1
                BackgroundFrame.Parse(StringTable2.GetText(50052))
                InteriorFill.Parse(StringTable2.GetText(50052))
                XMin = 0
                XMax = 0
                YMin = 0
                YMax = 0
                XAxisSet = 0
                YAxisSet = 0
                iGridLine1(1) = 0
                iGridLine2(1) = 0
                iGridLine1(0) = 0
                iGridLine2(0) = 0
                NumGroups = 0
                NumGroupVars = 0
                MaxGroupVars = 0
                ReDim GroupVars(NumGroupVars)
                For J As Integer = 0 To NumGroupVars
                    GroupVars(J) = 0
                Next
                Exit Sub
            End If
            Dim I As Integer
            I = 0
            I += 1
            Version = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            ' Margins are read in the order 2, 3, 0, 1, and DataHeight comes before DataWidth,
            ' matching ToDelimitedText.
            Margin(2) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            Margin(3) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            Margin(0) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            Margin(1) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            DataHeight = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            DataWidth = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            Orientation = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            N = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            ShowBackgroundFill = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            ShowBackgroundFrame = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            ShowInteriorFill = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            BackgroundFrame.Parse(s(I))
            I += 1
            BackgroundFill.Parse(s(I))
            I += 1
            BackgroundTransparency = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            InteriorTransparency = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            InteriorFill.Parse(s(I))
            I += 1
            XMin = CDbl(ColorConversion.ToDouble2(s(I)))
            I += 1
            XMax = CDbl(ColorConversion.ToDouble2(s(I)))
            I += 1
            YMin = CDbl(ColorConversion.ToDouble2(s(I)))
            I += 1
            YMax = CDbl(ColorConversion.ToDouble2(s(I)))
            I += 1
            XAxisSet = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            YAxisSet = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            iGridLine1(1) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            iGridLine2(1) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            iGridLine1(0) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            iGridLine2(0) = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            NumGroups = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            NumGroupVars = CInt(ColorConversion.ToDouble2(s(I)))
            I += 1
            MaxGroupVars = CInt(ColorConversion.ToDouble2(s(I)))
            ' ReDim without Preserve clears GroupVars, and filling starts at index 1, so
            ' GroupVars(0) ends as 0. The record holds 30 + NumGroupVars fields; for example,
            ' NumGroupVars = 2 gives 32.
            ReDim GroupVars(NumGroupVars)
            For J As Integer = 1 To NumGroupVars
                I += 1
                GroupVars(J) = CInt(ColorConversion.ToDouble2(s(I)))
            Next
        End Sub

        ''' <summary>
        ''' Writes the fields in the reader's order, with Version first and no leading delimiter.
        ''' GroupVars(0), LogScale, iX and iY are not written.
        ''' </summary>
        Friend Function ToDelimitedText() As String

            Dim D As String = ReportSettings.DataDelimiter

            Dim Temp As String
            Temp = Version.ToString
            Temp &= D & (Margin(2).ToString)
            Temp &= D & (Margin(3).ToString)
            Temp &= D & (Margin(0).ToString)
            Temp &= D & (Margin(1).ToString)
            Temp &= D & (DataHeight.ToString)
            Temp &= D & (DataWidth.ToString)
            Temp &= D & (Orientation.ToString)
            Temp &= D & (N.ToString)
            Temp &= D & (ShowBackgroundFill.ToString)
            Temp &= D & (ShowBackgroundFrame.ToString)
            Temp &= D & (ShowInteriorFill.ToString)
            Temp &= D & (BackgroundFrame.Serialize)
            Temp &= D & (BackgroundFill.Serialize)
            Temp &= D & (BackgroundTransparency.ToString)
            Temp &= D & (InteriorTransparency.ToString)
            Temp &= D & (InteriorFill.Serialize)
            Temp &= D & (XMin.ToString)
            Temp &= D & (XMax.ToString)
            Temp &= D & (YMin.ToString)
            Temp &= D & (YMax.ToString)
            Temp &= D & (XAxisSet.ToString)
            Temp &= D & (YAxisSet.ToString)
            Temp &= D & (iGridLine1(1).ToString)
            Temp &= D & (iGridLine2(1).ToString)
            Temp &= D & (iGridLine1(0).ToString)
            Temp &= D & (iGridLine2(0).ToString)
            Temp &= D & (NumGroups.ToString)
            Temp &= D & (NumGroupVars.ToString)
            Temp &= D & (MaxGroupVars.ToString)

            For J As Integer = 1 To NumGroupVars
                Temp &= D & (GroupVars(J).ToString)
            Next

            Return Temp

        End Function

    End Structure

#End Region

#Region " QCLineDataVersion 0 "

    ''' <summary>
    ''' Holds the point-array groups of one plot line. Clone copies Groups element by element.
    ''' NumGroups is copied as a number and is not checked against the array's bound.
    ''' </summary>
    <Serializable()>
    Friend Structure QCPlotLineDataType
        Implements ICloneable

        Public NumGroups As Integer
        Public Groups As QCPlotPointArrayType()

        Friend Function Clone() As Object

            Dim Temp As New QCPlotLineDataType
            Temp.NumGroups = NumGroups
            If Groups Is Nothing = False Then

                Dim HI As Integer = Groups.GetUpperBound(0)
                ReDim Temp.Groups(HI)

                For I As Integer = 0 To HI

                    Temp.Groups(I) = DirectCast(Groups(I).Clone, QCPlotPointArrayType)
                Next I

            End If
            Return Temp

        End Function

        Private Function ICloneable_Clone() As Object Implements ICloneable.Clone
            Return Me.Clone
        End Function

    End Structure

#End Region

#Region " QCPointArrayVersion 0 "

    <Serializable()>
    Partial Friend Structure QCPlotPointArrayType
        Implements ICloneable

        ''' <summary>
        ''' This count is stored separately from XYData, and nothing here ties it to the array's
        ''' bound.
        ''' </summary>
        Public NumDataPoints As Integer
        Public XYData As QCPointType()
        Public XMinMax As Statistics.MinMaxType
        Public YMinMax As Statistics.MinMaxType
        Public XMinMaxNice As Statistics.MinMaxType
        Public YMinMaxNice As Statistics.MinMaxType
        Public LabelY As QCLabelType
        Public LabelLower As QCLabelType
        Public LabelUpper As QCLabelType
        Public IsInitialized As Boolean

    End Structure

#End Region

End Module
End Namespace
