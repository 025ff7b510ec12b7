' Constructs a form that creates three context menus, runs the designer setup, then places the
' window manually and gives two of the menus the menu bar's font.
Namespace BRAVATRO
Partial Public NotInheritable Class PanelFrm
    Inherits Form

#Region " Windows Form Designer generated code "

    Public Sub New()

        RecentList = New ContextMenuStrip()
        FavoritesList = New ContextMenuStrip()
        CurrentsList = New ContextMenuStrip()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' With Manual, the form opens at its Location value instead of a position chosen by the
        ' system.
        StartPosition = FormStartPosition.Manual
        RecentList.Font = Me.MenuBar.Font
        FavoritesList.Font = Me.MenuBar.Font

    End Sub

#End Region

#Region " Declarations "

    Private DefaultButton As New RENLEVO1.ButtonNC
    Private ActivePanel As New RENLEVO1.PanelNC

    Private OffsetBase As Integer = -1

#End Region

End Class
End Namespace
