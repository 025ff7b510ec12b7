''' <summary>
''' The table steps of CalendarState.Initialize. The program's tables that the files hold are
''' set where they are used (the label sets and value series in Initialize, the normality tests
''' after these steps, the catalogue in CatalogBuilder); no other table data is in the files, so
''' these steps change nothing.
''' </summary>
Public Module TableLoader

    Public Sub LoadTables()
    End Sub

    Public Sub LoadTestTables()
    End Sub

End Module
