' Defines the settings and working arrays of a cross-tabulation run as one serializable structure,
' CrossTab22Type. Its CreateArrays prepares a fresh run, and its Clone gives a copy with its own
' arrays. Because the type is a structure, plain assignment copies the fields but leaves both
' copies sharing every array, so Clone is how to get an independent copy. CreateArrays comes
' before the caller fills Bp(1) and DFmt(1).
Namespace Charting
Module CrossTabModule
  <Serializable()> _
  Public Structure CrossTab22Type
    Implements ICloneable

    Public Bp() As PlotData.BreakParmType
    Public [Break]() As StatisticalTypes.FactorType
    Public BreakFlag As Integer
    Public BreakStr As String
    Public BreakCounts() As Double
    Public BreakLabels(,) As Object
    Public BreakMissing As Integer
    Public BreakRows() As Integer
    Public BreakValues(,) As Object
    Public ByCvars() As StatisticalTypes.FactorType
    Public ByRvars() As StatisticalTypes.FactorType
    Public ColumnHeading As String
    Public ColVar As Integer
    Public ColVarString As String
    Public Ctable(,) As Object
    Public DFmt() As String
    Public ErrorFlag As Integer
    Public FormError As String
    Public InputType As Integer
    Public Mat(,) As Object
    Public Missingcount As Double
    Public MissLab As String
    Public MT As MatrixPrinter.MatPrintType
    Public MyFormatType As Integer
    Public NumBreakVars As Integer
    Public NumColLevels As Integer
    Public NumRowLevels As Integer
    Public RowsPerCell As Integer
    Public RemoveMissing As Integer
    Public RowJustification As Integer

    Public RowVar As Integer
    Public RowVarString As String
    Public SectionAddShort As String
    Public SectionAddLong As String
    Public ShowTables As Integer
    Public SplitColumnHeadings As Integer
    Public ColumnJustifyType As Integer
    Public ColumnWidthType As MatrixPrinter.ColumnWidthMode
    Public CustomColumnWidthString As String
    Public TablesDisplayed As Integer
    Public TotalWithMissing As Integer

    ''' <summary>
    ''' Starts the settings of a run: the first break parameter and the first decimal format
    ''' exist (index 1; the caller fills them), no error is set.
    ''' </summary>
    Public Sub CreateArrays()
      ' ReDim without Preserve throws away any earlier break parameters and formats, so calling
      ' this in the middle of a run resets them. The arrays get indices 0 and 1, and index 0 is
      ' left unset.
      ReDim Bp(1)
      ReDim DFmt(1)
      ErrorFlag = 0
      FormError = ""
    End Sub

    ''' <summary>
    ''' Builds the copy field by field. Each array is copied with Array.Clone only when present, so
    ''' a Nothing array stays Nothing in the copy instead of raising an exception. Array.Clone goes
    ''' one level deep: the copy gets new arrays, but the Object cells in Ctable, Mat, BreakLabels
    ''' and BreakValues still point to the same objects as the source. Any reference fields inside
    ''' the Bp, Break, ByCvars or ByRvars elements also stay shared.
    ''' </summary>
    Function Clone() As Object Implements ICloneable.Clone
      Dim X As New CrossTab22Type
      If Bp IsNot Nothing Then X.Bp = CType(Bp.Clone, PlotData.BreakParmType())
      If [Break] IsNot Nothing Then X.Break = CType([Break].Clone, StatisticalTypes.FactorType())
      X.BreakFlag = BreakFlag
      X.BreakStr = BreakStr
      If BreakCounts IsNot Nothing Then X.BreakCounts = CType(BreakCounts.Clone, Double())
      If BreakLabels IsNot Nothing Then X.BreakLabels = CType(BreakLabels.Clone, Object(,))
      X.BreakMissing = BreakMissing
      If BreakRows IsNot Nothing Then X.BreakRows = CType(BreakRows.Clone, Integer())
      If BreakValues IsNot Nothing Then X.BreakValues = CType(BreakValues.Clone, Object(,))
      If ByCvars IsNot Nothing Then X.ByCvars = CType(ByCvars.Clone, StatisticalTypes.FactorType())
      If ByRvars IsNot Nothing Then X.ByRvars = CType(ByRvars.Clone, StatisticalTypes.FactorType())
      X.ColumnHeading = ColumnHeading
      X.ColVar = ColVar
      X.ColVarString = ColVarString
      If Ctable IsNot Nothing Then X.Ctable = CType(Ctable.Clone, Object(,))
      If DFmt IsNot Nothing Then X.DFmt = CType(DFmt.Clone, String())
      If Mat IsNot Nothing Then X.Mat = CType(Mat.Clone, Object(,))
      X.ErrorFlag = ErrorFlag
      X.FormError = FormError
      X.InputType = InputType
      X.Missingcount = Missingcount
      X.MissLab = MissLab
      ' MT goes through its own Clone rather than plain assignment, and the result is cast back to
      ' MatPrintType.
      X.MT = CType(MT.Clone, MatrixPrinter.MatPrintType)
      X.MyFormatType = MyFormatType
      X.NumBreakVars = NumBreakVars
      X.NumColLevels = NumColLevels
      X.NumRowLevels = NumRowLevels
      X.RemoveMissing = RemoveMissing
      X.RowsPerCell = RowsPerCell
      X.RowJustification = RowJustification
      X.RowVar = RowVar
      X.RowVarString = RowVarString
      X.SectionAddShort = SectionAddShort
      X.SectionAddLong = SectionAddLong
      X.ShowTables = ShowTables
      X.SplitColumnHeadings = SplitColumnHeadings
      X.ColumnJustifyType = ColumnJustifyType
      X.ColumnWidthType = ColumnWidthType
      X.CustomColumnWidthString = CustomColumnWidthString
      X.TablesDisplayed = TablesDisplayed
      X.TotalWithMissing = TotalWithMissing
      ' The structure is boxed to Object to satisfy ICloneable, and callers cast it back with
      ' CType.
      Return CType(X, Object)
    End Function

  End Structure

  ''' <summary>The descriptive tables' settings of a run (DescTables11, DescTablesToDatabase keep one; nothing reads it yet).</summary>
  Public Class ConfigSettings
  End Class

End Module
End Namespace
