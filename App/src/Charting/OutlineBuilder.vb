' Fills an outline document with three fixed chapters: Analysis, Graphics and Tools. Each chapter
' is a list of rows whose titles come from ResourceStrings and whose topic text comes from
' TopicList applied to a fixed array of topic numbers. Some rows hold a second level of cells,
' each with its own title and topic list, and those rows get no topic text while being filled. The
' extended flag adds resource text around some topic lists, inserts one extra Graphics row and
' adds a leading cell to two Graphics cell groups. A closing pass then joins cell topics into
' their rows and row topics into each section's AllTopics, using resource string 37146 as the
' separator.
Option Strict Off

Namespace Charting
Partial Module OutlineBuilder

    ''' <summary>
    ''' The outline is resized to chapterCount sections and filled in place, and nothing is
    ''' returned. extended is read many times throughout, so one call yields either the plain or the
    ''' extended layout for all three chapters.
    ''' </summary>
    Public Sub BuildOutline(ByRef outline As DateFormats.OutlineDocument, ByVal extended As Boolean)
        ' d starts at 0 so that the d = d + 1 at the head of each chapter block yields that
        ' chapter's 1-based index, which makes the order of the blocks fix the order of the
        ' sections.
        Dim d As Integer = 0

        ' coutlinelevel is the row index within the current section. Each chapter resets it to 0
        ' and every row block raises it before use, so the first row filled is row 1.
        Dim coutlinelevel As Integer
        ' chapterCount is the number of chapters, and sections are filled at 1, 2 and 3 through d.
        ' Adding a chapter means raising this value and adding another block that advances d.
        Dim chapterCount As Integer = 3
        ' tp is the cell index inside a row that has cells. It is set at the start of each cell
        ' group and raised before every later cell.
        Dim tp As Integer

        'Output Starting Structure
        'Analysis
        outline.Resize(chapterCount)


        ' Resize(chapterCount) above sizes the section list before any Sections(d) access; raising
        ' d to 1 here selects the first section, which becomes the Analysis chapter.
        d = d + 1
        coutlinelevel = 0

        With outline.Sections(d)
            .Title = ResourceStrings.GetString(336051)
            ' OutlineTop tags the section with its chapter kind; each of the three sections gets a
            ' different member of the same enum.
            .OutlineTop = BRAVATRO.Enums._OutLineTop.Analysis
            ' Resize(29) equals the number of row blocks that follow in this chapter, ending with
            ' the row titled by 336509. The closing pass visits rows 1 to RowCount, so adding or
            ' removing a row block here also means changing this count.
            .Resize(29)
            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Titles are resource lookups by number, and the same number can title more than
                ' one row or cell, for example 411068 and 336463 further down.
                .Title = ResourceStrings.GetString(336224)
                ' Topics is the text TopicList builds from the array. Topic numbers repeat freely
                ' across rows; 27, for example, appears here and again in the rows titled 1421306
                ' and 336346, and nothing here removes such repeats.
                .Topics = TopicList(New Integer() {5, 301, 1, 2, 108, 4, 27, 262, 106})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336361)
                .Topics = TopicList(New Integer() {370, 372, 371, 24, 393, 397, 153, 373, 382, 157, 286, 15, 96, 136, 171})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336380)
                .Topics = TopicList(New Integer() {7, 6, 8, 9, 10})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' This row gets only a title at this point. Its Topics text is produced by the
                ' closing pass from the ten cells filled in the next block.
                .Title = ResourceStrings.GetString(423529)
            End With

            ' coutlinelevel is not advanced, so this With addresses the same row as the title
            ' block just above and attaches its cells to it.
            With .Rows(coutlinelevel)
                tp = 1
                ' Resize(10) matches the ten cells filled below, so tp runs from 1 to 10; each of
                ' these cells lists a single topic.
                .Resize(10)

                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421062)
                    .Topics = TopicList(New Integer() {374})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421155)
                    .Topics = TopicList(New Integer() {153})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(564614)
                    .Topics = TopicList(New Integer() {56})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(647070)
                    .Topics = TopicList(New Integer() {303})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(818310)
                    .Topics = TopicList(New Integer() {302})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1272875)
                    .Topics = TopicList(New Integer() {44})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421222)
                    .Topics = TopicList(New Integer() {49})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1355922)
                    .Topics = TopicList(New Integer() {307})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1301742)
                    .Topics = TopicList(New Integer() {121})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1419536)
                    .Topics = TopicList(New Integer() {398})
                End With

            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336413)
                ' When extended is set, resource text 1421289 is joined directly in front of the
                ' topic list with no separator; otherwise the empty string leaves the list as
                ' TopicList returns it. The Graphics row with the same title uses the same prefix.
                .Topics = (If(extended, ResourceStrings.GetString(1421289), "")) & TopicList(New Integer() {177, 394, 306, 17, 18, 20, 356, 15, 13, 14, 11, 19})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(530324)
                ' Several numbers here (24, 393, 397, 106) also appear in the second row of this
                ' chapter; each row carries its own full list.
                .Topics = TopicList(New Integer() {24, 393, 397, 164, 166, 300, 23, 287, 311, 331, 106, 261, 186, 165})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1421306)
                .Topics = TopicList(New Integer() {304, 104, 29, 99, 30, 31, 32, 33, 86, 105, 27, 28})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1421349)
                .Topics = TopicList(New Integer() {172, 175, 173, 174, 377, 379, 378, 182})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Another title-only row; its Topics text comes from the six cells added in the
                ' next block.
                .Title = ResourceStrings.GetString(1421382)
            End With

            With .Rows(coutlinelevel)
                tp = 1
                ' Resize(6) matches the six cells below. Only the last cell lists more than one
                ' topic.
                .Resize(6)


                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1292549)
                    .Topics = TopicList(New Integer() {101})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1293217)
                    .Topics = TopicList(New Integer() {102})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1292045)
                    .Topics = TopicList(New Integer() {100})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1357595)
                    .Topics = TopicList(New Integer() {311})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(579050)
                    .Topics = TopicList(New Integer() {331})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(557538)
                    ' This title and array also appear on the Graphics row titled by 557538. The
                    ' two are written out separately, so editing one does not change the other.
                    .Topics = TopicList(New Integer() {340, 341, 345, 343, 344, 346, 347, 342, 348})
                End With

            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336440)
                ' With extended set, the list is wrapped in prefix 1421423 and suffix 1421440. The
                ' identical expression is used on the row titled 336463 later in this chapter.
                .Topics = (If(extended, ResourceStrings.GetString(1421423), "")) & TopicList(New Integer() {34, 36, 43, 35, 37, 42, 38, 39, 40, 41, 318, 334}) & If(extended, ResourceStrings.GetString(1421440), "")
            End With
            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1275974)
                ' This row takes only the 1421423 prefix from the pair used on the previous row.
                .Topics = (If(extended, ResourceStrings.GetString(1421423), "")) & TopicList(New Integer() {49, 50})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1421457)
                ' Here extended adds a suffix only, 1421484, after the topic list.
                .Topics = TopicList(New Integer() {179, 181, 180, 178}) & If(extended, ResourceStrings.GetString(1421484), "")
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1421499)
                .Topics = TopicList(New Integer() {307, 308, 395, 121, 311, 331})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1421534)
                .Topics = TopicList(New Integer() {288, 201, 202, 203})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1421559)
                .Topics = TopicList(New Integer() {48, 53, 44, 47, 46, 155, 154, 4, 45, 3, 52})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1421602)
                .Topics = TopicList(New Integer() {262, 263})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Title-only row; the next block fills its twenty cells, and the closing pass
                ' builds the row's Topics from them.
                .Title = ResourceStrings.GetString(409008)
            End With

            With .Rows(coutlinelevel)
                tp = 1
                ' Resize(20) matches the twenty cells below. Several cells share an identical
                ' array: {5} four times, {150} twice and {51, 21} twice. Each is kept as its own
                ' cell under a different title.
                .Resize(20)

                With .Cells(tp)
                    .Title = ResourceStrings.GetString(409363)
                    .Topics = TopicList(New Integer() {305})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421633)
                    .Topics = TopicList(New Integer() {5})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421688)
                    .Topics = TopicList(New Integer() {147})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421743)
                    .Topics = TopicList(New Integer() {5})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(543843)
                    .Topics = TopicList(New Integer() {5})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421766)
                    .Topics = TopicList(New Integer() {1})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421807)
                    .Topics = TopicList(New Integer() {150})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(409698)
                    ' Cells may list several topics; the closing pass copies each cell's text
                    ' whole into the row, so a multi-topic cell still counts as one entry between
                    ' separators.
                    .Topics = TopicList(New Integer() {374, 164})

                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(549644)
                    .Topics = TopicList(New Integer() {12, 24, 331, 186})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421846)
                    .Topics = TopicList(New Integer() {5})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(873579)
                    .Topics = TopicList(New Integer() {150})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421885)
                    .Topics = TopicList(New Integer() {12, 316, 317})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(673108)
                    .Topics = TopicList(New Integer() {339, 350, 164, 305})
                End With

                tp = tp + 1

                With .Cells(tp)
                    .Title = ResourceStrings.GetString(410192)
                    .Topics = TopicList(New Integer() {262})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(711841)
                    ' This cell collects topics that also appear in other cells and rows of this
                    ' chapter, such as 153, 177 and 306.
                    .Topics = TopicList(New Integer() {51, 21, 12, 153, 177, 306, 155, 154, 150})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(411068)
                    .Topics = TopicList(New Integer() {377, 379, 378})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1421966)
                    .Topics = TopicList(New Integer() {334})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422041)
                    .Topics = TopicList(New Integer() {51, 21})
                End With


                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422084)
                    .Topics = TopicList(New Integer() {374, 56, 153})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(555386)

                    .Topics = TopicList(New Integer() {51, 21})
                End With
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1422135)
                ' A plain row again: it sets its own Topics and has no cells, so the closing pass
                ' leaves its text as assigned here.
                .Topics = TopicList(New Integer() {361, 84, 362, 363, 365, 368, 369, 366, 367, 364, 380})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336486)
                .Topics = TopicList(New Integer() {57, 332, 335, 336, 338, 337, 339, 351, 349, 350, 164, 166, 305, 3, 70})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336538)
                .Topics = TopicList(New Integer() {321, 322, 323, 324, 325, 326, 328, 327, 329, 187, 352, 353, 354, 355, 334, 330, 333, 63, 85, 186, 375, 376})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1135803)
                .Topics = TopicList(New Integer() {399, 356, 396, 186})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Title-only row; the next block adds its twelve cells.
                .Title = ResourceStrings.GetString(336614)
            End With

            With .Rows(coutlinelevel)
                tp = 1
                ' Resize(12) matches the twelve cells below, numbered 1 to 12 by tp.
                .Resize(12)

                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422174)
                    .Topics = TopicList(New Integer() {153, 302, 396})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1311877)
                    .Topics = TopicList(New Integer() {157, 382, 98, 263, 28, 97, 158, 373, 286, 156})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1414147)
                    .Topics = TopicList(New Integer() {390, 381, 46, 83, 161})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(226500)
                    .Topics = TopicList(New Integer() {162, 103, 83})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422223)
                    .Topics = TopicList(New Integer() {160, 389, 383, 386, 384})
                End With

                tp = tp + 1
                With .Cells(tp)
                    ' Title 1421499 is reused from the row of that title above. This cell lists
                    ' only 308 and 395, a subset of that row's {307, 308, 395, 121, 311, 331}.
                    .Title = ResourceStrings.GetString(1421499)
                    .Topics = TopicList(New Integer() {308, 395})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1343699)
                    .Topics = TopicList(New Integer() {263})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(965684)
                    .Topics = TopicList(New Integer() {15, 177, 306, 20, 394, 17, 18, 318, 13, 14})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422244)
                    ' This cell has the same array as the cell titled by 226500, under a different
                    ' title.
                    .Topics = TopicList(New Integer() {162, 103, 83})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(599241)
                    .Topics = TopicList(New Integer() {54, 61, 159, 58, 381, 162, 46, 384, 390, 383, 160})
                End With

                tp = tp + 1
                With .Cells(tp)
                    ' Title 336463 also titles row 27 of this chapter, which carries a different,
                    ' longer topic list with extended text around it.
                    .Title = ResourceStrings.GetString(336463)
                    .Topics = TopicList(New Integer() {286, 318})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(526715)
                    .Topics = TopicList(New Integer() {385})
                End With
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336670)
                ' This row has the same array and the same extended suffix 1422271 as the row
                ' titled by 336635 below; only the title differs.
                .Topics = TopicList(New Integer() {147, 150, 151, 162, 103, 101, 102, 100, 70, 83, 186, 139, 184}) & If(extended, ResourceStrings.GetString(1422271), "")
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Title 411068 is reused. As a cell of the 409008 row it lists 377, 379 and 378,
                ' and here 182 is added.
                .Title = ResourceStrings.GetString(411068)
                .Topics = TopicList(New Integer() {377, 379, 378, 182})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1422286)
                .Topics = TopicList(New Integer() {164, 166, 305, 393, 397, 3, 49, 23, 165})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336635)
                .Topics = TopicList(New Integer() {147, 150, 151, 162, 103, 101, 102, 100, 70, 83, 186, 139, 184}) & If(extended, ResourceStrings.GetString(1422271), "")
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336463)
                .Topics = (If(extended, ResourceStrings.GetString(1421423), "")) & TopicList(New Integer() {34, 36, 43, 35, 37, 42, 38, 39, 40, 41, 318, 334}) & If(extended, ResourceStrings.GetString(1421440), "")

            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336346)
                .Topics = TopicList(New Integer() {51, 21, 313, 312, 12, 16, 316, 317, 301, 307, 155, 154, 27, 145})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336509)
                ' This is row 29, the last one, matching the Resize(29) at the top of the chapter.
                .Topics = TopicList(New Integer() {164, 166, 305, 3, 70})
            End With
        End With


        'Now Output Graphics Chapter
        'Graphics
        d = d + 1
        ' d becomes 2 for Graphics. Resetting coutlinelevel restarts row numbering at 1 for this
        ' section.
        coutlinelevel = 0

        With outline.Sections(d)
            .Title = ResourceStrings.GetString(336107)
            .OutlineTop = BRAVATRO.Enums._OutLineTop.Graphics
            ' With extended set, an extra first row is built from resource strings 335769 and
            ' 335817 alone, with no TopicList call. Resize(28) against Resize(27) keeps the count
            ' equal to the rows filled. Every later row sits one index higher when extended; the
            ' row titled 1288729, for example, becomes row 2 instead of row 1.
            If extended Then
                .Resize(28)
                coutlinelevel = coutlinelevel + 1
                With .Rows(coutlinelevel)
                    .Title = ResourceStrings.GetString(335769)
                    .Topics = ResourceStrings.GetString(335817)
                End With
            Else
                .Resize(27)
            End If


            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1288729)
                .Topics = TopicList(New Integer() {87, 109, 309, 310, 63})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(62897)
                .Topics = TopicList(New Integer() {307})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(720040)
                .Topics = TopicList(New Integer() {74, 110, 116, 117})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Title-only row; the next block gives it three cells.
                .Title = ResourceStrings.GetString(1422309)
            End With

            With .Rows(coutlinelevel)
                tp = 1
                ' Resize(3) matches the three cells below. The first two share topic 261 under
                ' different titles.
                .Resize(3)


                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422348)
                    .Topics = TopicList(New Integer() {261})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422387)
                    .Topics = TopicList(New Integer() {261})
                End With

                tp = tp + 1
                With .Cells(tp)
                    ' This cell repeats the title and topic of the row titled by 1075573 later in
                    ' this chapter.
                    .Title = ResourceStrings.GetString(1075573)
                    .Topics = TopicList(New Integer() {89})
                End With
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(248926)
                .Topics = TopicList(New Integer() {75, 92, 28})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336413)
                ' This row uses the same extended prefix rule as the Analysis row with this title,
                ' over a shorter list: 177, 306, 19 and 11.
                .Topics = (If(extended, ResourceStrings.GetString(1421289), "")) & TopicList(New Integer() {177, 306, 19, 11})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(412080)
                .Topics = TopicList(New Integer() {6})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1286801)
                .Topics = TopicList(New Integer() {82, 114, 116, 117})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(167688)
                .Topics = TopicList(New Integer() {76, 112, 116, 117})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1288843)
                .Topics = TopicList(New Integer() {88, 111, 391, 392, 387, 388, 116, 117})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Title-only row; the next block fills its cells, with one extra cell when
                ' extended.
                .Title = ResourceStrings.GetString(336440)
            End With

            With .Rows(coutlinelevel)
                ' With extended set, a first cell is made purely from resource strings and tp is
                ' left at 1; otherwise tp starts at 0. The tp + 1 below then puts the next cell at
                ' 2 or 1, so the eleven shared cells end at index 12 or 11, matching Resize(12) or
                ' Resize(11).
                If extended Then
                    .Resize(12)
                    tp = 1
                    With .Cells(tp)
                        .Title = ResourceStrings.GetString(335710)
                        .Topics = ResourceStrings.GetString(335754)

                    End With
                Else
                    .Resize(11)
                    tp = 0
                End If


                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(564366)
                    .Topics = TopicList(New Integer() {35, 34, 36, 43})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422408)
                    .Topics = TopicList(New Integer() {37})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(562484)
                    .Topics = TopicList(New Integer() {35, 37, 42, 43})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(562670)
                    .Topics = TopicList(New Integer() {38})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422455)
                    .Topics = TopicList(New Integer() {34, 36, 38, 39, 40, 41})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(791276)
                    .Topics = TopicList(New Integer() {333})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422484)
                    .Topics = TopicList(New Integer() {35})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422543)
                    .Topics = TopicList(New Integer() {42})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422568)
                    .Topics = TopicList(New Integer() {334})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422591)
                    .Topics = TopicList(New Integer() {153, 157, 382, 286, 158, 159})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422640)
                    .Topics = TopicList(New Integer() {42, 43})
                End With

            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(335830)
                ' This row has the same array as the Analysis row titled by 1421457, but here
                ' extended adds prefix 1422669 instead of a suffix.
                .Topics = (If(extended, ResourceStrings.GetString(1422669), "")) & TopicList(New Integer() {179, 181, 180, 178})

            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1251630)
                .Topics = TopicList(New Integer() {11})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(684124)
                .Topics = TopicList(New Integer() {78, 176, 115, 116, 117, 261, 330})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336693)
                ' With extended set, resource text 1422684 is placed before the single topic 150.
                .Topics = (If(extended, ResourceStrings.GetString(1422684), "")) & TopicList(New Integer() {150})

            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1301167)
                .Topics = TopicList(New Integer() {118, 119, 314, 315})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1043759)
                .Topics = TopicList(New Integer() {120})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(757181)
                .Topics = TopicList(New Integer() {79, 113, 116, 117})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1075573)
                .Topics = TopicList(New Integer() {89})
            End With


            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(557538)
                .Topics = TopicList(New Integer() {340, 341, 345, 343, 344, 346, 347, 342, 348})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336569)
                ' This row is close to the Analysis row titled by 336538 but not identical. Here
                ' 327 comes before 328, 334 is moved to the end, and 85, 186, 375 and 376 are
                ' absent.
                .Topics = TopicList(New Integer() {321, 322, 323, 324, 325, 326, 327, 328, 329, 187, 352, 353, 354, 355, 330, 333, 63, 334})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(411068)
                .Topics = TopicList(New Integer() {377, 379, 378, 182})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(757261)
                .Topics = TopicList(New Integer() {81, 91, 387, 388, 107, 19, 333})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1362811)
                .Topics = TopicList(New Integer() {319, 320})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1422699)
                .Topics = TopicList(New Integer() {92, 75, 28})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                ' Title-only row; its cells follow in the next block.
                .Title = ResourceStrings.GetString(336463)
            End With

            With .Rows(coutlinelevel)
                ' This block repeats the cell group of the row titled by 336440 above, cell for
                ' cell, including the extended first cell and the tp start of 1 or 0. Changing one
                ' copy does not change the other.
                If extended Then
                    .Resize(12)
                    tp = 1
                    With .Cells(tp)
                        .Title = ResourceStrings.GetString(335710)
                        .Topics = ResourceStrings.GetString(335754)

                    End With
                Else
                    .Resize(11)
                    tp = 0
                End If


                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(564366)
                    .Topics = TopicList(New Integer() {35, 34, 36, 43})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422408)
                    .Topics = TopicList(New Integer() {37})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(562484)
                    .Topics = TopicList(New Integer() {35, 37, 42, 43})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(562670)
                    .Topics = TopicList(New Integer() {38})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422455)
                    .Topics = TopicList(New Integer() {34, 36, 38, 39, 40, 41})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(791276)
                    .Topics = TopicList(New Integer() {333})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422484)
                    .Topics = TopicList(New Integer() {35})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422543)
                    .Topics = TopicList(New Integer() {42})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422568)
                    .Topics = TopicList(New Integer() {334})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422591)
                    .Topics = TopicList(New Integer() {153, 157, 382, 286, 158, 159})
                End With

                tp = tp + 1
                With .Cells(tp)
                    .Title = ResourceStrings.GetString(1422640)
                    .Topics = TopicList(New Integer() {42, 43})
                End With

            End With

            ' This is the final Graphics row: row 27, or row 28 when extended.
            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1422726)
                .Topics = TopicList(New Integer() {91, 92, 309, 310, 314, 315})

            End With


        End With

        'Now Output Tools Chapter
        'Tools
        d = d + 1
        ' d becomes 3 for Tools, and row numbering restarts at 1.
        coutlinelevel = 0

        With outline.Sections(d)
            .Title = ResourceStrings.GetString(412468)
            .OutlineTop = BRAVATRO.Enums._OutLineTop.Tools

            ' Resize(3) matches the three rows below. Tools has no cells and no extended
            ' variations.
            .Resize(3)
            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(1422743)
                .Topics = TopicList(New Integer() {72, 138, 144, 137, 139})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(173078)
                .Topics = TopicList(New Integer() {300, 301, 302, 93, 23, 397, 287, 260, 299, 297, 298, 184})
            End With

            coutlinelevel = coutlinelevel + 1
            With .Rows(coutlinelevel)
                .Title = ResourceStrings.GetString(336333)
                .Topics = TopicList(New Integer() {200})
            End With
        End With

        ' The closing pass runs only after all three chapters are filled, because it reads every
        ' row's cells. It walks sections, rows and cells by 1-based index up to each count.
        For i As Integer = 1 To outline.SectionCount
            With outline.Sections(i)
                For j As Integer = 1 To .RowCount
                    ' A row with a CellCount of 0 skips this loop and keeps the Topics set above.
                    ' For a row with cells, the cell text is appended after whatever Topics the
                    ' row already holds, with no separator before the first cell.
                    For k As Integer = 1 To .Rows(j).CellCount
                        .Rows(j).Topics &= .Rows(j).Cells(k).Topics
                        ' The separator is placed only between cells, never after the last one.
                        ' Three cells A, B and C give A, separator, B, separator, C, which is two
                        ' separators in total.
                        If k <> .Rows(j).CellCount Then
                            .Rows(j).Topics &= ResourceStrings.GetString(37146)
                        End If
                    Next
                    ' AllTopics gathers each row's finished Topics in row order. Since it uses &=,
                    ' the result starts from whatever text AllTopics already held.
                    .AllTopics &= .Rows(j).Topics
                    ' The same between-only rule applies to rows, so the 29-row Analysis section
                    ' receives 28 separators in AllTopics.
                    If j <> .RowCount Then
                        .AllTopics &= ResourceStrings.GetString(37146)
                    End If
                Next
            End With
        Next

    End Sub


End Module
End Namespace
