' Builds the chart's symbol table, an array of SymbolStructure entries indexed 0 through Count2,
' either from stored settings or from built-in defaults. LoadSettings and LoadShapes read a stored
' count through DpiScaler.ReadSetting and then read each entry through ColorConversion.ReadSymbol.
' If the read returns its default value, they instead fall back to LoadDefaultColors or
' LoadDefaultShapes and persist the result. Both default builders share the same index bands and
' the same per-index colors, and they take each entry's size from Tolerances.GroupSizeTable.Sizes.
Imports BRAVATRO.Enums

Namespace Charting
Partial Module ChartStructures

	Partial Public Structure SymbolList

		''' <summary>
		''' Load the default symbol colors.
		''' </summary>
		Friend Sub LoadDefaultColors()

			Me.Version2 = 0
			' Count2 is the highest index, not the number of entries, so 101 here yields 102
			' symbols.
			Me.Count2 = 101
			' The VB array bound is inclusive, so this allocates indices 0 to 101, matching the
			' loop below that runs 0 To Count2; Sizes must therefore also reach index 101.
			Me.Symbols2 = New SymbolStructure(Me.Count2) {}

			Dim fill As FillStructure
			Dim i As Integer
			For i = 0 To Me.Count2
				' fill is refilled from the size table on every pass, so each symbol gets the size
				' for its own index rather than the previous one.
				fill.Initialize(Tolerances.GroupSizeTable.Sizes(i))
				' Indices 0 to 20 each get an explicit color with -3. Indices 21 to 80 fall into
				' bands of twenty with -4, -5 and -6. Indices 81 to 100 reach Case Else with -17.
				' For example, i = 50 matches Case 41 To 60 and becomes -5 in black.
				Select Case i
					Case 0
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-7602176), fill)

					Case 1
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-7602176), fill)

					Case 2
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-15925108), fill)

					Case 3
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-15692800), fill)

					Case 4
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-11140980), fill)

					Case 5
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-7583744), fill)

					Case 6
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-4935168), fill)
					Case 7
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-16743284), fill)
					Case 8
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-7602057), fill)

					Case 9
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 10
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 11
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 12
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 13
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 14
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 15
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 16
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)
					Case 17
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-131072), fill)
					Case 18
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-15204098), fill)
					Case 19
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-14746112), fill)
					Case 20
						Me.Symbols2(i).Initialize(-3, Color.FromArgb(-6618882), fill)

					' The last index is matched on its own and gets the same -3 black setting as
					' indices 9 to 16, so it does not fall into Case Else with 81 to 100.
					Case 101
						Me.Symbols2(i).Initialize(-3, Color.Black, fill)


					Case 21 To 40
						Me.Symbols2(i).Initialize(-4, Color.Black, fill)
					Case 41 To 60
						Me.Symbols2(i).Initialize(-5, Color.Black, fill)
					Case 61 To 80
						Me.Symbols2(i).Initialize(-6, Color.Black, fill)
					Case Else
						Me.Symbols2(i).Initialize(-17, Color.Black, fill)
				End Select
			Next

		End Sub

		''' <summary>
		''' Load the default symbol shapes.
		''' </summary>
		Friend Sub LoadDefaultShapes()


			Me.Version2 = 0
			Me.Count2 = 101
			Me.Symbols2 = New SymbolStructure(Me.Count2) {}

			Dim i As Integer
			For i = 0 To Me.Count2
				' The color for each index matches LoadDefaultColors; only the shape and the size
				' source differ.
				Select Case i
					Case 0
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-7602176), Tolerances.GroupSizeTable.Sizes(i))

					Case 1
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-7602176), Tolerances.GroupSizeTable.Sizes(i))

					Case 2
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-15925108), Tolerances.GroupSizeTable.Sizes(i))

					Case 3
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-15692800), Tolerances.GroupSizeTable.Sizes(i))

					Case 4
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-11140980), Tolerances.GroupSizeTable.Sizes(i))

					Case 5
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-7583744), Tolerances.GroupSizeTable.Sizes(i))

					Case 6
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-4935168), Tolerances.GroupSizeTable.Sizes(i))
					Case 7
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-16743284), Tolerances.GroupSizeTable.Sizes(i))
					Case 8
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-7602057), Tolerances.GroupSizeTable.Sizes(i))

					Case 9
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 10
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 11
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 12
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 13
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 14
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 15
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 16
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 17
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-131072), Tolerances.GroupSizeTable.Sizes(i))
					Case 18
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-15204098), Tolerances.GroupSizeTable.Sizes(i))
					Case 19
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-14746112), Tolerances.GroupSizeTable.Sizes(i))
					Case 20
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.FromArgb(-6618882), Tolerances.GroupSizeTable.Sizes(i))

					Case 101
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Circle, Color.Black, Tolerances.GroupSizeTable.Sizes(i))


					' Each band of twenty indices gets its own shape: TriangleUp for 21 to 40,
					' Square for 41 to 60 and TriangleDown for 61 to 80.
					Case 21 To 40
						Me.Symbols2(i).InitializeShape(_SymbolShapes.TriangleUp, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 41 To 60
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Square, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					Case 61 To 80
						Me.Symbols2(i).InitializeShape(_SymbolShapes.TriangleDown, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
					' This catches only 81 to 100, because 101 is matched earlier, so those
					' entries are black squares.
					Case Else
						Me.Symbols2(i).InitializeShape(_SymbolShapes.Square, Color.Black, Tolerances.GroupSizeTable.Sizes(i))
				End Select
			Next

		End Sub

		''' <summary>
		''' ReadAllSymbolAdjusts
		''' </summary>
		Friend Sub LoadShapes()

			Dim tempRecordCount As Integer
			Dim tempSymbolCount As String
			Dim symbolUnits As String
			Dim k As Integer

			Dim sType As DpiScaler.ConfigScope = DpiScaler.ConfigScope.Default2
			' The third resource string is passed as the value to return when nothing is stored,
			' and the Select below compares the returned text against that same string to tell a
			' failed read apart.
			tempSymbolCount = DpiScaler.ReadSetting(sType, ResourceStrings.GetString(533763), ResourceStrings.GetString(513502), ResourceStrings.GetString(5584), 500)
			tempRecordCount = CInt(tempSymbolCount)
			' The match is made on the raw string, not on the parsed count, so only an exact
			' textual equal to the default selects the fallback path.
			Select Case tempSymbolCount
				Case ResourceStrings.GetString(5584)
					'If Read globals was UNsuccessful
					LoadDefaultShapes()
					' Writing the defaults straight back means the next call finds stored data and
					' takes the Case Else path.
					SaveAltSymbols()
				Case Else
					'If Read globals was successful
					Me.Version2 = 0
					Me.Count2 = tempRecordCount
					' The stored value is used as the upper bound, so a stored 101 allocates 102
					' entries and reads keys 0 through 101.
					Me.Symbols2 = New SymbolStructure(Me.Count2) {}
					For k = 0 To Me.Count2
						symbolUnits = ResourceStrings.GetString(64941)
						' Each entry's key is a fixed prefix followed by its index, so k = 7
						' appends "7"; Trim has no effect on a non-negative integer's text.
						symbolUnits = symbolUnits & (Trim(CStr(k)))

						' tempSymbolCount is reused here to hold the section key passed to
						' ReadSymbol, replacing the count text already consumed above.
						tempSymbolCount = ResourceStrings.GetString(533763)
						ColorConversion.ReadSymbol(tempSymbolCount, symbolUnits, Me.Symbols2(k))
					Next
			End Select

		End Sub

		''' <summary>
		''' ReadAllSymbolColors
		''' </summary>
		Friend Sub LoadSettings()

			Dim tempRecordCount As Integer
			Dim tempSymbolCount As String
			Dim symbolUnits As String
			Dim k As Integer

			Dim sType As DpiScaler.ConfigScope = DpiScaler.ConfigScope.Default2
			' This mirrors LoadShapes but reads the color section, so colors and shapes are stored
			' under separate keys with the same per-entry key scheme.
			tempSymbolCount = DpiScaler.ReadSetting(sType, ResourceStrings.GetString(533734), ResourceStrings.GetString(513502), ResourceStrings.GetString(5584), 500)
			tempRecordCount = CInt(tempSymbolCount)
			Select Case tempSymbolCount
				Case ResourceStrings.GetString(5584)
					'If Read globals was UNsuccessful
					LoadDefaultColors()
					' This persists the default colors through SaveSymbols, whereas LoadShapes
					' uses SaveAltSymbols.
					SaveSymbols()
				Case Else
					'If Read globals was successful
					Me.Version2 = 0
					Me.Count2 = tempRecordCount
					Me.Symbols2 = New SymbolStructure(Me.Count2) {}
					For k = 0 To Me.Count2
						symbolUnits = ResourceStrings.GetString(64941)
						symbolUnits = symbolUnits & (Trim(CStr(k)))

						' This is the same section key as in the ReadSetting call above, so the
						' count and the entries are read from one section.
						tempSymbolCount = ResourceStrings.GetString(533734)
						ColorConversion.ReadSymbol(tempSymbolCount, symbolUnits, Me.Symbols2(k))
					Next
			End Select

		End Sub
	End Structure
End Module
End Namespace
