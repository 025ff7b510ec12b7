' Writes two sections of a Deming regression report into Document for one stratum d: a results
' table of settings and estimates, and a table of X and Y statistics. Both follow the same call
' order on ReportPrinter. They set the report style and title ruler, call PrintReport, call
' SetPosition(1,1), write the title and the heading cells, call SetPosition(0,0), write the data
' rows, and then call Commit. Both read the shared _regression model, _rulers, _numberFormat and
' the variable names, and only append to Document.
Option Strict Off
Option Explicit On

Namespace Charting
Partial Friend NotInheritable Class DemingReportWriter
	
	'summarize each Grouping stratum separately
	Private Sub WriteRegressionGroup(ByVal d As Integer)
		' d indexes both _regression.Group and _regression.GroupingLabels. Results are staged in
		' grid g as two label/value column pairs. Columns 1–2 hold settings and coefficients,
		' columns 3–4 hold counts and variance estimates, and rows 1 to e are then printed with
		' one WriteCell per row.
		Dim c, j, m, n As Integer
		Dim g(,) As String
        ' e is the number of table rows. 11 fits the longest linear layout, with both the stratum
        ' row and the model-based Df row present. Nonlinear adds two rows for iterations and
        ' convergence, so the left pair ends at row 13 at most, and the report style becomes 16 or
        ' 18.
        Dim e As Integer = 11
        If _regression.Reg_Type = DemingModel.RegressionKind.Nonlinear Then
            e += 2
        End If
		ReportSettings.LayoutSettings.ReportStyle = e + 5
		Document.TitleRuler = _rulers(1)
		
		'From the external routine, get a struct with all of the info necessary to construct
		'the table for the coefficient matrix.
		ReportPrinter.PrintReport(Document)
		ReportPrinter.ApplyTabsToSelection(_rulers(1), Document)
		'define table properties
		Call ReportPrinter.SetPosition(Document, 1, 1)
		'print title rows
		Document.FirstSectionTitle = 1
        ReportPrinter.WriteTitle("Results " & If(_regression.NumGroupingLevels > 1, " : Stratum " & _groupSeparator & " # " & FormatHelpers.FormatLabel(_regression.GroupingLabels(d), False), ""), 0, Document)
		'capture most recent row of table for IF commands
		ReportPrinter.Commit(Document)
		'print column headings
		ReportPrinter.ApplyTabsToSelection(_rulers(1), Document)
		'new font style for headings
		Call ReportPrinter.WriteCell(StringTable2.GetText(288716), 0, StringTable2.GetText(318728), 0, StringTable2.GetText(288716), 0, StringTable2.GetText(318728), 0, Document)
		'revert to regular font style for table
		Call ReportPrinter.SetPosition(Document, 0, 0)

		'Compose a matrix containing the labels and coefficient values
		ReDim g(e, 4)
		'load string matrix with labels and parameter estimates
		With _regression.Group(d)
			' Row counter c starts at 1 for each column pair; grid entries never assigned stay
			' Nothing and are passed to WriteCell as they are.
			c = 1
			j = 1
			m = 2
			g(c, j) = "Slope = Beta(1) = "
			g(c, m) = If(_regression.Y_InputType = DemingModel.InputKind.Median, "Median", "Mean")
			c = c + 1
			g(c, j) = "Intercept = Beta(0) "
			g(c, j) = g(c, j) & If(_regression.Y_InputType = DemingModel.InputKind.Replicate, "Median", "")
			g(c, m) = AppHelpers.TruncateText(YVarName, 17)
			c = c + 1
			g(c, j) = "X Estimate = "
			g(c, m) = If(_regression.X_InputType = DemingModel.InputKind.Median, "Median", "Mean")
			c = c + 1
			g(c, j) = "Sample Mean of X "
			g(c, j) = g(c, j) & If(_regression.X_InputType = DemingModel.InputKind.Replicate, "Median", "")
			g(c, m) = AppHelpers.TruncateText(XVarName, 17)
			c = c + 1
			If (_regression.NumGroupingLevels > 1) Then
				g(c, j) = "Stratum "
				g(c, m) = If(_regression.NumGroupingVars > 0, _groupSeparator, "none")
				c = c + 1
			End If
			' This extra increment leaves a blank row before the regression settings; for example,
			' without strata row 5 stays empty and Regression Type lands on row 6.
			c = c + 1
			g(c, j) = "Regression Type"
			g(c, m) = If(_regression.Reg_Type = DemingModel.RegressionKind.Generalized, "GREG", StringTable2.GetText(885419))
			c = c + 1
			g(c, j) = "Standard Errors"
			g(c, m) = If(_regression.SE_Type = DemingModel.ErrorKind.Unbiased, _
					"Unbiased", "Model Based")
			c = c + 1
			' The Df row appears only for model-based errors, which pushes every later left-hand
			' row down by one.
			If (_regression.SE_Type = DemingModel.ErrorKind.ModelBased) Then
                g(c, j) = "Deming Df"
                g(c, m) = If(_regression.Deming_DF_Type = DemingModel.DfKind.SampleSize, "N", "Ndeming")
				c = c + 1
			End If
			If (_regression.Reg_Type = DemingModel.RegressionKind.Nonlinear) Then
                g(c, j) = "Non-linear Algorithm"
                ' Min caps the shown count at MaxIters. With Iters 51 and MaxIters 50, the row
                ' reads 50 of 50, and the next row says Not Converged because 51 exceeds 50.
                g(c, m) = CStr(MathHelper.Min(CInt(.Iters), CInt(_regression.MaxIters))) & _
                          " iterations performed out of maximum of " & CStr(_regression.MaxIters)
                c = c + 1

                g(c, j) = "Convergence"
                g(c, m) = If(.Iters <= _regression.MaxIters, "Converged", "Not Converged")
                c = c + 1
			End If
            g(c, j) = "Deming Coefficients  (Intercept, Slope)"
			g(c, m) = FormatHelpers.FormatNumber(.Beta(0), _numberFormat.Beta)
			c = c + 1
			g(c, j) = StringTable2.GetText(849516)
			g(c, m) = FormatHelpers.FormatNumber(.Beta(1), _numberFormat.Beta)
			c = c + 1
			' This switches to the right-hand column pair starting again at row 1; its last entry,
			' CVx, lands on row 9, inside the 11 rows of a linear fit.
			c = 1
			j = 3
			m = 4
			g(c, j) = "Degrees of Freedom (DFE)"
			g(c, m) = CStr(_regression.NumRowsProcessed)
			c = c + 1
			g(c, j) = "Number of Points NA'd and ignored"
			g(c, m) = CStr(_regression.MissingCount)
			c = c + 1
			g(c, j) = "RENLEVO Theoretical Max Points Allowed"
			g(c, m) = CStr(.N)
			c = c + 1
            ' The second increment leaves row 4 of the right pair blank.
            c += 1
            g(c, j) = "variance of Y / Variance of X (Lambda)"
			g(c, m) = FormatHelpers.FormatNumber(.Lambda, _numberFormat.Ratio)
            c += 1
            g(c, j) = "Estimate of Variance of Y (S2ey)"
			g(c, m) = FormatHelpers.FormatNumber(.S2ey, _numberFormat.SD)
            c += 1
            g(c, j) = "Estimate of Variance of X (S2ex)"
			g(c, m) = FormatHelpers.FormatNumber(.S2ex, _numberFormat.SD)
            c += 1
            g(c, j) = "Coefficient of Variation of Y (CVy)"
			' The coefficient of variation is the standard deviation divided by the mean; for
			' example, S2ey 4 and YMean 10 give 2 / 10 = 0.2.
			g(c, m) = FormatHelpers.FormatNumber(Math.Sqrt(.S2ey) / .YMean, _numberFormat.SD)
            c += 1
            g(c, j) = "Coefficient of Variation of X (CVx)"
			g(c, m) = FormatHelpers.FormatNumber(Math.Sqrt(.S2ex) / .XMean, _numberFormat.SD)
            c += 1

            'Print content rows
			For n = 1 To e
				' Each printed row carries four cells: left label, left value, right label, right
				' value.
				Call ReportPrinter.WriteCell(g(n, 1), 0, g(n, 2), 0, g(n, 3), 0, g(n, 4), 0, Document)
				
			Next 
		End With
		
		
		' Ends the results table before the blank line that separates it from the following
		' section.
		ReportPrinter.Commit(Document)
		'skip line
		ReportPrinter.Commit(Document)
		
	End Sub
	''' <summary>
	''' Writes a six-column table for stratum d with one row for Y and one for X (count, mean,
	''' standard deviation, variance, coefficient of variation), followed by the Lambda ratio, using
	''' the wider _rulers(2) tabs and fixed style 11.
	''' </summary>
	Private Sub WriteGroupSummary(ByVal d As Integer)
        ReportSettings.LayoutSettings.ReportStyle = 11
		Document.TitleRuler = _rulers(1)
		'From the external routine, get a struct with all of the info necessary to construct
		'the table for the coefficient matrix.
		ReportPrinter.PrintReport(Document)
		'define table properties
		Call ReportPrinter.SetPosition(Document, 1, 1)
		'print column headings
		ReportPrinter.ApplyTabsToSelection(_rulers(2), Document)
		'print title rows
		Document.FirstSectionTitle = 1
        ' As in the results title, the stratum suffix is added only when there is more than one
        ' grouping level.
        ReportPrinter.WriteTitle("Statistics: X and Y Variables" & If(_regression.NumGroupingLevels <= 1, "", " : Stratum " & _groupSeparator & " # " & FormatHelpers.FormatLabel(_regression.GroupingLabels(d), False)), 0, Document)
		Call ReportPrinter.ApplyTabsToSelection(_rulers(2), Document)
		'new font style for headings
		Call ReportPrinter.SetPosition(Document, 1, 0)
		' The two heading rows have six cells each, matching the six data cells written per
		' variable below.
		Call ReportPrinter.WriteCell(StringTable2.GetText(403633), 0, StringTable2.GetText(50052), 0, StringTable2.GetText(529827), 0, StringTable2.GetText(267634), 0, StringTable2.GetText(530525), 0, StringTable2.GetText(267634), 0, Document)
		Call ReportPrinter.WriteCell(StringTable2.GetText(654620), 0, StringTable2.GetText(513502), 0, StringTable2.GetText(339307), 0, StringTable2.GetText(886906), 0, StringTable2.GetText(528367), 0, StringTable2.GetText(886917), 0, Document)
		'revert to regular font style for table
		Call ReportPrinter.SetPosition(Document, 0, 0)
		With _regression.Group(d)
            ' _rowValues is a shared field resized to indices 0–6; slots 1–6 hold one row and are
            ' overwritten for X after the Y row is written.
            ReDim _rowValues(6)
			_rowValues(1) = "Y=" & YVarName
            ' A label longer than 15 characters is written on its own line and the row's first
            ' cell is left empty; for example, a 14-character name gives "Y=" plus 14, which is 16
            ' characters, so it is split off.
            If Len(_rowValues(1)) > 15 Then
                ReportPrinter.WriteCell(_rowValues(1), 0, Document)
                _rowValues(1) = ""
			End If
            _rowValues(2) = .N
			_rowValues(3) = FormatHelpers.FormatNumber(.YMean, _numberFormat.Mean)
			_rowValues(4) = FormatHelpers.FormatNumber(Math.Sqrt(.S2ey), _numberFormat.SD)
			_rowValues(5) = FormatHelpers.FormatNumber(.S2ey, _numberFormat.SD)
			_rowValues(6) = FormatHelpers.FormatNumber(Math.Sqrt(.S2ey) / .YMean, _numberFormat.SD)
            'print content rows
            Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, Document)
			' The same steps are repeated for X, reusing the slots that held the Y values.
			_rowValues(1) = "X=" & XVarName
            If Len(_rowValues(1)) > 15 Then
                ReportPrinter.WriteCell(_rowValues(1), 0, Document)
                _rowValues(1) = ""
			End If
			_rowValues(2) = .N
			_rowValues(3) = FormatHelpers.FormatNumber(.XMean, _numberFormat.Mean)
			_rowValues(4) = FormatHelpers.FormatNumber(Math.Sqrt(.S2ex), _numberFormat.SD)
			_rowValues(5) = FormatHelpers.FormatNumber(.S2ex, _numberFormat.SD)
			_rowValues(6) = FormatHelpers.FormatNumber(Math.Sqrt(.S2ex) / .XMean, _numberFormat.SD)
			'print content rows
			Call ReportPrinter.WriteCell(_rowValues(1), 0, _rowValues(2), 0, _rowValues(3), ResidualFlag, _rowValues(4), 0, _rowValues(5), 0, _rowValues(6), 0, Document)
			'Skip line
			ReportPrinter.Commit(Document)
			
			' Lambda is written as a single cell after the blank line, not as a row of the table.
			ReportPrinter.WriteCell("Variance of Y / Variance of X (Lambda)" & FormatHelpers.FormatNumber(.Lambda, _numberFormat.Ratio), 0, Document)
			ReportPrinter.Commit(Document)
			'skip line
			ReportPrinter.Commit(Document)
		End With
	End Sub
	
End Class
End Namespace
