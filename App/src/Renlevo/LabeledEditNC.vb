Namespace RENLEVO1

''' <summary>A panel with a caption label along its top (the label the dialogs' code retitles).</summary>
Public Class LabeledEditNC
    Inherits PanelNC

    Private ReadOnly _label As New Label()

    Public Sub New()
        _label.AutoSize = True
        _label.Dock = DockStyle.Top
        Controls.Add(_label)
    End Sub

    Public ReadOnly Property Label As Label
        Get
            Return _label
        End Get
    End Property
End Class

End Namespace
