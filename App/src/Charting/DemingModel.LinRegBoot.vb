Namespace Charting
Partial Module DemingModel

    ''' <summary>
    ''' The bootstrap results of a LinRegType. Apart from the rest of LinRegType because
    ''' Network.BootType rests on StatisticalRecords.vb, which is not in the build yet.
    ''' </summary>
    Partial Public Structure LinRegType
        Public BT As Network.BootType
    End Structure

End Module
End Namespace
