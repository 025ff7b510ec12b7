' Builds permutation arrays that put data in order, mostly 1-based pointer arrays in which
' Index(K) names the element that belongs at position K. OrderObjectValues is the core: it splits
' values into missing, numeric and text groups and emits them in that sequence, and
' BuildRankPermutation and SortValues build on it. Other routines sort numeric keys through
' Array.Sort on positions 1..N or through SortIndices2, reorder rows of a two-dimensional value
' through MultiArray keys, or produce random permutations. Most routines use elements 1..N and
' leave element 0 unused, while the row sorts use 0..NRows inclusive.
Namespace Charting

	Partial Module RankUtilities

		'  **************************************************************
		Public Sub BuildRankPermutation(ByVal Order As Integer, ByRef N As Integer, ByVal A() As Double, ByRef Index() As Integer, ByRef RankIndex() As Integer)
			'  ORDER  WHERE ORDER = 0 FOR ASCENDING ORDER AND 1 FOR DESCENDING ORDER.
			'  N  IS THE NUMBER OF ELEMENTS TO BE SORTED IN A().
			'  INDEX  POINTER ARRAY IN THE REQUESTED ORDER.
			'  RANKINDEX  POSITION OF EACH ELEMENT IN INDEX().
			Dim V(N) As Object
			Dim ST(N) As Integer
			Dim I, K, L, J As Integer

			For I = 1 To N
				V(I) = A(I)
			Next I

			ReDim RankIndex(N)
			OrderObjectValues(0, N, V, ST, ValueModule.DataKind.Ascending2)

			' Only Order 0 and 1 fill Index; 1 reads ST backwards. For A = (3, 1, 2), ascending
			' gives Index = (2, 3, 1) and descending gives (1, 3, 2).
			Select Case Order
				Case 0
					For K = 1 To N
						Index(K) = ST(K)
					Next K
				Case 1
					L = 0
					For J = N To 1 Step -1
						L = L + 1
						Index(L) = ST(J)
					Next J
			End Select

			' RankIndex is the inverse of Index: with Index = (2, 3, 1), element 2 gets rank 1,
			' element 3 rank 2 and element 1 rank 3.
			For K = 1 To N
				RankIndex(Index(K)) = K
			Next K
		End Sub

		'**********************************************************************
		Public Sub SortIndices(ByRef Order As Integer, ByVal N As Integer, ByRef A() As Integer, ByRef Index() As Integer)
			ReDim Index(N)
			Dim Temp(0) As Integer
			' Sorting a clone leaves the caller's A unchanged.
			Temp = CType(A.Clone(), Integer())
			Dim M As Integer
			Dim Rev() As Integer
			Dim O As Integer

			For M = 1 To N
				Index(M) = M
			Next M

			' Array.Sort moves Index along with the keys in positions 1..N, so Index lists
			' original positions in ascending order of A; the sort is not stable, so equal keys
			' may come out in any order.
			Array.Sort(Temp, Index, 1, N)

			' Order 1 reverses the ascending result, including the order among equal keys; any
			' other Order leaves it ascending.
			If Order = 1 Then
				ReDim Rev(N)
				For O = 1 To N
					Rev(O) = Index(N - O + 1)
				Next O
				Index = CType(Rev.Clone(), Integer())
				Array.Clear(Rev, 0, Rev.Length)
			End If

			Array.Clear(Temp, 0, Temp.Length)
		End Sub

		'**********************************************************************
		Public Sub SortStringCharacters(ByRef value As String)

			Dim A(), M() As Integer

			Dim I, N As Integer

			' Each character becomes its Asc code, the codes are ordered through SortIndices, and
			' the string is rewritten in place with the Mid statement, so "cab" becomes "abc"; an
			' empty string leaves every loop idle.
			N = Len(value)
			ReDim M(N), A(N)

			For I = 1 To N
				A(I) = Asc(Mid(value, I, 1))
			Next

			SortIndices(0, N, A, M)
			For I = 1 To N
				Mid(value, I, 1) = Chr(A(M(I)))
			Next I

			Array.Clear(M, 0, M.Length) : Array.Clear(A, 0, A.Length)
		End Sub

		'* Implemented Ties *************************************************************
		Public Sub OrderMixedStrings(ByRef Order As Integer, ByRef N As Integer, ByRef v() As String, ByRef Index() As Integer)

			' Entries go to three groups: Nothing or empty text (ST1), text that IsNumeric
			' accepts, converted into V1 with positions in ST3, and other text (V2, positions in
			' ST2).
			ReDim Index(N)
			Dim I As Integer, ND As Integer, NS As Integer, NM As Integer
			Dim ST1() As Integer, ST2() As Integer, ST3() As Integer
			Dim V1() As Double, V2() As String
			Dim NString As Integer
			Dim I1 As Integer

			ReDim ST2(N), ST3(N), ST1(N), V2(N), V1(N)

			ND = 0
			NS = 0
			NM = 0

			For I = 1 To N
				If v(I) IsNot Nothing Then
					If IsNumeric(v(I)) Then
						NS = NS + 1
						V1(NS) = CDbl(v(I))
						ST3(NS) = I
					Else
						If v(I) <> "" Then
							ND = ND + 1
							V2(ND) = v(I)
							ST2(ND) = I
						Else
							NM = NM + 1
							ST1(NM) = I
						End If
					End If
				Else
					NM = NM + 1
					ST1(NM) = I
				End If
			Next I

			' Index is filled group by group: missing in input order, numbers ascending, text
			' last. Example: v = ("b", "2", "", "10") gives Index = (3, 2, 4, 1).
			NString = 0
			For I1 = 1 To NM
				NString = NString + 1
				Index(NString) = ST1(I1)
			Next I1

			If NS > 0 Then
				Array.Sort(V1, ST3, 1, NS)
				For I1 = 1 To NS
					NString = NString + 1
					Index(NString) = ST3(I1)
				Next I1
			End If

			If ND > 0 Then
				' Order never reverses anything; it only picks the text comparer, 0 for
				' OrdinalComparer and any other value for the default string comparison of
				' Array.Sort.
				If Order = 0 Then
					Array.Sort(V2, ST2, 1, ND, New BRAVATRO.OrdinalComparer)
				Else
					Array.Sort(V2, ST2, 1, ND)
				End If
				For I1 = 1 To ND
					NString = NString + 1
					Index(NString) = ST2(I1)
				Next I1
			End If

			Array.Clear(ST2, 0, ST2.Length) : Array.Clear(ST3, 0, ST3.Length) : Array.Clear(ST1, 0, ST1.Length) : Array.Clear(V2, 0, V2.Length) : Array.Clear(V1, 0, V1.Length)

		End Sub

		'* Implemented Ties *************************************************************
		Public Sub OrderObjectValues(ByRef Order As Integer, ByRef N As Integer, ByRef v() As Object, ByRef Index() As Integer, Optional ByVal Typee As ValueModule.DataKind = ValueModule.DataKind.Ascending2)
			'  Purpose:  This subroutine sorts the v() data typed according to the value
			'     of Typee.  It returns the pointer index array, Index(), in increasing order.

			'  Variable Description used only in this subroutine.
			'     I  do loop counter.
			'     NS  # of data numbers.
			'     ND  # of data strings.
			'     NM  # of missing.
			ReDim Index(N)
			Dim I As Integer, ND As Integer, NS As Integer, NM As Integer

			Dim ST1() As Integer, ST2() As Integer, ST3() As Integer
			Dim V1() As Double, V2() As String
			Dim I1 As Integer

			ReDim ST2(N), ST3(N), ST1(N), V2(N), V1(N)

			ND = 0 : NS = 0 : NM = 0

			For I = 1 To N
				If v(I) IsNot Nothing Then
					' Only the listed VariantTypes count as numbers; other types, such as Long,
					' Decimal or Boolean, reach Case Else and join the missing group.
					Select Case VarType(v(I))
						Case VariantType.Short, VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency
							'  The type is a number.
							NS = NS + 1
							V1(NS) = CDbl(v(I))
							ST3(NS) = I
						Case VariantType.String
							If IsNumeric(v(I)) Then
								NS = NS + 1
								V1(NS) = CDbl(v(I))
								ST3(NS) = I
							Else

								' With Date2, text that IsDateText accepts is stored as its OLE
								' Automation date, so it sorts on the same numeric scale as plain
								' numbers.
								If Typee = ValueModule.DataKind.Date2 Then
									If ExportHelpers.IsDateText(v(I)) Then
										NS = NS + 1
										V1(NS) = CDate(v(I)).ToOADate
										ST3(NS) = I
									ElseIf v(I) <> "" Then
										ND = ND + 1
										V2(ND) = CStr(v(I))
										ST2(ND) = I
									Else
										NM = NM + 1
										ST1(NM) = I
									End If
								Else
									If v(I) <> "" Then     'Its not empty
										ND = ND + 1
										V2(ND) = CStr(v(I))
										ST2(ND) = I
									Else
										NM = NM + 1
										ST1(NM) = I
									End If
								End If
							End If

						' Date values join the numeric group through ToOADate and sort among
						' numbers by their serial value.
						Case VariantType.Date
							NS = NS + 1
							V1(NS) = CDate(v(I)).ToOADate
							ST3(NS) = I
						Case Else
							NM = NM + 1
							ST1(NM) = I

					End Select
				Else
					NM = NM + 1
					ST1(NM) = I

				End If
			Next I
			'  Sort the v() data into ST order (i.e., increasing order),
			I = 0
			For I1 = 1 To NM
				I = I + 1
				Index(I) = ST1(I1)
			Next I1

			If NS > 0 Then
				Array.Sort(V1, ST3, 1, NS)
				For I1 = 1 To NS
					I = I + 1
					Index(I) = ST3(I1)
				Next I1
			End If

			If ND > 0 Then
				' As in OrderMixedStrings, Order only selects the text comparer.
				If Order = 0 Then
					Array.Sort(V2, ST2, 1, ND, New BRAVATRO.OrdinalComparer)
				Else
					Array.Sort(V2, ST2, 1, ND)
				End If
				For I1 = 1 To ND
					I = I + 1
					Index(I) = ST2(I1)
				Next I1
			End If

			Array.Clear(ST2, 0, ST2.Length) : Array.Clear(ST3, 0, ST3.Length) : Array.Clear(ST1, 0, ST1.Length) : Array.Clear(V2, 0, V2.Length) : Array.Clear(V1, 0, V1.Length)
		End Sub

		'**************************************************************
		Public Sub SortByGroupedKeys(ByRef N As Integer, ByRef Key1() As Double, ByRef Key2() As Double, ByRef Index() As Integer)
			'  Sorts the pointer array by Key1(), and within equal values of Key1() by Key2().
			If N < 1 Then
				Return
			End If
			ReDim Index(N)
			Dim GroupIndex() As Integer, TempIndex() As Integer
			Dim Last, First As Integer
			Dim CurrentKey As Double
			Dim Count As Integer
			Dim Group(N) As Double
			ReDim GroupIndex(1)
			If N = 1 Then
				Index(1) = 1
				Return
			End If

			' After the primary sort on Key1, the loop tracks the current run of equal Key1 values
			' from First to Last and copies their Key2 values into Group(1..Count).
			SortIndices2(N, Key1, Index)

			Dim I, J, K As Integer
			For I = 1 To N
				If I = 1 Then
					CurrentKey = Key1(Index(I))
					First = 1
					Last = 1
					Group(1) = Key2(Index(I))
				ElseIf Key1(Index(I)) = CurrentKey Then
					Last = I
					Group(Last - First + 1) = Key2(Index(I))
				Else
					' When Key1 changes, a finished run of two or more is reordered by Key2
					' through GroupIndex; TempIndex keeps pointers from being overwritten before
					' they are read. Example: Key1 = (2, 1, 2), Key2 = (5, 9, 3); if Index = (2,
					' 1, 3), the run at positions 2..3 has Group = (5, 3), GroupIndex = (2, 1),
					' and Index becomes (2, 3, 1).
					Count = Last - First + 1
					If Count > 1 Then
						SortIndices2(Count, Group, GroupIndex)
						ReDim TempIndex(Count)
						For J = 1 To Count
							TempIndex(J) = Index(First + GroupIndex(J) - 1)
						Next J
						For K = First To Last
							Index(K) = TempIndex(K - First + 1)
						Next K
					End If
					First = I
					Last = I
					CurrentKey = Key1(Index(I))
					Group(1) = Key2(Index(I))
				End If

				' The last run has no later key change to close it, so it is sorted when the loop
				' reaches N.
				If I = N Then
					Count = Last - First + 1
					If Count > 1 Then
						SortIndices2(Count, Group, GroupIndex)
						ReDim TempIndex(Count)
						For J = 1 To Count
							TempIndex(J) = Index(First + GroupIndex(J) - 1)
						Next J
						For K = First To Last
							Index(K) = TempIndex(K - First + 1)
						Next K
					End If
				End If
			Next I
		End Sub

		'-----------------------------------------------------------
		Public Sub SortMultiArrayRows(ByVal NRows As Long, ByVal NColumns As Long, ByRef Values As Object, ByRef Indexes() As Long)

			' Rows and columns run from 0 to NRows and NColumns inclusive; Array.Sort carries the
			' identity Indexes along with the MultiArray keys, so Indexes(i) ends as the original
			' row that sorts into position i, and Values itself is not changed.
			ReDim Indexes(NRows)
			Dim TempVector(NColumns) As Object
			Dim kv(NRows) As BRAVATRO.MultiArray
			Dim Data As Object = CallByName(Values, StringTable2.GetText(513520), CallType.Get)
			Dim i, j As Long

			For i = 0 To NRows
				Indexes(i) = i
			Next i

			' ******************************
			'   Make the data sort.
			For i = 0 To NRows
				For j = 0 To NColumns
					TempVector(j) = Values(i, j)
				Next j
				kv(i) = New BRAVATRO.MultiArray(TempVector, NColumns)
			Next i

			Array.Sort(kv, Indexes)

		End Sub

		'-----------------------------------------------------------
		Public Sub SortAndWriteBackRows(ByVal NRows As Long, ByVal NColumns As Long, ByRef Values As Object)

			Dim TempVector() As Object
			Dim kv() As BRAVATRO.MultiArray
			Dim Source As Object
			Dim i, j As Long
			Dim Indexes(NRows) As Long
			ReDim TempVector(NColumns)
			ReDim kv(NRows)
			Source = CallByName(Values, StringTable2.GetText(513520), CallType.Get)

			For i = 0 To NRows
				Indexes(i) = i
			Next i

			' ******************************
			'   Make the data sort.
			For i = 0 To NRows
				For j = 0 To NColumns
					TempVector(j) = Values(i, j)
				Next j
				kv(i) = New BRAVATRO.MultiArray(TempVector, NColumns)
			Next i

			Array.Sort(kv, Indexes)

			' Each row i of Values is copied from Source at the original row number Indexes(i).
			For i = 0 To NRows
				For j = 0 To NColumns
					Values(i, j) = Source(Indexes(i), j)
				Next j
			Next i

		End Sub

		'*******************************************************************
		Public Sub QuickSortIndices(ByRef N As Integer, ByRef v() As Double, ByRef Index() As Integer)

			' A quick sort that returns the pointer array, Index(), in increasing order of v().
			Dim I, J, M, Hi, O, R As Integer
			Dim K, ITEMP, ISAVE As Integer
			' An explicit stack of pending segments replaces recursion; pushing the larger part
			' and working on the smaller keeps the depth near log2 of N.
			Dim UpperLimit(1600) As Integer
			Dim LowerLimit(1600) As Integer

			ReDim Index(N)
			' First init the data to point to the actual elements.

			For J = 1 To N
				Index(J) = J
			Next J

			J = 1
			K = 1
			I = J
			Hi = N
LaStart:
			If I >= Hi Then GoTo LaPop
LaPartition:
			' Median of three: the first, middle and last values are put in order, so the ends
			' bound the pivot ITEMP and stop the inward scans without bounds checks.
			O = I
			' CInt rounds half to even, so I = 1 and Hi = 4 give a midpoint of 2.
			M = CInt((Hi + I) / 2)
			ITEMP = Index(M)
			If v(Index(I)) > v(ITEMP) Then ' First Compare the Ends
				Index(M) = Index(I)
				Index(I) = ITEMP
				ITEMP = Index(M)
			End If
			R = Hi
			If v(Index(Hi)) >= v(ITEMP) Then GoTo LaScan
			Index(M) = Index(Hi)
			Index(Hi) = ITEMP
			ITEMP = Index(M)
			If v(Index(I)) <= v(ITEMP) Then GoTo LaScan
			Index(M) = Index(I)
			Index(I) = ITEMP
			ITEMP = Index(M)
			GoTo LaScan
LaSwap:
			Index(R) = Index(O)
			Index(O) = ISAVE
' R moves left past values above the pivot and O right past values below it; while they have not
' crossed, the pair is swapped through LaSwap and the scans resume.
LaScan:
			R = R - 1
			If v(Index(R)) > v(ITEMP) Then GoTo LaScan
			ISAVE = Index(R)
			Do
				O = O + 1
			Loop While v(Index(O)) < v(ITEMP)
			If O < R Then GoTo LaSwap
			' The larger of I..R and O..Hi is pushed for later, and work continues on the smaller.
			If R - I > Hi - O Then
				LowerLimit(K) = I
				UpperLimit(K) = R
				I = O
				K = K + 1
				GoTo LaCheck
			End If
			LowerLimit(K) = O
			UpperLimit(K) = Hi
			Hi = R
			K = K + 1
			GoTo LaCheck
LaPop:
			K = K - 1
			If K = 0 Then Return
			I = LowerLimit(K)
			Hi = UpperLimit(K)
LaCheck:
			' J is 1, so any segment of two or more elements is partitioned again.
			If Hi - I >= J Then GoTo LaPartition
			If I = J Then GoTo LaStart
			I = I - 1
			Do
				I = I + 1
				If I = Hi Then GoTo LaPop
				ITEMP = Index(I + 1)
				If v(Index(I)) <= v(ITEMP) Then Continue Do
				O = I
LaShift:
				Index(O + 1) = Index(O)
				O = O - 1
				If v(ITEMP) < v(Index(O)) Then GoTo LaShift
				Index(O + 1) = ITEMP
			Loop

		End Sub

		'********************************************************
		Public Sub GenerateRandomPermutation(ByRef Kind As Integer, ByRef n As Integer, ByRef Index() As Integer)
			'  Purpose:  This subroutine returns an array of n random numbers representing a
			'     permutation of the numbers 1 to n.

			'  Variable Description used only in this subroutine.
			'     v  Scratch array to store random numbers.
			ReDim Index(n)
			Dim I, J, M, K As Integer
			Dim Order2() As Integer
			Dim v() As Double

			' Kind 1 sorts random keys into a permutation and then removes every fixed point, so
			' for n of 2 or more no element stays at its own position; with n = 1 the fixed point
			' remains.
			Select Case Kind
				Case 1
					ReDim v(n)
					For I = 1 To n
						v(I) = RandomSource.RndUniform()
					Next I
					SortIndices2(n, v, Index)
					ReDim Order2(n)
					For I = 1 To n
						v(I) = RandomSource.RndUniform()
					Next I
					SortIndices2(n, v, Order2)
					For I = 1 To n
						If I = Index(I) Then
							J = 0
							For K = 1 To n
								M = Order2(K)
								If M <> I AndAlso M = Index(M) Then
									MathHelper.Swap(Index(I), Index(M))
									I = 0
									J = 1
									Exit For
								End If
							Next K
							' With no other fixed point, the swap uses the first other position in
							' Order2, whose value cannot be I, so no new fixed point appears:
							' Index = (1, 3, 2) swapped at position 3 gives (2, 3, 1).
							If J = 0 Then
								For K = 1 To n
									M = Order2(K)
									If M <> I Then
										MathHelper.Swap(Index(I), Index(M))
										Exit For
									End If
								Next K
							End If
						End If
					Next I
				Case 2
					M = CInt(Int(RandomSource.RndUniform() * (n - 1)) + 1)
					For I = 1 To n
						K = I + M
						If K > n Then
							K = K - n
						End If
						Index(I) = K
					Next I
				' Any other Kind returns the plain permutation from sorting random keys.
				Case Else
					'  Store random numbers in scratch vector v() and find a pointer vector
					'   such that v(Index(I)) will be in increasing number.
					ReDim v(n)
					For I = 1 To n
						v(I) = RandomSource.RndUniform()
					Next I
					SortIndices2(n, v, Index)
			End Select
		End Sub

		''' <summary>
		''' Sorts values(1..N) in place in the order OrderObjectValues gives for the data kind:
		''' missing first, then numbers ascending, then text.
		''' </summary>
		Public Sub SortValues(ByVal Kind As ValueModule.DataKind, ByVal N As Integer, ByRef values() As Object)
			If N <= 1 Then Return
			Dim index() As Integer = Nothing
			' Order 1 makes any text group use the default string comparison rather than the
			' ordinal one.
			OrderObjectValues(1, N, values, index, Kind)
			' Values are gathered into a separate array first, because copying straight into
			' values would overwrite entries still to be read.
			Dim sorted(N) As Object
			For i As Integer = 1 To N
				sorted(i) = values(index(i))
			Next i
			For i As Integer = 1 To N
				values(i) = sorted(i)
			Next i
		End Sub

	End Module
End Namespace
