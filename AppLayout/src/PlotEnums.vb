''' <summary>Options of the power plots.</summary>
Module PlotEnums

    ''' <summary>Subtype of a 3-D scatter plot button, written into its control string as a number.</summary>
    Public Enum PlotSubTypes
        Standard = 0
        Alternate = 1
        Grouped = 2
    End Enum

    ''' <summary>When a plot is shown; the files name no value yet.</summary>
    Public Enum ShowWhenMode
        NotSet = 0
    End Enum

    ''' <summary>How power is shown on a plot; the files name no value yet.</summary>
    Public Enum PowerDisplayKind
        NotSet = 0
    End Enum

End Module
