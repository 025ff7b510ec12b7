' Copies settings from the shared _cellRows table into _options, taking each row's first value for
' one option. LoadPrimaryValues fills a fixed set of fields. LoadConditionalValues reads rows 413,
' 98 and 103 as selectors that decide which option fields the same source rows are written to.
' Both methods only read _cellRows and only write _options, so every row index used here must
' already exist.
Namespace BRAVATRO
Partial Public NotInheritable Class Prop2Inference2014

#Region " Support Procedures "

	Private Sub LoadPrimaryValues()

		' Row 218 goes through Charting.MathHelper.ReadDouble three times, so all three interval
		' kinds get the same MaxN.
		_options.FrequencyInterval.MaxN = Charting.MathHelper.ReadDouble(_cellRows(218).Values(0))
		_options.ProportionInterval.MaxN = Charting.MathHelper.ReadDouble(_cellRows(218).Values(0))
		_options.PercentInterval.MaxN = Charting.MathHelper.ReadDouble(_cellRows(218).Values(0))

		' CInt rounds ties to the nearest even integer (2.5 becomes 2, 3.5 becomes 4) and throws
		' when a value can't be converted or falls outside the Int32 range.
		_options.ConfLevelList = CInt(_cellRows(153).Values(0))
		_options.TailsList = CInt(_cellRows(154).Values(0))
		_options.CmbCompList = CInt(_cellRows(155).Values(0))
		_options.CmbAdjustmentList = CInt(_cellRows(156).Values(0))
		_options.CmbAdjustmentList3 = CInt(_cellRows(157).Values(0))
		_options.CmbComputeList = CInt(_cellRows(158).Values(0))
		_options.CmbSampleList = CInt(_cellRows(159).Values(0))
		' Unlike the CInt conversions around it, CUInt throws an OverflowException if row 22 holds
		' a negative value.
		_options.ReportProportions = CUInt(_cellRows(22).Values(0))
		_options.Weights = CInt(_cellRows(160).Values(0))
		_options.StartProb = CInt(_cellRows(21).Values(0))
		_options.ChkShowAll = CInt(_cellRows(230).Values(0))
		_options.ChkCI = CInt(_cellRows(231).Values(0))
		_options.ChkSE1 = CInt(_cellRows(232).Values(0))
		_options.ChkSE2 = CInt(_cellRows(233).Values(0))
		_options.ChkZTest = CInt(_cellRows(234).Values(0))
		_options.ChkTTestCreateR = CInt(_cellRows(235).Values(0))
		_options.ChkVarMulti = CInt(_cellRows(236).Values(0))
		_options.ChkPower = CInt(_cellRows(237).Values(0))
		_options.ChkPowerDetail = CInt(_cellRows(238).Values(0))
		_options.ChkVarPooled1 = CInt(_cellRows(243).Values(0))
		_options.ChkVarPooled2 = CInt(_cellRows(244).Values(0))
		_options.ChkNTwo = CInt(_cellRows(245).Values(0))
		' ManualSolve comes from row 420, outside the 243 to 251 run that the neighbouring check
		' options use.
		_options.ManualSolve = CInt(_cellRows(420).Values(0))
		_options.ChkFPC = CInt(_cellRows(246).Values(0))
		_options.ChkTwoSamplePowerTable = CInt(_cellRows(247).Values(0))
		_options.ChkVarPooledT = CInt(_cellRows(248).Values(0))
		_options.ChkVarPooledS = CInt(_cellRows(249).Values(0))
		_options.ChkDiffTest = CInt(_cellRows(250).Values(0))
		_options.ChkTTestPowerPooledSD = CInt(_cellRows(251).Values(0))

	End Sub
	''' <summary>
	''' Each Select Case writes only the fields of the branch it picks, so fields in the other
	''' branches keep whatever they held before.
	''' </summary>
	Private Sub LoadConditionalValues()

		' Row 413 decides how rows 167, 168, 171, 174 and 178 are used: 0 gives two-sample
		' settings, 1 gives change settings, and any other value, such as 2, gives odds settings.
		Select Case _cellRows(413).Values(0)
			Case 0
				_options.TwoSampleMinimum = CInt(_cellRows(167).Values(0))
				_options.TwoSampleMaximum = CInt(_cellRows(168).Values(0))
				_options.TwoSampleIncrement = CInt(_cellRows(169).Values(0))
				_options.RowNumRes = CInt(_cellRows(170).Values(0))
				_options.MrHdrRowBS1_2 = CInt(_cellRows(171).Values(0))
				_options.TxtTwoSampleMin = CInt(_cellRows(172).Values(0))
				_options.LblTwoSampleMin = CInt(_cellRows(174).Values(0))
				_options.TxtTwoSampleMax = CInt(_cellRows(175).Values(0))
				_options.TxtTwoSampleInc = CInt(_cellRows(176).Values(0))
				_options.TxtBFactor = CInt(_cellRows(177).Values(0))
				_options.LblBFactor = CInt(_cellRows(178).Values(0))

			Case 1
				_options.ChangeMinimum = CInt(_cellRows(167).Values(0))
				_options.ChangeMaximum = CInt(_cellRows(168).Values(0))
				_options.ChangeHeaderRow = CInt(_cellRows(171).Values(0))
				_options.ChangeLabelMin = CInt(_cellRows(174).Values(0))
				' The change and odds branches take BFactor from row 184 and their CV from row
				' 178. The two-sample branch instead reads TxtBFactor from row 177 and puts row
				' 178 into LblBFactor.
				_options.ChangeBFactor = CInt(_cellRows(184).Values(0))
				_options.ChangeCV = CInt(_cellRows(178).Values(0))

			Case Else
				_options.OddsMinimum = CInt(_cellRows(167).Values(0))
				_options.OddsMaximum = CInt(_cellRows(168).Values(0))
				_options.OddsHeaderRow = CInt(_cellRows(171).Values(0))
				_options.OddsLabelMin = CInt(_cellRows(174).Values(0))
				_options.OddsBFactor = CInt(_cellRows(184).Values(0))
				_options.OddsCV = CInt(_cellRows(178).Values(0))
		End Select

		' Row 98 picks which pair of script options receives rows 256 and 257.
		Select Case _cellRows(98).Values(0)
			Case 0
				_options.ChkTertScript = CInt(_cellRows(256).Values(0))
				_options.ChkQuatScript = CInt(_cellRows(257).Values(0))

			Case 1
				_options.ChkSecScript = CInt(_cellRows(256).Values(0))
				_options.ChkSecAltScript = CInt(_cellRows(257).Values(0))

			Case Else
				_options.ChkOddsScript = CInt(_cellRows(256).Values(0))
				_options.ChkWtdOddsScript = CInt(_cellRows(257).Values(0))
		End Select

		' Row 103 sends rows 261 to 263 into one of three option triples in the same way. Any
		' value other than 0 or 1 lands in the two-sample effect fields.
		Select Case _cellRows(103).Values(0)
			Case 0
				_options.MH4ResRow = CInt(_cellRows(261).Values(0))
				_options.MH5ResRow = CInt(_cellRows(262).Values(0))
				_options.MHCIRow = CInt(_cellRows(263).Values(0))

			Case 1
				_options.NTwoSampleResInterval = CInt(_cellRows(261).Values(0))
				_options.LblNTwoCaption = CInt(_cellRows(262).Values(0))
				_options.ChkNTwoProp = CInt(_cellRows(263).Values(0))

			Case Else
				_options.ChkTwoSampleEffect = CInt(_cellRows(261).Values(0))
				_options.TwoSampleEffect = CInt(_cellRows(262).Values(0))
				_options.TwoSampleTypeII = CInt(_cellRows(263).Values(0))
		End Select

	End Sub

#End Region

End Class
End Namespace
