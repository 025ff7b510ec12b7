Namespace Global.PASS_15
''' <summary>Data of the popup events (see the handlers in PopupEventHandlers.vb).</summary>
Public Class PopupShownEventArgs
    Inherits EventArgs
End Class

Public Class PopupClosedEventArgs
    Inherits EventArgs
End Class

''' <summary>A handler sets Cancel to keep the popup from opening.</summary>
Public Class PopupCancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs
End Class
End Namespace
