''' <summary>
''' A tool window that the main window's tool buttons open. IsLoaded tells whether it is open:
''' True from its Load until it is closed, so closing the program closes it only then.
''' </summary>
Public Class Means2SmForm
    Inherits System.Windows.Forms.Form

    Private _isLoaded As Boolean

    Public ReadOnly Property IsLoaded As Boolean
        Get
            Return _isLoaded
        End Get
    End Property

    Private Sub Means2SmForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        _isLoaded = True
    End Sub

    Private Sub Means2SmForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        _isLoaded = False
    End Sub
End Class
