Option Strict Off
Option Explicit On

' The home window of the power and sample-size part (its procedure catalogue, which
' FavoritesModule keeps in step with the favourites) is the main window of the other program; no
' file of this program holds it. PassWindow is a plain stand-in: a window that is never shown and
' whose caption names no list, so the favourites refresh finds nothing to refill in it; ActivePass,
' the part running in this program, stays Nothing.
Namespace Charting

    Public NotInheritable Class PassWindowNotInFiles
        Inherits System.Windows.Forms.Form

        Public ReadOnly CaptionLabel As New System.Windows.Forms.Label

        ''' <summary>The window is up.</summary>
        Public ReadOnly Property IsActive As Boolean
            Get
                Return Visible
            End Get
        End Property

        ''' <summary>Would list the procedures of an outline node; the stand-in has no list.</summary>
        Public Sub FillListBoxfromNode(ByVal node As BRAVATRO.Enums._OutLineTop)
        End Sub
    End Class

    Partial Module AppContext
        Partial Public Class GrdSheetHost
            Private _passWindow As PassWindowNotInFiles

            ''' <summary>The power and sample-size part when it runs in this program: never here.</summary>
            Public ReadOnly Property ActivePass As Object
                Get
                    Return Nothing
                End Get
            End Property

            ''' <summary>Its home window; a new one when none is open.</summary>
            Public ReadOnly Property PassWindow As PassWindowNotInFiles
                Get
                    If _passWindow Is Nothing OrElse _passWindow.IsDisposed Then _passWindow = New PassWindowNotInFiles
                    Return _passWindow
                End Get
            End Property
        End Class
    End Module
End Namespace
