' Converts chart settings for pie labels, tick marks and titles to and from delimited text, and
' makes deep copies of them. Each parse method splits its input with LineParser.ParseFields, using
' a delimiter from ReportSettings. When too few fields come back, it falls back to fixed defaults.
' Otherwise ParseLine, ParseTickmark and ParseFourTitles read the fields in the same order that
' SerializeLine, SerializeTickmark and Serialize write them, so each reader and writer pair must
' be changed together. The many Init, Reset and Defaults style methods forward to a single setting
' routine. Clone methods build new arrays and clone nested structures element by element.
Namespace Charting
Partial Module ChartStructures
	#Region "Structures"

	Partial Public Structure TextPieLineStructure
		''' <summary>
		''' Fills this label from one delimited line. InitializeArrays runs before either branch, so
		''' both layout entries start as fresh arrays. A field count of one or less gives the
		''' defaults below. Otherwise values are read from fields(1) to fields(32) in
		''' SerializeLine's order: eight label values, then twelve values for layout entry 0, then
		''' the same twelve for entry 1.
		''' </summary>
		Friend Sub ParseLine(ByVal source As String)
			Dim fields() As String
			Dim fieldCount As Integer
			Dim index As Integer
			' The array starts with one element holding a StringTable2 entry before ParseFields
			' gets it. The reads below begin at fields(1), so element 0 is never read as a value.
			ReDim fields(0)
			fields(0) = StringTable2.GetText(2624)
			fieldCount = LineParser.ParseFields(source, ReportSettings.PieLineDelimiter, fields)
			InitializeArrays()
			If fieldCount <= 1 Then
				Version = 0
				Active = 0
				Color = 0
				' The default font is parsed from StringTable2 entry 50052, the same entry the
				' other default branches in this file parse.
				Font.Deserialize(StringTable2.GetText(50052))
				Text = ""
				Transparency = 0
				LayType = 0
				' CustomRotationType is the only default set to 1. Every other number is 0 and
				' every string is empty.
				CustomRotationType = 1
				HortAlign(0) = 0
				LocationH(0) = ""
				LocationV(0) = ""
				MarginAbove(0) = 0
				MarginBelow(0) = 0
				ExtraRadius(0) = 0
				Decimals(0) = 0
				Rotation(0) = 0
				ShiftH(0) = 0
				ShiftV(0) = 0
				VertAlign(0) = 0
				VertPosition(0) = 0
				HortAlign(1) = 0
				LocationH(1) = ""
				LocationV(1) = ""
				MarginAbove(1) = 0
				MarginBelow(1) = 0
				ExtraRadius(1) = 0
				Decimals(1) = 0
				Rotation(1) = 0
				ShiftH(1) = 0
				ShiftV(1) = 0
				VertAlign(1) = 0
				VertPosition(1) = 0
			Else
				index = 0
				' The index is raised before each read, so the first value, Version, comes from
				' fields(1), not fields(0).
				index = index + 1
				' CInt rounds a fractional result to the nearest whole number, with halves going
				' to the even one: 2.5 becomes 2 and 3.5 becomes 4.
				Version = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Active = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Color = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Font.Deserialize(fields(index))
				index = index + 1
				Text = fields(index)
				index = index + 1
				Transparency = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				LayType = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				CustomRotationType = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				' Twelve values for layout entry 0 start here, in the same order as entry 1 below.
				' A new per-entry value must go at the same place in both blocks and in
				' SerializeLine.
				HortAlign(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				LocationH(0) = fields(index)
				index = index + 1
				LocationV(0) = fields(index)
				index = index + 1
				MarginAbove(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				MarginBelow(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				ExtraRadius(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Decimals(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Rotation(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				ShiftH(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				ShiftV(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				VertAlign(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				VertPosition(0) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				HortAlign(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				LocationH(1) = fields(index)
				index = index + 1
				LocationV(1) = fields(index)
				index = index + 1
				MarginAbove(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				MarginBelow(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				ExtraRadius(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Decimals(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Rotation(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				ShiftH(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				ShiftV(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				VertAlign(1) = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				VertPosition(1) = CInt(ColorConversion.ToDouble2(fields(index)))
			End If
		End Sub
		''' <summary>
		''' Writes the same 32 values in the order ParseLine reads them. Version comes first with no
		''' delimiter before it, and each later value is preceded by
		''' ReportSettings.PieLineDelimiter, so the text holds 31 delimiters. Text and the location
		''' strings are written as they are.
		''' </summary>
		Friend Function SerializeLine() As String
			Dim delimiter As String
			Dim result As String
			result = Version.ToString
			delimiter = ReportSettings.PieLineDelimiter
			result += delimiter + Active.ToString
			result += delimiter + Color.ToString
			result += delimiter + Font.Serialize()
			result += delimiter + Text
			result += delimiter + CStr(Transparency)
			result += delimiter + LayType.ToString
			result += delimiter + CustomRotationType.ToString
			result += delimiter + HortAlign(0).ToString
			result += delimiter + LocationH(0)
			result += delimiter + LocationV(0)
			result += delimiter + MarginAbove(0).ToString
			result += delimiter + MarginBelow(0).ToString
			result += delimiter + ExtraRadius(0).ToString
			result += delimiter + Decimals(0).ToString
			result += delimiter + Rotation(0).ToString
			result += delimiter + ShiftH(0).ToString
			result += delimiter + ShiftV(0).ToString
			result += delimiter + VertAlign(0).ToString
			result += delimiter + VertPosition(0).ToString
			result += delimiter + HortAlign(1).ToString
			result += delimiter + LocationH(1)
			result += delimiter + LocationV(1)
			result += delimiter + MarginAbove(1).ToString
			result += delimiter + MarginBelow(1).ToString
			result += delimiter + ExtraRadius(1).ToString
			result += delimiter + Decimals(1).ToString
			result += delimiter + Rotation(1).ToString
			result += delimiter + ShiftH(1).ToString
			result += delimiter + ShiftV(1).ToString
			result += delimiter + VertAlign(1).ToString
			result += delimiter + VertPosition(1).ToString
			Return result
		End Function

		''' <summary>SerializeToString is the name some callers use for SerializeLine.</summary>
		Friend Function SerializeToString() As String
			Return SerializeLine()
		End Function

		''' <summary>
		''' An inactive, empty pie label with the default font, as ParseLine gives for an empty
		''' string.
		''' </summary>
		Friend Sub Initialize()
			ParseLine("")
		End Sub

		''' <summary>A default pie label (see Initialize) with Active set to a and the text t; CopyX is the same.</summary>
		Friend Sub SetText(ByVal a As Integer, ByVal t As String)
			' Initialize runs first, so both layout entries and every other value are reset before
			' Active and Text are set.
			Initialize()
			Active = a
			Text = t
		End Sub

		Friend Sub CopyX(ByVal a As Integer, ByVal t As String)
			SetText(a, t)
		End Sub

		''' <summary>
		''' Makes the two layout entries (0 and 1) that ParseLine and SetLayout fill.
		''' </summary>
		Private Sub InitializeArrays()
			' ReDim without Preserve replaces each array with a new two-element one (indexes 0 and
			' 1), so values held before are dropped.
			ReDim ExtraRadius(1), Decimals(1), HortAlign(1), LocationH(1), LocationV(1), MarginAbove(1)
			ReDim MarginBelow(1), Rotation(1), ShiftH(1), ShiftV(1), VertAlign(1), VertPosition(1)
		End Sub

		''' <summary>Reset with eight layout values is SetLayout.</summary>
		Friend Sub Reset(ByVal LayIn As Integer, ByVal ExtraRad As Integer, ByVal _Decimals As Integer, ByVal Rot As Integer, ByVal HorAlign As Integer, ByVal VertAl As Integer, ByVal Above As Integer, ByVal Below As Integer)
			SetLayout(LayIn, ExtraRad, _Decimals, Rot, HorAlign, VertAl, Above, Below)
		End Sub
	End Structure

	''' <summary>
	''' Holds the screen positions of minor and major ticks. The Serializable attribute lets .NET
	''' runtime serializers handle the structure; it has no delimited text form here.
	''' </summary>
	<System.Serializable()> _
	Public Structure TickInfoStructure
		Implements System.ICloneable
		Public MinorPositions() As Point
		Public MajorPositions() As Point
		''' <summary>
		''' copy starts as the structure's default value, so an array that is Nothing in the source
		''' stays Nothing in the copy. Any other array is rebuilt with the same upper bound and
		''' filled element by element, so the two structures never share an array.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim copy As TickInfoStructure
			Dim minorUpper As Integer
			Dim minorIndex As Integer
			Dim majorUpper As Integer
			Dim majorIndex As Integer
			If Not MinorPositions Is Nothing Then
				minorUpper = MinorPositions.GetUpperBound(0)
				ReDim copy.MinorPositions(minorUpper)
				For minorIndex = 0 To minorUpper
					copy.MinorPositions(minorIndex) = MinorPositions(minorIndex)
				Next
			End If
			If Not MajorPositions Is Nothing Then
				majorUpper = MajorPositions.GetUpperBound(0)
				ReDim copy.MajorPositions(majorUpper)
				For majorIndex = 0 To majorUpper
					copy.MajorPositions(majorIndex) = MajorPositions(majorIndex)
				Next
			End If
			Return copy
		End Function
	End Structure

	<System.Serializable()> _
	Partial Public Structure TickmarkStructure
		Implements System.ICloneable
		''' <summary>
		''' These eight fields are exactly what SerializeTickmark writes and ParseTickmark reads, in
		''' this order.
		''' </summary>
		Public Version As Integer
		Public Active As Integer
		Public FillSource As BRAVATRO.Enums._ObjectFormatSource
		Public TickFill As FillStructure
		Public Width As Integer
		Public Length As Integer
		Public Position As Integer
		Public Transparency As Integer
		''' <summary>
		''' Fills this tick mark from text split on ReportSettings.TickmarkDelimiter. A count of
		''' seven or fewer gives defaults: inactive, fill source Axis, a fill parsed from
		''' StringTable2 entry 50052, width 1, length 2, position 0. Otherwise eight values are read
		''' from fields(1) to fields(8).
		''' </summary>
		Friend Sub ParseTickmark(ByVal source As String)
			Dim fields() As String
			Dim fieldCount As Integer
			Dim index As Integer
			ReDim fields(0)
			fields(0) = StringTable2.GetText(2624)
			fieldCount = LineParser.ParseFields(source, ReportSettings.TickmarkDelimiter, fields)
			If fieldCount <= 7 Then
				Version = 0
				Active = 0
				FillSource = BRAVATRO.Enums._ObjectFormatSource.Axis
				TickFill.Parse(StringTable2.GetText(50052))
				Width = 1
				Length = 2
				Position = 0
				Transparency = 0
			Else
				index = 0
				index = index + 1
				Version = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Active = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				' The stored integer is converted to the enum with CType, which does not check
				' that the number names a defined member of _ObjectFormatSource.
				FillSource = CType(CInt(ColorConversion.ToDouble2(fields(index))), BRAVATRO.Enums._ObjectFormatSource)
				index = index + 1
				' TickFill parses its own nested text from this single field.
				TickFill.Parse(fields(index))
				index = index + 1
				Width = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Length = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Position = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				Transparency = CInt(ColorConversion.ToDouble2(fields(index)))
			End If
		End Sub
		''' <summary>
		''' Writes eight values separated by seven delimiters. FillSource is written as its integer
		''' value, which ParseTickmark turns back into the enum with CType.
		''' </summary>
		Friend Function SerializeTickmark() As String
			Dim delimiter As String
			Dim result As String
			result = Version.ToString
			delimiter = ReportSettings.TickmarkDelimiter
			result += delimiter + Active.ToString
			result += delimiter + CInt(FillSource).ToString
			result += delimiter + TickFill.Serialize()
			result += delimiter + Width.ToString
			result += delimiter + Length.ToString
			result += delimiter + Position.ToString
			result += delimiter + Transparency.ToString
			Return result
		End Function

		''' <summary>Serialize is the name most callers use for SerializeTickmark.</summary>
		Friend Function Serialize() As String
			Return SerializeTickmark()
		End Function

		''' <summary>
		''' Version 0, not transparent, with a solid tick fill of color c. The five-argument form
		''' takes the fill source from the axis, as ParseTickmark does for a short string. Init,
		''' Reset, Defaults, DefineTick, Erase_TickStructure, Make and SetValues are the same setting.
		''' </summary>
		Friend Sub Initialize(ByVal a As Integer, ByVal source As BRAVATRO.Enums._ObjectFormatSource, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Version = 0
			Active = a
			FillSource = source
			' TickFill.Initialize sets up the fill from the color c. Transparency is reset to 0
			' whatever value was held before.
			TickFill.Initialize(c)
			Width = w
			Length = l
			Position = p
			Transparency = 0
		End Sub

		''' <summary>
		''' The five-argument form forwards with FillSource set to Axis. Every alias below with five
		''' arguments ends up here.
		''' </summary>
		Friend Sub Initialize(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, BRAVATRO.Enums._ObjectFormatSource.Axis, w, l, p, c)
		End Sub

		Friend Sub Init(ByVal a As Integer, ByVal source As BRAVATRO.Enums._ObjectFormatSource, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, source, w, l, p, c)
		End Sub

		Friend Sub Init(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, w, l, p, c)
		End Sub

		Friend Sub Reset(ByVal a As Integer, ByVal source As BRAVATRO.Enums._ObjectFormatSource, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, source, w, l, p, c)
		End Sub

		Friend Sub Reset(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, w, l, p, c)
		End Sub

		Friend Sub Defaults(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, w, l, p, c)
		End Sub

		Friend Sub DefineTick(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, w, l, p, c)
		End Sub

		Friend Sub Erase_TickStructure(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, w, l, p, c)
		End Sub

		Friend Sub Make(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, w, l, p, c)
		End Sub

		Friend Sub SetValues(ByVal a As Integer, ByVal w As Integer, ByVal l As Integer, ByVal p As Integer, ByVal c As Color)
			Initialize(a, w, l, p, c)
		End Sub

	    ''' <summary>
	    ''' Returns a boxed copy that callers cast back to TickmarkStructure. Structure fields go through their own
	    ''' Clone and arrays are copied, so the copy shares nothing with the original.
	    ''' </summary>
	    Friend Function Clone() As Object Implements ICloneable.Clone
	        Dim Copy As New TickmarkStructure
	        With Copy
	            .Version = Version
	            .Active = Active
	            .FillSource = FillSource
	            ' TickFill.Clone returns a boxed Object, so DirectCast unboxes it back to
	            ' FillStructure.
	            .TickFill = DirectCast(TickFill.Clone(), FillStructure)
	            .Width = Width
	            .Length = Length
	            .Position = Position
	            .Transparency = Transparency
	        End With
	        Return Copy
	    End Function
	End Structure

	<System.Serializable()> _
	Partial Public Structure TitlesStructure
		Implements System.ICloneable
		''' <summary>
		''' Title1 and Title2 hold matching entries of title lines. ParseFourTitles sizes them to
		''' four entries and ParseFiveTitles to five. Comments is filled from index 1 up to
		''' NumComments, and slot 0 is left unused by every parse and by Serialize.
		''' </summary>
		Public Version As Integer
		Public DataPoint As TextLineStructure
		Public NumComments As Integer
		Public Title1() As TextLineStructure
		Public Title2() As TextLineStructure
		Public Comments() As TextLineStructure
		''' <summary>
		''' Each TextLineStructure, alone or in an array, goes through its own Clone and is unboxed
		''' with CType. A Nothing array stays Nothing in the copy.
		''' </summary>
		Friend Function Clone() As Object Implements System.ICloneable.Clone
			Dim copy As TitlesStructure
			Dim title1Upper As Integer
			Dim title1Index As Integer
			Dim title2Upper As Integer
			Dim title2Index As Integer
			Dim commentsUpper As Integer
			Dim commentIndex As Integer
			copy.Version = Version
			copy.DataPoint = CType(DataPoint.Clone, TextLineStructure)
			' NumComments is copied as it is, not recounted from the Comments array.
			copy.NumComments = NumComments
			If Not Title1 Is Nothing Then
				title1Upper = Title1.GetUpperBound(0)
				ReDim copy.Title1(title1Upper)
				For title1Index = 0 To title1Upper
					copy.Title1(title1Index) = CType(Title1(title1Index).Clone, TextLineStructure)
				Next
			End If
			If Not Title2 Is Nothing Then
				title2Upper = Title2.GetUpperBound(0)
				ReDim copy.Title2(title2Upper)
				For title2Index = 0 To title2Upper
					copy.Title2(title2Index) = CType(Title2(title2Index).Clone, TextLineStructure)
				Next
			End If
			If Not Comments Is Nothing Then
				commentsUpper = Comments.GetUpperBound(0)
				ReDim copy.Comments(commentsUpper)
				For commentIndex = 0 To commentsUpper
					copy.Comments(commentIndex) = CType(Comments(commentIndex).Clone, TextLineStructure)
				Next
			End If
			Return copy
		End Function
		''' <summary>
		''' Reads the layout that Serialize writes: Version, DataPoint, four Title1/Title2 entries
		''' in the index order 0, 1, 3, 2, then NumComments and that many comments. A field count of
		''' ten or fewer gives defaults with one default comment.
		''' </summary>
		Friend Sub ParseFourTitles(ByVal source As String)
			Dim fields() As String
			Dim fieldCount As Integer
			Dim offset As Integer
			Dim index As Integer
			Dim commentIndex As Integer
			ReDim fields(0)
			fields(0) = StringTable2.GetText(2624)
			fieldCount = LineParser.ParseFields(source, ReportSettings.TitlesDelimiter, fields)
			' Both branches resize the title arrays to four entries (0 to 3) with ReDim, which
			' drops the earlier entries.
			ReDim Title1(3)
			ReDim Title2(3)
			If fieldCount <= 10 Then
				offset = 0
				Version = 0
				DataPoint.ParseFromString(StringTable2.GetText(50052))
				Title1(0).ParseFromString(StringTable2.GetText(50052))
				Title2(0).ParseFromString(StringTable2.GetText(50052))
				Title1(1).ParseFromString(StringTable2.GetText(50052))
				Title2(1).ParseFromString(StringTable2.GetText(50052))
				' Entries 3 are read before entries 2, matching the order Serialize writes them.
				' Changing one order without the other would swap these titles on reload.
				Title1(3).ParseFromString(StringTable2.GetText(50052))
				Title2(3).ParseFromString(StringTable2.GetText(50052))
				Title1(2).ParseFromString(StringTable2.GetText(50052))
				Title2(2).ParseFromString(StringTable2.GetText(50052))
				NumComments = 1
				' Comments is redimensioned to two slots, and only Comments(1) gets the default
				' text.
				ReDim Comments(1)
				Comments(1).ParseFromString(StringTable2.GetText(50052))
			Else
				index = 0
				index = index + 1
				Version = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				DataPoint.ParseFromString(fields(index))
				index = index + 1
				Title1(0).ParseFromString(fields(index))
				index = index + 1
				Title2(0).ParseFromString(fields(index))
				index = index + 1
				Title1(1).ParseFromString(fields(index))
				index = index + 1
				Title2(1).ParseFromString(fields(index))
				index = index + 1
				Title1(3).ParseFromString(fields(index))
				index = index + 1
				Title2(3).ParseFromString(fields(index))
				index = index + 1
				Title1(2).ParseFromString(fields(index))
				index = index + 1
				Title2(2).ParseFromString(fields(index))
				index = index + 1
				NumComments = CInt(ColorConversion.ToDouble2(fields(index)))
				' After the count is read, index is 11. The count is capped at the fields left:
				' with an upper bound of 13 and a stored count of 5, Min gives 2, and comments
				' come from fields(12) and fields(13). A negative count becomes 0, leaving only
				' slot 0.
				NumComments = System.Math.Max(0, System.Math.Min(NumComments, fields.GetUpperBound(0) - index))
				ReDim Comments(NumComments)
				For commentIndex = 1 To NumComments
					index = index + 1
					Comments(commentIndex).ParseFromString(fields(index))
				Next
			End If
		End Sub
		''' <summary>
		''' Writes the four-entry layout that ParseFourTitles reads, with title entries in the order
		''' 0, 1, 3, 2. Entries 4, filled by ParseFiveTitles, are not written. Both title arrays
		''' need at least four entries, and Comments needs at least NumComments + 1.
		''' </summary>
		Friend Function Serialize() As String
			Dim outstr As String = ReportSettings.TitlesDelimiter
			Dim objstr As String = Version.ToString
			objstr += outstr + DataPoint.SerializeToString()
			objstr += outstr + Title1(0).SerializeToString()
			objstr += outstr + Title2(0).SerializeToString()
			objstr += outstr + Title1(1).SerializeToString()
			objstr += outstr + Title2(1).SerializeToString()
			objstr += outstr + Title1(3).SerializeToString()
			objstr += outstr + Title2(3).SerializeToString()
			objstr += outstr + Title1(2).SerializeToString()
			objstr += outstr + Title2(2).SerializeToString()
			objstr += outstr + NumComments.ToString
			Dim commentIndex As Integer
			' Comments are written from index 1 to NumComments, the same range the parsers fill.
			' With NumComments 0 nothing follows the count.
			For commentIndex = 1 To NumComments
				objstr += outstr + Comments(commentIndex).SerializeToString()
			Next
			Return objstr
		End Function
		''' <summary>
		''' Like ParseFourTitles, but with five Title1/Title2 entries read in index order 0 to 4. A
		''' count of twelve or fewer gives defaults.
		''' </summary>
		Friend Sub ParseFiveTitles(ByVal source As String)
			Dim fields() As String
			Dim fieldCount As Integer
			Dim offset As Integer
			Dim index As Integer
			Dim commentIndex As Integer
			ReDim fields(0)
			fields(0) = StringTable2.GetText(2624)
			fieldCount = LineParser.ParseFields(source, ReportSettings.TitlesDelimiter, fields)
			' Both branches resize the title arrays to five entries (0 to 4), dropping the earlier
			' entries.
			ReDim Title1(4)
			ReDim Title2(4)
			If fieldCount <= 12 Then
				offset = 0
				Version = 0
				DataPoint.ParseFromString(StringTable2.GetText(50052))
				Title1(0).ParseFromString(StringTable2.GetText(50052))
				Title2(0).ParseFromString(StringTable2.GetText(50052))
				Title1(1).ParseFromString(StringTable2.GetText(50052))
				Title2(1).ParseFromString(StringTable2.GetText(50052))
				Title1(2).ParseFromString(StringTable2.GetText(50052))
				Title2(2).ParseFromString(StringTable2.GetText(50052))
				Title1(3).ParseFromString(StringTable2.GetText(50052))
				Title2(3).ParseFromString(StringTable2.GetText(50052))
				Title1(4).ParseFromString(StringTable2.GetText(50052))
				Title2(4).ParseFromString(StringTable2.GetText(50052))
				NumComments = 1
				ReDim Comments(1)
				Comments(1).ParseFromString(StringTable2.GetText(50052))
			Else
				index = 0
				index = index + 1
				Version = CInt(ColorConversion.ToDouble2(fields(index)))
				index = index + 1
				DataPoint.ParseFromString(fields(index))
				index = index + 1
				Title1(0).ParseFromString(fields(index))
				index = index + 1
				Title2(0).ParseFromString(fields(index))
				index = index + 1
				Title1(1).ParseFromString(fields(index))
				index = index + 1
				Title2(1).ParseFromString(fields(index))
				index = index + 1
				Title1(2).ParseFromString(fields(index))
				index = index + 1
				Title2(2).ParseFromString(fields(index))
				index = index + 1
				Title1(3).ParseFromString(fields(index))
				index = index + 1
				Title2(3).ParseFromString(fields(index))
				index = index + 1
				Title1(4).ParseFromString(fields(index))
				index = index + 1
				Title2(4).ParseFromString(fields(index))
				index = index + 1
				NumComments = CInt(ColorConversion.ToDouble2(fields(index)))
				' Here index is 13 after the count. With an upper bound of 14 and a stored count
				' of 3, Min gives 1, so only fields(14) is read as a comment.
				NumComments = System.Math.Max(0, System.Math.Min(NumComments, fields.GetUpperBound(0) - index))
				ReDim Comments(NumComments)
				For commentIndex = 1 To NumComments
					index = index + 1
					Comments(commentIndex).ParseFromString(fields(index))
				Next
			End If
		End Sub

		''' <summary>
		''' Five default titles and their comments, as ParseFiveTitles gives for an empty string.
		''' The other names below are the ones the callers use for this setting.
		''' </summary>
		Friend Sub Initialize()
			' Whatever was stored before, both title arrays come back with five entries and
			' Comments with one default comment in slot 1.
			ParseFiveTitles("")
		End Sub

		Friend Sub Init()
			Initialize()
		End Sub

		Friend Sub Reset()
			Initialize()
		End Sub

		Friend Sub Clear()
			Initialize()
		End Sub

		Friend Sub InitArrays()
			Initialize()
		End Sub

		Friend Sub InitializeVariables()
			Initialize()
		End Sub

		Friend Sub FormDefaults()
			Initialize()
		End Sub

		Friend Sub SetDefaults()
			Initialize()
		End Sub

		Friend Sub AllocateArrays()
			Initialize()
		End Sub

		Friend Sub Erase_TitlesStructure()
			Initialize()
		End Sub
	End Structure

	#End Region
End Module
End Namespace
