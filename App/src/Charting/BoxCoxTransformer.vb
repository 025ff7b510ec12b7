Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports RENLEVO
Namespace Charting
Module BoxCoxTransformer
#Region "Methods"
	Public Function FormatLabel(ByVal label As String, ByVal value As Double, ByVal shift As Double, ByVal valueFormat As String, ByVal shiftFormat As String) As String


		'Combine a variable number with a format
		'This function is important when you are labeling a plot and allowing the
		'   user to choose the format.

		Dim StrNum As String
		Dim R As String
		R = ""
		' A nonzero shift wraps the label, e.g. label "Y" with shift 5 gives "(Y 5)" before the
		' value.
		If shift <> 0 Then
			StrNum = "(" & label & " " & FormatHelpers.FormatNumber(shift, shiftFormat) & ")"
		Else
			StrNum = label
		End If
		' A zero value gives "Log(label)" with no number.
		If value = 0 Then
			R = "Log(" & StrNum & ")"
		Else
			R = StrNum & " " & FormatHelpers.FormatNumber(value, valueFormat)
		End If

		FormatLabel = R

	End Function

	Public Sub ComputeGeometricMean(ByVal values() As Double, ByRef geoValues() As Double, ByRef boxCox As StatisticalTypes.BoxCoxType)
		'Purpose: Calculate Geometric Mean of data after accounting for delta inputs
		Dim z As Double
		Dim X As Double
		Dim i As Integer
		Dim j As Double

		RankUtilities.SortValues2(boxCox.NumNotMissing, values)
		ReDim geoValues(boxCox.NumNotMissing)

		boxCox.GeoCnt = 0
		boxCox.GeoMean = 0
		' Empty input leaves GeoCnt and GeoMean at 0.
		If boxCox.NumNotMissing <= 0 Then Exit Sub

		Select Case boxCox.DeltaType
			Case 0 'Min observed value
				boxCox.Delta = 0
			Case 1 'Given by user, already in the base units
			Case 2 'The default value, used only to ensure the geometric mean is > 0
				' YMinimum -2 and YMaximum 8 give X = 10 and Delta = 2.1, so the smallest shifted
				' value is 0.1.
				If boxCox.YMinimum <= 0 Then
					X = boxCox.YMaximum - boxCox.YMinimum
					If X = 0 Then X = 1
					boxCox.Delta = -boxCox.YMinimum + X * 0.01
				Else
					boxCox.Delta = 0
				End If
		End Select

		For i = 1 To boxCox.NumNotMissing
			z = values(i) + boxCox.Delta
			' Log needs z > 0; other values are dropped.
			If z > 0 Then
				boxCox.GeoCnt = boxCox.GeoCnt + 1
				geoValues(boxCox.GeoCnt) = z
				boxCox.GeoMean = boxCox.GeoMean + Log(z)
			End If
		Next i
		If boxCox.GeoCnt > 0 Then
			j = boxCox.GeoMean / boxCox.GeoCnt
			' Exp of the mean log, e.g. 1, 4, 16 gives 4.
			boxCox.GeoMean = Exp(j)
		Else
			boxCox.GeoMean = 0
			'Throw away all the data (it can't be used)
		End If
		' The caller's count shrinks to the values actually used.
		boxCox.NumNotMissing = boxCox.GeoCnt
		ReDim Preserve geoValues(boxCox.GeoCnt)

	End Sub


#End Region
End Module
End Namespace
