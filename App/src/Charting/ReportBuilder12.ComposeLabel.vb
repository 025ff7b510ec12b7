Namespace Charting
Partial Friend NotInheritable Class ReportBuilder12

    ''' <summary>
    ''' Turns a term code (an entry of Labels) into its readable name in label, from the factor
    ''' names in names (TextArray07: factors 1.._size, then the marked extra terms). The code forms
    ''' are those ParseLineCode reads: the marker followed by the extra term's number, a factor
    ''' digit followed by the linear, square or cube code, or two factor digits each with an
    ''' optional suffix character.
    ''' </summary>
    Private Sub ComposeLabel(ByVal code As String, ByRef label As String, ByVal names() As String)

        Dim first As Integer = CInt(Val(Mid(code, 1, 1)))

        If Left$(code, 1) = StringTable2.GetText(413408) Then
            label = names(_size + CInt(Val(Right$(code, Len(code) - 1))))
        ElseIf Mid(code, 2, 3) = StringTable2.GetText(5766) Then
            label = names(first)
        ElseIf Mid(code, 2, 3) = StringTable2.GetText(5817) Then
            label = names(first) & StringTable2.GetText(1174836)
        ElseIf Mid(code, 2, 3) = StringTable2.GetText(5837) Then
            label = names(first) & StringTable2.GetText(1174841)
        Else
            Dim firstName As String = names(first)
            Dim secondName As String = names(CInt(Val(Mid(code, 3, 1))))
            If Mid(code, 2, 1) <> StringTable2.GetText(28068) Then firstName = firstName & StringTable2.GetText(180183) & Mid(code, 2, 1)
            If Mid(code, 4, 1) <> StringTable2.GetText(28068) Then secondName = secondName & StringTable2.GetText(180183) & Mid(code, 4, 1)
            label = firstName & StringTable2.GetText(181313) & secondName
        End If

    End Sub

End Class
End Namespace
