Namespace Charting

''' <summary>The background pictures of the window's panels, resized for the screen's DPI.</summary>
Module PanelImageScaler

    ''' <summary>
    ''' The panel's background picture resized by the screen's DPI factor: direction 1 stretches
    ''' only its width, 2 only its height (a strip that is tiled along the panel), any other value
    ''' both. Nothing when the panel has no picture.
    ''' </summary>
    Public Function ResizeForDPI(ByVal panel As System.Windows.Forms.Control, ByVal direction As Integer) As Object
        Dim img As System.Drawing.Image = panel.BackgroundImage
        If img Is Nothing Then Return Nothing
        Dim w As Integer = img.Width
        Dim h As Integer = img.Height
        If direction <> 2 Then w = Math.Max(1, DpiScaler.ScaleByDpi(img.Width))
        If direction <> 1 Then h = Math.Max(1, DpiScaler.ScaleHeight(img.Height))
        If w = img.Width AndAlso h = img.Height Then Return img
        Dim bmp As New System.Drawing.Bitmap(w, h)
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
            g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(img, 0, 0, w, h)
        End Using
        Return bmp
    End Function

End Module
End Namespace
