Namespace Charting
Partial Module ReportPrinter

    ''' <summary>The view the report pages are laid out for.</summary>
    Public Enum ViewKind
        Normal = 0
        Draft = 1
        PageLayout = 2
    End Enum

    Public Enum Orientation2
        Portrait = 0
        Landscape = 1
    End Enum

    ''' <summary>Empties a ruler: no tab stops.</summary>
    Public Sub ClearRuler(ByRef ruler As PlotData.RulerType)
        ruler.NumItems = 0
        ruler.TB = New Integer(20) {}
        ruler.Style = New Integer(20) {}
    End Sub

End Module
End Namespace
