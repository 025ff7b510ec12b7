' Builds the input dialog for the probability-plot procedures 340 through 348. It fills a
' caller-supplied title, item count and array of control entries through a
' ButtonFactory.LayoutState. DispatchProbPlot is the entry point and forwards each of those nine
' ids unchanged to BuildProbPlotLayout; any other id leaves the ByRef arguments untouched.
' BuildProbPlotLayout turns the id into a distribution subtype and sizes the array. It then asks
' the layout object for headings, variable boxes, lists and plot options in turn, storing each
' result at a fixed slot. Id 348 maps to None and yields a grid covering many distributions; the
' others yield a single-distribution form.
Namespace Charting
Module ProbPlotDialogs

    Public Sub DispatchProbPlot(ByRef procedureId As Integer, ByRef title As String, ByRef itemCount As Integer, _
            ByRef items As String(), ByRef layout As ButtonFactory.LayoutState)
        ' Every listed id takes the same path, and the id itself is passed on so
        ' BuildProbPlotLayout can choose the distribution.
        Select Case (procedureId)
            Case 340
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 341
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 342
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 343
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 344
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 345
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 346
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 347
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
            Case 348
                BuildProbPlotLayout(procedureId, title, itemCount, items, layout)
        End Select
    End Sub

    ''' <summary>
    ''' Results come back only through the ByRef parameters: title, itemCount, the resized items
    ''' array and the layout state advanced by each Build and Push call.
    ''' </summary>
    Friend Sub BuildProbPlotLayout(ByVal procedureId As Integer, ByRef title As String, ByRef itemCount As Integer, ByRef items As String(), _
                                          ByRef layout As ButtonFactory.LayoutState)
        Dim subType As BRAVATRO.Enums._ProbPlotSubType
        ' Example: 344 gives Gamma, which later adds a heading and combo; 348 gives None, which
        ' builds the grid of all distributions instead of one plot block.
        Select Case (procedureId)
            Case 340 : subType = BRAVATRO.Enums._ProbPlotSubType.Normal
            Case 341 : subType = BRAVATRO.Enums._ProbPlotSubType.Weibull
            Case 342 : subType = BRAVATRO.Enums._ProbPlotSubType.Uniform
            Case 343 : subType = BRAVATRO.Enums._ProbPlotSubType.Exponential
            Case 344 : subType = BRAVATRO.Enums._ProbPlotSubType.Gamma
            Case 345 : subType = BRAVATRO.Enums._ProbPlotSubType.ChiSquare
            Case 346 : subType = BRAVATRO.Enums._ProbPlotSubType.HalfNormal
            Case 347 : subType = BRAVATRO.Enums._ProbPlotSubType.LogNormal
            Case 348 : subType = BRAVATRO.Enums._ProbPlotSubType.None
        End Select

        ' ReDim items(n) creates slots 0 through n and drops any earlier contents. None gets 45
        ' slots, whose highest used index is 44, the last plot index below. Single distributions
        ' get 21 slots.
        If (subType = BRAVATRO.Enums._ProbPlotSubType.None) Then
            title = StringTable2.GetText(553636)
            itemCount = 44 : ReDim items(itemCount)
        Else
            title = StringTable2.GetText(527551)
            'Input and model
            itemCount = 20 : ReDim items(itemCount)
        End If

        ' Gamma and ChiSquare push 140 instead of 135. They are the only single-distribution types
        ' that add the heading and combo at slots 18 and 19 further down.
        Select Case (subType)
            Case BRAVATRO.Enums._ProbPlotSubType.Gamma, BRAVATRO.Enums._ProbPlotSubType.ChiSquare
                layout.Push(140, 200)
            Case Else
                layout.Push(135, 200)
        End Select

        ' Slots are filled out of numeric order: each control's result goes to a fixed index no
        ' matter when the layout builds it.
        items(14) = layout.BuildHeading(StringTable2.GetText(527551), 0, 0, 0)

        items(1) = layout.BuildVarsTextBox(BRAVATRO.Enums._ButtonType.TextBoxVarsMultiLine_0, StringTable2.GetText(643932), StringTable2.GetText(539593), 58, 3, 420, 0, 0, "", 0, 0)
        'Varibles to analyze

        items(3) = layout.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(574060), StringTable2.GetText(539869), 167, 0, 0, 0, "", 0, 0, 0) 'Levels

        items(8) = layout.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_13, StringTable2.GetText(553843), StringTable2.GetText(539869), 1154, 0, 0, 0, "", 0, 0, 0) 'Frequencies


        items(4) = layout.BuildCheckBox(StringTable2.GetText(673940), 0, 1168, 0, "", 0, 0)

        Select Case (subType)
            Case BRAVATRO.Enums._ProbPlotSubType.Gamma
                items(18) = layout.BuildHeading(StringTable2.GetText(674041), 0, 0, 0)
                ' The Gamma and ChiSquare combos differ only in label text and id pair (1529/2296
                ' versus 1530/2297). The None grid reuses the same ids and slots 18 and 19 with
                ' width 90 instead of 110.
                items(19) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(425464), StringTable2.GetText(28068), 1529, 2296, 110, 0, 0, "", 0, 0, 0)
            Case BRAVATRO.Enums._ProbPlotSubType.ChiSquare
                items(18) = layout.BuildHeading(StringTable2.GetText(674084), 0, 0, 0)

                items(19) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(425505), StringTable2.GetText(28068), 1530, 2297, 110, 0, 0, "", 0, 0, 0)
        End Select

        items(15) = layout.BuildHeading(StringTable2.GetText(545639), 0, 0, 0)
        'Output
        items(12) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(544291), 0, 5, 278, 110, 0, 0, "", 0, 0, 0) 'Calculations

        items(13) = layout.BuildList(BRAVATRO.Enums._ButtonType.List_1, StringTable2.GetText(541443), 0, 4, 285, 110, 0, 0, "", 0, 0, 0) 'Plot


        ' For a single distribution, the plot block returns into slot 9 and is also handed the
        ' array and slot number 11. None skips this and builds one block per distribution further
        ' down.
        If (subType <> BRAVATRO.Enums._ProbPlotSubType.None) Then
            items(16) = layout.BuildHeading(StringTable2.GetText(554056), 0, 0, 0)
            items(9) = layout.BuildProbabilityPlot(subType, 11, items, 0, 1)
        End If

        items(17) = layout.BuildHeading(StringTable2.GetText(574935), 0, 0, 0)

        ' The weight-variable box is built for every subtype, under the heading in slot 17.
        items(5) = layout.BuildSingleVarTextBox(BRAVATRO.Enums._ButtonType.TextBoxSingleVar_5, StringTable2.GetText(553939), StringTable2.GetText(539869), 472, 0, 0, 0, "", 0, 0, 0) 'Weight var
        If (subType = BRAVATRO.Enums._ProbPlotSubType.None) Then

            Dim secondColumn As Integer
            Dim thirdColumn As Integer
            Dim chiSquareColumn As Integer
            ' These offsets are read before the Push below changes the layout, so they rest on the
            ' earlier position. With Position 50, the second and third columns fall at 250 and
            ' 450, and the chi-square column at 350, between them.
            secondColumn = layout.Position + 200
            thirdColumn = secondColumn + 200
            chiSquareColumn = layout.Position + 300
            layout.Push(140, 90)

            items(20) = layout.BuildHeading(StringTable2.GetText(584371), 0, 0, 0) 'Plot Options

            ' First row: Normal, Weibull and LogNormal, each a check box followed by its plot
            ' block. Each block returns into slot n and is given slot n+1 (22/23, 25/26, 28/29).
            ' This row passes 1 as the second check-box argument; later rows pass 0.
            layout.NewRow() 'new Row
            items(21) = layout.BuildCheckBox(StringTable2.GetText(337202), 1, 226, 0, "", 0, 0)

            'Distribution if Html type
            items(22) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.Normal, 23, items, 0, 1)
            ' HtmlCellGoRight follows only the first cell of the first two rows, and
            ' HtmlCellNextLine closes each row before NewRow starts the next.
            layout.HtmlCellGoRight() 'Html cell go right

            layout.NewCell() 'new Cell

            items(24) = layout.BuildCheckBox(StringTable2.GetText(423773), 1, 226, secondColumn, "", 0, 0)

            'Distribution if Html type
            items(25) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.Weibull, 26, items, secondColumn, 1)
            layout.NewCell() 'new Cell

            items(27) = layout.BuildCheckBox(StringTable2.GetText(533429), 1, 226, thirdColumn, "", 0, 0)

            'Distribution if Html type
            items(28) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.LogNormal, 29, items, thirdColumn, 1)

            layout.HtmlCellNextLine() 'Html cell go neXt line
            layout.NewRow() 'new Row

            ' Second row: Exponential, Uniform and HalfNormal, laid out at the same three columns
            ' as the first row.
            items(30) = layout.BuildCheckBox(StringTable2.GetText(533355), 0, 226, 0, "", 0, 0)

            'Distribution if Html type
            items(31) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.Exponential, 32, items, 0, 1)
            layout.HtmlCellGoRight() 'Html cell go right

            layout.NewCell() 'new Cell
            items(33) = layout.BuildCheckBox(StringTable2.GetText(533414), 0, 226, secondColumn, "", 0, 0)

            'Distribution if Html type
            items(34) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.Uniform, 35, items, secondColumn, 1)

            layout.NewCell() 'new Cell
            items(36) = layout.BuildCheckBox(StringTable2.GetText(533391), 0, 226, thirdColumn, "", 0, 0)

            'Distribution if Html type
            items(37) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.HalfNormal, 38, items, thirdColumn, 1)

            layout.HtmlCellNextLine() 'Html cell go neXt line
            layout.NewRow() 'new Row
            ' Third row: a Gamma check box and a Chi-square check box, each with an extra caption,
            ' a -10 spacer (slots 10 and 11), its combo and its plot block. The last block is
            ' given slot 44, the top of the array.
            items(39) = layout.BuildCheckBox(StringTable2.GetText(353930), 0, 226, 0, StringTable2.GetText(674143), 0, 0)

            items(10) = layout.FormatVertSpacer(-10) 'new Line

            items(18) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(425464), StringTable2.GetText(28068), 1529, 2296, 90, 0, 0, "", 0, 0, 0)

            'Distribution if Html type
            items(40) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.Gamma, 41, items, 0, 1)
            layout.NewCell() 'new Cell
            items(42) = layout.BuildCheckBox(StringTable2.GetText(423462), 0, 226, chiSquareColumn, StringTable2.GetText(674152), 0, 0)

            items(11) = layout.FormatVertSpacer(-10) 'new Line
            ' The combo sits 3 units left of chiSquareColumn, for example at 347 when that column
            ' is 350.
            items(19) = layout.BuildCombo(BRAVATRO.Enums._ButtonType.Combo_4, StringTable2.GetText(425505), StringTable2.GetText(28068), 1530, 2297, 90, chiSquareColumn - 3, 0, "", 0, 0, 0)

            'Distribution if Html type
            items(43) = layout.BuildProbabilityPlot(BRAVATRO.Enums._ProbPlotSubType.ChiSquare, 44, items, chiSquareColumn, 1)
        End If

    End Sub


End Module
End Namespace
