Namespace BRAVATRO
Partial Public NotInheritable Class ARIMA11

	''' <summary>
	''' A pass of ArimaModule.ForwardBackwardPass that blew up (result -100): the fit stops with the
	''' message of a fit that cannot go on.
	''' </summary>
	Private Sub HandleFitFailure()
		ErrorMessage = Charting.StringTable2.GetText(807746)
	End Sub
End Class
End Namespace
