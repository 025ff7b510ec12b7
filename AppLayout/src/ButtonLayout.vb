Partial Module ButtonLayout

    Private Sub FillButtonRow(ByVal rowIndex As Integer, ByRef labels As String(), ByRef panel As _
        LabelLayout.PanelState)

        Dim rowText As String
        Dim firstIndex, secondIndex, thirdIndex, fourthIndex, buttonWidth As Integer
        buttonWidth = 63
        Dim labelTop, buttonLeft As Integer
        buttonLeft = 80
        labelTop = 213
        firstIndex = rowIndex + 50
        secondIndex = rowIndex + 80
        thirdIndex = rowIndex + 110
        fourthIndex = rowIndex + 140
        rowText = rowIndex.ToString

        If rowIndex = 1 Then
            labels(48) = panel.AddLabelTitle("VerticalAlign", labelTop)
            panel.Deactivate()
            labels(71) = panel.AddLabelTitle("VerticalAlign", labelTop)
            labels(50) = panel.AddLabelTitle("VerticalWhenAnyChecked", labelTop + 70)
            labels(80) = panel.AddLabelTitle("VerticalWhenAllChecked", labelTop + 70)

            labels(110) = panel.AddLabelTitle("VerticalGroup_1_0", labelTop + 70)
            labels(140) = panel.AddLabelTitle("VerticalGroup_1_0", labelTop + 70)

            panel.Activate()
        End If

        labels(firstIndex) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "VerticalAlign_v_" + rowText + "_1" + rowText, _
                                             "Vertical", 2540, 3649, "", buttonLeft, labelTop + 11, buttonWidth)


        panel.Deactivate()

        labels(secondIndex) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "VerticalAlign_v_" + rowText + "_2" + rowText, ChrW(10004), _
                                              2539, 3650, "", buttonLeft, labelTop + 11, buttonWidth)

        labels(thirdIndex) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "VerticalAlign_v_" + rowText + "_3" + rowText, _
                                             "Left Part", 2538, 3648, "", buttonLeft, labelTop + 11, buttonWidth)
        labels(fourthIndex) = panel.AddButton(PASS_15.Enums._ButtonType.ComboBox2, "VerticalAlign_v_" + rowText + "_3" + rowText, _
                                              "Left Part", 2538, 3648, "", buttonLeft, labelTop + 11, buttonWidth)
        panel.Activate()


    End Sub
    Friend Function BuildPrimaryLabel() As String
        Dim block1, block2, block3, block4, block5, block6, block7, block8, block9, block10, _
            block11, block12, block13, block14, block15, block16, block17, block18, block19 As String
        Dim numeratorLine, denominatorLine, functionLine, diffELine, incrementLine, refLine, titleNameLine, _
            subTitleNameLine, projectNameLine, projectDataLine, pageNameLine, extraLine1, extraLine2, extraLine3, _
            extraLine4, extraLine5, extraLine6, extraLine7, extraLine8 As String
        Dim labelText As String = ""
        numeratorLine = "    \Numerator 0" + chrLF
        denominatorLine = "    \Denominator 0" + chrLF
        functionLine = "    \Function 1" + chrLF
        diffELine = "    \DiffE 0" + chrLF
        incrementLine = "    \Increment 5" + chrLF
        refLine = "    \Ref 0" + chrLF
        titleNameLine = "     \Title_Name 0" + chrLF

        subTitleNameLine = "     \SubTitle_Name 0" + chrLF
        projectNameLine = "     \ProjectName 0" + chrLF

        projectDataLine = "    \ProjectData 0" + chrLF
        pageNameLine = "    \PageName 1" + chrLF
        extraLine8 = ResourceStrings.Lookup(764469)
        extraLine7 = ResourceStrings.Lookup(764482)
        extraLine6 = ResourceStrings.Lookup(764495)
        extraLine5 = ResourceStrings.Lookup(764508)
        extraLine4 = ResourceStrings.Lookup(764521)
        extraLine3 = ResourceStrings.Lookup(764534)
        extraLine2 = ResourceStrings.Lookup(742716)
        extraLine1 = ResourceStrings.Lookup(764547)

        block19 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine + titleNameLine + refLine + _
                  incrementLine + diffELine + functionLine + denominatorLine + numeratorLine
        block18 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine + titleNameLine + refLine + _
                  incrementLine + diffELine + functionLine + denominatorLine
        block17 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine + titleNameLine + refLine + _
                  incrementLine + diffELine + functionLine
        block16 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine + titleNameLine + refLine + _
                  incrementLine + diffELine
        block15 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine + titleNameLine + refLine + _
                  incrementLine
        block14 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine + titleNameLine + refLine
        block13 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine + titleNameLine
        block12 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine + subTitleNameLine
        block11 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine + projectNameLine
        block10 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                  pageNameLine + projectDataLine
        block9 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8 + _
                 pageNameLine
        block8 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7 + extraLine8
        block7 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6 + extraLine7
        block6 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5 + extraLine6
        block5 = extraLine1 + extraLine2 + extraLine3 + extraLine4 + extraLine5
        block4 = extraLine1 + extraLine2 + extraLine3 + extraLine4
        block3 = extraLine1 + extraLine2 + extraLine3
        block2 = extraLine1 + extraLine2
        block1 = extraLine1

        labelText = block19 + chrLF + chrLF _
       + block18 + chrLF + chrLF _
       + block17 + chrLF + chrLF _
       + block16 + chrLF + chrLF _
       + block15 + chrLF + chrLF _
       + block14 + chrLF + chrLF _
       + block13 + chrLF + chrLF _
       + block12 + chrLF + chrLF _
       + block11 + chrLF + chrLF _
       + block10 + chrLF + chrLF _
       + block9 + chrLF + chrLF _
       + block8 + chrLF + chrLF _
       + block7 + chrLF + chrLF _
       + block6 + chrLF + chrLF _
       + block5 + chrLF + chrLF _
       + block4 + chrLF + chrLF _
       + block3 + chrLF + chrLF _
       + block2 + chrLF + chrLF _
       + block1 + ResourceStrings.Lookup(320198)


        Return labelText
    End Function
    Friend Function BuildSecondaryLabel() As String
        Dim block1, block2, block3, block4, block5, block6, block7, block8, block9, block10, _
            block11, block12, block13, block14, block15, block16, block17, block18, block19 As String
        Dim part1, part2, part3, part4, part5, part6, part7, part8, part9, part10, _
            part11, part12, part13, part14, part15, part16, part17, part18, part19 As String
        Dim labelText As String = ""

        part19 = ResourceStrings.Lookup(764560)
        part18 = ResourceStrings.Lookup(764599)
        part17 = ResourceStrings.Lookup(764638)
        part16 = ResourceStrings.Lookup(764677)
        part15 = ResourceStrings.Lookup(764716)
        part14 = ResourceStrings.Lookup(764755)
        part13 = ResourceStrings.Lookup(764794)
        part12 = ResourceStrings.Lookup(764833)
        part11 = ResourceStrings.Lookup(764872)
        part10 = ResourceStrings.Lookup(764911)
        part9 = ResourceStrings.Lookup(764950)
        part8 = ResourceStrings.Lookup(764989)
        part7 = ResourceStrings.Lookup(765028)
        part6 = ResourceStrings.Lookup(765067)
        part5 = ResourceStrings.Lookup(765106)
        part4 = ResourceStrings.Lookup(765145)
        part3 = ResourceStrings.Lookup(765184)
        part2 = ResourceStrings.Lookup(765223)
        part1 = ResourceStrings.Lookup(765262)

        block19 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12 + part13 + part14 + part15 + part16 + part17 + part18 + part19
        block18 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12 + part13 + part14 + part15 + part16 + part17 + part18
        block17 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12 + part13 + part14 + part15 + part16 + part17
        block16 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12 + part13 + part14 + part15 + part16
        block15 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12 + part13 + part14 + part15
        block14 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12 + part13 + part14
        block13 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12 + part13
        block12 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11 + part12
        block11 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10 + _
                  part11
        block10 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9 + part10
        block9 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8 + part9
        block8 = part1 + part2 + part3 + part4 + part5 + part6 + part7 + part8
        block7 = part1 + part2 + part3 + part4 + part5 + part6 + part7
        block6 = part1 + part2 + part3 + part4 + part5 + part6
        block5 = part1 + part2 + part3 + part4 + part5
        block4 = part1 + part2 + part3 + part4
        block3 = part1 + part2 + part3
        block2 = part1 + part2
        block1 = part1


        labelText = block19 + chrLF + chrLF _
       + block18 + chrLF + chrLF _
       + block17 + chrLF + chrLF _
       + block16 + chrLF + chrLF _
       + block15 + chrLF + chrLF _
       + block14 + chrLF + chrLF _
       + block13 + chrLF + chrLF _
       + block12 + chrLF + chrLF _
       + block11 + chrLF + chrLF _
       + block10 + chrLF + chrLF _
       + block9 + chrLF + chrLF _
       + block8 + chrLF + chrLF _
       + block7 + chrLF + chrLF _
       + block6 + chrLF + chrLF _
       + block5 + chrLF + chrLF _
       + block4 + chrLF + chrLF _
       + block3 + chrLF + chrLF _
       + block2 + chrLF + chrLF _
       + block1 + ResourceStrings.Lookup(320198)


        Return labelText
    End Function

End Module
