' Builds delimited strings for a panel layout. The plot-button functions pass a fixed button type,
' plus an optional offset or subtype, on to AddPlotButton. BuildItemList numbers a new item under
' the current index and joins ten fields. NormalizeSelection rewrites a grouped list of values.
' BuildItemList reads the shared PanelState members CurrentIndex, CurrentLevel, Indent and Items
' and changes the Count it bumps, so later calls see the new value.
Partial Friend Module LabelLayout

    Partial Public Structure PanelState

        ''' <summary>
        ''' The offset goes in the third argument of AddPlotButton; the overloads without it pass 0
        ''' there.
        ''' </summary>
        Public Function ScatterPlotButton(offset As Integer) As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.ButtonScatterPlot_46, 0, offset, 0, 0, 0)
        End Function

        Public Function ScatterPlotButton() As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.ButtonScatterPlot_46, 0, 0, 0, 0, 0)
        End Function

        Public Function GsScatterPlotButton() As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.ButtonScatterPlotGS_50, 0, 0, 0, 0, 0)
        End Function

        Public Function GsScatterPlotButton(offset As Integer) As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.ButtonScatterPlotGS_50, 0, offset, 0, 0, 0)
        End Function

        Public Function HistogramButton() As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.ButtonHistogram_47, 0, 0, 0, 0, 0)
        End Function

        Public Function HistogramButton(offset As Integer) As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.ButtonHistogram_47, 0, offset, 0, 0, 0)
        End Function

        ''' <summary>
        ''' The subtype enum is passed as an Integer in the last argument, which the other plot
        ''' buttons leave at 0.
        ''' </summary>
        Public Function ScatterPlot3DButton(subType As PlotEnums.PlotSubTypes) As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.Button3DScatterPlot_61, 0, 0, 0, 0, CInt(subType))
        End Function

        Public Function ScatterPlot3DButton(offset As Integer, subType As PlotEnums.PlotSubTypes) As String
            Return AddPlotButton(PASS_15.Enums._ButtonType.Button3DScatterPlot_61, 0, offset, 0, 0, CInt(subType))
        End Function

        ''' <summary>
        ''' Each call numbers a fresh entry, because the item count is bumped before it is written
        ''' as the first field.
        ''' </summary>
        Public Function BuildItemList(offset As Integer) As String
            Dim level As Integer = CurrentLevel
            Dim count As Integer
            Dim result As String
            Dim parts() As String
            Dim height As Integer = ComputeControlHeight(PASS_15.Enums._ButtonType.VertSpacer_73, 0, offset, 0, False)
            Dim index As Integer

            Items(CurrentIndex).Count += 1
            count = 10
            ' ReDim parts(10) gives indices 0 to 10; index 0 stays empty and the loop reads only 1
            ' to 10.
            ReDim parts(count)
            parts(1) = CStr(Items(CurrentIndex).Count)
            parts(2) = CStr(73)
            ' The parent is written zero-based, one below CurrentIndex, and the level one deeper
            ' than the current level.
            parts(3) = CStr(CurrentIndex - 1)
            parts(4) = CStr(level + 1)
            parts(5) = CStr(Indent)
            parts(6) = CStr(offset)
            parts(7) = StringTable.Lookup(68669)
            parts(8) = StringTable.Lookup(1976)
            parts(9) = StringTable.Lookup(20279)
            parts(10) = StringTable.Lookup(321899)

            ' The separator goes only between fields, so there is none at the end. For example,
            ' Count becoming 3, CurrentIndex 5, level 2, Indent 4 and offset 10 give "3", "73",
            ' "4", "3", "4", "10", then the four looked-up strings.
            For index = 1 To count
                result = result & parts(index) & If(index < count, StringTable.Lookup(33410), "")
            Next

            Return result
        End Function

        ''' <summary>
        ''' Strips one edge separator from each end, splits the text into groups and the groups into
        ''' values, and rebuilds the string in the same order.
        ''' </summary>
        Public Function NormalizeSelection(selection As String, Optional excluded As String = "") As String
            Dim include As Boolean
            Dim groups(0) As String
            Dim values(0) As String
            Dim leading, trailing As Boolean
            Dim groupCount, valueCount, excludedCount As Integer
            Dim result As String
            Dim excludedValues(0) As String
            Dim groupIndex, valueIndex, excludedIndex As Integer

            ' Each stripped edge separator is recorded, then put back after rebuilding so the
            ' outer shape is kept.
            If Strings.Left(selection, 1) = StringTable.Lookup(33410) Then
                selection = Right(selection, selection.Length - 1)
                leading = True
            End If
            If Right(selection, 1) = StringTable.Lookup(33410) Then
                selection = Strings.Left(selection, selection.Length - 1)
                trailing = True
            End If

            excludedCount = ErrorHandler.SplitList(excluded, excludedValues)
            groupCount = ErrorHandler.SplitText(selection, StringTable.Lookup(34324), groups)

            ' The loops read indices 1 through the count each split helper returns.
            For groupIndex = 1 To groupCount
                valueCount = ErrorHandler.SplitValues(groups(groupIndex), values)
                For valueIndex = 1 To valueCount
                    ' Empty values are dropped along with their own following separator.
                    If values(valueIndex) <> "" Then
                        include = True
                        For excludedIndex = 1 To excludedCount
                            If values(valueIndex) = excludedValues(excludedIndex) Then
                                include = False
                            End If
                        Next
                        ' A numeric value that is not excluded and differs from Lookup(1976) gets
                        ' the Lookup(220665) prefix and its absolute integer form. For example,
                        ' "-3" becomes the prefix followed by "3". Values outside the Integer
                        ' range make CInt throw.
                        If include And IsNumeric(values(valueIndex)) And Not values(valueIndex) = StringTable.Lookup(1976) Then
                            result = result & StringTable.Lookup(220665) & CStr(Math.Abs(CInt(values(valueIndex))))
                        Else
                            result &= values(valueIndex)
                        End If
                        result &= If(valueIndex < valueCount, StringTable.Lookup(78786), "")
                    End If
                Next
                result &= If(groupIndex < groupCount, StringTable.Lookup(34324), "")
            Next

            If leading Then
                result = StringTable.Lookup(33410) & result
            End If
            If trailing Then
                result &= StringTable.Lookup(33410)
            End If

            Return result
        End Function

    End Structure

    Public Structure IndexBuffer
        Public Indices As Integer()
    End Structure

    Public Enum PanelTarget As Integer
        Off = 0
        [On] = 1
    End Enum

    Public Structure PanelItem
        Public Count As Integer
        Public Start As Integer
        Public Length As Integer
        Public [Step] As Integer
        Public IsSelected As Boolean
        Public IsHidden As Boolean
    End Structure

End Module
