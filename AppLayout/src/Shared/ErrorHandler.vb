''' <summary>The split helpers NormalizeSelection uses; they are ColumnParser's.</summary>
Public Module ErrorHandler

    Public Function SplitList(ByVal text As String, ByRef values() As String) As Integer
        Return ColumnParser.SplitValues(text, values)
    End Function

    Public Function SplitText(ByVal text As String, ByVal separator As String, ByRef fields() As String) As Integer
        Return ColumnParser.SplitFields(text, separator, fields)
    End Function

    Public Function SplitValues(ByVal text As String, ByRef values() As String) As Integer
        Return ColumnParser.SplitValues(text, values)
    End Function

End Module
