''' <summary>The number, date and list conventions of the culture the program runs in.</summary>
Public Module Markers

    Public NumberFormat As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
    Public DateFormat As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
    ''' <summary>Separates the items of a value list; never the decimal separator.</summary>
    Public ListSeparator As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator

End Module
