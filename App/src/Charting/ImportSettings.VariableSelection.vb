Namespace Charting
Partial Module ImportSettings

    Partial Structure VariableSelection
        ''' <summary>The transformed variable's column: VarCount, under the names the grid window uses.</summary>
        ReadOnly Property ColumnIndex As Integer
            Get
                Return VarCount
            End Get
        End Property

        ReadOnly Property TargetColumn As Integer
            Get
                Return VarCount
            End Get
        End Property

        ReadOnly Property ColumnNumber As Integer
            Get
                Return VarCount
            End Get
        End Property

        ReadOnly Property Tag As Integer
            Get
                Return VarCount
            End Get
        End Property

        ''' <summary>The kind of the transformation: its Format.</summary>
        ReadOnly Property TransformType As ValueFormat
            Get
                Return Format
            End Get
        End Property
    End Structure

End Module
End Namespace
