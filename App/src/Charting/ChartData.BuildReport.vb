' Assembles the notes and printed sections of a chart report, branching on _chartType2. With type
' 2 it first plots or builds the whole-run charts selected in _parameters and writes the sections
' counted in _chartIndexes(1), then loops to _focusIndex, writing at most one section per pass.
' With type 1 the loop instead builds a per-pass label and can reload chart limits. Shared fields
' such as _chartIndex, _currentLabel, _exceptionText and _heType are assigned immediately before
' the calls that follow them, and the section list is finalised last.
Namespace Charting

   Partial Friend NotInheritable Class ChartData

      '  *********************************************************************************************
      '  *********************************************************************************************
      '   							    NON-CUSUM SECTION
      '  *********************************************************************************************
      '  *********************************************************************************************
      Private Sub BuildReport()

         ' Page numbering restarts at zero each time the report is built.
         ReportSettings.LayoutSettings.PageIndex = 0

         RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(33))
         RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(46))


         '' *********************************************************************************************
         '' *********************************************************************************************
         ''   							       EWMA SECTION
         '' *********************************************************************************************
         '' *********************************************************************************************
         If Me._chartType2 = 2 Then
            ' Both EWMA charts are produced with _chartIndex set to 1, the same slot checked below
            ' through _chartIndexes(1).
            If Me._parameters.ShowEwmaXbar Then
               Me._chartIndex = 1
               Call Me.PlotXbarChart()
            End If

            If Me._parameters.ShowEwmaR Then
               Me._chartIndex = 1
               Call Me.BuildChartData()
            End If

            ''-----ADD RL CHARTS IF THEY EXISTS.

            Me._chartIndex = 1
            ' _chartIndexes(1) serves as the number of sections to write; zero or less skips both
            ' the note and the section block.
            If Me._chartIndexes(1) > 0 Then
               RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
               Me._heType.PictureSizeFlag = 1

               ' For row input the title suffix spans the first to last chart rows, with the data
               ' file path added when RowKeepMethod is not 0; for any other input it is only the
               ' file path.
               If Me._parameters.InputType = 1 Then 'Rows
                  If Me._parameters.CalcRows.RowKeepMethod = 0 Then
                     Me._exceptionText = StringTable2.GetText(874177) & _parameters.ChartRows.First & StringTable2.GetText(819697) & _parameters.ChartRows.Last
                  Else
                     Me._exceptionText = StringTable2.GetText(874177) & _parameters.ChartRows.First & StringTable2.GetText(819697) & _parameters.ChartRows.Last & _dataFilePath
                  End If
               Else
                  Me._exceptionText = _dataFilePath
               End If

               Me._heType.FirstSectionTitle = 1
               ' PictureSizeFlag and FirstSectionTitle are set just above so they are in place for
               ' this call, which receives the section count, the title and message numbers 129
               ' and 130.
               Call ReportPrinter.WriteSections(Me._chartIndexes(1), _messages(129) & Me._exceptionText, 129, 130, 7, Me._labelTexts, Me._pointSize, _messages, Me._rulers, Me._sectionList, Me._heType)
            End If
         End If

         '' *********************************************************************************************
         '' *********************************************************************************************
         ''   							       X-BAR SECTION
         '' *********************************************************************************************
         '' *********************************************************************************************
         Dim Literals() As String
         ' If _focusIndex is below 1 the body never runs and only the final section name list is
         ' built. Each pass uses its own row range from CalcRows.rFirst and RLast.
         For _chartIndex2 = 1 To Me._focusIndex

            'CREATE THE SECTION TITLE
            If Me._chartType2 = 1 Then
               ' The StageType branch is reached only for non-row input and tags the path with the
               ' pass number, so pass 3 gives the path, a fixed text and 3.
               If Me._parameters.InputType = 1 Then 'rows
                  If Me._parameters.CalcRows.RowKeepMethod = 0 Then
                     Me._currentLabel = StringTable2.GetText(874177) & Me._parameters.CalcRows.rFirst(_chartIndex2) & StringTable2.GetText(819697) & Me._parameters.CalcRows.RLast(_chartIndex2)
                  Else
                     Me._currentLabel = StringTable2.GetText(874177) & Me._parameters.CalcRows.rFirst(_chartIndex2) & StringTable2.GetText(819697) & Me._parameters.CalcRows.RLast(_chartIndex2) & _dataFilePath
                  End If
               ElseIf Me._parameters.StageType = 1 Then
                  Me._currentLabel = _dataFilePath & StringTable2.GetText(820110) & _chartIndex2
               Else
                  Me._currentLabel = _dataFilePath
               End If

               ' Limits are reloaded on a pass only when _columnSpan is nonzero.
               If Me._columnSpan <> 0 Then
                  Call Me.LoadChartLimits()
               End If
            End If

            ' _chartIndex is 2 for the rest of every pass, whatever the chart type.
            Me._chartIndex = 2

            'CREATE THE SECTION TITLE
            If Me._chartType2 = 2 Then
               If Me._parameters.InputType = 1 Then 'rows
                  If Me._parameters.CalcRows.RowKeepMethod = 0 Then
                     Me._currentLabel = StringTable2.GetText(874177) & Me._parameters.CalcRows.rFirst(_chartIndex2) & StringTable2.GetText(819697) & Me._parameters.CalcRows.RLast(_chartIndex2)
                  Else
                     Me._currentLabel = StringTable2.GetText(874177) & Me._parameters.CalcRows.rFirst(_chartIndex2) & StringTable2.GetText(819697) & Me._parameters.CalcRows.RLast(_chartIndex2) & _dataFilePath
                  End If
               ElseIf Me._parameters.StageType = 1 Then
                  Me._currentLabel = _dataFilePath & StringTable2.GetText(820110) & _chartIndex2
               Else
                  Me._currentLabel = _dataFilePath
               End If

               If Me._chartIndexes(2) > 0 Then
                  RichTextHelper.AppendNote(_panel.RichTextBox_Notes, _messages(138))
                  Me._heType.PictureSizeFlag = 1

                  ' Only index 1 of Literals is filled. A section is written only while the pass
                  ' number does not exceed _chartIndexes(2): with 3 there and _focusIndex 5,
                  ' passes 1 to 3 write and passes 4 and 5 skip, though the note above is appended
                  ' on every pass.
                  ReDim Literals(1)
                  If Me._chartIndexes(2) >= _chartIndex2 Then
                     Literals(1) = Me._sectionNames(_chartIndex2)
                     Me._heType.FirstSectionTitle = 1
                     Call ReportPrinter.WriteSections(1, _messages(131) & Me._currentLabel, 131, 132, 7, Literals, Me._pointSize, _messages, Me._rulers, Me._sectionList, Me._heType)
                  End If
               End If

               ' Runs on every EWMA pass while _hasEwmaROption is nonzero, whether or not a
               ' section was written.
               If Me._hasEwmaROption <> 0 Then
                  Call Me.WriteExceptionReport()
               End If
            End If

         Next _chartIndex2

         ' Called after all passes so _sectionList holds every section written above.
         Call ReportPrinter.BuildSectionNames(Me._finalCount, Me._pointSize, Me._sectionList, _messages)

      End Sub

   End Class

End Namespace
