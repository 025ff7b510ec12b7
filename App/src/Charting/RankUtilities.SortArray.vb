Namespace Charting

	Partial Module RankUtilities

		''' <summary>
		''' Sorts the values v(1..N) of a column in place, as its data type orders them: numbers
		''' (Ascending2) by value and dates (Date2) by date, each before the values that are not;
		''' the rest by their text. Empty values (Nothing) come first; slot 0 is not touched.
		''' </summary>
		Public Sub SortArray(ByVal kind As ValueModule.DataKind, ByVal N As Integer, ByRef v() As Object)
			If N <= 1 Then Return
			Array.Sort(v, 1, N, Comparer(Of Object).Create(Function(a As Object, b As Object) CompareByKind(kind, a, b)))
		End Sub

		Private Function CompareByKind(ByVal kind As ValueModule.DataKind, ByVal a As Object, ByVal b As Object) As Integer
			If a Is Nothing OrElse b Is Nothing Then Return (a IsNot Nothing).CompareTo(b IsNot Nothing)
			If kind = ValueModule.DataKind.Ascending2 Then
				If IsNumeric(a) AndAlso IsNumeric(b) Then Return CDbl(a).CompareTo(CDbl(b))
				If IsNumeric(a) <> IsNumeric(b) Then Return If(IsNumeric(a), -1, 1)
			ElseIf kind = ValueModule.DataKind.Date2 Then
				If IsDate(a) AndAlso IsDate(b) Then Return CDate(a).CompareTo(CDate(b))
				If IsDate(a) <> IsDate(b) Then Return If(IsDate(a), -1, 1)
			End If
			Return String.Compare(CStr(a), CStr(b), StringComparison.CurrentCulture)
		End Function

	End Module

End Namespace
