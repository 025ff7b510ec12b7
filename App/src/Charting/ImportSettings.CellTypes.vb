Namespace Charting
Partial Module ImportSettings

    ''' <summary>The cell type of a date column: shows dates in the column's format and reads typed dates.</summary>
    Public Class CheckCellType
        Inherits FarPoint.Win.Spread.CellType.BaseCellType
        Public DateFormat As String
        Public Column As Integer

        Public Sub New(ByVal DateFormat As String, ByVal Column As Integer)
            Me.DateFormat = DateFormat
            Me.Column = Column
        End Sub

        Public Overrides Function Format(ByVal value As Object) As String
            If TypeOf value Is Date AndAlso Len(DateFormat) > 0 Then Return CDate(value).ToString(DateFormat)
            Return MyBase.Format(value)
        End Function

        Public Overrides Function Parse(ByVal text As String) As Object
            Dim d As Date
            If Date.TryParse(text, d) Then Return d
            Return MyBase.Parse(text)
        End Function
    End Class

    ''' <summary>The editor of date cells; FormatString is the format that the editor shows a date in.</summary>
    Public Class FormatSettings
        Inherits FarPoint.Win.Spread.CellType.GeneralEditor
        Public FormatString As String
    End Class

    ''' <summary>The cell type of a text column: values stay text.</summary>
    Public Class ImportState
        Inherits FarPoint.Win.Spread.CellType.TextCellType
        Public Column As Integer

        Public Sub New(ByVal Column As Integer)
            Me.Column = Column
        End Sub
    End Class

    ''' <summary>The editor of text cells.</summary>
    Public Class ExportSettings
        Inherits FarPoint.Win.Spread.CellType.GeneralEditor
    End Class

    ''' <summary>The default cell type of the data sheets: general values, numbers read as numbers.</summary>
    Public Class ValidationRules
        Inherits FarPoint.Win.Spread.CellType.BaseCellType
    End Class

    ''' <summary>The text cell of a variable's notes, spanning the variable information sheet.</summary>
    Public Class FlagCellType
        Inherits FarPoint.Win.Spread.CellType.TextCellType

        Public Sub New(ByVal Multiline As Boolean)
            Me.Multiline = Multiline
        End Sub
    End Class

End Module
End Namespace
