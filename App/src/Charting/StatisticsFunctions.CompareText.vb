Namespace Charting
Partial Module StatisticsFunctions

    ''' <summary>
    ''' Orders two ids for the merge of sorted id lists, by their characters (no case folding):
    ''' 1 when first sorts before second, 2 when they are equal, 3 when first sorts after.
    ''' </summary>
    Public Function CompareText(ByVal first As String, ByVal second As String) As Integer
        Return Math.Sign(String.CompareOrdinal(first, second)) + 2
    End Function

    ''' <summary>
    ''' Compares a prefix with the start of an id, in the order of CompareText: 2 when the id
    ''' begins with the prefix, 1 when the prefix sorts before the id's start (no later id in
    ''' sorted order can match), 3 when it sorts after.
    ''' </summary>
    Public Function ComparePrefix(ByVal prefix As String, ByVal id As String) As Integer
        Dim head As String = If(id Is Nothing, "", id)
        If head.Length > prefix.Length Then head = head.Substring(0, prefix.Length)
        Return CompareText(prefix, head)
    End Function

End Module
End Namespace
