' Fills the picture grids of split buttons and drop-down buttons with rendered preview images.
' Each routine has two overloads, one for a SplitButton and one for a DropDownButton, whose bodies
' match apart from the control type and, in the mode and variant routines, a ButtonHeight of 15
' versus 16. A routine applies the shared drop-down style, then sets grid size, column count,
' button size and resource-string labels on DDWT, sizes the B array, and renders one image per
' slot from the Tolerances tables, with rows placed back to back. The compact and menu routines
' never resize B, so they rely on it already having enough slots.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.PowerPacks
Imports VB = Microsoft.VisualBasic
Imports FarPoint.Win.Spread
Namespace Charting
Partial Module ChartHelpers

        ''' <summary>
        ''' Builds a 110-slot grid from the three ButtonLayoutCounts rows, passing 1 as the first
        ''' RenderFillPreview argument and drawing each image at 25 by 25 inside a 26-pixel button.
        ''' </summary>
        Public Sub LoadLargeButtons(ByRef UDDW1 As RENLEVO1.SplitButton)

            Dim BW As Integer = 25
            Dim BH As Integer = BW

            ' Runs before the DDWT assignments below, so where the style routine sets any of the
            ' same properties, the values here are the ones left in place.
            ApplyDropDownStyle(UDDW1)

            With UDDW1.DDWT
                .ButtonHeightInc = 7
                .ButtonWidthInc = 7
                .ButtonCount = 110
                .ColumnCount = 10
                .ButtonHeight = 26
                .ButtonWidth = 26
                ' The resource IDs here must match those in the DropDownButton overload so that
                ' both control types show the same texts.
                .CustomButtonText = ResourceStrings.GetString(536938)
                .LabelLayoutString = ResourceStrings.GetString(536967)
                .LabelTextString = ResourceStrings.GetString(536984)
                .CustomButtonHeight = 26
                .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                .CustomButtonPadding.All = 0

                ' ReDim without Preserve drops any earlier entries and gives indices 0 to
                ' ButtonCount; the loops fill from index 1, so slot 0 is left alone.
                ReDim .B(.ButtonCount)

                Dim i As Integer
                For i = 1 To Tolerances.ButtonLayoutCounts.Row1Count
                    RenderFillPreview( _
                            1, BW, BH, Color.LightGray, Tolerances.ButtonLayoutCounts.Row1(i), .B(i).Image)
                Next

                ' Row2 starts right after Row1: with Row1Count = 10, Row2 item 1 lands in B(11)
                ' and item 5 in B(15).
                For i = 1 To Tolerances.ButtonLayoutCounts.Row2Count
                    RenderFillPreview( _
                                    1, BW, BH, Color.LightGray, Tolerances.ButtonLayoutCounts.Row2(i), .B(Tolerances.ButtonLayoutCounts.Row1Count + i).Image)
                Next

                ' Row3 follows both earlier rows, so Row1Count + Row2Count + Row3Count must not
                ' exceed the 110 slots sized above or the index runs past the array.
                For i = 1 To Tolerances.ButtonLayoutCounts.Row3Count
                    RenderFillPreview( _
                                    1, BW, BH, Color.LightGray, Tolerances.ButtonLayoutCounts.Row3(i), .B(Tolerances.ButtonLayoutCounts.Row1Count + Tolerances.ButtonLayoutCounts.Row2Count + i).Image)
                Next

            End With


        End Sub

        ''' <summary>
        ''' Same layout, labels and rendering as the SplitButton overload, applied to a
        ''' DropDownButton's DDWT.
        ''' </summary>
        Public Sub LoadLargeButtons(ByRef DDB As RENLEVO1.DropDownButton)

            Dim BW As Integer = 25
            Dim BH As Integer = BW

            ApplyDropDownStyle(DDB)

            With DDB.DDWT
                .ButtonHeightInc = 7
                .ButtonWidthInc = 7
                .ButtonCount = 110
                .ColumnCount = 10
                .ButtonHeight = 26
                .ButtonWidth = 26
                .CustomButtonText = ResourceStrings.GetString(536938)
                .LabelLayoutString = ResourceStrings.GetString(536967)
                .LabelTextString = ResourceStrings.GetString(536984)
                .CustomButtonHeight = 26
                .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                .CustomButtonPadding.All = 0

                ReDim .B(.ButtonCount)

                Dim i As Integer
                For i = 1 To Tolerances.ButtonLayoutCounts.Row1Count
                    RenderFillPreview( _
                            1, BW, BH, Color.LightGray, Tolerances.ButtonLayoutCounts.Row1(i), .B(i).Image)
                Next

                For i = 1 To Tolerances.ButtonLayoutCounts.Row2Count
                    RenderFillPreview( _
                                    1, BW, BH, Color.LightGray, Tolerances.ButtonLayoutCounts.Row2(i), .B(Tolerances.ButtonLayoutCounts.Row1Count + i).Image)
                Next

                For i = 1 To Tolerances.ButtonLayoutCounts.Row3Count
                    RenderFillPreview( _
                                    1, BW, BH, Color.LightGray, Tolerances.ButtonLayoutCounts.Row3(i), .B(Tolerances.ButtonLayoutCounts.Row1Count + Tolerances.ButtonLayoutCounts.Row2Count + i).Image)
                Next

            End With


        End Sub

        ''' <summary>
        ''' Builds a 70-slot grid from the GradientSet rows; each entry goes through
        ''' ColorConversion.ToFillStructure before rendering, and RenderFillPreview gets 0 as its
        ''' first argument rather than the 1 used by LoadLargeButtons.
        ''' </summary>
        Public Sub LoadCompactButtons(ByRef UDDW1 As RENLEVO1.SplitButton)

            ApplyDropDownStyle(UDDW1)

            ' No ReDim in this block, so B must already hold at least Row1Count + Row2Count +
            ' Row3Count entries past index 0 when this is called.
            With UDDW1.DDWT
                .ButtonHeightInc = 7
                .ButtonWidthInc = 7
                .ButtonCount = 70
                .ColumnCount = 10
                .ButtonHeight = 26
                .ButtonWidth = 26
                ' No CustomButtonText is set here, so the custom button keeps whatever text it
                ' already had.
                .LabelLayoutString = ResourceStrings.GetString(536848)
                .LabelTextString = ResourceStrings.GetString(537106)
                .CustomButtonHeight = 26
                .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                .CustomButtonPadding.All = 0

                Dim BW As Integer = 25
                Dim BH As Integer = BW

                Dim i As Integer
                For i = 1 To Tolerances.GradientSet.Row1Count
                    RenderFillPreview( _
                            0, BW, BH, Color.LightGray, ColorConversion.ToFillStructure(Tolerances.GradientSet.Row1(i)), .B(i).Image)
                Next

                For i = 1 To Tolerances.GradientSet.Row2Count
                    ' Same back-to-back placement as the large grid: with Row1Count = 8, Row2 item
                    ' 3 goes to B(11).
                    RenderFillPreview( _
                            0, BW, BH, Color.LightGray, ColorConversion.ToFillStructure(Tolerances.GradientSet.Row2(i)), .B(i + Tolerances.GradientSet.Row1Count).Image)
                Next

                For i = 1 To Tolerances.GradientSet.Row3Count
                    RenderFillPreview( _
                            0, BW, BH, Color.LightGray, ColorConversion.ToFillStructure(Tolerances.GradientSet.Row3(i)), .B(i + Tolerances.GradientSet.Row1Count + Tolerances.GradientSet.Row2Count).Image)
                Next

            End With


        End Sub

        ''' <summary>
        ''' DropDownButton twin of the SplitButton compact loader; the same precondition on B's size
        ''' applies.
        ''' </summary>
        Public Sub LoadCompactButtons(ByRef DDB As RENLEVO1.DropDownButton)

            ApplyDropDownStyle(DDB)

            With DDB.DDWT
                .ButtonHeightInc = 7
                .ButtonWidthInc = 7
                .ButtonCount = 70
                .ColumnCount = 10
                .ButtonHeight = 26
                .ButtonWidth = 26
                .LabelLayoutString = ResourceStrings.GetString(536848)
                .LabelTextString = ResourceStrings.GetString(537106)
                .CustomButtonHeight = 26
                .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                .CustomButtonPadding.All = 0

                Dim BW As Integer = 25
                Dim BH As Integer = BW

                Dim i As Integer
                For i = 1 To Tolerances.GradientSet.Row1Count
                    RenderFillPreview( _
                            0, BW, BH, Color.LightGray, ColorConversion.ToFillStructure(Tolerances.GradientSet.Row1(i)), .B(i).Image)
                Next

                For i = 1 To Tolerances.GradientSet.Row2Count
                    RenderFillPreview( _
                            0, BW, BH, Color.LightGray, ColorConversion.ToFillStructure(Tolerances.GradientSet.Row2(i)), .B(i + Tolerances.GradientSet.Row1Count).Image)
                Next

                For i = 1 To Tolerances.GradientSet.Row3Count
                    RenderFillPreview( _
                            0, BW, BH, Color.LightGray, ColorConversion.ToFillStructure(Tolerances.GradientSet.Row3(i)), .B(i + Tolerances.GradientSet.Row1Count + Tolerances.GradientSet.Row2Count).Image)
                Next

            End With


        End Sub

        ''' <summary>
        ''' Loads line samples from the ChartOptions rows; option_Renamed decides both whether the
        ''' grid is set up and which rows are drawn.
        ''' </summary>
        Public Sub LoadModeButtons(ByVal option_Renamed As Integer, ByRef UDDW1 As RENLEVO1.SplitButton)

            Dim BW As Integer = 14
            Dim BH As Integer = 60
            Dim TB As Integer = 2

            ' Only options 0 and 3 style, size and reset the grid; for any other option the Row2
            ' and Row3 loops below write into the B array the control already holds.
            If (option_Renamed = 0 Or option_Renamed = 3) Then

                ApplyDropDownStyle(UDDW1)

                With UDDW1.DDWT
                    .ButtonHeightInc = 7
                    .ButtonWidthInc = 7
                    .ButtonCount = 160
                    .ColumnCount = 10
                    .ButtonHeight = 15
                    .ButtonWidth = 61
                    ' Option 0 shows the custom button with its text and layout; option 3 hides it
                    ' and keeps everything else the same.
                    If option_Renamed = 0 Then
                        .CustomButtonText = ResourceStrings.GetString(537205)
                        .CustomButtonHeight = 26
                        .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                        .CustomButtonPadding.All = 0
                    Else
                        .CustomButtonShow = False
                    End If
                    .LabelLayoutString = ResourceStrings.GetString(537234)
                    .LabelTextString = ResourceStrings.GetString(537263)

                    ' Sized for 160 slots, which must cover all three ChartOptions rows together.
                    ReDim .B(.ButtonCount)

                    Dim i As Integer
                    For i = 1 To Tolerances.ChartOptions.Row1Count
                        ' Each sample is drawn at width 14, height 60, with 2 passed as TB, into
                        ' the 61 by 15 button slots set above.
                        RenderLineSample( _
                                BW, BH, TB, Color.LightGray, 1, Tolerances.ChartOptions.Row1(i), .B(i).Image)
                    Next

                End With

            End If

            ' Row2 is rendered only when IsOptionSet returns True for these arguments; its offset
            ' always uses Row1Count, so each Row2 entry keeps the same slot whether or not Row1
            ' was drawn in this call.
            If IsOptionSet(option_Renamed, 0, 3, 2) Then
                With UDDW1.DDWT
                    Dim i As Integer
                    For i = 1 To Tolerances.ChartOptions.Row2Count
                        RenderLineSample( _
                                BW, BH, TB, Color.LightGray, 1, Tolerances.ChartOptions.Row2(i), .B(Tolerances.ChartOptions.Row1Count + i).Image)
                    Next
                End With
            End If

            ' Row3 likewise depends on IsOptionSet, with its offset always past Row1 and Row2, so
            ' the slot positions never shift with the option.
            If IsOptionSet(option_Renamed, 0, 3, 1) Then
                With UDDW1.DDWT
                    Dim i As Integer
                    For i = 1 To Tolerances.ChartOptions.Row3Count
                        RenderLineSample( _
                                BW, BH, TB, Color.LightGray, 1, Tolerances.ChartOptions.Row3(i), .B(Tolerances.ChartOptions.Row1Count + Tolerances.ChartOptions.Row2Count + i).Image)
                    Next
                End With
            End If

        End Sub

        ''' <summary>
        ''' DropDownButton twin of the SplitButton mode loader; the only difference is a
        ''' ButtonHeight of 16 instead of 15.
        ''' </summary>
        Public Sub LoadModeButtons(ByVal option_Renamed As Integer, ByRef DDB As RENLEVO1.DropDownButton)

            Dim BW As Integer = 14
            Dim BH As Integer = 60
            Dim TB As Integer = 2

            If (option_Renamed = 0 Or option_Renamed = 3) Then

                ApplyDropDownStyle(DDB)

                With DDB.DDWT
                    .ButtonHeightInc = 7
                    .ButtonWidthInc = 7
                    .ButtonCount = 160
                    .ColumnCount = 10
                    .ButtonHeight = 16
                    .ButtonWidth = 61
                    If option_Renamed = 0 Then
                        .CustomButtonText = ResourceStrings.GetString(537205)
                        .CustomButtonHeight = 26
                        .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                        .CustomButtonPadding.All = 0
                    Else
                        .CustomButtonShow = False
                    End If
                    .LabelLayoutString = ResourceStrings.GetString(537234)
                    .LabelTextString = ResourceStrings.GetString(537263)

                    ReDim .B(.ButtonCount)

                    Dim i As Integer
                    For i = 1 To Tolerances.ChartOptions.Row1Count
                        RenderLineSample( _
                                BW, BH, TB, Color.LightGray, 1, Tolerances.ChartOptions.Row1(i), .B(i).Image)
                    Next

                End With

            End If

            If IsOptionSet(option_Renamed, 0, 3, 2) Then
                With DDB.DDWT
                    Dim i As Integer
                    For i = 1 To Tolerances.ChartOptions.Row2Count
                        RenderLineSample( _
                                BW, BH, TB, Color.LightGray, 1, Tolerances.ChartOptions.Row2(i), .B(Tolerances.ChartOptions.Row1Count + i).Image)
                    Next
                End With
            End If

            If IsOptionSet(option_Renamed, 0, 3, 1) Then
                With DDB.DDWT
                    Dim i As Integer
                    For i = 1 To Tolerances.ChartOptions.Row3Count
                        RenderLineSample( _
                                BW, BH, TB, Color.LightGray, 1, Tolerances.ChartOptions.Row3(i), .B(Tolerances.ChartOptions.Row1Count + Tolerances.ChartOptions.Row2Count + i).Image)
                    Next
                End With
            End If

        End Sub

        ''' <summary>
        ''' Fills every grid slot in order from GridOptions.Row1, with the slot count and
        ''' custom-button visibility chosen by option_Renamed.
        ''' </summary>
        Public Sub LoadVariantButtons(ByVal option_Renamed As Integer, ByRef UDDW1 As RENLEVO1.SplitButton)

            Dim BW As Integer = 14
            Dim BH As Integer = 60

            Dim TB As Integer = 2

            ApplyDropDownStyle(UDDW1)

            With UDDW1.DDWT

                ' Options 0 and 3 get 130 slots and one label pair; every other value gets 90
                ' slots and a second label pair.
                If (option_Renamed = 0 Or option_Renamed = 3) Then
                    .ButtonCount = 130
                    .LabelLayoutString = ResourceStrings.GetString(537477)
                    .LabelTextString = ResourceStrings.GetString(537494)
                Else
                    .ButtonCount = 90
                    .LabelLayoutString = ResourceStrings.GetString(537658)
                    .LabelTextString = ResourceStrings.GetString(537669)
                End If

                .ButtonHeightInc = 7
                .ButtonWidthInc = 7
                .ColumnCount = 10
                .ButtonHeight = 15
                .ButtonWidth = 61
                ' Combined with the branch above: option 0 gives 130 slots with a custom button, 3
                ' gives 130 without, 4 gives 90 with, and any other value gives 90 without.
                If (option_Renamed = 0 Or option_Renamed = 4) Then
                    .CustomButtonText = ResourceStrings.GetString(537205)
                    .CustomButtonHeight = 26
                    .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                    .CustomButtonPadding.All = 0
                Else
                    .CustomButtonShow = False
                End If

                ' Unlike the mode loader, this ReDim runs for every option, so earlier images are
                ' always discarded.
                ReDim .B(.ButtonCount)

                Dim i As Integer
                ' The bound is read back from ButtonCount, so GridOptions.Row1 must have at least
                ' 130 entries for options 0 and 3 and at least 90 otherwise.
                For i = 1 To UDDW1.DDWT.ButtonCount
                    RenderLineSample( _
                             BW, BH, TB, Color.LightGray, 1, Tolerances.GridOptions.Row1(i), .B(i).Image)
                Next

            End With


        End Sub

        ''' <summary>
        ''' DropDownButton twin of the SplitButton variant loader, using a ButtonHeight of 16.
        ''' </summary>
        Public Sub LoadVariantButtons(ByVal option_Renamed As Integer, ByRef DDB As RENLEVO1.DropDownButton)

            Dim BW As Integer = 14
            Dim BH As Integer = 60

            Dim TB As Integer = 2

            ApplyDropDownStyle(DDB)

            With DDB.DDWT

                If (option_Renamed = 0 Or option_Renamed = 3) Then
                    .ButtonCount = 130
                    .LabelLayoutString = ResourceStrings.GetString(537477)
                    .LabelTextString = ResourceStrings.GetString(537494)
                Else
                    .ButtonCount = 90
                    .LabelLayoutString = ResourceStrings.GetString(537658)
                    .LabelTextString = ResourceStrings.GetString(537669)
                End If

                .ButtonHeightInc = 7
                .ButtonWidthInc = 7
                .ColumnCount = 10
                .ButtonHeight = 16
                .ButtonWidth = 61
                If (option_Renamed = 0 Or option_Renamed = 4) Then
                    .CustomButtonText = ResourceStrings.GetString(537205)
                    .CustomButtonHeight = 26
                    .CustomButtonImageAlign = ContentAlignment.MiddleLeft
                    .CustomButtonPadding.All = 0
                Else
                    .CustomButtonShow = False
                End If

                ReDim .B(.ButtonCount)

                Dim i As Integer
                For i = 1 To DDB.DDWT.ButtonCount
                    RenderLineSample( _
                             BW, BH, TB, Color.LightGray, 1, Tolerances.GridOptions.Row1(i), .B(i).Image)
                Next

            End With


        End Sub

        ''' <summary>
        ''' Sets up a one-column list of five 150 by 22 entries and draws a text image into each of
        ''' the first five slots.
        ''' </summary>
        Public Sub LoadMenuButtons(ByRef DDB As RENLEVO1.DropDownButton)

            ' These properties are set on the button itself, not on DDWT as in the other loaders,
            ' and no style routine or ReDim runs first.
            With DDB

                .ButtonCount = 5
                .ColumnCount = 1
                .ButtonHeight = 22
                .ButtonWidth = 150
                .SeparatorHeight = 0
                .BorderWidth = 1
                .CustomButtonShow = False

            End With

            ' B must already have slots 1 through 5; the order of the calls fixes which
            ' RenderMenuText code (1, 11, 12, 4, 9) appears at each position from top to bottom.
            RenderMenuText(1, DDB.DDWT.B(1).Image)

            RenderMenuText(11, DDB.DDWT.B(2).Image)

            RenderMenuText(12, DDB.DDWT.B(3).Image)

            RenderMenuText(4, DDB.DDWT.B(4).Image)

            RenderMenuText(9, DDB.DDWT.B(5).Image)

        End Sub

    End Module
End Namespace
