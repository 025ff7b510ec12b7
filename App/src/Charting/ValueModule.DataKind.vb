Namespace Charting
Partial Module ValueModule

    ''' <summary>
    ''' The kind of a column's data (numeric, text, date) and the data layouts that the plots and
    ''' charts read from it.
    ''' </summary>
    Enum DataKind
        ' The first three are numbered as the variable sheet's type cell holds them (Ascending2 0,
        ' Text2 1, Date2 2); dt_NotDefined is a number no type cell holds.
        dt_NotDefined = -1
        Ascending2
        Text2
        Date2
        Attribute
        AverageStdDev
        BarChart
        CountData
        CusumData
        DataBounded
        DataCentered
        DataDualFilled
        DataDualGroup
        DataFilled
        DataPercentLines
        DataPercentRefLine
        DataPercentSymbols
        DataReference
        DataSingleGroup
        IndividualData
        IndividualsVert
        IndividualsVertMulti
        IndividualsWithLabels
        NumberPlain
        NumberRef
        OneSided
        PercentBand
        PercentPlain
        RawData
        Standard
        StdDev
        SubgroupData
    End Enum

End Module
End Namespace
