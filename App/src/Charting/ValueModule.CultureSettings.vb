Namespace Charting
Partial Module ValueModule

    ''' <summary>The number settings of the current culture (currency symbol and the like).</summary>
    Public ReadOnly Property CultureSettings As System.Globalization.NumberFormatInfo
        Get
            Return System.Globalization.CultureInfo.CurrentCulture.NumberFormat
        End Get
    End Property

End Module
End Namespace
