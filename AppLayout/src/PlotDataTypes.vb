''' <summary>Chart settings kept by the program (SharedState).</summary>
Module PlotDataTypes

    Public Structure FontType
        Public FontName As String
    End Structure

    ''' <summary>Kind of metafile output; the files name no value yet.</summary>
    Public Enum MetaType
        NotSet = 0
    End Enum

    Public Class ChartSettingsType
    End Class

    Public Class TextSymbolStructure
    End Class

    Public Class TextLineStructure
    End Class

End Module
