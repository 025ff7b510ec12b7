' Runs application startup and shutdown over the values held in SharedState. Startup measures
' screen DPI and shows the splash. It then reads settings from the registry and INI file, builds
' input and output folders under a data path, and derives locale separators. After that it runs
' the initialization helpers in a fixed order before the report layout is built. CloseAllWindows
' first asks each open output form to save and stops on any Cancel; only then does it close forms,
' write and flush the INI settings, and finish shutdown.
Option Strict Off
Option Explicit On

Partial Module CalendarState

	Public Sub Startup()
		Dim appPath, dataPath, versionText As String

		SharedState.Store.Suffix = StringTable.Lookup(298931)
		SharedState.ScreenMetrics.DesignDpiX = 120
		SharedState.ScreenMetrics.DesignDpiY = 120
		Using dpiGraphics As System.Drawing.Graphics = My.Forms.PanelForm.CreateGraphics()
			SharedState.ScreenMetrics.DpiX = dpiGraphics.DpiX
			SharedState.ScreenMetrics.DpiY = dpiGraphics.DpiY
		End Using
		' Scale is the measured DPI over the 120 design DPI times 1.03; at 144 DPI it is 1.03 *
		' 144 / 120 = 1.236, and at 120 DPI it stays 1.03.
		SharedState.ScreenMetrics.ScaleX = 1.03 * SharedState.ScreenMetrics.DpiX / SharedState.ScreenMetrics.DesignDpiX
		SharedState.ScreenMetrics.ScaleY = 1.03 * SharedState.ScreenMetrics.DpiY / SharedState.ScreenMetrics.DesignDpiY
		' This code only ever sets NeedsScaling to True, so when both axes match the design DPI
		' the flag keeps whatever value it already had.
		If SharedState.ScreenMetrics.DpiX <> SharedState.ScreenMetrics.DesignDpiX Or SharedState.ScreenMetrics.DpiY <> SharedState.ScreenMetrics.DesignDpiY Then
			SharedState.ScreenMetrics.NeedsScaling = True
		End If
		ParameterParser.Advance()

		ObjectUnwrapper.Unwrap(My.Forms.SplashScreenFrm)
		My.Forms.SplashScreenFrm.Show()
		Application.DoEvents()

		SharedState.SwitchMode = SharedState.SwitchState.[On]
		SharedState.LicenseKey = My.Application.Info.AssemblyName
		SharedState.ReleaseNumber = 7
		SharedState.StartupLimit = 30
		versionText = StringTable.Lookup(298964) & SharedState.LicenseKey
		SharedState.ApplicationTitle = StringTable.Lookup(298977) & versionText

		IniFile.Open()
		SharedState.Store.Header = RegistryStore.ReadValue(3, StringTable.Lookup(298994), StringTable.Lookup(299009), StringTable.Lookup(299038))
		SharedState.Store.Encoding = RegistryStore.ReadValue(3, StringTable.Lookup(298994), StringTable.Lookup(299053), StringTable.Lookup(299038))
		SharedState.Store.Culture = RegistryStore.ReadValue(3, StringTable.Lookup(298994), StringTable.Lookup(299070), StringTable.Lookup(299038))
		ParameterParser.Advance()

		' The data path comes from the INI value first, then the registry; if both are empty a
		' message is shown but startup continues with an empty path.
		dataPath = IniFile.ReadValue(35)
		If dataPath = "" Then
			dataPath = RegistryStore.ReadValue(4, "", StringTable.Lookup(299093), "")
			If dataPath = "" Then
				MsgBox(StringTable.Lookup(299122), MsgBoxStyle.OkOnly)
			End If
		End If
		ColumnParser.NormalizePath(dataPath)
		ParameterParser.Advance()

		' The folder tested and created is the data path plus one suffix; a second suffix is
		' appended only afterwards, so the stored InputFolder extends the created folder rather
		' than naming it.
		SharedState.InputFolder = dataPath & StringTable.Lookup(299185)
		If Not FileChecker.FolderExists(SharedState.InputFolder) Then
			FileChecker.CreateFolder(SharedState.InputFolder)
		End If
		SharedState.InputFolder &= StringTable.Lookup(299216)

		' Same two-step pattern as the input folder: create the base folder, then append the
		' second suffix.
		SharedState.OutputFolder = dataPath & StringTable.Lookup(299239)
		If Not FileChecker.FolderExists(SharedState.OutputFolder) Then
			FileChecker.CreateFolder(SharedState.OutputFolder)
		End If
		SharedState.OutputFolder &= StringTable.Lookup(299262)

		LoadSettings()

		appPath = My.Application.Info.DirectoryPath
		ColumnParser.NormalizePath(appPath)
		ParameterParser.Advance()
		SharedState.AppFolder = appPath
		SharedState.FooterText = SharedState.AppFolder & StringTable.Lookup(299285)
		SharedState.CaptionText = SharedState.AppFolder & StringTable.Lookup(299322)

		IniFile.ReadGeneral("", False)
		IniFile.ReadDefaults()
		IniFile.ReadLayout("", False)
		IniFile.ReadPrinting("", False)
		ParameterParser.Advance()
		CatalogBuilder.Build()
		ParameterParser.Advance()
		IniFile.ReadRecentFiles()
		ParameterParser.Advance()
		CatalogBuilder.ResetSlots()

		Markers.NumberFormat = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
		' SourceFileName is used here to hold the current culture's decimal separator for the
		' comparison below.
		SharedState.SourceFileName = Markers.NumberFormat.NumberDecimalSeparator
		Markers.DateFormat = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
		Markers.ListSeparator = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
		' When the list separator equals the decimal separator, a different list separator is
		' chosen from the table by matching the decimal separator; if no case matches, the two
		' stay equal.
		If Markers.ListSeparator = SharedState.SourceFileName Then
			Select Case SharedState.SourceFileName
				Case StringTable.Lookup(34051)
					Markers.ListSeparator = StringTable.Lookup(34324)
				Case StringTable.Lookup(34324)
					Markers.ListSeparator = StringTable.Lookup(33410)
				Case StringTable.Lookup(33410)
					Markers.ListSeparator = StringTable.Lookup(34324)
			End Select
		End If

		SharedState.CommandLine = Command()
		ParameterParser.Advance()
		Initialize()
		ParameterParser.Advance()
		StartupHelper.Prepare()
		ParameterParser.Advance()

		ProcessSettingsStep(0)
		ValidateLicense()
		' When Store.Compressed is False the splash is closed so RegistrationFrm can be shown, and
		' the splash is then unwrapped and shown again before setup continues.
		If Not SharedState.Store.Compressed Then
			My.Forms.SplashScreenFrm.Close()
			Application.DoEvents()
			ObjectUnwrapper.Unwrap(My.Forms.RegistrationFrm)
			My.Forms.RegistrationFrm.ShowRegistration()
			ObjectUnwrapper.Unwrap(My.Forms.SplashScreenFrm)
			My.Forms.SplashScreenFrm.Show()
			Application.DoEvents()
		End If

		ParameterParser.Advance()
		SetupHelper.Run()
		ValueNormalizer.InitializeSet1()
		ValueNormalizer.InitializeSet2()
		ValueNormalizer.InitializeSet3()
		ValueNormalizer.InitializeSet4()
		ValueNormalizer.InitializeSet5()
		ValueNormalizer.InitializeSet6()
		ValueNormalizer.InitializeSet7()
		ParameterParser.Advance()
		LoadSettings2()
		ParameterParser.Advance()
		Application.DoEvents()

		ReportLayout.Build()
		SharedState.OpenProcedureIds(0) = 0
		DisplayModes.Refresh()
		Application.DoEvents()
		ParameterParser.Advance()
	End Sub

	Public Sub CloseAllWindows()
		' A Cancel from the main output form or any output form stops the whole shutdown before
		' anything is hidden or IsClosing is set.
		If SharedState.MainOutputForm.PromptForSave() = DialogResult.Cancel Then
			Exit Sub
		End If

		' OutputForms is read from index 1 to OutputFormCount, and empty slots are skipped.
		For i_u As Integer = 1 To SharedState.OutputFormCount
			If Not (SharedState.OutputForms(i_u) Is Nothing) Then
				If SharedState.OutputForms(i_u).PromptForSave() = DialogResult.Cancel Then
					Exit Sub
				End If
			End If
		Next i_u

		SharedState.IsClosing = True
		My.Forms.PassForm.Hide()
		SharedState.MainOutputForm.Hide()
		SharedState.SecondaryOutputForm.Hide()

		SharedState.MainOutputForm.Close()
		SharedState.SecondaryOutputForm.Close()

		For i_u As Integer = 1 To SharedState.OutputFormCount
			If Not (SharedState.OutputForms(i_u) Is Nothing) Then
				SharedState.OutputForms(i_u).Close()
			End If
		Next i_u

		' Only slots whose record Mode is 1 have their panel form hidden and closed; the slot
		' numbers listed below are skipped and left open.
		For i_u As Integer = 1 To SharedState.SlotCount
			If SharedState.RecordTable(i_u).Mode = 1 Then

				Select Case i_u
					Case 72, 137

						Continue For

					Case 138, 144, 305

						Continue For

					Case 75

						Continue For

				End Select

				SharedState.PanelForms(i_u).Hide()
				SharedState.PanelForms(i_u).Close()

			End If
		Next i_u

		' Each of these forms is closed only when IsLoaded reports it as loaded.
		If My.Forms.Means2SmForm.IsLoaded Then
			My.Forms.Means2SmForm.Close()
		End If

		If My.Forms.ChiSquareForm.IsLoaded Then
			My.Forms.ChiSquareForm.Close()
		End If

		If My.Forms.ProbCalcForm.IsLoaded Then
			My.Forms.ProbCalcForm.Close()
		End If

		If My.Forms.OddsRatioForm.IsLoaded Then
			My.Forms.OddsRatioForm.Close()
		End If

		If My.Forms.SigmaForm.IsLoaded Then
			My.Forms.SigmaForm.Close()
		End If

		If My.Forms.SurviveForm.IsLoaded Then
			My.Forms.SurviveForm.Close()
		End If

		' Settings are written and flushed only after all windows are closed, and PassForm, hidden
		' earlier, is closed last after ShutdownHelper.Finish.
		IniFile.WriteSettings()
		IniFile.Flush()
		ShutdownHelper.Finish()
		My.Forms.PassForm.Close()
	End Sub
End Module
