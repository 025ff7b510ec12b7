' Lays out a list of picture files in the report's text control, in rows whose length and
' per-picture size both come from PictureSizeFlag. InsertPictures writes a section heading, then
' hands each file to InsertPicture with BeforeTab and AfterLF set to mark where a row opens and
' closes. InsertPicture writes the separators, sizes the picture with ScalePictureToPage and
' pastes it through ImportPictureToTextControl. Page use is tracked in the shared
' Tolerances.PageLayout.LineCount and ColumnCount: InsertPictures sets the row height and checks
' the limit, and InsertPicture advances the count when a row ends.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Charting
Partial Module ReportPrinter

	'主要功能：设定位图位置。
    Sub InsertPictures(ByRef recCount As Integer, ByRef label As String, ByRef sectionIndex As Integer, ByRef leftPosition As Integer, ByRef textPosition As Integer, ByRef fileSpec() As String, ByRef sectionCount As Integer, ByRef PositonType() As String, ByRef SectionStyle As PlotData.RulerType(), ByRef SectionReplaceFlag() As PlotData.SectionListType, ByRef mCurrentWmfStruct As PlotData.HeType, ByRef nullArray As Integer)

        ' Index into fileSpec, from 1 to recCount; fileSpec is read from index 1, so index 0 is
        ' never used.
        Dim pictureIndex As Integer
        ' Position of the current picture within its row, counting up from 1; set back to 0 when a
        ' row closes, so the next picture opens a new row.
        Dim pictureInRow As Integer
        ' With no pictures nothing is written, not even the heading, and fileSpec(1) is never
        ' read.
        If recCount <= 0 Then Exit Sub

		' Only the first picture is measured here, and its scaled height becomes the row height
		' for every row below, so page breaks are judged by the first picture even when later ones
		' differ in size.
		mCurrentWmfStruct.WmfName = fileSpec(1)
		ScalePictureToPage(mCurrentWmfStruct)
		
		' Row height for the page check: the first picture's scaled height in points times
		' TwipsPerPoint, plus 0.5 for rounding. InsertPicture adds this amount to LineCount each
		' time a row ends.
		Tolerances.PageLayout.ColumnCount = mCurrentWmfStruct.PictureHeight * ReportSettings.LayoutSettings.TwipsPerPoint + 0.5

        ' The title ruler is taken from SectionStyle(1) only when none is set, so a structure that
        ' already carries a ruler keeps it across calls.
        If mCurrentWmfStruct.TitleRuler.Style Is Nothing Then
            ApplyTabsToSelection(SectionStyle(1), mCurrentWmfStruct)
            mCurrentWmfStruct.TitleRuler = SectionStyle(1)
        End If
		
		' PrintReport runs once here, before the heading, with the title ruler in place; the same
		' call is the page-break step in the loops below.
		PrintReport(mCurrentWmfStruct)
		
		' Body tabs come from SectionStyle(textPosition); the same style is applied again after
		' every picture, so each pasted picture leaves the selection in this format.
		ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
		
        With mCurrentWmfStruct
            SetPosition(mCurrentWmfStruct, 1, 1)
            ' When nullArray is nonzero, the empty cell, the label and the heading text are
            ' skipped, but the position calls and AddSection still run.
            If nullArray = 0 Then
                WriteCell("", 0, mCurrentWmfStruct)
                WriteLabel(label, label, 0, mCurrentWmfStruct)
				
                SetPosition(mCurrentWmfStruct, 0, 0)
				WriteCell(ResourceStrings.GetString(509425), 0, mCurrentWmfStruct)
			End If
        End With
		
		' AddSection runs between the heading and the pictures whatever nullArray is, and gets the
		' caller's section counters by reference.
		AddSection(leftPosition, sectionIndex, sectionCount, SectionReplaceFlag)
		
		' A second position reset and an empty cell separate the heading from the first picture,
		' again only when nullArray is 0.
		SetPosition(mCurrentWmfStruct, 0, 0)
		If nullArray = 0 Then
			WriteCell("", 0, mCurrentWmfStruct)
		End If
		
		With mCurrentWmfStruct
			' These defaults are for the one-picture-per-line layout; each multi-column branch
			' below overwrites them for every picture.
			.BeforeTab = 0
			.AfterLF = 1
			
			'根据不同PictureSizeFlag标记，以每版多少图片定位合适的结尾控制符
			Select Case .PictureSizeFlag
				' Flags in the 100, 110 and 120 ranges share a row length of their last digit plus
				' two, so 100, 110 and 120 put two pictures in a row. The first picture opens the
				' row with no separator, and the second closes it with a line feed.
				Case 100, 110, 120
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							' This picture closes the row, so it gets a separator before it and a
							' line feed after it, and the counter returns to 0.
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						'要指定最后图片的AfertLf标记值等于1
						If pictureIndex = recCount Then .AfterLF = 1
						' Only WmfName changes per picture; the BeforeTab and AfterLF values just
						' set travel to InsertPicture in the same structure.
						.WmfName = fileSpec(pictureIndex)
						' InsertPicture adds ColumnCount to LineCount when AfterLF is 1, so the
						' page check below already counts the row just finished.
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        ' A page break is considered only at the end of a row, never after the
                        ' last picture. PrintReport runs when adding one more row height to the
                        ' used height would pass MaxCount.
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            ' LineCount is changed only in InsertPicture within this file; nothing
                            ' here sets it back after PrintReport.
                            PrintReport(mCurrentWmfStruct)
                        End If
					Next pictureIndex
					
				' Three per row: picture 1 opens, 2 gets a separator only, and 3 closes. Example
				' with recCount 5: pictures 1 to 3 form a row, 4 opens a new one, and 5, though
				' only second, gets AfterLF 1 because it is last.
				Case 101, 111, 121
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							' A middle picture gets a separator but no line feed, so it stays on
							' the row.
							Case 2
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Four per row: picture 1 opens, 2 and 3 are middle pictures, and 4 closes the
				' row.
				Case 102, 112, 122
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Five per row: picture 1 opens, 2 to 4 are middle pictures, and 5 closes the row.
				Case 103, 113, 123
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3, 4
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Six per row, matching the width share that ScalePictureToPage gives flags 104,
				' 114 and 124 (one sixth of the width before the extra factor).
				Case 104, 114, 124
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3, 4, 5
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Seven per row: picture 1 opens, 2 to 6 are middle pictures, and 7 closes the
				' row.
				Case 105, 115, 125
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3, 4, 5, 6
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Eight per row: picture 1 opens, 2 to 7 are middle pictures, and 8 closes the
				' row.
				Case 106, 116, 126
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3, 4, 5, 6, 7
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Nine per row: picture 1 opens, 2 to 8 are middle pictures, and 9 closes the row.
				Case 107, 117, 127
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3, 4, 5, 6, 7, 8
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Ten per row: picture 1 opens, 2 to 9 are middle pictures, and 10 closes the row.
				Case 108, 118, 128
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3, 4, 5, 6, 7, 8, 9
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Eleven per row, the largest row length; picture 11 closes the row.
				Case 109, 119, 129
					pictureInRow = 0
					For pictureIndex = 1 To recCount
						pictureInRow = pictureInRow + 1
						Select Case pictureInRow
							Case 1
								.BeforeTab = 0
								.AfterLF = 0
							Case 2, 3, 4, 5, 6, 7, 8, 9, 10
								.BeforeTab = 1
								.AfterLF = 0
							Case Else
								.BeforeTab = 1
								.AfterLF = 1
								pictureInRow = 0
						End Select
						If pictureIndex = recCount Then .AfterLF = 1
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
				' Any other flag, including 0 to 12, puts each picture on its own line: no
				' separator before it and a line feed after it. The page check can therefore fire
				' after every picture except the last.
				Case Else
					.BeforeTab = 0
					.AfterLF = 1
					For pictureIndex = 1 To recCount
						.WmfName = fileSpec(pictureIndex)
						InsertPicture(mCurrentWmfStruct)
						
						ApplyTabsToSelection(SectionStyle(textPosition), mCurrentWmfStruct)
                        If .AfterLF = 1 And Not pictureIndex >= recCount AndAlso Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount > ReportSettings.LayoutSettings.MaxCount Then
                            PrintReport(mCurrentWmfStruct)
                        End If

					Next pictureIndex
			End Select
		End With
		
	End Sub
    ''' <summary>
    ''' Sets DisplayRatio, PictureHeight and PictureWidth, in points, for the file in WmfName so
    ''' that the picture fits the share of the printable area that its PictureSizeFlag allows. A
    ''' missing file leaves them unchanged.
    ''' </summary>
    Public Sub ScalePictureToPage(ByRef mWMFRectStruct As PlotData.HeType)

        ' Picture size in points, before any scaling.
        Dim tImageHeight, tImageWidth As Double
        Dim img As System.Drawing.Image
        Dim meta As System.Drawing.Imaging.Metafile
        Dim wmfFullName As String
        ' Largest height and width, in points, that the picture may take, narrowed step by step
        ' below.
        Dim PictureMaxPageMargTop, PictureMaxMargLeftRight As Double
        Dim HightRatio, widthRatio As Double
        Dim defaultDivisor As Double

        ' When FileExists returns 0 the structure is left as it was, so DisplayRatio and the size
        ' from an earlier picture stay in place.
        If FileHelpers.FileExists(mWMFRectStruct.WmfName) = 0 Then Exit Sub
        wmfFullName = mWMFRectStruct.WmfName
        ' SupportedMediaFileFormat opens the file with Image.FromFile; a file that cannot be read
        ' as an image raises an exception there, and this method does not catch it.
        If SupportedMediaFileFormat(wmfFullName) Then
            img = System.Drawing.Image.FromFile(wmfFullName)
            ' Get image actual height

            tImageHeight = AppHelpers.ConvertPixelToPoint(img.Height)
            tImageWidth = AppHelpers.ConvertPixelToPoint(img.Width)
            img.Dispose()
            ' When TechMethod is nonzero, a bitmap counts as a quarter of its size in each
            ' direction, so a 400 by 800 point image is treated as 100 by 200. Metafiles never get
            ' this reduction.
            If Tolerances.TechMethod <> 0 Then
                tImageHeight = tImageHeight / 4
                tImageWidth = tImageWidth / 4
            End If
        Else
            ' Metafiles use the Metafile's pixel size, converted to points the same way.
            meta = New System.Drawing.Imaging.Metafile(wmfFullName)
            tImageHeight = AppHelpers.ConvertPixelToPoint(meta.Height)
            tImageWidth = AppHelpers.ConvertPixelToPoint(meta.Width)
            meta.Dispose()
        End If
        With ReportSettings.EditorHost.textControl1
            ' The width share starts from the page text width less 0.5.
            PictureMaxMargLeftRight = GetPageTextWidth() - 0.5       ' 显示图片区宽度，
            ' In landscape the page width serves as the vertical extent; both branches subtract
            ' the top and bottom margins and divide by 100.
            If Tolerances.PageOrientation = Orientation2.Portrait Then
                PictureMaxPageMargTop = (.PageSize.Height - .PageMargins.Top - .PageMargins.Bottom) / 100
            Else
                PictureMaxPageMargTop = (.PageSize.Width - .PageMargins.Top - .PageMargins.Bottom) / 100
            End If
        End With
        ' Only three quarters of that height is offered to pictures, before any reduction by flag.
        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75

        ' Flags 1 and 9 keep the full area. Flags not listed in the inner Select, such as 5 to 8
        ' or 11, also keep it, because no case there matches.
        Select Case mWMFRectStruct.PictureSizeFlag
            Case 1
            Case Else
                ' Flags 0 and 10 divide both extents by 2.1, a little less than half each.
                defaultDivisor = 2.1
                Select Case mWMFRectStruct.PictureSizeFlag
                    Case 0
                        PictureMaxPageMargTop = PictureMaxPageMargTop / defaultDivisor
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / defaultDivisor
                    Case 12
                        ' Flag 12 keeps two thirds of each extent.
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 1.5
                    Case 2
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 2
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 2
                    Case 3
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 3
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 3
                    Case 4
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 4
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 4
                    Case 10
                        PictureMaxPageMargTop = PictureMaxPageMargTop / defaultDivisor
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / defaultDivisor
                    Case 9 ' 在组合图片后 9的情况已与1的情况相同
                    ' Flags 100 to 129 divide both extents by the same row length InsertPictures
                    ' uses (last digit plus two), then multiply by 0.75 for 100 to 109, by 1.125
                    ' for 110 to 119 and by 1.5 for 120 to 129. Example: flag 111 gives one third
                    ' times 1.125, or 0.375 of each extent.
                    Case 100
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 2
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 2
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 101
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 3
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 3
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 102
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 4
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 4
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 103
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 5
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 104
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 6
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 6
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 105
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 7
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 7
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 106
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 8
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 8
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 107
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 9
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 9
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 108
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 10
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 10
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    Case 109
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 11
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 11
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 0.75
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 0.75
                    ' The 110 range is half again the matching 100 range, since 1.125 is 1.5 times
                    ' 0.75.
                    Case 110
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 2
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 2
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 111
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 3
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 3
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 112
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 4
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 4
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 113
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 5
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 114
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 6
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 6
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 115
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 7
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 7
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 116
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 8
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 8
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 117
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 9
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 9
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 118
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 10
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 10
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    Case 119
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 11
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 11
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.125
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.125
                    ' The 120 range doubles the matching 100 range, since 1.5 is 2 times 0.75;
                    ' flag 120 leaves 0.75 of each extent.
                    Case 120
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 2
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 2
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 121
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 3
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 3
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 122
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 4
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 4
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 123
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 5
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 124
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 6
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 6
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 125
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 7
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 7
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 126
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 8
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 8
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 127
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 9
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 9
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 128
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 10
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 10
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                    Case 129
                        PictureMaxPageMargTop = PictureMaxPageMargTop / 11
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight / 11
                        PictureMaxPageMargTop = PictureMaxPageMargTop * 1.5
                        PictureMaxMargLeftRight = PictureMaxMargLeftRight * 1.5
                End Select
        End Select
        ' Each ratio is how far the picture could grow to fill its share along one side; a value
        ' below 1 means it has to shrink on that side.
        HightRatio = PictureMaxPageMargTop / tImageHeight
        widthRatio = PictureMaxMargLeftRight / tImageWidth
        ' Pictures are never enlarged: when both ratios are 1 or more, the ratio stays 1 and the
        ' picture keeps its natural size.
        mWMFRectStruct.DisplayRatio = 1
        If widthRatio < 1 Or HightRatio < 1 Then
            ' The smaller ratio is chosen so both sides fit, and it is below 1 whenever this point
            ' is reached. Example: a share 300 wide by 200 high and a picture 600 wide by 100 high
            ' give a width ratio of 0.5 and a height ratio of 2, so DisplayRatio is 0.5 and the
            ' picture becomes 300 by 50.
            If HightRatio < widthRatio Then
                If HightRatio < 2 Then mWMFRectStruct.DisplayRatio = HightRatio
            Else
                If widthRatio < 2 Then mWMFRectStruct.DisplayRatio = widthRatio
            End If
        End If

        ' The stored size is in points; the row height in InsertPictures and the bitmap size in
        ' ImportPictureToTextControl both read it.
        mWMFRectStruct.PictureHeight = tImageHeight * mWMFRectStruct.DisplayRatio
        mWMFRectStruct.PictureWidth = tImageWidth * mWMFRectStruct.DisplayRatio

    End Sub

	'主要功能：将WMF或者BMP文件复制到文本控件中。
    Public Sub InsertPicture(ByVal d As PlotData.HeType)

        ' A missing file writes nothing and leaves LineCount alone. If that file would have closed
        ' a row, the row's line feed and its LineCount step are dropped with it.
        If FileHelpers.FileExists(d.WmfName) <> 0 Then

            ' A separator from resource 509504 comes before every picture that does not open a
            ' row, and LineCount is lowered by one for each such separator.
            If d.BeforeTab = 1 Then
                WriteCell(ResourceStrings.GetString(509504), 0, d)
                Tolerances.PageLayout.LineCount = Tolerances.PageLayout.LineCount - 1
            End If

            ' Each picture is measured again here, so it gets its own DisplayRatio and size, even
            ' though the row height came from the first picture.
            ScalePictureToPage(d)

            ' Position -1 pastes at the current input position rather than moving it.
            ImportPictureToTextControl(d.WmfName, -1, d.DisplayRatio, d.PictureHeight, d.PictureWidth)

            If d.AfterLF = 1 Then
                ' LineCount grows by one row height only when a row ends. InsertPictures compares
                ' it with MaxCount to decide whether to call PrintReport before the next row.
                Tolerances.PageLayout.LineCount = Tolerances.PageLayout.LineCount + Tolerances.PageLayout.ColumnCount
                ' The row-closing text is written after LineCount has been raised by the row
                ' height.
                WriteCell(ResourceStrings.GetString(509393), 0, d)
            End If
        End If
	End Sub

    ''' <summary>True for a picture file read as an Image (bitmaps); False for a metafile.</summary>
    Public Function SupportedMediaFileFormat(ByVal fileName As String) As Boolean
        ' The file is fully opened only to read RawFormat; Using disposes the image, so
        ' Image.FromFile does not keep the file locked.
        Using img As System.Drawing.Image = System.Drawing.Image.FromFile(fileName)
            ' Every format other than WMF or EMF counts as a bitmap here, which sends it down the
            ' Image branch of ScalePictureToPage.
            Return Not (img.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Wmf) OrElse img.RawFormat.Equals(System.Drawing.Imaging.ImageFormat.Emf))
        End Using
    End Function

    ''' <summary>
    ''' Puts the picture into the report at the input position (position -1) or at the given text
    ''' position, drawn at height by width points (ScalePictureToPage has applied the ratio).
    ''' </summary>
    Public Sub ImportPictureToTextControl(ByVal fileName As String, ByVal position As Integer, ByVal ratio As Double, ByVal height As Double, ByVal width As Double)
        With ReportSettings.EditorHost.textControl1
            ' A negative position leaves the input position where it is.
            If position >= 0 Then .InputPosition = New TXTextControl.InputPosition(position)
            Using img As System.Drawing.Image = System.Drawing.Image.FromFile(fileName)
                ' Points per pixel; dividing the point size by it gives the bitmap size in pixels.
                ' Example: if scale is 0.75, a picture of 150 by 90 points becomes a bitmap of 200
                ' by 120 pixels.
                Dim scale As Double = AppHelpers.ConvertPixelToPoint(1)
                ' Redrawing into a new Bitmap applies the target size and turns a metafile into a
                ' raster image. Math.Max keeps each side at one pixel or more when the size rounds
                ' to 0.
                Using bmp As New System.Drawing.Bitmap(img, Math.Max(1, CInt(width / scale)), Math.Max(1, CInt(height / scale)))
                    ' The paste goes through the system clipboard, which needs an STA thread. Its
                    ' previous content is saved first and put back afterwards; when the clipboard
                    ' held nothing, the picture stays on it.
                    Dim saved As IDataObject = Clipboard.GetDataObject()
                    Clipboard.SetImage(bmp)
                    .Paste()
                    If saved IsNot Nothing Then Clipboard.SetDataObject(saved)
                End Using
            End Using
        End With
    End Sub
End Module
End Namespace
