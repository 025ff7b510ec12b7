Namespace Charting
Partial Module Network

    Partial Public Structure MRType
        Public BT As BootType

        Private Sub CloneRecords(ByRef copy As MRType)
            copy.BT = CType(BT.Clone(), BootType)
        End Sub
    End Structure

End Module
End Namespace
