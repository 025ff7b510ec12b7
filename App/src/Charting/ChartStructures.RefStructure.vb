' Chart settings structures are flattened into separator-joined strings and rebuilt from them, and
' RefValsStructure and RefStructure can also be deep-copied. Each ToSettingsString appends fields
' in a fixed order. The ParseSettings of RefValsStructure and RefStructure splits the text with
' LineParser.ParseFields and reads Temp from index 1 onward in that same order, or falls back to a
' default set when too few records arrive. In those two structures, counted arrays are sized with
' ReDim to their count and handled from index 0 through the count, so a count of N means N + 1
' entries. RosePlotType here only declares fields.
Namespace Charting
Partial Module ChartStructures

    Partial Structure PiePlotDataType
        Implements ICloneable
        ''' <summary>
        ''' Builds the pie plot settings as one string joined by ReportSettings.PlotSeparator. A
        ''' field's meaning is its position, so inserting, removing or reordering a line shifts
        ''' every later field of a saved string. There are 44 fixed fields before the group
        ''' variables and 14 after them, so NumGroupVars = 3 gives 61 fields in all.
        ''' </summary>
        Friend Function ToSettingsString() As String
            Dim S As String = ReportSettings.PlotSeparator
            Dim St As String
            St = Version.ToString 'version (this should remain first)
            ' Margins are written in index order 2, 3, 0, 1, not 0 to 3; keep that order when
            ' adding or moving margin fields.
            St &= S & Margin(2).ToString
            St &= S & Margin(3).ToString
            St &= S & Margin(0).ToString
            St &= S & Margin(1).ToString
            St &= S & DataHeight.ToString
            St &= S & DataWidth.ToString
            St &= S & GraphSizeHeight.ToString
            St &= S & GraphSizeWidth.ToString
            St &= S & StartAngle.ToString
            St &= S & SliceDirection.ToString
            St &= S & PlotType.ToString
            St &= S & Orientation.ToString
            St &= S & Overlay.ToString
            St &= S & Alpha.ToString
            St &= S & N.ToString
            St &= S & ShowBackgroundFill.ToString
            St &= S & ShowBackgroundFrame.ToString
            St &= S & ShowInteriorFill.ToString
            ' Each nested structure is emitted through its own Serialize and occupies a single
            ' field between separators.
            St &= S & BackgroundFrame.Serialize 'LineGroupsStructure
            St &= S & BackgroundFill.Serialize 'FillStructure
            St &= S & BackgroundTransparency.ToString
            St &= S & InteriorTransparency.ToString
            St &= S & InteriorFill.Serialize
            St &= S & NumPolys.ToString
            St &= S & NumConfLimits.ToString
            St &= S & NumSplines.ToString
            St &= S & SmoothSize.ToString
            St &= S & XMin.ToString
            St &= S & XMax.ToString
            St &= S & YMin.ToString
            St &= S & YMax.ToString
            St &= S & ZMin.ToString
            St &= S & ZMax.ToString
            St &= S & XAxisSet.ToString
            St &= S & YAxisSet.ToString
            St &= S & ZAxisSet.ToString
            ' Grid-line entries are written index 1 before index 0, pairing iGridLine1 and
            ' iGridLine2 at each index.
            St &= S & iGridLine1(1).ToString
            St &= S & iGridLine2(1).ToString
            St &= S & iGridLine1(0).ToString
            St &= S & iGridLine2(0).ToString
            St &= S & NumGroups.ToString
            St &= S & NumGroupVars.ToString
            St &= S & MaxGroupVars.ToString
            Dim i As Integer
            ' Only indices 1 through NumGroupVars are written, so GroupVars(0) is never stored.
            ' When NumGroupVars is 0 or less the loop adds nothing, and DataLabelVar follows
            ' MaxGroupVars directly.
            For i = 1 To NumGroupVars
                St &= S & GroupVars(i).ToString
            Next i
            St &= S & DataLabelVar.ToString
            St &= S & RadiusVar.ToString
            St &= S & RadiusPctMin.ToString   ' (%) radius that starts at center
            St &= S & RadiusPctMax.ToString   ' (%) radius that ends at outer perimeter
            St &= S & Xadd.ToString
            St &= S & Yadd.ToString
            St &= S & Xpower.ToString
            St &= S & Ypower.ToString
            St &= S & Xprobscale.ToString
            St &= S & Yprobscale.ToString
            ' YProbshape is written before XProbShape, the reverse of the X-then-Y order used by
            ' the pairs just above.
            St &= S & YProbshape.ToString
            St &= S & XProbShape.ToString
            St &= S & ShowSliceFill.ToString
            St &= S & ShowSliceBorder.ToString
            ToSettingsString = St
        End Function
    End Structure

    ''' <summary>
    ''' Persisted reference-value set: a header of five fields followed by NumRefVals + 1 groups of
    ''' four fields, one group per RefVals element starting at index 0.
    ''' </summary>
    <Serializable()> _
    Structure RefValsStructure
        Implements ICloneable
        Public Version As Integer
        Public Active As BRAVATRO.Enums._YesNo
        Public RefType As Integer
        Public Format As NumberFormatStructure
        Public NumRefVals As Integer
        ''' <summary>
        ''' Sized by ReDim RefVals(NumRefVals), so it holds NumRefVals + 1 elements, indices 0
        ''' through NumRefVals; ToSettingsString relies on that upper bound.
        ''' </summary>
        Public RefVals() As RefValCustomGroupStructure
        Public MaxTextWidth As Single
        Public MaxTextHeight As Single
        Public LabelsLoc As Integer

        ''' <summary>
        ''' Deep copy: Format and each RefVals element are copied through their own Clone. A RefVals
        ''' that is Nothing stays Nothing in the copy, and NumRefVals is copied as a plain number,
        ''' not recomputed from the array length.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim NewStructure As New RefValsStructure
            NewStructure.Version = Version
            NewStructure.Active = Active
            NewStructure.RefType = RefType
            NewStructure.Format = CType(Format.Clone, NumberFormatStructure)
            NewStructure.NumRefVals = NumRefVals
            If RefVals Is Nothing = False Then
                Dim UB As Integer = RefVals.GetUpperBound(0)
                ReDim NewStructure.RefVals(UB)
                Dim i As Integer
                For i = 0 To UB
                    ' Each element goes through its own Clone rather than a plain array copy, so
                    ' the copy does not share element data through one array clone.
                    NewStructure.RefVals(i) = CType(RefVals(i).Clone, RefValCustomGroupStructure)
                Next
            End If
            NewStructure.MaxTextWidth = MaxTextWidth
            NewStructure.MaxTextHeight = MaxTextHeight
            NewStructure.LabelsLoc = LabelsLoc
            Return NewStructure
        End Function

        ''' <summary>
        ''' Splits St on ReportSettings.ListSeparator and loads the fields in the order
        ''' ToSettingsString writes them. Three or fewer records select a default set instead. Both
        ''' branches replace Version, Active, RefType, Format and the whole RefVals array. Both
        ''' leave MaxTextWidth, MaxTextHeight and LabelsLoc as they were, since the string carries
        ''' none of them.
        ''' </summary>
        Friend Sub ParseSettings(ByVal St As String)
            Dim Temp() As String = {StringTable2.GetText(2624)}

            Dim NumRecords As Integer = LineParser.ParseFields(St, ReportSettings.ListSeparator, Temp)
            If NumRecords <= 3 Then ' put in a default Value
                Dim i As Integer = 0
                Version = 0
                Active = BRAVATRO.Enums._YesNo.Yes
                RefType = 0
                Format.Deserialize(StringTable2.GetText(50052))
                ' The default set has 101 entries, indices 0 to 100. Each has custom label, font
                ' and layout set to No, and its text is parsed from the same string-table entry
                ' used for Format.
                NumRefVals = 100
                ReDim RefVals(NumRefVals) 'Start at 0

                Dim k As Integer
                For k = 0 To NumRefVals
                    i = i + 1
                    RefVals(k).CustomLabel = BRAVATRO.Enums._YesNo.No
                    i = i + 1
                    RefVals(k).CustomFont = BRAVATRO.Enums._YesNo.No
                    i = i + 1
                    RefVals(k).CustomLayout = BRAVATRO.Enums._YesNo.No
                    i = i + 1
                    RefVals(k).RefValTxt.ParseFromString(StringTable2.GetText(50052))
                Next

            Else

                ' j is incremented before every read, so the first field, Version, comes from
                ' Temp(1) and Temp(0) is never read here.
                Dim j As Integer = 0
                j = j + 1
                Version = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Active = CType(ColorConversion.ToDouble2(Temp(j)), BRAVATRO.Enums._YesNo)
                j = j + 1
                RefType = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Format.Deserialize(Temp(j))

                j = j + 1
                ' NumRefVals comes from the data and sizes the array. For example, NumRefVals = 2
                ' reads three groups of four fields, Temp(6) through Temp(17), after the header in
                ' Temp(1) to Temp(5).
                NumRefVals = CInt(ColorConversion.ToDouble2(Temp(j)))
                ReDim RefVals(NumRefVals)
                Dim i As Integer
                For i = 0 To NumRefVals
                    j = j + 1
                    RefVals(i).CustomLabel = CType(ColorConversion.ToDouble2(Temp(j)), BRAVATRO.Enums._YesNo)  '04/29/2014
                    j = j + 1
                    RefVals(i).CustomFont = CType(ColorConversion.ToDouble2(Temp(j)), BRAVATRO.Enums._YesNo)
                    j = j + 1
                    RefVals(i).CustomLayout = CType(ColorConversion.ToDouble2(Temp(j)), BRAVATRO.Enums._YesNo)
                    j = j + 1
                    RefVals(i).RefValTxt.ParseFromString(Temp(j))
                Next

            End If
        End Sub

        ''' <summary>
        ''' Writes the layout ParseSettings reads, joined by ReportSettings.ListSeparator: Version,
        ''' Active, RefType, the serialized Format and NumRefVals, then four fields per element from
        ''' index 0 through NumRefVals. The loop indexes RefVals up to NumRefVals, so the array
        ''' needs at least NumRefVals + 1 elements, as ParseSettings leaves it.
        ''' </summary>
        Friend Function ToSettingsString() As String
            Dim St As String
            Dim S As String = ReportSettings.ListSeparator
            St = Version.ToString
            ' CInt writes the enum's numeric value, which ParseSettings casts back to _YesNo.
            St &= S & CInt(Active).ToString
            St &= S & RefType.ToString
            St &= S & Format.Serialize
            St &= S & NumRefVals.ToString
            Dim i As Integer
            For i = 0 To NumRefVals
                St &= S & CInt(RefVals(i).CustomLabel).ToString        '04/29/2014
                St &= S & CInt(RefVals(i).CustomFont).ToString
                St &= S & CInt(RefVals(i).CustomLayout).ToString            '04/29/2014
                St &= S & RefVals(i).RefValTxt.SerializeToString                      '04/29/2014
            Next
            ToSettingsString = St
        End Function
    End Structure

    '************************ BEGIN REFERENCE STRUCTURE **************************
    '************************ BEGIN REFERENCE STRUCTURE **************************
    '************************ BEGIN REFERENCE STRUCTURE **************************

    <Serializable()> _
    Structure RefStructure
        Implements ICloneable
        ''' <summary>
        ''' Only Version, Active, Characters, DecimalsIn, Format, ExtendMinorTicks, Label, the Hold,
        ''' Line and RefPt strings, Maximum, Minimum, the MajorCountIn to MinorType settings,
        ''' Position, Rotation, Type, NumRefs, RefValue and RefLab pass through the settings string.
        ''' The other fields are neither written nor read by it, such as DataMax, the Nice values,
        ''' Decimals, MaxLine, MajorCount, NMajor, XMajor and MinorValue. ParseSettings leaves them
        ''' unchanged, and they are not kept in the string.
        ''' </summary>
        Public Version As Integer
        Public Active As Integer
        Public Characters As Integer
        Public DataMax As Double
        Public DataMin As Double
        Public DataMaxNice As Double
        Public DataMinNice As Double
        Public Decimals As Integer
        Public DecimalsIn As Integer
        Public Format As NumberFormatStructure
        Public ExtendMinorTicks As Integer
        Public Label As TextLineStructure
        Public MaxLine As Double
        Public MaxLineStr As String
        Public MaxHold As String
        Public MaxPlot As Double
        Public Maximum As Double
        Public MaxRefPt As Double
        Public MaxRefPtStr As String
        Public MinLine As Double
        Public MinLineStr As String
        Public MinHold As String
        Public MinorValue() As Double ' used only to determine log START Value
        Public MinPlot As Double
        Public Minimum As Double
        Public MinRefPt As Double
        Public MinRefPtStr As String
        Public MajorCount As Integer
        Public MajorCountIn As Integer
        Public MajorUnit As Double
        Public MajorUnitIn As Double
        Public MajorUnitType As Integer
        Public MajorType As Integer
        Public MajorList As String
        Public MinorCount As Integer
        Public MinorCountIn As Integer
        Public MinorType As Integer
        Public MinorList As String
        Public NumMinorValues As Double
        Public NumRefs As Integer
        Public Position As Integer
        ''' <summary>
        ''' RefLab and RefValue are parallel arrays. ReDim gives both NumRefs + 1 slots, and entry i
        ''' of one pairs with entry i of the other in the settings string.
        ''' </summary>
        Public RefLab() As String
        Public RefValue() As Double
        Public LabHeight As Single
        Public LabWidth As Single
        Public Rotation As Single
        Public Type As Integer
        Public NMajor As Integer
        Public NMinor As Integer
        Public XMajor() As Double
        Public XMinor() As Double

        ''' <summary>
        ''' Format and Label go through their own Clone, and each array that is not Nothing is
        ''' duplicated with Array.Clone. That copy is shallow, but the elements are Doubles and
        ''' immutable Strings, so changing the copy's arrays leaves the original's alone. Arrays
        ''' that are Nothing stay Nothing.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim NewStructure As New RefStructure
            NewStructure.Version = Version
            NewStructure.Active = Active
            NewStructure.Characters = Characters
            NewStructure.DataMax = DataMax
            NewStructure.DataMin = DataMin
            NewStructure.DataMaxNice = DataMaxNice
            NewStructure.DataMinNice = DataMinNice
            NewStructure.Decimals = Decimals
            NewStructure.DecimalsIn = DecimalsIn
            NewStructure.Format = CType(Format.Clone, NumberFormatStructure)
            NewStructure.ExtendMinorTicks = ExtendMinorTicks
            NewStructure.Label = CType(Label.Clone, TextLineStructure)
            NewStructure.MaxLine = MaxLine
            NewStructure.MaxLineStr = MaxLineStr
            NewStructure.MaxHold = MaxHold
            NewStructure.MaxPlot = MaxPlot
            NewStructure.Maximum = Maximum
            NewStructure.MaxRefPt = MaxRefPt
            NewStructure.MaxRefPtStr = MaxRefPtStr
            NewStructure.MinLine = MinLine
            NewStructure.MinLineStr = MinLineStr
            NewStructure.MinHold = MinHold
            If MinorValue Is Nothing = False Then NewStructure.MinorValue = CType(MinorValue.Clone, Double())
            NewStructure.MinPlot = MinPlot
            NewStructure.Minimum = Minimum
            NewStructure.MinRefPt = MinRefPt
            NewStructure.MinRefPtStr = MinRefPtStr
            NewStructure.MajorCount = MajorCount
            NewStructure.MajorCountIn = MajorCountIn
            NewStructure.MajorUnit = MajorUnit
            NewStructure.MajorUnitIn = MajorUnitIn
            NewStructure.MajorUnitType = MajorUnitType
            NewStructure.MajorType = MajorType
            NewStructure.MajorList = MajorList
            NewStructure.MinorCount = MinorCount
            NewStructure.MinorCountIn = MinorCountIn
            NewStructure.MinorType = MinorType
            NewStructure.MinorList = MinorList
            NewStructure.NumMinorValues = NumMinorValues
            NewStructure.NumRefs = NumRefs
            NewStructure.Position = Position
            If RefLab Is Nothing = False Then NewStructure.RefLab = CType(RefLab.Clone, String())
            If RefValue Is Nothing = False Then NewStructure.RefValue = CType(RefValue.Clone, Double())
            NewStructure.LabHeight = LabHeight
            NewStructure.LabWidth = LabWidth
            NewStructure.Rotation = Rotation
            NewStructure.Type = Type
            NewStructure.NMajor = NMajor
            NewStructure.NMinor = NMinor
            If XMajor Is Nothing = False Then NewStructure.XMajor = CType(XMajor.Clone, Double())
            If XMinor Is Nothing = False Then NewStructure.XMinor = CType(XMinor.Clone, Double())
            Return NewStructure
        End Function

        ''' <summary>
        ''' Splits St on ReportSettings.RefSeparator. Nineteen or fewer records select the default
        ''' set. Otherwise 27 fixed fields are read from Temp(1) onward, followed by the value/label
        ''' pairs, in the order ToSettingsString writes them.
        ''' </summary>
        Friend Sub ParseSettings(ByVal St As String)
            Dim Temp() As String = {StringTable2.GetText(2624)}

            Dim NumRecords As Integer = LineParser.ParseFields(St, ReportSettings.RefSeparator, Temp)
            ' The default set gives a range of 0 to 1, two major and two minor counts, eight
            ' characters and ten reference values; every other stored field gets an empty string
            ' or zero, except ExtendMinorTicks and MajorUnitType, which are 1.
            If NumRecords <= 19 Then ' put in a default Value

                Version = 0

                Active = 0
                Characters = 8
                DecimalsIn = 0
                Format.Deserialize(StringTable2.GetText(50052))
                ExtendMinorTicks = 1
                Label.ParseFromString(StringTable2.GetText(50052))
                MaxHold = ""
                MaxLineStr = ""
                MaxRefPtStr = ""
                Maximum = 1.0#
                MinHold = ""
                MinLineStr = ""
                MinRefPtStr = ""
                Minimum = 0.0#
                MajorCountIn = 2
                MajorUnitIn = 0.0#
                MajorUnitType = 1
                MajorList = ""
                MajorType = 0
                MinorCountIn = 2
                MinorList = ""
                MinorType = 0
                Position = 0
                Rotation = 0.0F
                Type = 0
                ' With NumRefs = 10 the arrays get indices 0 to 10. The loop fills 1 to 10 with
                ' RefValue(i) = i and empty labels, which leaves RefValue(0) at 0 and RefLab(0) as
                ' Nothing from the fresh ReDim.
                NumRefs = 10
                ReDim RefValue(NumRefs), RefLab(NumRefs)
                Dim i As Integer
                For i = 1 To NumRefs
                    RefValue(i) = CDbl(i)
                    RefLab(i) = ""
                Next
            Else
                Dim i As Integer
                Dim j As Integer = 0
                j = j + 1
                Version = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Active = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Characters = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                DecimalsIn = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Format.Deserialize(Temp(j))
                j = j + 1
                ExtendMinorTicks = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Label.ParseFromString(Temp(j))
                j = j + 1
                ' The Hold, Line and RefPt string fields are stored as raw text with no
                ' conversion.
                MaxHold = Temp(j)
                j = j + 1
                MaxLineStr = Temp(j)
                j = j + 1
                MaxRefPtStr = Temp(j)
                j = j + 1
                Maximum = ColorConversion.ToDouble2(Temp(j))
                j = j + 1
                MinHold = Temp(j)
                j = j + 1
                MinLineStr = Temp(j)
                j = j + 1
                MinRefPtStr = Temp(j)
                j = j + 1
                Minimum = ColorConversion.ToDouble2(Temp(j))
                j = j + 1
                MajorCountIn = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                MajorList = Temp(j)
                j = j + 1
                MajorUnitIn = ColorConversion.ToDouble2(Temp(j))
                j = j + 1
                MajorUnitType = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                MajorType = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                MinorCountIn = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                MinorList = Temp(j)
                j = j + 1
                MinorType = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Position = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                Rotation = CSng(Temp(j))
                j = j + 1
                Type = CInt(ColorConversion.ToDouble2(Temp(j)))
                j = j + 1
                ' NumRefs comes from the data and sizes both arrays before the pairs are read.
                NumRefs = CInt(ColorConversion.ToDouble2(Temp(j)))
                ReDim RefValue(NumRefs), RefLab(NumRefs)

                ' Reads NumRefs + 1 value/label pairs into indices 0 through NumRefs, matching
                ' ToSettingsString. With NumRefs = 3 this reads 8 fields
                ' after the 27 fixed ones, ending at Temp(35).
                For i = 0 To NumRefs
                    j = j + 1
                    RefValue(i) = CDbl(Temp(j))
                    j = j + 1
                    RefLab(i) = Temp(j)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Produces the string ParseSettings reads, joined by ReportSettings.RefSeparator: the same
        ''' 27 fixed fields, then NumRefs + 1 value/label pairs. RefValue and RefLab must both have
        ''' at least NumRefs + 1 elements, or the loop runs past their ends.
        ''' </summary>
        Friend Function ToSettingsString() As String
            Dim St As String = Version.ToString
            Dim S As String = ReportSettings.RefSeparator
            St &= S & Active.ToString
            St &= S & Characters.ToString
            St &= S & DecimalsIn.ToString
            St &= S & Format.Serialize
            St &= S & ExtendMinorTicks.ToString
            St &= S & Label.SerializeToString
            ' String fields are appended raw. The & operator treats a Nothing string as empty
            ' text, so a Nothing field becomes an empty field.
            St &= S & MaxHold
            St &= S & MaxLineStr
            St &= S & MaxRefPtStr
            St &= S & Maximum.ToString
            St &= S & MinHold
            St &= S & MinLineStr
            St &= S & MinRefPtStr
            St &= S & Minimum.ToString
            St &= S & MajorCountIn.ToString
            St &= S & MajorList
            St &= S & MajorUnitIn.ToString
            St &= S & MajorUnitType.ToString
            St &= S & MajorType.ToString
            St &= S & MinorCountIn.ToString
            St &= S & MinorList
            St &= S & MinorType.ToString
            St &= S & Position.ToString
            St &= S & Rotation.ToString
            St &= S & Type.ToString
            St &= S & NumRefs.ToString
            ' Index 0 is written too. After the default set from ParseSettings, that pair comes
            ' out as value 0 and an empty label.
            For i As Integer = 0 To NumRefs
                St &= S & CStr(RefValue(i))
                St &= S & RefLab(i)
            Next
            ToSettingsString = St
        End Function

    End Structure

    '************************ END REFERENCE STRUCTURE **************************
    '************************ END REFERENCE STRUCTURE **************************
    '************************ END REFERENCE STRUCTURE **************************

    '************************ BEGIN ROSE PLOT STRUCTURE **************************
    '************************ BEGIN ROSE PLOT STRUCTURE **************************
    '************************ BEGIN ROSE PLOT STRUCTURE **************************

    <Serializable()> _
    Partial Structure RosePlotType
        Implements ICloneable
        Public Version As Integer
        ''' <summary>
        ''' Axis, GridLine1, GridLine2, Line, Order, ExtraLines and ExtraLineAddEnds are arrays and
        ''' therefore references. Assigning a RosePlotType to another variable copies those
        ''' references, so both copies share the same arrays.
        ''' </summary>
        Public Axis() As AxisParmsType
        Public DataLimits As DataLimitsType
        Public GridLine1() As Line1Type 'Set 1 - Vert Grid-Line(s)
        Public GridLine2() As Line1Type 'Set 2 - Horiz Grid-Line(s)
        Public Line() As ActiveLineStructure
        Public Labs As TitlesStructure ' object for axis titles, etc.
        Public Legend As LegendType
        Public Meta As MetaType
        ''' <summary>
        ''' Metafile is likewise a reference to one metafile object, so a structure copied by
        ''' assignment shares that object.
        ''' </summary>
        Public Metafile As Imaging.Metafile
        Public MFName As String
        Public NumItems As Integer
        Public NumLines As Integer   ' total lines in entire plot (sum over all axes)
        Public NumOrder As Integer   ' Set 2 - number of labels on y-axis
        Public NumSyms As Integer    ' total symbols in plot (sum over all axes)
        Public NumSymRefs As Integer ' Set 1 - number of labels on x-axis
        Public Order() As Integer
        Public PlotData As PlotDataType
        ' Number of extra lines on all GROUPS, plus grid lines
        Public NumExtraLines As Integer
        Public ExtraLines() As ExtraLineStructure
        Public ExtraLineAddEnds() As LineAddEndsType
        ' Group and extra symbol storage.
        Public Symbols As SymbolGroupsStructure
        Public ExtraSymbols As SymbolGroupsStructure
        Public Xfactor As Double
        Public Yfactor As Double
        Public DataType As Integer
        Public MagnitudeType As Integer
        Public Direction As Integer
        Public ReferenceAngle As Integer
        Public InteriorObjects As Integer
        Public InteriorObjectsRadius As Integer
        Public InteriorObjectsBins As Integer
        Public InteriorObjectsMax As Integer
        Public ShowInteriorObjectsFills As Integer
        Public InteriorObjectsFills As FillGroupsStructure
        Public ShowInteriorObjectsBorders As Integer
        Public InteriorObjectsBorders As LineType
        Public RawDataBins As Integer
        Public RawDataRadius As Integer
        Public RawDataWidth As Integer  ' = 10 x (1.96 x STDEV / BinWidth)
        Public ShowMeanSymbols As Integer
        Public MeanSymbols As SymbolGroupsStructure
        Public MeanSymbolRadius As Integer
        Public ShowReferenceCircle As Integer
        Public ReferenceCircle As LineGroupsStructure
        Public ReferenceCircleAddEnds As LineAddEndsType
        Public ReferenceCircleRadius As Integer
        Public ShowMeanLines As Integer
        Public MeanLines As LineType         ' symbols and label options as well.
        Public MeanLineRadius As Integer
        Public GroupDisplay As Integer
        Public RosePetalWidth As Integer
        Public HistogramBasePercent As Integer
        Public NumMagnitudeCircles As Integer
        Public NumRadialAxes As Integer
        Public MagnitudeCircles As LineGroupsStructure
        Public MagnitudeCirclesAddEnds As LineAddEndsType
        Public MagnitudeLine As LineGroupsStructure     '06/30/2010
        Public MagnitudeLineAddEnds As LineAddEndsType
        Public RadialAxesLine As LineGroupsStructure    '06/30/2010
        Public RadialAxesLineAddEnds As LineAddEndsType
        Public AlternateBinFill1 As FillStructure
        Public AlternateBinFill2 As FillStructure
        Public MagnitudeLabelFont As TextLineStructure
        Public ShowMagnitudeCircles As Integer
        Public ShowMagnitudeLabels As Integer
        Public ShowMagnitudeLine As Integer
        Public ShowAlternateBinFill As Integer
        Public MagnitudeLabelAngle As Integer   ' used as "Percent of full circle" with buttons installed
        Public MagnitudeLabelFormat As NumberFormatStructure
        Public MagnitudeLabelShiftHorizontal As Integer
        Public MagnitudeLabelShiftVertical As Integer
        Public ReferenceCircleNumMajorTicks As Integer
        Public ReferenceCircleNumMinorTicks As Integer
        Public ReferenceCircleLabelFormat As NumberFormatStructure
        Public ReferenceCircleLabelRadiusAdd As Integer
        Public ShowReferenceCircleLabels As Integer
        Public ShowReferenceCircleMajorTickmarks As Integer
        Public ShowReferenceCircleMinorTickmarks As Integer
        Public ReferenceCircleLabelFont As TextLineStructure
        Public ReferenceCircleMajorTickmarkFormat As TickmarkStructure
        Public ReferenceCircleMinorTickmarkFormat As TickmarkStructure
        Public LegendSymbolColorFrom As Integer
        'variables used for properly bounding the rectangle around the rose plot
        Public BinOffset As Single
        Public BinOffsetData As Single
    End Structure

End Module
End Namespace
