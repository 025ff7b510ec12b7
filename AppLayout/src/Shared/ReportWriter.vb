''' <summary>
''' The note lines of a power or sample-size report: text is added line by line, paragraphs are
''' parted by a blank line. indent counts steps of four spaces. The page layout goes with every
''' call; the lines themselves do not depend on it.
''' </summary>
Public Module ReportWriter

    Private ReadOnly Lines As New System.Text.StringBuilder()

    Public Sub AddLine(ByVal text As String, ByVal indent As Integer, ByVal layout As Object)
        Lines.Append(New String(" "c, 4 * Math.Max(indent, 0))).AppendLine(text)
    End Sub

    Public Sub NewParagraph(ByVal layout As Object)
        If Lines.Length > 0 Then Lines.AppendLine()
    End Sub

    Public Sub WriteLine(ByVal text As String, ByVal indent As Integer, ByVal layout As Object)
        AddLine(text, indent, layout)
    End Sub

    Public Sub WriteBlankLine(ByVal layout As Object)
        NewParagraph(layout)
    End Sub

    ''' <summary>The lines written so far, as one text; the writer starts empty again.</summary>
    Public Function TakeText() As String
        TakeText = Lines.ToString()
        Lines.Clear()
    End Function

End Module
