' Builds text code strings and a panel group for a menu layout. BuildMenuScript joins thirteen
' segments, each a row block from BuildRowBlock plus chosen cell and row code lists, each closed
' by StringTable.Lookup(293716). In BuildOffsetCode, BuildRowBlock and BuildMenuScript every
' number is written after the string from StringTable.Lookup(740447), and groups end with
' StringTable.Lookup(78786). FillMenuEntries adds one label and four controls to a panel and
' stores their results in slots 40+i to 80+i of an array, the same five numbers that rowCodes(i)
' in BuildMenuScript lists.
Partial Module LayoutBuilder9
#Region "Methods"

    ''' <summary>
    ''' Returns twelve numbers, columns 1 to 12 each shifted by offset + 3; with offset 0 that gives
    ''' 53, 63, 73, 83, 93, 163, 183, 193, 203, 233, 253, 283. These are the numbers of one
    ''' cellCodes entry in BuildMenuScript when offset + 3 equals cellIndex + 6, without the closing
    ''' Lookup(78786).
    ''' </summary>
    Private Function BuildOffsetCode(ByVal offset As Integer) As String
        Dim columns() As Integer
        Dim result As String
        Dim value, index As Integer
        Dim baseColumns As Integer() =
                {0, 50, 60, 70, 80, 90, 160, 180,
                 190, 200, 230, 250, 280}
        columns = baseColumns
        ' The first value is written before the loop so the loop can start at 2; column 0 is never
        ' used.
        value = columns(1) + offset + 3
        result = StringTable.Lookup(740447) & value.ToString()
        ' columns.Count is 13 here, so index runs 2 to 12.
        For index = 2 To columns.Count - 1
            value = columns(index) + offset + 3
            result = result & StringTable.Lookup(740447) & value.ToString()
        Next
        Return result

    End Function

    ''' <summary>
    ''' Element 0 of hiddenRows is a placeholder and is never compared; Count - 1 gives how many
    ''' rows to hide and picks the case. Only 1, 4, 8 or 13 hidden rows produce output; any other
    ''' length returns an empty string. Every row from 1 to 19 not listed emits five numbers and a
    ''' closing string, e.g. row 5 gives 265, 305, 325, 345, 365.
    ''' </summary>
    Private Function BuildRowBlock(ByVal hiddenRows As Integer()) As String
        Dim result As String
        Dim rowSingle, rowFour, rowEight, rowThirteen As Integer
        result = ""
        Select Case (hiddenRows.Count - 1)
            Case 1
                ' Rows start at 1, so a hidden value of 0, as in {0, 0}, hides nothing and all 19
                ' rows are emitted; duplicate or out-of-range values likewise hide nothing extra.
                For rowSingle = 1 To 19
                    If rowSingle <> hiddenRows(1) Then
                        result = result &
                        StringTable.Lookup(740447) & (260 + rowSingle).ToString &
                        StringTable.Lookup(740447) & (300 + rowSingle).ToString &
                        StringTable.Lookup(740447) & (320 + rowSingle).ToString &
                        StringTable.Lookup(740447) & (340 + rowSingle).ToString &
                        StringTable.Lookup(740447) & (360 + rowSingle).ToString &
                        StringTable.Lookup(78786)
                    End If
                Next
            Case 4
                For rowFour = 1 To 19
                    If rowFour <> hiddenRows(1) AndAlso
                        rowFour <> hiddenRows(2) AndAlso
                        rowFour <> hiddenRows(3) AndAlso
                        rowFour <> hiddenRows(4) Then
                        result = result &
                        StringTable.Lookup(740447) & (260 + rowFour).ToString &
                        StringTable.Lookup(740447) & (300 + rowFour).ToString &
                        StringTable.Lookup(740447) & (320 + rowFour).ToString &
                        StringTable.Lookup(740447) & (340 + rowFour).ToString &
                        StringTable.Lookup(740447) & (360 + rowFour).ToString &
                        StringTable.Lookup(78786)
                    End If
                Next
            ' Nine-element arrays land here; the row numbers are compared only against
            ' hiddenRows(1) through hiddenRows(8).
            Case 8
                For rowEight = 1 To 19
                    If rowEight <> hiddenRows(1) AndAlso
                        rowEight <> hiddenRows(2) AndAlso
                        rowEight <> hiddenRows(3) AndAlso
                        rowEight <> hiddenRows(4) AndAlso
                        rowEight <> hiddenRows(5) AndAlso
                        rowEight <> hiddenRows(6) AndAlso
                        rowEight <> hiddenRows(7) AndAlso
                        rowEight <> hiddenRows(8) Then

                        result = result &
                        StringTable.Lookup(740447) & (260 + rowEight).ToString &
                        StringTable.Lookup(740447) & (300 + rowEight).ToString &
                        StringTable.Lookup(740447) & (320 + rowEight).ToString &
                        StringTable.Lookup(740447) & (340 + rowEight).ToString &
                        StringTable.Lookup(740447) & (360 + rowEight).ToString &
                        StringTable.Lookup(78786)
                    End If
                Next
            Case 13
                For rowThirteen = 1 To 19
                    If rowThirteen <> hiddenRows(1) AndAlso
                        rowThirteen <> hiddenRows(2) AndAlso
                        rowThirteen <> hiddenRows(3) AndAlso
                        rowThirteen <> hiddenRows(4) AndAlso
                        rowThirteen <> hiddenRows(5) AndAlso
                        rowThirteen <> hiddenRows(6) AndAlso
                        rowThirteen <> hiddenRows(7) AndAlso
                        rowThirteen <> hiddenRows(8) AndAlso
                        rowThirteen <> hiddenRows(9) AndAlso
                        rowThirteen <> hiddenRows(10) AndAlso
                        rowThirteen <> hiddenRows(11) AndAlso
                        rowThirteen <> hiddenRows(12) AndAlso
                        rowThirteen <> hiddenRows(13) Then

                        ' The largest row, 19, gives 279, still below 300, so the five number
                        ' families never overlap.
                        result = result &
                        StringTable.Lookup(740447) & (260 + rowThirteen).ToString &
                        StringTable.Lookup(740447) & (300 + rowThirteen).ToString &
                        StringTable.Lookup(740447) & (320 + rowThirteen).ToString &
                        StringTable.Lookup(740447) & (340 + rowThirteen).ToString &
                        StringTable.Lookup(740447) & (360 + rowThirteen).ToString &
                        StringTable.Lookup(78786)
                    End If
                Next
        End Select

        Return result

    End Function

    ''' <summary>
    ''' Builds the full script as thirteen segments in a fixed order and then appends a final
    ''' closing string. Each segment starts with a row block for its own hidden-row list, adds some
    ''' of the shared pieces (commonText, toggleText, primaryText, secondaryText, extraText,
    ''' cellCodes, rowCodes) and ends with Lookup(293716).
    ''' </summary>
    Private Function BuildMenuScript() As String
        Dim commonText, primaryText, result,
        cellCodes(3), toggleText, extraText As String
        Dim rowCodes() As String
        Dim excluded01(), excluded02(), excluded03(), excluded04(), excluded05(), excluded06(), excluded07(),
        excluded08(), excluded09(), excluded10(), excluded11(), excluded12(), excluded13() As Integer
        Dim firstBlock, secondaryText As String
        Dim cellIndex, rowIndex As Integer
        commonText = StringTable.Lookup(742690)
        For cellIndex = 1 To 3
            ' The + operators bind tighter than &, so each base plus cellIndex plus 6 is summed
            ' before joining; cellIndex 1 yields 57, 67, 77, 87, 97, 167, 187, 197, 207, 237, 257,
            ' 287.
            cellCodes(cellIndex) =
            StringTable.Lookup(740447) & 50 + cellIndex + 6 & StringTable.Lookup(740447) & 60 + cellIndex + 6 & StringTable.Lookup(740447) & 70 + cellIndex + 6 &
            StringTable.Lookup(740447) & 80 + cellIndex + 6 & StringTable.Lookup(740447) & 90 + cellIndex + 6 & StringTable.Lookup(740447) & 160 + cellIndex + 6 &
            StringTable.Lookup(740447) & 180 + cellIndex + 6 & StringTable.Lookup(740447) & 190 + cellIndex + 6 &
            StringTable.Lookup(740447) & 200 + cellIndex + 6 &
            StringTable.Lookup(740447) & 230 + cellIndex + 6 &
            StringTable.Lookup(740447) & 250 + cellIndex + 6 & StringTable.Lookup(740447) & 280 + cellIndex + 6 & StringTable.Lookup(78786)
        Next
        toggleText = StringTable.Lookup(742703)
        ReDim rowCodes(6)
        For rowIndex = 1 To 6
            ' rowIndex 2 yields 42, 52, 62, 72, 82; the row ranges 41 to 46, 51 to 56 and so on
            ' stay clear of the cellCodes values ending in 7 to 9.
            rowCodes(rowIndex) =
                StringTable.Lookup(740447) & 40 + rowIndex & StringTable.Lookup(740447) & 50 + rowIndex & StringTable.Lookup(740447) & 60 + rowIndex &
            StringTable.Lookup(740447) & 70 + rowIndex & StringTable.Lookup(740447) & 80 + rowIndex & StringTable.Lookup(78786)
        Next
        result = ""
        primaryText = StringTable.Lookup(742716)
        secondaryText = StringTable.Lookup(742729)
        extraText = StringTable.Lookup(742742)

        ' {0, 0} takes the single-row case but hides no row, so this block holds all 19 rows.
        excluded01 = {0, 0}
        firstBlock = BuildRowBlock(excluded01)
        result = result & _
        BuildRowBlock(excluded01) & _
        cellCodes(2) & cellCodes(3) & _
        extraText & commonText & _
        primaryText & rowCodes(1) & rowCodes(2) & rowCodes(3) & _
        rowCodes(5) & rowCodes(6) & StringTable.Lookup(293716)

        excluded02 = {0, 13}
        result = result & BuildRowBlock(excluded02) & _
            cellCodes(3) & commonText & _
            primaryText & rowCodes(1) & rowCodes(2) & rowCodes(3) & _
            rowCodes(6) & StringTable.Lookup(293716)

        excluded03 = {0, 13, 14, 15, 16}
        result = result & BuildRowBlock(excluded03) & _
            primaryText & commonText & rowCodes(1) & rowCodes(2) & rowCodes(3) & _
            StringTable.Lookup(293716)

        ' The fourth segment reuses excluded01, so it again carries the full 19-row block, and it
        ' is the first to add toggleText.
        result = result & BuildRowBlock(excluded01) & extraText & toggleText & _
            commonText & cellCodes(1) & cellCodes(2) & cellCodes(3) & _
            secondaryText & rowCodes(2) & rowCodes(3) & rowCodes(4) & rowCodes(5) & rowCodes(6) & _
            StringTable.Lookup(293716)

        excluded04 = {0, 3}
        result = result & BuildRowBlock(excluded04) & _
            commonText & cellCodes(2) & cellCodes(3) & _
            rowCodes(2) & rowCodes(3) & rowCodes(5) & rowCodes(6) & _
            StringTable.Lookup(293716)

        excluded05 = {0, 3, 4, 13, 16}
        result = result & BuildRowBlock(excluded05) & _
            cellCodes(3) & rowCodes(2) & rowCodes(3) & rowCodes(6) & _
            StringTable.Lookup(293716)

        ' Nine elements give eight hidden rows, matching the Case 8 branch of BuildRowBlock.
        excluded06 = {0, 3, 4, 5, 13, 14, 15, 16, 17}
        result = result & BuildRowBlock(excluded06) & _
            rowCodes(2) & rowCodes(3) & _
            StringTable.Lookup(293716)

        excluded07 = {0, 1}
        result = result & BuildRowBlock(excluded07) & toggleText & _
            commonText & cellCodes(1) & cellCodes(2) & cellCodes(3) & _
            secondaryText & rowCodes(3) & rowCodes(4) & rowCodes(5) & rowCodes(6) & _
            StringTable.Lookup(293716)

        excluded08 = {0, 1, 3, 7, 16}
        result = result & BuildRowBlock(excluded08) & _
            cellCodes(2) & cellCodes(3) & _
            rowCodes(3) & rowCodes(5) & rowCodes(6) & _
            StringTable.Lookup(293716)

        excluded09 = {0, 1, 3, 4, 7, 8, 13, 16, 17}
        result = result & BuildRowBlock(excluded09) & _
            cellCodes(3) & rowCodes(3) & rowCodes(6) & _
            StringTable.Lookup(293716)

        ' Fourteen elements give thirteen hidden rows; any list whose length is not 2, 5, 9 or 14
        ' would make BuildRowBlock return an empty block.
        excluded10 = {0, 1, 3, 4, 5, 7, 8, 9, 13, 14, 15, 16, 17, 18}
        result = result & BuildRowBlock(excluded10) & rowCodes(3) & StringTable.Lookup(293716)

        excluded11 = {0, 1, 2, 6, 16}
        result = result & BuildRowBlock(excluded11) & toggleText & _
            commonText & secondaryText & cellCodes(1) & cellCodes(2) & cellCodes(3) & _
            rowCodes(4) & rowCodes(5) & rowCodes(6) & _
            StringTable.Lookup(293716)

        excluded12 = {0, 1, 2, 3, 6, 7, 10, 16, 17}
        result = result & BuildRowBlock(excluded12) & _
            cellCodes(2) & cellCodes(3) & _
            rowCodes(5) & rowCodes(6) & _
            StringTable.Lookup(293716)

        excluded13 = {0, 1, 2, 3, 4, 6, 7, 8, 10, 11, 13, 16, 17, 18}
        result = result & BuildRowBlock(excluded13) & _
            cellCodes(3) & rowCodes(6) & _
            StringTable.Lookup(293716)

        ' Appended once, after all thirteen segments.
        result = result &
        StringTable.Lookup(742773)

        Return result

    End Function

    ''' <summary>
    ''' entryIndex picks the label name, with 0 giving an empty name and 1 to 6 a looked-up one, so
    ''' it must be 0 to 6. entries must reach at least index 80 + entryIndex, because slots 40, 50,
    ''' 60, 70 and 80 plus entryIndex are written.
    ''' </summary>
    Private Sub FillMenuEntries(ByVal entryIndex As Integer, ByRef panel As _
    LabelLayout.PanelState, ByRef entries() As String, ByVal leftPosition As Integer)
        Dim listSource As String
        Dim labelLeft, comboLeft, listLeft, rightLeft, farLeft As Integer
        Dim labelNames() As String
        Dim listWidth As Integer
        labelNames = {"", StringTable.Lookup(742587),
                      StringTable.Lookup(742599),
                      StringTable.Lookup(742611),
                      StringTable.Lookup(742623),
                      StringTable.Lookup(742635),
                      StringTable.Lookup(742647)}
        ' Positions chain from leftPosition: for 10, the combo box sits at 40, the list box at 92
        ' and the right-hand combo boxes at 92 + 110 + 7 = 209.
        labelLeft = leftPosition
        comboLeft = labelLeft + 30
        listLeft = comboLeft + 52
        listWidth = 110
        rightLeft = listLeft + listWidth + 7
        farLeft = rightLeft + 110
        ' The label is added before Deactivate; the four controls below are added between
        ' Deactivate and Activate.
        entries(80 + entryIndex) = panel.AddLabel(labelNames(entryIndex), labelLeft)
        panel.Deactivate()
        entries(70 + entryIndex) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) & labelNames(entryIndex) & StringTable.Lookup(742799), StringTable.Lookup(9032), 1817, 3323, "", 45, comboLeft, 3)
        ' Carries the numbers 60 + entryIndex and 40 + entryIndex, the slots that the two
        ' right-hand combo boxes fill below.
        listSource = StringTable.Lookup(740447) & CStr(60 + entryIndex) & StringTable.Lookup(742822) & CStr(40 + entryIndex)
        ' listWidth is both passed here and used to place rightLeft, so changing it moves the
        ' controls to the right.
        entries(50 + entryIndex) = panel.AddListBox(PASS_15.Enums._ButtonType.ListBox, StringTable.Lookup(742778) & labelNames(entryIndex) & StringTable.Lookup(742829), 1, 1812, 3324, listSource, listWidth, listLeft, 3)
        entries(60 + entryIndex) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) & labelNames(entryIndex) & StringTable.Lookup(742850), StringTable.Lookup(325673), 1813, 3330, "", 270, rightLeft, 3)
        ' Both right-hand combo boxes use rightLeft as their position.
        entries(40 + entryIndex) = panel.AddComboBox(PASS_15.Enums._ButtonType.ComboBox2, StringTable.Lookup(742778) & labelNames(entryIndex) & StringTable.Lookup(742887), StringTable.Lookup(20279), 735, 3325, "", 100, rightLeft, 3)
        panel.Activate()
    End Sub
#End Region

End Module
