Namespace Charting
Partial Module ValueModule

    ''' <summary>The kinds of data file the program reads and writes.</summary>
    Enum _FileList
        Untitled = 0
        Standard
        ASCII_CSV
        ASCII_Delimited
        ASCII_Fixed
        Access
        Compressed
        Epi_Info
        Excel_XLS
        Excel_XLSX
        Gauss
        Html
        JMP
        LimDep
        Lotus123
        Matlab
        Minitab
        Paradox
        Quattro
        R
        RENLEVO_8
        SAS
        SAS_7to9
        SAS_Transport
        SPLUS
        SPSS
        SPSS_Portable
        Stata
        Statistica
        Symphony
        Systat
        Value_Label
        dBase
    End Enum

End Module
End Namespace
