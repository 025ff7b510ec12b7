Namespace Charting
Partial Module ChartStructures

	<Serializable()> Public Structure FillStructure
		Implements ICloneable

		'Fill structure defines a filled polygon.

		Public Angle As Single, AngleLast As Single
		Public AbsCenter As PointF
		Public Bounds As RectangleF
		Public BrushType As Integer
		Public Center As PointF
		Public CenterAngle As Single, CenterFlag As Integer, CenterLast As PointF
		Public Gradient As GradientStructure
		Public GradientType As Integer
		Public Initialized As Boolean
		Public IsColorBar As Boolean
		Public LineWidth As Integer
		Public Nodes As Integer
		Public SolidColor As Color
		Public Version As Integer
		Public X() As Single, Y() As Single

		''' <summary>
		''' Writes Version, BrushType, GradientType, Angle, Center and SolidColor, then the
		''' gradient's own string last. Bounds, the X and Y node points and the other fields are not
		''' written, so they are not part of the saved form.
		''' </summary>
		Friend Function Serialize() As String

			Dim d As String, e As String

			d = Version.ToString
			e = ReportSettings.FillDelimiter
			d = d & e & Me.BrushType.ToString
			d = d & e & GradientType.ToString
			d = d & e & Angle.ToString
			d = d & e & Center.X.ToString
			d = d & e & Center.Y.ToString
			d = d & e & SolidColor.ToArgb.ToString
			d = d & e & Gradient.Serialize

			Return d

		End Function

		''' <summary>
		''' Reads the fields in the order Serialize writes them: Version, BrushType, GradientType,
		''' Angle, Center, SolidColor and the gradient's own string last. A string with fewer fields
		''' gives a solid white fill. Parse, ParseText, LoadFromString, assignFromInputString,
		''' Char2Object, Set_Fill and SetValues with a string are the same reading.
		''' </summary>
		Friend Sub Deserialize(ByVal text As String)
			Dim fields() As String
			Dim fieldCount As Integer, fieldIndex As Integer

			ReDim fields(0)
			fields(0) = ""
			fieldCount = LineParser.ParseFields(text, ReportSettings.FillDelimiter, fields)
			If fieldCount <= 7 Then
				Initialize(Color.White)
				Exit Sub
			End If

			fieldIndex = 0
			fieldIndex = fieldIndex + 1 : Version = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : BrushType = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : GradientType = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Angle = CSng(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Center.X = CSng(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Center.Y = CSng(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : SolidColor = Color.FromArgb(CInt(ColorConversion.ToDouble2(fields(fieldIndex))))
			fieldIndex = fieldIndex + 1 : Gradient.Deserialize(fields(fieldIndex))
			Initialized = True
		End Sub

		Friend Sub Set_Fill(ByVal text As String)
			Deserialize(text)
		End Sub

		Friend Sub Parse(ByVal text As String)
			Deserialize(text)
		End Sub

		Friend Sub ParseText(ByVal text As String)
			Deserialize(text)
		End Sub

		Friend Sub LoadFromString(ByVal text As String)
			Deserialize(text)
		End Sub

		Friend Sub assignFromInputString(ByVal text As String)
			Deserialize(text)
		End Sub

		Friend Sub Char2Object(ByVal text As String)
			Deserialize(text)
		End Sub

		Friend Sub SetValues(ByVal text As String)
			Deserialize(text)
		End Sub

		''' <summary>
		''' A solid fill of color c (BrushType 1), with a black-to-white gradient ready for a
		''' change to a gradient fill. Init, Reset, Make, Defaults, Pref, Set_Fill, BasedOn,
		''' DefineBrush, Erase_FillStructure and SetValues with a color are the same setting.
		''' </summary>
		Friend Sub Initialize(ByVal c As Color)
			Version = 0
			BrushType = 1
			GradientType = 0
			Angle = 0
			Center = New PointF(0, 0)
			SolidColor = c
			Gradient.Initialize(Color.Black, Color.White)
			Initialized = True
		End Sub

		Friend Sub Init(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub Reset(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub Make(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub Defaults(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub Pref(ByVal c As Color)
			Initialize(c)
		End Sub

		''' <summary>Pref with a 32-bit ARGB number, as the symbol code passes its colors.</summary>
		Friend Sub Pref(ByVal argb As Integer)
			Initialize(Color.FromArgb(argb))
		End Sub

		''' <summary>Pref with a gradient type, turn, center and two ARGB colors, as the six-argument Initialize.</summary>
		Friend Sub Pref(ByVal kind As Integer, ByVal turn As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal argb1 As Integer, ByVal argb2 As Integer)
			Initialize(kind, turn, centerX, centerY, argb1, argb2)
		End Sub

		Friend Sub Set_Fill(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub BasedOn(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub DefineBrush(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub Erase_FillStructure(ByVal c As Color)
			Initialize(c)
		End Sub

		Friend Sub SetValues(ByVal c As Color)
			Initialize(c)
		End Sub

		''' <summary>The default fill: solid white, as a saved fill too short to read gives.</summary>
		Friend Sub Initialize()
			Initialize(Color.White)
		End Sub

		''' <summary>A solid fill of a 32-bit ARGB color.</summary>
		Friend Sub Initialize(ByVal argb As Integer)
			Initialize(Color.FromArgb(argb))
		End Sub

		''' <summary>
		''' A gradient fill (BrushType 2) from the first ARGB color to the second; the solid color
		''' stays the first, for a change back to a solid fill.
		''' </summary>
		Friend Sub Initialize(ByVal argb1 As Integer, ByVal argb2 As Integer)
			Initialize(Color.FromArgb(argb1))
			BrushType = 2
			Gradient.Initialize(Color.FromArgb(argb1), Color.FromArgb(argb2))
		End Sub

		''' <summary>A gradient fill through three ARGB colors, evenly spaced.</summary>
		Friend Sub Initialize(ByVal argb1 As Integer, ByVal argb2 As Integer, ByVal argb3 As Integer)
			Initialize(Color.FromArgb(argb1))
			BrushType = 2
			Gradient.Initialize(argb1, argb2, argb3)
		End Sub

		''' <summary>
		''' A two-color gradient of the given gradient type, turned by angle (degrees) around the
		''' center (percent of the bounds).
		''' </summary>
		Friend Sub Initialize(ByVal kind As Integer, ByVal turn As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal argb1 As Integer, ByVal argb2 As Integer)
			Initialize(argb1, argb2)
			GradientType = kind
			Angle = turn
			Center = New PointF(centerX, centerY)
		End Sub

		''' <summary>A gradient fill through six ARGB colors, turned by angle (degrees).</summary>
		Friend Sub Initialize(ByVal turn As Single, ByVal argb1 As Integer, ByVal argb2 As Integer, ByVal argb3 As Integer, ByVal argb4 As Integer, ByVal argb5 As Integer, ByVal argb6 As Integer)
			Initialize(Color.FromArgb(argb1))
			BrushType = 2
			Angle = turn
			Gradient.SetColors(argb1, argb2, argb3, argb4, argb5, argb6)
		End Sub

		''' <summary>
		''' Gradient and the X and Y arrays hold references, so they are copied rather than assigned
		''' to keep the clone apart from the original.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone

			Dim b As New FillStructure()
			Dim c As New GradientStructure

			b.Angle = Angle
			b.AngleLast = AngleLast
			b.AbsCenter = AbsCenter
			b.Bounds = Bounds
			b.BrushType = Me.BrushType
			b.Center = Center
			b.CenterAngle = CenterAngle
			b.CenterFlag = CenterFlag
			b.CenterLast = CenterLast
			c = CType(Gradient.Clone, GradientStructure)
			b.Gradient = CType(c, GradientStructure)
			b.GradientType = GradientType
			b.Initialized = Initialized
			b.IsColorBar = IsColorBar
			b.LineWidth = LineWidth
			b.Nodes = Nodes
			b.SolidColor = SolidColor
			b.Version = Version
			If X IsNot Nothing Then b.X = CType(X.Clone, Single())
			If Y IsNot Nothing Then b.Y = CType(Y.Clone, Single())

			Return b

		End Function

	End Structure

	<Serializable()> Public Structure FiveNumberSummaryType
		'Five number summary structure

		Public Version As Integer
		Public FenceType As Integer 'upper/lower, inner/outer Tukey fences
		Public InnerFencePcnt As Double, OuterFencePcnt As Double 'Percent
		Public OuterFence As Double, InnerFence As Double		'Tukey outliers
		Public Percentile As Integer
		Public UpperAdjacent As Double, UpperSevere As Double
		Public N As Double
		Public Q95 As Double, Q90 As Double, Q75 As Double, Q50 As Double, Q25 As Double, Q10 As Double, Q5 As Double
		Public LowerAdjacent As Double, LowerSevere As Double
		Public Mean As Double
		Friend Sub Deserialize(ByVal text As String)

			Dim fields() As String
			Dim fieldCount As Integer, fieldIndex As Integer

			'Read the structure from a file string text.

			ReDim fields(0)
			fields(0) = ""
			fieldCount = LineParser.ParseFields(text, ReportSettings.SummaryDelimiter, fields)
			' A full record has nine fields. With eight or fewer, the nine stored fields are
			' zeroed and every other field keeps its current value.
			If fieldCount <= 8 Then 'just a skeleton file 
				Version = 0
				OuterFence = 0.0
				InnerFence = 0.0
				Percentile = 0
				UpperAdjacent = 0.0
				Q75 = 0.0
				Q50 = 0.0
				Q25 = 0.0
				LowerAdjacent = 0.0
				Exit Sub
			End If

			fieldIndex = 0
			fieldIndex = fieldIndex + 1 : Version = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : OuterFence = ColorConversion.ToDouble2(fields(fieldIndex))
			fieldIndex = fieldIndex + 1 : InnerFence = ColorConversion.ToDouble2(fields(fieldIndex))
			fieldIndex = fieldIndex + 1 : Percentile = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : UpperAdjacent = ColorConversion.ToDouble2(fields(fieldIndex))
			fieldIndex = fieldIndex + 1 : Q75 = ColorConversion.ToDouble2(fields(fieldIndex))
			fieldIndex = fieldIndex + 1 : Q50 = ColorConversion.ToDouble2(fields(fieldIndex))
			fieldIndex = fieldIndex + 1 : Q25 = ColorConversion.ToDouble2(fields(fieldIndex))
			fieldIndex = fieldIndex + 1 : LowerAdjacent = ColorConversion.ToDouble2(fields(fieldIndex))

		End Sub

		''' <summary>
		''' Fields are read back by position, so this order must match Deserialize field for field.
		''' FenceType, the fence percents, N, Q95, Q90, Q10, Q5, Mean and the severe values are not
		''' written.
		''' </summary>
		Friend Function Serialize() As String

			Dim d As String, e As String

			e = ReportSettings.SummaryDelimiter
			d = Version.ToString
			d = d & e & OuterFence.ToString
			d = d & e & InnerFence.ToString
			d = d & e & Percentile.ToString
			d = d & e & UpperAdjacent.ToString
			d = d & e & Q75.ToString
			d = d & e & Q50.ToString
			d = d & e & Q25.ToString
			d = d & e & LowerAdjacent.ToString
			Return d

		End Function
	End Structure

	<Serializable()> Public Structure FontType
		Implements ICloneable

		Public Version As Integer
		Public Angle As Integer
		Public Bold As Integer
		Public FontName As String
		Public ScreenFontNumber As Integer
		Public PrinterFontNumber As Integer
		Public Italics As Integer
		Public Size As Integer
		Public Underline As Integer
		Friend Sub Deserialize(ByVal text As String)

			'Input text = FTF$

			Dim fields() As String
			Dim fieldCount As Integer, fieldIndex As Integer

			ReDim fields(0)
			fields(0) = ""
			fieldCount = LineParser.ParseFields(text, ReportSettings.FontDelimiter, fields)
			' An empty or one-field string gives a 10-point Times New Roman font with every other
			' field zeroed.
			If fieldCount <= 1 Then 'just a skeleton file 
				Version = 0
				Angle = 0
				Bold = 0
				FontName = "Times New Roman"
				ScreenFontNumber = 0
				PrinterFontNumber = 0
				Italics = 0
				Size = 10
				Underline = 0
				Exit Sub
			End If

			fieldIndex = 0
			fieldIndex = fieldIndex + 1 : Version = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Angle = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Bold = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			' FontName is taken as raw text, not a number. It is written unescaped, so a name
			' containing FontDelimiter would shift every later field.
			fieldIndex = fieldIndex + 1 : FontName = fields(fieldIndex)
			fieldIndex = fieldIndex + 1 : ScreenFontNumber = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : PrinterFontNumber = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Italics = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Size = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))
			fieldIndex = fieldIndex + 1 : Underline = CInt(ColorConversion.ToDouble2(fields(fieldIndex)))

		End Sub

		Friend Function Serialize() As String

			Dim d As String, e As String

			d = ReportSettings.FontDelimiter
			e = Version.ToString
			e = e & d & Angle.ToString
			e = e & d & Bold.ToString
			e = e & d & FontName
			e = e & d & ScreenFontNumber.ToString
			e = e & d & PrinterFontNumber.ToString
			e = e & d & Italics.ToString
			e = e & d & Size.ToString
			e = e & d & Underline.ToString

			Return e

		End Function
		''' <summary>
		''' Every field is a value type or a String, so a field-by-field copy shares nothing
		''' changeable with the original.
		''' </summary>
		Public Function Clone() As Object Implements System.ICloneable.Clone
			'Clone this structure

			Dim b As New FontType

			b.Version = Version
			b.Version = Version
			b.PrinterFontNumber = PrinterFontNumber
			b.Bold = Bold
			b.Angle = Angle
			b.ScreenFontNumber = ScreenFontNumber
			b.FontName = FontName
			b.Bold = Bold
			b.Italics = Italics
			b.Size = Size
			b.Underline = Underline

			Return b

		End Function

	End Structure
End Module
End Namespace
