' Two helpers work on shared state: one sets State to 1 on each RecordTable slot from 1 to
' SlotCount, and the other runs a string through a fixed chain of StringTable substitutions.
Imports System.Math
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic

Partial Module CatalogBuilder

    Public Sub ResetSlots()
        Dim i As Integer
        ' The loop starts at 1, so RecordTable(0) is never reset, and a SlotCount below 1 skips
        ' the loop entirely.
        For i = 1 To SharedState.SlotCount
            SharedState.RecordTable(i).State = 1
        Next
    End Sub

    Friend Function SanitizeText(ByVal text As String) As String
        Dim result As String
        ' Each Replace works on the result of the step before it, so reordering these steps can
        ' change the output.
        result = Replace(text, StringTable.Lookup(1755), StringTable.Lookup(220665))
        result = Replace(result, StringTable.Lookup(551921), StringTable.Lookup(220665))
        result = Replace(result, StringTable.Lookup(230138), StringTable.Lookup(220665))
        ' Steps that replace with "" delete every match instead of substituting text.
        result = Replace(result, StringTable.Lookup(33580), "")
        result = Replace(result, StringTable.Lookup(62875), StringTable.Lookup(220665))
        result = Replace(result, StringTable.Lookup(62606), "")
        result = Replace(result, StringTable.Lookup(78786), StringTable.Lookup(34625))
        Return Replace(result, StringTable.Lookup(34857), StringTable.Lookup(230620))
    End Function

End Module
