' Fills the shared ReportSettings.SymbolTable with seventeen fixed lists of integer codes, builds
' gradient or solid brushes from chart fill descriptions, compares two gradients, and runs the
' modal editor for a border box. InitSymbolTables must run before anything reads SymbolTable,
' because it allocates D and each table's Code array. The brush builders share one recipe: a
' LinearGradientBrush is shaped from fill.Bounds, a ColorBlend of Gradient.N + 2 entries is passed
' with fill to a blend helper, and a clone of the brush is handed back through the ByRef
' parameter. ShowBorderBoxDialog edits a copy of the caller's border box and writes back either
' the dialog's result or an untouched snapshot.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Module ChartHelpers
	
	''' <summary>
	''' Rebuilds every table from scratch on each call, so codes put into SymbolTable elsewhere are
	''' replaced. Each table follows one pattern: K starts at -1, each code is written at K + 1, and
	''' the final K becomes that table's N.
	''' </summary>
	Public Sub InitSymbolTables()
		
		'Set Default Text Symbols
		ReportSettings.SymbolTable.N = 16
		' N is the highest index, not a count: N = 16 gives tables D(0) through D(16).
		ReDim ReportSettings.SymbolTable.D(ReportSettings.SymbolTable.N)
		
		Dim I As Integer
		Dim K As Integer
		
		' Table 0 holds 26 upper-case letters, 26 lower-case letters and 10 digits at indexes 0 to
		' 61, then 15 further codes, so its N ends at 76.
		With ReportSettings.SymbolTable.D(0)
			.FixedFontName = ""
			K = -1
			' Every table is filled into a scratch array of 257 slots, indexes 0 to 256; a list
			' longer than 257 codes would raise IndexOutOfRangeException before the trim below.
			ReDim .Code(256)
			For I = Asc("A") To Asc("Z")
				K = K + 1
				.Code(K) = I
			Next 
			For I = Asc("a") To Asc("z")
				K = K + 1
				.Code(K) = I
			Next 
			For I = Asc("0") To Asc("9")
				K = K + 1
				.Code(K) = I
			Next 
			K = K + 1
			.Code(K) = 189
			K = K + 1
			.Code(K) = &H2153
			K = K + 1
			.Code(K) = &H2154
			K = K + 1
			.Code(K) = 188
			K = K + 1
			.Code(K) = 190
			K = K + 1
			.Code(K) = &H2155
			K = K + 1
			.Code(K) = &H2156
			K = K + 1
			.Code(K) = &H2157
			K = K + 1
			.Code(K) = &H2158
			K = K + 1
			.Code(K) = &H2159
			K = K + 1
			.Code(K) = &H215A
			K = K + 1
			.Code(K) = &H215B
			K = K + 1
			.Code(K) = &H215C
			K = K + 1
			.Code(K) = &H215D
			K = K + 1
			.Code(K) = &H215E
			' ReDim Preserve trims the array so its upper bound equals N, so a loop from 0 To N
			' and one to UBound cover the same entries.
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		' Table 1 joins five ranges of 73, 20, 15, 15 and 30 codes, 153 in all, giving N = 152.
		With ReportSettings.SymbolTable.D(1)
			.FixedFontName = ""
			K = -1
			ReDim .Code(256)
			For I = &H24B6 To &H24FE
				K = K + 1
				.Code(K) = I
			Next 
			For I = &H2460 To &H2473
				K = K + 1
				.Code(K) = I
			Next 
			For I = &H3251 To &H325F
				K = K + 1
				.Code(K) = I
			Next 
			For I = &H32B1 To &H32BF
				K = K + 1
				.Code(K) = I
			Next 
			For I = &H2776 To &H2793
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With

        ' Tables 2 and 3 are each one unbroken run of 256 codes, which exactly fills indexes 0 to
        ' 255 of the scratch array and leaves N = 255.
        With ReportSettings.SymbolTable.D(2)
            .FixedFontName = ""
            K = -1
            ReDim .Code(256)
            For I = &H600 To &H6FF
                K = K + 1
                .Code(K) = I
            Next
            .N = K
            ReDim Preserve .Code(.N)
        End With

        With ReportSettings.SymbolTable.D(3)
            .FixedFontName = ""
            K = -1
            ReDim .Code(256)
            For I = &H400 To &H4FF
                K = K + 1
                .Code(K) = I
            Next
            .N = K
            ReDim Preserve .Code(.N)
        End With

        ' Codes are stored in the order appended, not sorted: two runs of 25, eight single codes,
        ' the ranges 938 to 944, 970 to 974 and 976 to 1023, then three more codes, 121 entries
        ' with N = 120.
        With ReportSettings.SymbolTable.D(4)
            .FixedFontName = ""
            K = -1
            ReDim .Code(256)
            For I = 913 To 937
                K = K + 1
                .Code(K) = I
            Next
            For I = 945 To 969
                K = K + 1
                .Code(K) = I
            Next
            K = K + 1
            .Code(K) = 902
            K = K + 1
            .Code(K) = 904
            K = K + 1
            .Code(K) = 905
            K = K + 1
            .Code(K) = 906
            K = K + 1
            .Code(K) = 908
            K = K + 1
            .Code(K) = 910
            K = K + 1
            .Code(K) = 911
            K = K + 1
            .Code(K) = 912
            For I = 938 To 944
                K = K + 1
                .Code(K) = I
            Next
            For I = 970 To 974
                K = K + 1
                .Code(K) = I
            Next
            For I = 976 To 1023
                K = K + 1
                .Code(K) = I
            Next
            K = K + 1
            .Code(K) = 891
            K = K + 1
            .Code(K) = 892
            K = K + 1
            .Code(K) = 893
            .N = K
            ReDim Preserve .Code(.N)
        End With

        With ReportSettings.SymbolTable.D(5)
            .FixedFontName = ""
            K = -1
            ReDim .Code(256)
            For I = &H5D0 To &H5EA
                K = K + 1
                .Code(K) = I
            Next
            For I = &H5F0 To &H5F4
                K = K + 1
                .Code(K) = I
            Next
            For I = &H5A4 To &H5C7
                K = K + 1
                .Code(K) = I
            Next

            .N = K
            ReDim Preserve .Code(.N)
        End With

		' Table 6 maps index to code one-to-one, so Code(i) = i for i from 0 to 255.
		With ReportSettings.SymbolTable.D(6)
			.FixedFontName = ""
			K = -1
			ReDim .Code(256)
			ReDim .Code(256)
			For I = 0 To 255
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		' Ten single codes come first, and the two ranges after them skip &H20AC, which already
		' sits at index 2, so no code appears twice.
		With ReportSettings.SymbolTable.D(7)
			.FixedFontName = ""
			K = -1
			ReDim .Code(256)
			K = K + 1
			.Code(K) = 36
			K = K + 1
			.Code(K) = 162
			K = K + 1
			.Code(K) = &H20AC
			K = K + 1
			.Code(K) = 165
			K = K + 1
			.Code(K) = 163
			K = K + 1
			.Code(K) = &H20A3
			K = K + 1
			.Code(K) = &H20A4
			K = K + 1
			.Code(K) = &H20A0
			K = K + 1
			.Code(K) = &H20A1
			K = K + 1
			.Code(K) = &H20A2
			For I = &H20A5 To &H20AB
				K = K + 1
				.Code(K) = I
			Next 
			For I = &H20AD To &H20B5
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		' Runs of 15, 7, 6, 4 and 4 codes plus 12 single codes make 48 entries, so N = 47.
		With ReportSettings.SymbolTable.D(8)
			.FixedFontName = ""
			K = -1
			ReDim .Code(256)
			For I = 33 To 47
				K = K + 1
				.Code(K) = I
			Next 
			For I = 58 To 64
				K = K + 1
				.Code(K) = I
			Next 
			For I = 91 To 96
				K = K + 1
				.Code(K) = I
			Next 
			For I = 123 To 126
				K = K + 1
				.Code(K) = I
			Next 
			For I = 145 To 148
				K = K + 1
				.Code(K) = I
			Next 
			K = K + 1
			.Code(K) = 150
			K = K + 1
			.Code(K) = 152
			K = K + 1
			.Code(K) = 169
			K = K + 1
			.Code(K) = 174
			K = K + 1
			.Code(K) = 176
			K = K + 1
			.Code(K) = 182
			K = K + 1
			.Code(K) = 191
			K = K + 1
			.Code(K) = 215
			K = K + 1
			.Code(K) = 247
			K = K + 1
			.Code(K) = 448
			K = K + 1
			.Code(K) = 449
			K = K + 1
			.Code(K) = 450
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		' From table 9 on, FixedFontName is looked up through StringTable2 instead of left empty;
		' tables 9 to 13 use the same lookup. This table gets 91 codes, one single, 39 more and
		' two singles, 133 entries with N = 132.
		With ReportSettings.SymbolTable.D(9)
			.FixedFontName = StringTable2.GetText(2164)
			K = -1
			ReDim .Code(256)
			For I = 8592 To 8682
				K = K + 1
				.Code(K) = I
			Next 
			K = K + 1
			.Code(K) = 10132
			For I = 10136 To 10174
				K = K + 1
				.Code(K) = I
			Next 
			K = K + 1
			.Code(K) = 10548
			K = K + 1
			.Code(K) = 10549
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		With ReportSettings.SymbolTable.D(10)
			.FixedFontName = StringTable2.GetText(2164)
			K = -1
			ReDim .Code(256)
			For I = 10005 To 10016
				K = K + 1
				.Code(K) = I
			Next 
			K = K + 1
			.Code(K) = 10018
			K = K + 1
			.Code(K) = 10019
			K = K + 1
			.Code(K) = 10020
			K = K + 1
			.Code(K) = 10021
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		' Code 10017 is placed between the two ranges, out of numeric order; the table has 1 + 8 +
		' 1 + 27 + 1 = 38 entries, N = 37.
		With ReportSettings.SymbolTable.D(11)
			.FixedFontName = StringTable2.GetText(2164)
			K = -1
			ReDim .Code(256)
			K = K + 1
			.Code(K) = 10022
			For I = 10025 To 10032
				K = K + 1
				.Code(K) = I
			Next 
			K = K + 1
			.Code(K) = 10017
			For I = 10033 To 10059
				K = K + 1
				.Code(K) = I
			Next 
			K = K + 1
			.Code(K) = 9784
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		With ReportSettings.SymbolTable.D(12)
			.FixedFontName = StringTable2.GetText(2164)
			K = -1
			ReDim .Code(256)
			For I = 9632 To 9710
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		' Two ranges of 112 and 18 codes give 130 entries, N = 129.
		With ReportSettings.SymbolTable.D(13)
			.FixedFontName = StringTable2.GetText(2164)
			K = -1
			ReDim .Code(256)
			For I = 9728 To 9839
				K = K + 1
				.Code(K) = I
			Next 
			For I = 9985 To 10002
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		' Tables 14 to 16 repeat the 0 to 255 identity list of table 6 and differ from it and from
		' each other only in FixedFontName.
		With ReportSettings.SymbolTable.D(14)
			.FixedFontName = StringTable2.GetText(470980)
			K = -1
			ReDim .Code(256)
			For I = 0 To 255
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		With ReportSettings.SymbolTable.D(15)
			.FixedFontName = StringTable2.GetText(470195)
			K = -1
			ReDim .Code(256)
			For I = 0 To 255
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
		With ReportSettings.SymbolTable.D(16)
			.FixedFontName = StringTable2.GetText(470218)
			K = -1
			ReDim .Code(256)
			For I = 0 To 255
				K = K + 1
				.Code(K) = I
			Next 
			.N = K
			ReDim Preserve .Code(.N)
		End With
		
	End Sub
	
	''' <summary>
	''' Two gradients are equal when they have the same N and match at every index 1 to N in
	''' Position and in Color; index 0 of either array is never compared. Colors are compared by
	''' ToArgb, so alpha counts and a named color equals an unnamed one with the same ARGB value;
	''' for example N = 2 with equal positions but one color differing only in alpha gives False.
	''' </summary>
	Public Function GradientsEqual2(ByRef first As ChartStructures.GradientStructure, ByRef second As ChartStructures.GradientStructure) As Boolean
        Dim ret As Boolean
        ret = True
		
		If first.N <> second.N Then
            ret = False
		Else
			Dim I As Integer
			For I = 1 To first.N
				If first.Position(I) <> second.Position(I) Then
                    ret = False
					Exit For
				End If
			Next 
			' This loop still runs after a position mismatch; ret stays False either way because
			' nothing sets it back to True.
			For I = 1 To first.N
				If first.Color(I).ToArgb <> second.Color(I).ToArgb Then
                    ret = False
					Exit For
				End If
			Next 
		End If
        GradientsEqual2 = ret
	End Function
	
	''' <summary>
	''' Builds a linear gradient brush for fill whose blend comes from BuildColorBlendWithAlpha
	''' using alpha; the brush returned through brush is a clone, so the caller owns it and must
	''' dispose it.
	''' </summary>
	Public Sub CreateFillBrushWithDepth(ByVal alpha As Integer, ByRef fill As ChartStructures.FillStructure, ByRef brush As System.Drawing.Brush)
		
		Dim R As System.Drawing.RectangleF
		R = fill.Bounds
		' The rectangle is raised by 0.05 and its height reduced by 0.05; the absolute values and
		' the 0.001 passed to MathHelper.Larger keep width and height above zero, since
		' LinearGradientBrush rejects an empty rectangle. For example a height of 0.05 becomes 0
		' and is lifted to 0.001.
		R.Y = R.Y - 0.05F
		R.Height = MathHelper.Larger(Math.Abs(R.Height - 0.05F), 0.001)
		R.Width = MathHelper.Larger(Math.Abs(R.Width), 0.001)
        ' Blue and Yellow only satisfy the constructor, because InterpolationColors replaces them
        ' below; the angle is 360 minus fill.Angle, so fill.Angle = 30 gives 330 degrees.
        Dim lgb As New System.Drawing.Drawing2D.LinearGradientBrush(R, Color.Blue, Color.Yellow, 360.0F - fill.Angle)
        ' The ColorBlend gets Gradient.N + 2 entries, for example 5 for a gradient with N = 3, and
        ' is filled by the helper called next.
        Dim cb As New Drawing2D.ColorBlend(fill.Gradient.N + 2)
		
		Call BuildColorBlendWithAlpha(alpha, cb, fill)
		
		lgb.InterpolationColors = cb
		' Cloning before Dispose hands back a brush separate from lgb, so disposing lgb here
		' leaves the caller's brush usable.
		brush = lgb.Clone
		lgb.Dispose()
		
	End Sub
	
	''' <summary>
	''' Same rectangle, angle and clone-then-dispose steps as CreateFillBrushWithDepth, but the
	''' blend comes from BuildColorBlendFromFill with no alpha argument.
	''' </summary>
	Public Sub CreateFillBrush(ByRef fill As ChartStructures.FillStructure, ByRef brush As System.Drawing.Brush)
		Dim R As System.Drawing.RectangleF
		R = fill.Bounds
        R.Y -= 0.05F
		R.Height = MathHelper.Larger(Math.Abs(R.Height - 0.05F), 0.001)
		R.Width = MathHelper.Larger(Math.Abs(R.Width), 0.001)
        Dim lgb As New System.Drawing.Drawing2D.LinearGradientBrush(R, Color.Blue, Color.Yellow, 360.0F - fill.Angle)
        Dim cb As New Drawing2D.ColorBlend(fill.Gradient.N + 2)
		
		Call BuildColorBlendFromFill(cb, fill)
		
		lgb.InterpolationColors = cb
		brush = lgb.Clone
		lgb.Dispose()
		
	End Sub
	
	''' <summary>
	''' The brush of a fill at the given alpha: gradients (BrushType 2) linear (GradientType 0) or around the
	''' fill's shape (mode picks the shape's size, see CreateGradientBrush), other fills their solid color.
	''' </summary>
	Public Sub CreateFillBrush(ByVal alpha As Integer, ByVal mode As Integer, ByRef fill As ChartStructures.FillStructure, ByRef brush As System.Drawing.Brush)
		If fill.BrushType = ChartStructures.BrushTypeEnum.LinearGradientBrush Then
			If fill.GradientType = 0 Then
				CreateFillBrushWithDepth(alpha, fill, brush)
			Else
				CreateGradientBrush(alpha, mode, fill, brush)
			End If
		Else
			' Color.FromArgb(alpha, color) replaces the stored color's own alpha and throws
			' ArgumentException when alpha is outside 0 to 255; mode has no effect on this path.
			brush = New SolidBrush(Color.FromArgb(alpha, fill.SolidColor))
		End If
	End Sub

	''' <summary>CreateFillBrush for a transparency in percent.</summary>
	Public Sub CreateFillBrush(ByVal mode As Integer, ByRef fill As ChartStructures.FillStructure, ByVal transparency As Integer, ByRef brush As System.Drawing.Brush)
		' The percentage becomes an alpha through AxisRangeCalculator.TransparencyToAlpha, and the
		' call then takes the same branches as the overload above.
		CreateFillBrush(AxisRangeCalculator.TransparencyToAlpha(transparency), mode, fill, brush)
	End Sub

	''' <summary>
	''' Opens the border-box form modally to edit borderBox; on return borderBox holds either the
	''' edited value or the value it had on entry, and the form has been disposed.
	''' </summary>
	Public Sub ShowBorderBoxDialog(ByVal title As String, ByVal button As System.Windows.Forms.Button, ByRef borderBox As ChartStructures.BorderBoxPlotType, ByVal helpId As Integer)
		
        Dim b As ChartStructures.BorderBoxPlotType
        ' The snapshot is cloned before the form gets its own clone, so edits made in the dialog
        ' reach the caller only through the assignment after it closes.
        b = borderBox.Clone

        Dim BorderBoxF As BRAVATRO.BorderBoxFrm = AppContext.ChartFormFactory.BorderBoxFrm
        DpiScaler.ScaleForm(AppContext.ChartFormFactory.BorderBoxFrm, False)

		' The caption is a string-table prefix followed by title.
		BorderBoxF.Caption = StringTable2.GetText(77529) & title
        BorderBoxF.DefBorderBox = borderBox.Clone
		BorderBoxF.ContextHelpId = helpId
		BorderBoxF.ShowDialog()
		
		' The outcome is read from Cancelled, not from the dialog result.
		If BorderBoxF.Cancelled Then
            ' Both branches assign a fresh clone, so the caller never shares an instance with the
            ' snapshot or with the form disposed below.
            borderBox = b.Clone
		Else
            borderBox = BorderBoxF.DefBorderBox.Clone
		End If
		
		' The form is disposed after each use, so its DefBorderBox has to be read before this
		' line.
		BorderBoxF.Dispose()
		BorderBoxF = Nothing
		
	End Sub
End Module
End Namespace
