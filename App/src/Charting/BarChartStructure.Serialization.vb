' Converts a bar chart's settings to and from one text record whose fields are joined by
' ReportSettings.FieldSeparator. ToSerializedString writes the fields in a fixed order, and
' ParseFields splits a record on the same separator and reads the fields back in that order by
' moving an index forward, so any field added, removed or moved in one method must be changed the
' same way in the other. Counts written early, NumLines and NumOrder, decide how many Line and
' Order fields come later. Nested parts such as axes, labels, the legend and the BarS settings
' each write their own text, and that text is appended after a single separator.
#Region "Imports"

Imports Charting.ChartStructures
Imports Charting.BoxPlotModule
Imports BRAVATRO.Enums

#End Region

Namespace Charting
Partial Friend Module BarChartRenderer

    Partial Public Structure BarChartStructure
        Implements ICloneable

#Region "Variables"

#End Region

#Region "File Creation Routine"

    ''' <summary>
    ''' Builds the record by appending fields one after another. The fixed fields add up to 57, and
    ''' the lists add NumLines Line fields and NumOrder + 1 Order fields. For example, with NumLines
    ''' = 2 and NumOrder = 1 the method writes 57 + 2 + 2 = 61 pieces.
    ''' </summary>
    Friend Function ToSerializedString() As String

        Dim I As Integer
        Dim Sep As String
        Dim Text As String

        I = 0
        ' This is the same separator that ParseFields splits on, so both sides must read the same
        ' setting.
        Sep = ReportSettings.FieldSeparator
        ' Version goes first and has no separator before it. ParseFields reads it at index 1 of
        ' the split fields.
        Text = Version.ToString()

        Text &= Sep & NumFactors.ToString()
        ' Enum values are written as their integer codes. ParseFields reads them back as numbers
        ' and assigns them to the enum fields.
        Text &= Sep & CInt(Formtype).ToString()
        Text &= Sep & NumItems.ToString()
        Text &= Sep & NumLines.ToString()
        Text &= Sep & NumOrder.ToString()
        Text &= Sep & NumSyms.ToString()
        Text &= Sep & NumSymRefs.ToString()
        Text &= Sep & CInt(AxisScale).ToString()
        Text &= Sep & CInt(SortOrder).ToString()
        ' The axes are written in the order 2, 3, 0, 1, and ParseFields reads them back in that
        ' same order.
        Text &= Sep & Axis(2).Serialize()
        Text &= Sep & Axis(3).Serialize()
        Text &= Sep & Axis(0).Serialize()
        Text &= Sep & Axis(1).Serialize()
        Text &= Sep & DataLabel.SerializeToString()
        Text &= Sep & DataLabelPct.SerializeToString()
        Text &= Sep & DataLabelFormat.Serialize()
        Text &= Sep & DataLabelFormatPct.Serialize()
        Text &= Sep & DataLabelPosition.ToString()
        Text &= Sep & GapGroup.ToString()
        Text &= Sep & GapSubgroup.ToString()
        ' Only Line(1) to Line(NumLines) are written, so Line(0) is not stored. When NumLines is 0
        ' the loop writes no fields.
        For I = 1 To NumLines
            Text &= Sep & Line(I).SerializeToString()
        Next I
        Text &= Sep & BarExtendLine.Serialize()
        Text &= Sep & CInt(CustomExtendLine).ToString()
        Text &= Sep & CumLine.Serialize()
        Text &= Sep & GridLine1(0).Serialize()
        Text &= Sep & GridLine1(1).Serialize()
        Text &= Sep & GridLine2(0).Serialize()
        Text &= Sep & GridLine2(1).Serialize()
        Text &= Sep & Labs.Serialize()
        Text &= Sep & Legend.Serialize()
        Text &= Sep & Meta.Serialize()
        ' Order is written from index 0 to NumOrder, which gives NumOrder + 1 fields. ParseFields
        ' resizes Order to match.
        For I = 0 To NumOrder
            Text &= Sep & Order(I).ToString()
        Next I
        Text &= Sep & PD.Serialize()
        Text &= Sep & ExtraSymbols.Serialize()
        Text &= Sep & Xfactor.ToString()
        Text &= Sep & Yfactor.ToString()
        Text &= Sep & Ex.Serialize()
        Text &= Sep & OtherActive.ToString()
        ' OtherLabel and OtherValue are written as plain text with no conversion, and ParseFields
        ' reads them back as plain text.
        Text &= Sep & OtherLabel
        Text &= Sep & OtherValue
        ' The BarS settings are written inline as 17 separate fields rather than as one nested
        ' field. ParseFields reads them in the same order.
        Text &= Sep & BarS.Version.ToString()
        Text &= Sep & BarS.Active.ToString()
        Text &= Sep & BarS.ConnectBetweenMeans.Serialize()
        Text &= Sep & BarS.ConnectWithinMeans.Serialize()
        Text &= Sep & BarS.PercentWidth.ToString()
        Text &= Sep & BarS.ShowBorder.ToString()
        Text &= Sep & BarS.ShowConnectBetweenMeans.ToString()
        Text &= Sep & BarS.ShowConnectWithinMeans.ToString()
        Text &= Sep & CInt(BarS.BarOrDot).ToString()
        Text &= Sep & BarS.ShowFill.ToString()
        Text &= Sep & BarS.ShowLine.ToString()
        Text &= Sep & BarS.ShowSymbol.ToString()
        Text &= Sep & BarS.Stack.ToString()
        Text &= Sep & BarS.Border.Serialize()
        Text &= Sep & BarS.FillGroups.Serialize()
        Text &= Sep & BarS.Line.Serialize()
        Text &= Sep & BarS.SymGroups.Serialize()

        Return Text

    End Function

    ''' <summary>
    ''' FormCode is used only when the record is too short to parse. Otherwise every value comes
    ''' from Data.
    ''' </summary>
    Friend Sub ParseFields(ByVal FormCode As Integer, ByVal Data As String)

        Dim DataString() As String
        Dim I, N As Integer
        Dim LegendCount As Integer

        ' DataString starts as a one-element array. LineParser.ParseFields receives it and returns
        ' the field count N, and N decides which branch runs below.
        DataString = New String() {StringTable2.GetText(2624)}
        N = LineParser.ParseFields(Data, ReportSettings.FieldSeparator, DataString)
        Select Case N
            ' A line of 10 fields or fewer is not parsed. FormCode decides the defaults instead: 52
            ' goes through SetDefaults, and any other value goes through Initialize.
            Case Is <= 10
                I = FormCode
                If I = 52 Then
                    SetDefaults(CType(FormCode, _FormType))
                Else
                    Initialize(CType(FormCode, _FormType))
                End If


            ' This branch handles a full record. The nested parts are reset first, so any
            ' sub-value the record leaves out starts from its initial state.
            Case Else
                I = 0

                ' Axis(0) to Axis(3) are read below, so the axis array must be set up before any
                ' of them is parsed.
                ChartHelpers.InitializeAxes(3, Axis)
                ' Both grid-line arrays get indices 0 and 1, which is what the four grid-line
                ' fields below need.
                ReDim GridLine1(1)
                ReDim GridLine2(1)
                Call Legend.Initialize()
                Call Labs.Reset()
                Call PD.Initialize()
                Call Meta.Initialize()

                'Version
                I = I + 1
                Version = CInt(ColorConversion.ToDouble2(DataString(I)))
                'NumFactors
                I = I + 1
                NumFactors = ColorConversion.ToDouble2(DataString(I))
                'plot type variable
                I = I + 1
                Formtype = ColorConversion.ToDouble2(DataString(I))

                'NumItems
                I = I + 1
                NumItems = ColorConversion.ToDouble2(DataString(I))
                'NumLines
                I = I + 1
                NumLines = ColorConversion.ToDouble2(DataString(I))
                'NumOrder
                I = I + 1
                NumOrder = ColorConversion.ToDouble2(DataString(I))
                'NumSyms
                I = I + 1
                NumSyms = ColorConversion.ToDouble2(DataString(I))
                'NumSymbolRef
                I = I + 1
                NumSymRefs = ColorConversion.ToDouble2(DataString(I))
                'AxisScale
                I = I + 1
                AxisScale = ColorConversion.ToDouble2(DataString(I))
                'SortOrder
                I = I + 1
                SortOrder = ColorConversion.ToDouble2(DataString(I))
                'Axis
                I = I + 1
                ' The axes are read in the writer's order of 2, 3, 0, 1. Reading them as 0, 1, 2,
                ' 3 would put the wrong settings on each axis.
                Axis(2).ParseFromString(DataString(I))
                I = I + 1
                Axis(3).ParseFromString(DataString(I))
                I = I + 1
                Axis(0).ParseFromString(DataString(I))
                I = I + 1
                Axis(1).ParseFromString(DataString(I))

                'DataLabel
                I = I + 1
                DataLabel.ParseFromString(DataString(I))
                I = I + 1
                DataLabelPct.ParseFromString(DataString(I))
                I = I + 1
                DataLabelFormat.Deserialize(DataString(I))
                I = I + 1
                DataLabelFormatPct.Deserialize(DataString(I))
                'DataLabelPosition
                I = I + 1
                DataLabelPosition = ColorConversion.ToDouble2(DataString(I))

                'GapGroup
                I = I + 1
                GapGroup = ColorConversion.ToDouble2(DataString(I))
                I = I + 1
                GapSubgroup = ColorConversion.ToDouble2(DataString(I))

                'Lines
                ReDim Line(NumLines)
                ' Line is resized with the NumLines value that was just read, so NumLines must
                ' come before the line fields. N is reused here as the loop counter, and the field
                ' count it held is not used again.
                For N = 1 To NumLines
                    I = I + 1
                    Line(N).ParseFromString(DataString(I))
                Next N
                I = I + 1
                BarExtendLine.Parse(DataString(I))
                I = I + 1
                CustomExtendLine = ColorConversion.ToDouble2(DataString(I))
                I = I + 1
                CumLine.Parse(DataString(I))
                I = I + 1
                GridLine1(0).Parse(DataString(I))
                I = I + 1
                GridLine1(1).Parse(DataString(I))
                I = I + 1
                GridLine2(0).Parse(DataString(I))
                I = I + 1
                GridLine2(1).Parse(DataString(I))
                'titles
                I = I + 1
                Labs.ParseFourTitles(DataString(I))
                'Legend
                LegendCount = StorageHelper.SelectByFactorCount(NumFactors, 3, 2)
                I = I + 1
                Legend.Initialize(LegendCount, DataString(I), 17)
                'Meta
                I = I + 1
                Meta.Parse(DataString(I))
                ' Order gets NumOrder + 1 slots, indices 0 to NumOrder, which matches the number
                ' of Order fields the writer produced.
                ReDim Order(NumOrder)
                For N = 0 To NumOrder
                    I = I + 1
                    Order(N) = ColorConversion.ToDouble2(DataString(I))
                Next N
                I = I + 1
                PD.ParseText(DataString(I))

                I = I + 1
                ExtraSymbols.Deserialize(DataString(I))
                I = I + 1
                ' Unlike the other numeric fields, Xfactor and Yfactor are passed through
                ' MathHelper.ToValidDouble with 0 as the second argument.
                Xfactor = MathHelper.ToValidDouble(ColorConversion.ToDouble2(DataString(I)), 0)
                I = I + 1
                Yfactor = MathHelper.ToValidDouble(ColorConversion.ToDouble2(DataString(I)), 0)

                I = I + 1
                Ex.Parse(DataString(I))

                'OtherActive
                I = I + 1
                OtherActive = ColorConversion.ToDouble2(DataString(I))

                I = I + 1
                ' OtherLabel and OtherValue are copied as raw text, the same way the writer stored
                ' them.
                OtherLabel = DataString(I)
                I = I + 1
                OtherValue = DataString(I)


                'BarSVersion
                I = I + 1
                ' The BarS fields come next in the writer's order, starting with Version and
                ' ending with SymGroups.
                BarS.Version = ColorConversion.ToDouble2(DataString(I))
                'BarSActive
                I = I + 1
                BarS.Active = ColorConversion.ToDouble2(DataString(I))
                'BarSConnectBetweenMeans
                I = I + 1
                BarS.ConnectBetweenMeans.Parse(DataString(I))
                'BarSConnectWithinMeans
                I = I + 1
                BarS.ConnectWithinMeans.Parse(DataString(I))
                'BarSPercentWidth
                I = I + 1
                BarS.PercentWidth = ColorConversion.ToDouble2(DataString(I))
                'BarSShowBorder
                I = I + 1
                BarS.ShowBorder = ColorConversion.ToDouble2(DataString(I))
                'BarSShowConnectBetweenMeans
                I = I + 1
                BarS.ShowConnectBetweenMeans = ColorConversion.ToDouble2(DataString(I))
                'BarSShowConnectWithinMeans
                I = I + 1
                BarS.ShowConnectWithinMeans = ColorConversion.ToDouble2(DataString(I))
                'BarOrDot
                I = I + 1
                BarS.BarOrDot = ColorConversion.ToDouble2(DataString(I))
                'BarSShowFill
                I = I + 1
                BarS.ShowFill = ColorConversion.ToDouble2(DataString(I))
                'BarSShowLine
                I = I + 1
                BarS.ShowLine = ColorConversion.ToDouble2(DataString(I))
                'BarSShowSymbol
                I = I + 1
                BarS.ShowSymbol = ColorConversion.ToDouble2(DataString(I))
                'BarSStack
                I = I + 1
                BarS.Stack = ColorConversion.ToDouble2(DataString(I))
                'BarSBorder
                I = I + 1
                BarS.Border.Parse(DataString(I))
                'BarSFillGroups
                I = I + 1
                BarS.FillGroups.ParseText(DataString(I))
                'BarSLine
                I = I + 1
                BarS.Line.Parse(DataString(I))
                'BarSSymGroups
                I = I + 1
                ' SymGroups is the last field that is read. Any fields after it in the record are
                ' ignored.
                BarS.SymGroups.Deserialize(DataString(I))


        End Select

    End Sub

#End Region

End Structure
End Module
End Namespace
