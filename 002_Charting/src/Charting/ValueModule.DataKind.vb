Namespace Charting
Partial Module ValueModule

    ''' <summary>
    ''' The kind of a column's data (numeric, text, date) and the data layouts that the plots and
    ''' charts read from it.
    ''' </summary>
    Enum DataKind
        dt_NotDefined = 0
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
