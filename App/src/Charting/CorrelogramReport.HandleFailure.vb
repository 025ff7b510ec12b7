Namespace Charting
Partial Friend NotInheritable Class CorrelogramReport

    ''' <summary>
    ''' A pass of ArimaModule.ForwardBackwardPass that blew up (result -100): the fit stops with the
    ''' message of a fit that cannot go on.
    ''' </summary>
    Private Sub HandleFailure()
        ErrorMessage = StringTable2.GetText(807746)
    End Sub

    ''' <summary>Same as HandleFailure (the name the forecast step uses).</summary>
    Private Sub HandleEstimationFailure()
        HandleFailure()
    End Sub

    ''' <summary>Same as HandleFailure (the name the estimation loop uses).</summary>
    Private Sub ReportFitFailure()
        HandleFailure()
    End Sub
End Class
End Namespace
