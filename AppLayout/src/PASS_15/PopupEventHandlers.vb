' Declares delegate signatures for popup shown, closed and cancel events, each taking the sender
' and its matching event-arguments type.
Imports App.Layout
Namespace Global.PASS_15
Public Delegate Sub PopupClosedEventHandler(ByVal sender As Object, ByVal e As PopupClosedEventArgs)
Public Delegate Sub PopupShownEventHandler(ByVal sender As Object, ByVal e As PopupShownEventArgs)
Public Delegate Sub PopupCancelEventHandler(ByVal sender As Object, ByVal e As PopupCancelEventArgs)

End Namespace
