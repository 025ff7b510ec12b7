Namespace Charting
Partial Module ValueModule
    ''' <summary>
    ''' The mark that parts a list: value/label pairs, the two limits of a range, the arguments of
    ''' a formula function (and the operator stack's separator entries).
    ''' </summary>
    Public ReadOnly DefaultCode As String = ChrW(&HE033)

    ''' <summary>The separator of the saved settings: the one ReportSettings.Separator holds.</summary>
    Public ReadOnly Property Separator As String
        Get
            Return ReportSettings.Separator
        End Get
    End Property
End Module
End Namespace
