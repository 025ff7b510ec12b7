Module CatalogBuilder
    ''' <summary>The procedure catalogue that Build fills at startup.</summary>
    Public Catalog As ReportModule.ItemCollection

    ''' <summary>Fills Catalog. PopulateCatalog resizes its groups first, so a second call starts afresh.</summary>
    Public Sub Build()
        PopulateCatalog(Catalog, False)
    End Sub

    Function JoinIntegers(values() As Integer) As String
        Dim count As Integer
        Dim result As String = ""
        ' An empty array returns ""; a Nothing array throws here.
        count = values.Length
        For cnt As Integer = 0 To count - 1
            If cnt = 0 Then

                result = values(cnt).ToString

            Else

                ' Separators go only between values, so three values get two.
                result = result & ResourceStrings.Lookup(34324) & values(cnt).ToString

            End If
        Next
        Return result
    End Function
End Module
