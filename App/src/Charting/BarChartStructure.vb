' Holds every setting for one bar or Pareto-style chart as public fields, and lets a caller
' duplicate those settings through ICloneable. Clone builds a new value field by field. Plain
' numbers, enums and strings are assigned directly. Nested chart settings are copied through their
' own Clone methods, and arrays are rebuilt element by element. The Metafile is the one object
' whose reference is shared between the original and the copy.
Imports System.Drawing.Imaging

Namespace Charting
Partial Module BarChartRenderer
	
#Region "Partially Copied BarChartStructure (second definition)"
	
	Partial Public Structure BarChartStructure
		Implements ICloneable

		Public Version As Integer
		Public Axis() As ChartStructures.AxisParmsType
		Public AxisScale As BRAVATRO.Enums._ParetoScale
		Public BarExtendLine As ChartStructures.Line1Type
		Public CustomExtendLine As BRAVATRO.Enums._YesNo
		Public BarS As BoxPlotModule.BarStructure
		Public BD As ChartStructures.BoxDataType
		Public CumLine As ChartStructures.Line1Type
		Public DataLabel As ChartStructures.TextLineStructure
		Public DataLabelPct As ChartStructures.TextLineStructure
		Public DataLabelFormat As ChartStructures.NumberFormatStructure
		Public DataLabelFormatPct As ChartStructures.NumberFormatStructure
		Public DataLabelPosition As Integer
		Public Ex As ChartStructures.DataLimitsType
		Public ExtraLines() As ChartStructures.ExtraLineStructure
		Public ExtraLineAddEnds() As ChartStructures.LineAddEndsType
		Public ExtraSymbols As ChartStructures.SymbolGroupsStructure
		Public Formtype As BRAVATRO.Enums._FormType
		Public GapGroup As Integer
		Public GapSubgroup As Integer
		Public GridLine1() As ChartStructures.Line1Type
		Public GridLine2() As ChartStructures.Line1Type
		Public Line() As ChartStructures.ActiveLineStructure
		Public Labs As ChartStructures.TitlesStructure
		Public Legend As ChartStructures.LegendType
		Public Meta As ChartStructures.MetaType
		Public MF As Metafile
		Public MFName As String
		Public NumExtraLines As Integer
		Public NumFactors As Integer
		Public NumItems As Integer
		Public NumLines As Integer
		Public NumOrder As Integer
		Public NumSyms As Integer
		Public NumSymRefs As Integer
		Public Order() As Integer
		Public OtherActive As Integer
		Public OtherLabel As String
		Public OtherValue As String
		Public PD As ChartStructures.PlotDataType
		Public SortOrder As BRAVATRO.Enums._SortOrder
		Public NumExtensionLines As Integer
		Public ExtensionLines() As ChartStructures.ExtraLineStructure
		Public ExtensionLineAddEnds() As ChartStructures.LineAddEndsType
		Public NumObjects As Integer
		Public ObjOrder() As Integer
		Public Xfactor As Double
		Public Yfactor As Double
		Public BarFillToValue As Double
		Public BarFillDirection As BRAVATRO.Enums._BarFillDirection
		Public PlotType As PlotKind

		''' <summary>
		''' Returns the copy boxed as Object, so callers must CType it back to BarChartStructure.
		''' The method is Friend, but any code holding the value through the ICloneable interface
		''' can still call it.
		''' </summary>
		Friend Function Clone() As Object Implements ICloneable.Clone
			' A new structure starts with every field at its default. Any array skipped below
			' because it is Nothing therefore stays Nothing in the copy, rather than becoming an
			' empty array.
			Dim myBarChartStructure As New BarChartStructure

			myBarChartStructure.Version = Version

			' The Nothing check is needed because GetUpperBound on a null array throws. For an
			' empty array, GetUpperBound returns -1, ReDim Axis(-1) makes an empty array and the
			' loop never runs. With three axes, N is 2, the new array gets slots 0 to 2, and each
			' slot is filled.
			If Not (Axis Is Nothing) Then
				Dim N As Integer = Axis.GetUpperBound(0)
				ReDim myBarChartStructure.Axis(N)
				For I As Integer = 0 To N
					' Each element's Clone returns Object and is cast back. Copying through Clone,
					' rather than assigning the whole array, gives the copy its own array and its
					' own element copies.
					myBarChartStructure.Axis(I) = CType(Axis(I).Clone, ChartStructures.AxisParmsType)
				Next
			End If

			myBarChartStructure.AxisScale = AxisScale
			' These single nested settings have their Clone called without the Nothing check that
			' the array fields get.
			myBarChartStructure.BarExtendLine = CType(BarExtendLine.Clone, ChartStructures.Line1Type)
			myBarChartStructure.CustomExtendLine = CustomExtendLine
			myBarChartStructure.BarS = CType(BarS.Clone, BoxPlotModule.BarStructure)
			myBarChartStructure.BD = CType(BD.Clone, ChartStructures.BoxDataType)
			myBarChartStructure.CumLine = CType(CumLine.Clone, ChartStructures.Line1Type)
			myBarChartStructure.DataLabel = CType(DataLabel.Clone, ChartStructures.TextLineStructure)
			myBarChartStructure.DataLabelPct = CType(DataLabelPct.Clone, ChartStructures.TextLineStructure)
			myBarChartStructure.DataLabelFormat = CType(DataLabelFormat.Clone, ChartStructures.NumberFormatStructure)
			myBarChartStructure.DataLabelFormatPct = CType(DataLabelFormatPct.Clone, ChartStructures.NumberFormatStructure)
			myBarChartStructure.DataLabelPosition = DataLabelPosition
			myBarChartStructure.Ex = CType(Ex.Clone, ChartStructures.DataLimitsType)

			If Not (ExtraLines Is Nothing) Then
				Dim N As Integer = ExtraLines.GetUpperBound(0)
				ReDim myBarChartStructure.ExtraLines(N)
				For I As Integer = 0 To N
					myBarChartStructure.ExtraLines(I) = CType(ExtraLines(I).Clone, ChartStructures.ExtraLineStructure)
				Next
			End If

			If Not (ExtraLineAddEnds Is Nothing) Then
				Dim N As Integer = ExtraLineAddEnds.GetUpperBound(0)
				ReDim myBarChartStructure.ExtraLineAddEnds(N)
				For I As Integer = 0 To N
					myBarChartStructure.ExtraLineAddEnds(I) = CType(ExtraLineAddEnds(I).Clone, ChartStructures.LineAddEndsType)
				Next
			End If

			myBarChartStructure.ExtraSymbols = CType(ExtraSymbols.Clone, ChartStructures.SymbolGroupsStructure)
			myBarChartStructure.Formtype = Formtype
			myBarChartStructure.GapGroup = GapGroup
			myBarChartStructure.GapSubgroup = GapSubgroup

			If Not (GridLine1 Is Nothing) Then
				Dim N As Integer = GridLine1.GetUpperBound(0)
				ReDim myBarChartStructure.GridLine1(N)
				For I As Integer = 0 To N
					myBarChartStructure.GridLine1(I) = CType(GridLine1(I).Clone, ChartStructures.Line1Type)
				Next
			End If

			If Not (GridLine2 Is Nothing) Then
				Dim N As Integer = GridLine2.GetUpperBound(0)
				ReDim myBarChartStructure.GridLine2(N)
				For I As Integer = 0 To N
					myBarChartStructure.GridLine2(I) = CType(GridLine2(I).Clone, ChartStructures.Line1Type)
				Next
			End If

			If Not (Line Is Nothing) Then
				Dim N As Integer = Line.GetUpperBound(0)
				ReDim myBarChartStructure.Line(N)
				For I As Integer = 0 To N
					myBarChartStructure.Line(I) = CType(Line(I).Clone, ChartStructures.ActiveLineStructure)
				Next
			End If

			myBarChartStructure.Labs = CType(Labs.Clone, ChartStructures.TitlesStructure)
			myBarChartStructure.Legend = CType(Legend.Clone, ChartStructures.LegendType)
			myBarChartStructure.Meta = CType(Meta.Clone, ChartStructures.MetaType)
			' Metafile is a reference type, so this copies only the reference. The original and
			' the clone point at the same Metafile object, so disposing or replacing its contents
			' through one is seen by the other.
			myBarChartStructure.MF = MF
			myBarChartStructure.MFName = MFName
			' The Num count fields are copied as plain values and never compared with the lengths
			' of the arrays they sit beside. Code that resizes an array in the copy must update
			' the matching count itself.
			myBarChartStructure.NumExtraLines = NumExtraLines
			myBarChartStructure.NumFactors = NumFactors
			myBarChartStructure.NumItems = NumItems
			myBarChartStructure.NumLines = NumLines
			myBarChartStructure.NumOrder = NumOrder
			myBarChartStructure.NumSyms = NumSyms
			myBarChartStructure.NumSymRefs = NumSymRefs
			If Not (Order Is Nothing) Then
				' Array.Clone on an Integer array yields a new array holding the same values, so
				' sorting or editing the copy's Order leaves the original's Order untouched.
				myBarChartStructure.Order = CType(Order.Clone, Integer())
			End If
			myBarChartStructure.OtherActive = OtherActive
			myBarChartStructure.OtherLabel = OtherLabel
			myBarChartStructure.OtherValue = OtherValue
			myBarChartStructure.PD = CType(PD.Clone, ChartStructures.PlotDataType)
			myBarChartStructure.SortOrder = SortOrder
			myBarChartStructure.NumExtensionLines = NumExtensionLines
			' Uses the same rebuild-and-clone pattern as ExtraLines, so an empty ExtensionLines
			' array gives an empty copy and Nothing gives Nothing.
			If Not (ExtensionLines Is Nothing) Then
				Dim N As Integer = ExtensionLines.GetUpperBound(0)
				ReDim myBarChartStructure.ExtensionLines(N)
				For I As Integer = 0 To N
					myBarChartStructure.ExtensionLines(I) = CType(ExtensionLines(I).Clone, ChartStructures.ExtraLineStructure)
				Next
			End If

			If Not (ExtensionLineAddEnds Is Nothing) Then
				Dim N As Integer = ExtensionLineAddEnds.GetUpperBound(0)
				ReDim myBarChartStructure.ExtensionLineAddEnds(N)
				For I As Integer = 0 To N
					myBarChartStructure.ExtensionLineAddEnds(I) = CType(ExtensionLineAddEnds(I).Clone, ChartStructures.LineAddEndsType)
				Next
			End If

			myBarChartStructure.NumObjects = NumObjects
			If Not (ObjOrder Is Nothing) Then
				' Copied the same way as Order, giving the clone an independent integer array.
				myBarChartStructure.ObjOrder = CType(ObjOrder.Clone, Integer())
			End If
			myBarChartStructure.Xfactor = Xfactor
			myBarChartStructure.Yfactor = Yfactor

			myBarChartStructure.BarFillToValue = BarFillToValue
			myBarChartStructure.BarFillDirection = BarFillDirection
			myBarChartStructure.PlotType = PlotType

			' Returning the structure as Object boxes it. Later changes to the unboxed copy do not
			' alter this instance's fields.
			Return myBarChartStructure
		End Function
	End Structure 'BarChartStructure
	
#End Region
End Module
End Namespace
