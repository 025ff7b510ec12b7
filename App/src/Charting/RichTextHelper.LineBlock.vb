Namespace Charting
Partial Module RichTextHelper

    ''' <summary>One line of a wrapped text: its text, and the font, colour and place it is drawn at.</summary>
    Structure TextLine
        Public Text As String
        Public Font As System.Drawing.Font
        Public Color As System.Drawing.Color
        Public X As Single
        Public Y As Single
    End Structure

    ''' <summary>
    ''' A text and its lines after MTextWrap, 1-based (Lines(1) to Lines(Count)); Width and Height
    ''' are the size of the laid-out lines.
    ''' </summary>
    Structure LineBlock
        Public Text As String
        Public Count As Integer
        Public Lines() As TextLine
        Public Width As Single
        Public Height As Single
    End Structure

    ''' <summary>The longest line, in characters, that MTextWrap makes from words.</summary>
    Public Const MTextLineLength As Integer = 60

    ''' <summary>A control that holds other controls (a panel, group box or tab page with children).</summary>
    Public Function IsContainerControl(ByVal control As System.Windows.Forms.Control) As Boolean
        Return control.HasChildren
    End Function

    ''' <summary>
    ''' Splits block.Text into block.Lines at its line breaks; with wrapWords each of those lines is
    ''' also broken between words so that no line is longer than MTextLineLength (a longer word
    ''' keeps a line of its own). Lines get the default font and the tooltip text colour.
    ''' </summary>
    Public Sub MTextWrap(ByRef block As LineBlock, ByVal wrapWords As Boolean)
        Dim paragraphs() As String = If(block.Text, "").Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf)
        Dim result As New List(Of String)
        For Each paragraph As String In paragraphs
            If Not wrapWords Then
                result.Add(paragraph)
                Continue For
            End If
            Dim words() As String = Nothing
            Dim line As String = ""
            For w As Integer = 1 To LineParser.SplitWords(paragraph, words)
                If line.Length > 0 AndAlso line.Length + 1 + words(w).Length > MTextLineLength Then
                    result.Add(line)
                    line = words(w)
                ElseIf line.Length > 0 Then
                    line = line & " " & words(w)
                Else
                    line = words(w)
                End If
            Next
            result.Add(line)
        Next
        block.Count = result.Count
        ReDim block.Lines(block.Count)
        For i As Integer = 1 To block.Count
            block.Lines(i).Text = result(i - 1)
            block.Lines(i).Font = System.Drawing.SystemFonts.DefaultFont
            block.Lines(i).Color = System.Drawing.SystemColors.InfoText
        Next
    End Sub

End Module
End Namespace
