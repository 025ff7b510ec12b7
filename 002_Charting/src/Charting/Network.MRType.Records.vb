Namespace Charting
Partial Module Network

    Partial Public Structure MRType
        Public BT As BootType
        Public PD() As StatisticalRecords.PoisSSDetType

        Private Sub CloneRecords(ByRef copy As MRType)
            copy.BT = CType(BT.Clone(), BootType)
            If PD IsNot Nothing Then copy.PD = DirectCast(PD.Clone(), StatisticalRecords.PoisSSDetType())
        End Sub
    End Structure

End Module
End Namespace
