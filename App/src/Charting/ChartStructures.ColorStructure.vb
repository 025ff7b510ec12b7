' Builds the chart palette and defines a gradient as a list of colour stops. InitializeDefaults
' fills ColorStructure's Colors array with a fixed palette. GradientStructure holds N stops, each
' a position and a colour, in two parallel arrays indexed 1 to N, with index 0 unused. Serialize
' writes the stops to delimited text and Deserialize reads the same layout back. Both Deserialize
' and the Initialize overloads replace the arrays. When the saved text is too short or N is below
' 1, Deserialize uses a black-to-white two-stop gradient.
Namespace Charting
Partial Module ChartStructures

	Partial Public Structure ColorStructure

		''' <summary>
		''' Only d = 0 has a case, so any other value leaves ColorCount and Colors as they were.
		''' </summary>
		Friend Sub InitializeDefaults(ByVal d As Integer)
			Select Case d
				Case 0
					' 2 * 50 + 1 = 101, which becomes the array's upper bound below.
					ColorCount = 2 * 50 + 1 'n colors
					' ReDim with upper bound 101 gives slots 0 to 101, and the lines below assign
					' all 102 of them; any previous palette is discarded.
					ReDim Colors(ColorCount)
					' The first twenty-one entries are built from signed 32-bit ARGB integers.
					Colors(0) = Color.FromArgb(-131072)
					Colors(1) = Color.FromArgb(-131072)
					Colors(2) = Color.FromArgb(-15204098)
					Colors(3) = Color.FromArgb(-14746112)
					Colors(4) = Color.FromArgb(-6618882)
					Colors(5) = Color.FromArgb(-97536)
					Colors(6) = Color.FromArgb(-66816)
					Colors(7) = Color.FromArgb(-16715778)
					Colors(8) = Color.FromArgb(-130857)
					Colors(9) = Color.FromArgb(-7602176)
					Colors(10) = Color.FromArgb(-15925108)
					Colors(11) = Color.FromArgb(-15692800)
					Colors(12) = Color.FromArgb(-11140980)
					Colors(13) = Color.FromArgb(-7583744)
					Colors(14) = Color.FromArgb(-4935168)
					Colors(15) = Color.FromArgb(-16743284)
					Colors(16) = Color.FromArgb(-7602057)
					Colors(17) = Color.FromArgb(-20047)
					Colors(18) = Color.FromArgb(-4673025)
					Colors(19) = Color.FromArgb(-4522063)
					Colors(20) = Color.FromArgb(-1986049)
					' From index 21 on, the entries are named System.Drawing colours.
					Colors(21) = Color.SlateBlue
					Colors(22) = Color.Tomato
					Colors(23) = Color.Lime
					Colors(24) = Color.BurlyWood
					Colors(25) = Color.DarkOrchid
					Colors(26) = Color.PaleGoldenrod
					Colors(27) = Color.HotPink
					Colors(28) = Color.SandyBrown
					Colors(29) = Color.PaleTurquoise
					Colors(30) = Color.Silver
					Colors(31) = Color.MediumBlue
					Colors(32) = Color.MediumVioletRed
					Colors(33) = Color.MediumSeaGreen
					Colors(34) = Color.Coral
					Colors(35) = Color.MediumPurple
					Colors(36) = Color.Gold
					Colors(37) = Color.MediumOrchid
					Colors(38) = Color.Sienna
					Colors(39) = Color.MediumTurquoise
					Colors(40) = Color.LightSlateGray
					Colors(41) = Color.Blue
					Colors(42) = Color.Firebrick
					Colors(43) = Color.SpringGreen
					Colors(44) = Color.Orange
					Colors(45) = Color.BlueViolet
					Colors(46) = Color.Wheat
					Colors(47) = Color.Magenta
					Colors(48) = Color.Chocolate
					Colors(49) = Color.PowderBlue
					Colors(50) = Color.DarkGray
					Colors(51) = Color.DeepSkyBlue
					Colors(52) = Color.Red
					Colors(53) = Color.DarkGreen
					Colors(54) = Color.DarkSalmon
					Colors(55) = Color.Orchid
					Colors(56) = Color.DarkKhaki
					Colors(57) = Color.Violet
					Colors(58) = Color.Peru
					Colors(59) = Color.DarkCyan
					Colors(60) = Color.Gainsboro
					Colors(61) = Color.LightBlue
					Colors(62) = Color.LightCoral
					Colors(63) = Color.LightGreen
					Colors(64) = Color.LightSalmon
					Colors(65) = Color.MediumSlateBlue
					Colors(66) = Color.Moccasin
					Colors(67) = Color.LightPink
					Colors(68) = Color.Tan
					Colors(69) = Color.LightCyan
					Colors(70) = Color.LightGray
					Colors(71) = Color.Navy
					Colors(72) = Color.OrangeRed
					Colors(73) = Color.SeaGreen
					Colors(74) = Color.Goldenrod
					Colors(75) = Color.Indigo
					Colors(76) = Color.Khaki
					Colors(77) = Color.DeepPink
					Colors(78) = Color.Maroon
					Colors(79) = Color.Aqua
					Colors(80) = Color.Gray
					Colors(81) = Color.Teal
					Colors(82) = Color.Salmon
					Colors(83) = Color.DarkSeaGreen
					Colors(84) = Color.PeachPuff
					Colors(85) = Color.Lavender
					Colors(86) = Color.LemonChiffon
					Colors(87) = Color.Plum
					Colors(88) = Color.Olive
					Colors(89) = Color.SkyBlue
					Colors(90) = Color.SlateGray
					Colors(91) = Color.DodgerBlue
					Colors(92) = Color.Crimson
					Colors(93) = Color.LimeGreen
					Colors(94) = Color.NavajoWhite
					Colors(95) = Color.DarkMagenta
					Colors(96) = Color.LightYellow
					Colors(97) = Color.PaleVioletRed
					Colors(98) = Color.RosyBrown
					Colors(99) = Color.Turquoise
					Colors(100) = Color.DarkOliveGreen
					Colors(101) = Color.DimGray
			End Select
		End Sub

	End Structure


	<Serializable()> Partial Public Structure GradientStructure
		Implements ICloneable

		''' <summary>
		''' N is the stop count; Color and Position are sized N + 1 so that stops sit at 1 to N.
		''' </summary>
		Public Version As Integer, N As Integer
		Public Color() As System.Drawing.Color, Position() As Single

		Friend Sub Deserialize(ByVal text As String)
			'Input text = GSF$

			'Read the structure from a file string text.

			Dim fields() As String
			Dim fieldCount As Integer, fieldIndex As Integer, i As Integer

			' fields starts with a single empty element before ParseFields fills it.
			ReDim fields(0)
			fields(0) = ""
			' Fields are read from fields(1) on: Version, N, then N pairs of position and ARGB colour.
			' For N = 3 that is 2 + 2 * 3 = 8 fields.
			fieldCount = LineParser.ParseFields(text, ReportSettings.GradientDelimiter, fields)
			' A count of 1 or less means there is nothing beyond the version, so the default
			' black-to-white gradient is used.
			If fieldCount <= 1 Then 'just a skeleton file 
				Initialize(System.Drawing.Color.Black, System.Drawing.Color.White)
				Exit Sub
			End If

			fieldIndex = 0
			fieldIndex = fieldIndex + 1 : Version = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : N = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))

			' A zero or negative stop count also falls back, so the arrays are never sized from
			' such an N.
			If N < 1 Then
				Initialize(System.Drawing.Color.Black, System.Drawing.Color.White)
				Exit Sub
			End If

			' Both arrays are replaced; their index 0 keeps the default value.
			ReDim Position(N), Color(N)
			For i = 1 To N
				fieldIndex = fieldIndex + 1 : Position(i) = CSng(ColorConversion.ToDouble2(fields(fieldIndex)))
				' The colour field holds Color.ToArgb's signed integer, so CInt and FromArgb
				' rebuild the same colour.
				fieldIndex = fieldIndex + 1 : Color(i) = System.Drawing.Color.FromArgb(CInt(ColorConversion.ToDouble2(fields(fieldIndex))))
			Next

		End Sub

		''' <summary>
		''' Writes Version, N, then one position and one ARGB value per stop, joined by
		''' GradientDelimiter. For the default two-stop gradient that is six fields: version, 2, 0,
		''' black's ARGB, 1, white's ARGB.
		''' </summary>
		Friend Function Serialize() As String
			Dim d As String, e As String
			Dim f As Integer

			d = ReportSettings.GradientDelimiter
			e = Version.ToString
			e = e & d & N.ToString
			' When N is 0 or less, only Version and N are written and the arrays are not read.
			If N > 0 Then
				For f = 1 To N
					e = e & d & Position(f).ToString
					e = e & d & Color(f).ToArgb.ToString
				Next
			End If

			Return e
		End Function

		''' <summary>
		''' Copying the structure would share its array references, so Clone allocates new arrays.
		''' Color is copied element by element from 0 to its upper bound, and Position through
		''' Array.Clone. Arrays that are Nothing stay Nothing in the copy.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			'Clone this structure

			Dim b As New GradientStructure
			Dim i As Integer

			b.Version = Version
			b.N = N
			If Color IsNot Nothing Then
				i = Color.GetUpperBound(0)
				ReDim b.Color(i)
				For k As Integer = 0 To i
					b.Color(k) = Color(k)
				Next
			End If
			If Position IsNot Nothing Then b.Position = CType(Position.Clone, Single())

			Return b

		End Function

		'Overloaded Friend Sub-----------------------------------
		Friend Sub Initialize(ByVal argb1 As Integer, ByVal argb2 As Integer, ByVal argb3 As Integer)
			' Three stops at positions 0, 0.5 and 1, in argument order.
			Version = 0
			N = 3
			ReDim Color(N)
			Color(1) = System.Drawing.Color.FromArgb(argb1)
			Color(2) = System.Drawing.Color.FromArgb(argb2)
			Color(3) = System.Drawing.Color.FromArgb(argb3)
			ReDim Position(N)
			Position(1) = 0.0
			Position(2) = 0.5
			Position(3) = 1.0
		End Sub

		''' <summary>
		''' Four stops at 0, 0.33, 0.67 and 1, which is roughly even thirds.
		''' </summary>
		Friend Sub Initialize(ByVal argb1 As Integer, ByVal argb2 As Integer, ByVal argb3 As Integer, ByVal argb4 As Integer)
			Version = 0
			N = 4
			ReDim Color(N)
			Color(1) = System.Drawing.Color.FromArgb(argb1)
			Color(2) = System.Drawing.Color.FromArgb(argb2)
			Color(3) = System.Drawing.Color.FromArgb(argb3)
			Color(4) = System.Drawing.Color.FromArgb(argb4)
			ReDim Position(N)
			Position(1) = 0.0
			Position(2) = 0.33
			Position(3) = 0.67
			Position(4) = 1.0
		End Sub

		''' <summary>
		''' A two-stop gradient from color1 at position 0 to color2 at position 1.
		''' </summary>
		Friend Sub Initialize(ByVal color1 As System.Drawing.Color, ByVal color2 As System.Drawing.Color)
			Version = 0
			N = 2
			' Earlier stops are dropped. Deserialize also uses this two-stop form as its fallback.
			ReDim Color(N)
			Color(1) = color1
			Color(2) = color2
			ReDim Position(N)
			Position(1) = 0.0
			Position(2) = 1.0
		End Sub

		''' <summary>A gradient of one color: both stops color.</summary>
		Friend Sub Initialize(ByVal color As System.Drawing.Color)
			Initialize(color, color)
		End Sub

		''' <summary>
		''' Same positions as the four-ARGB overload, but it takes Color values directly.
		''' </summary>
		Friend Sub Initialize(ByVal color1 As System.Drawing.Color, ByVal color2 As System.Drawing.Color, ByVal color3 As System.Drawing.Color, ByVal color4 As System.Drawing.Color)
			Version = 0
			N = 4
			ReDim Color(N)
			Color(1) = color1
			Color(2) = color2
			Color(3) = color3
			Color(4) = color4
			ReDim Position(N)
			Position(1) = 0.0
			Position(2) = 0.33
			Position(3) = 0.67
			Position(4) = 1.0
		End Sub

	End Structure

End Module
End Namespace
