' Holds the per-time and per-group state of a multi-state transition calculation, together with
' print layout settings and a Wilcoxon test result, all as structures. PassMarkovType owns Time
' and SubTime arrays of PassMarkovIterType, and each of those owns a Group array of
' PassMarkovGrpType with its transition matrix, counts, hazard and occupancy probabilities. Each
' level's Clone calls the next level's Clone, so a copy of the top structure shares no array with
' the source. Option Strict On forbids implicit narrowing, which is why every Clone result, typed
' Object, is cast back with CType.
Option Strict On

Namespace Charting
Module PassMarkovModule

  <Serializable()> _
  Public Structure PassMarkovType
    Implements ICloneable

    Public Distribution() As Double
    Public NumGroups As Integer
    Public NumIntervals As Integer
    Public NumStates As Integer
    Public NumSubTimes As Integer
    Public NumTimes As Integer

    Public Time() As PassMarkovIterType
    Public SubTime() As PassMarkovIterType

    Public TimeValue_Renamed As Double
    Public Haz1 As Double
    Public Haz2 As Double
    Public Loss1 As Double
    Public Loss2 As Double
    Public DropIn As Double
    Public NonCompliance As Double

    Function Clone() As Object Implements ICloneable.Clone
      Dim X As New PassMarkovType
      If Distribution IsNot Nothing Then X.Distribution = CType(Distribution.Clone, Double())
      X.NumGroups = NumGroups
      X.NumIntervals = NumIntervals
      X.NumStates = NumStates
      X.NumSubTimes = NumSubTimes
      X.NumTimes = NumTimes
      ' Time is copied element by element rather than with Array.Clone, because Array.Clone would
      ' copy each PassMarkovIterType but leave its Group array shared with the source. The loop
      ' runs from 0 to GetUpperBound(0), so every slot is copied whether or not the caller uses
      ' index 0. An empty array has upper bound -1, so ReDim X.Time(-1) makes an empty array and
      ' the loop runs zero times.
      If Time IsNot Nothing Then
        Dim I As Integer
        Dim N As Integer
        N = Time.GetUpperBound(0)
        ReDim X.Time(N)
        For I = 0 To N
          X.Time(I) = CType(Time(I).Clone, PassMarkovIterType)
        Next I
      End If
      ' SubTime gets the same deep copy as Time, so the two arrays can differ in length and each
      ' keeps its own elements.
      If SubTime IsNot Nothing Then
        Dim I As Integer
        Dim N As Integer
        N = SubTime.GetUpperBound(0)
        ReDim X.SubTime(N)
        For I = 0 To N
          X.SubTime(I) = CType(SubTime(I).Clone, PassMarkovIterType)
        Next I
      End If
      X.TimeValue_Renamed = TimeValue_Renamed
      X.Haz1 = Haz1
      X.Haz2 = Haz2
      X.Loss1 = Loss1
      X.Loss2 = Loss2
      X.DropIn = DropIn
      X.NonCompliance = NonCompliance
      Return CType(X, Object)
    End Function
  End Structure

  <Serializable()> _
  Public Structure PassMarkovIterType
    Implements ICloneable

    Public Group() As PassMarkovGrpType
    Public Phi As Double
    Public Rho As Double
    Public Theta As Double
    Public Gamma As Double
    Public Neta As Double
    Public TimeMark As Integer
    Public Interval As Integer
    Public Seg As Integer

    Function Clone() As Object Implements ICloneable.Clone
      Dim X As New PassMarkovIterType
      ' Each group is cloned in turn so that its InitialTransitions, TransitionMatrix and OccProb
      ' arrays are new arrays in the copy. With N = 2 the copy gets Group(0) to Group(2), three
      ' independent clones.
      If Group IsNot Nothing Then
        Dim I As Integer
        Dim N As Integer
        N = Group.GetUpperBound(0)
        ReDim X.Group(N)
        For I = 0 To N
          X.Group(I) = CType(Group(I).Clone, PassMarkovGrpType)
        Next I
      End If
      X.Phi = Phi
      X.Rho = Rho
      X.Theta = Theta
      X.Gamma = Gamma
      X.Neta = Neta
      X.TimeMark = TimeMark
      X.Interval = Interval
      X.Seg = Seg
      Return CType(X, Object)
    End Function
  End Structure

  <Serializable()> _
  Public Structure PassMarkovGrpType
    Implements ICloneable

    Public InitialTransitions() As Double
    Public TransitionMatrix(,) As Double
    Public Deaths As Double
    Public Censors As Double
    Public Active As Double
    Public AtRisks As Double
    Public Hazard As Double
    Public Probability As Double
    Public OccProb() As Double

    Function Clone() As Object Implements ICloneable.Clone
      Dim X As New PassMarkovGrpType
      If InitialTransitions IsNot Nothing Then X.InitialTransitions = CType(InitialTransitions.Clone, Double())
      ' Array.Clone is enough here because the elements are Doubles, which are copied by value. A
      ' 3-by-3 matrix becomes a separate 3-by-3 matrix holding the same nine numbers.
      If TransitionMatrix IsNot Nothing Then X.TransitionMatrix = CType(TransitionMatrix.Clone, Double(,))
      X.Deaths = Deaths
      X.Censors = Censors
      X.Active = Active
      X.AtRisks = AtRisks
      X.Hazard = Hazard
      X.Probability = Probability
      If OccProb IsNot Nothing Then X.OccProb = CType(OccProb.Clone, Double())
      Return CType(X, Object)
    End Function
  End Structure

  Public Structure PrintSettings
    Public LeftMargin As Integer
    Public RightMargin As Integer
    Public TopMargin As Integer
    Public BottomMargin As Integer
    Public PageWidth As Integer
    Public TableCellWidth As Integer
    Public TableRowHeight As Integer
    Public TableBorderWidth As Integer
    Public TableSpacing As Integer
    Public HeaderFontSize As Integer
    Public FooterFontSize As Integer
    Public HeaderTopRow As Integer
    Public HeaderBottomRow As Integer
    Public TitleFontSize As Integer
    Public ColumnLabelRow As Integer
    Public ColumnValueRow As Integer
    Public RowLabelColumn As Integer
    Public RowValueColumn As Integer
    Public TotalColumn As Integer
    Public NoteFontSize As Integer
    Public CaptionFontSize As Integer
    Public FooterTopRow As Integer
    Public FooterBottomRow As Integer
    Public FootnoteRow As Integer
    Public BodyFontSize As Integer
    Public LabelFontSize As Integer
    Public ValueFormatRow As Integer
    Public CountRow As Integer
    Public PercentRow As Integer
    Public TotalRow As Integer
    Public MaxColumns As Integer
    Public MaxRows As Integer

    ''' <summary>
    ''' Replaces each layout value still at 0 with a fixed default and keeps every nonzero value,
    ''' including negatives. So 0 means unset and cannot be kept as a real setting: TableCellWidth 0
    ''' becomes 80, while 120 stays 120. Calling it again changes nothing, and the margins and
    ''' PageWidth are never touched.
    ''' </summary>
    Public Sub ApplyDefaults()
      If TableCellWidth = 0 Then TableCellWidth = 80
      If TableRowHeight = 0 Then TableRowHeight = 81
      If TableBorderWidth = 0 Then TableBorderWidth = 82
      If TableSpacing = 0 Then TableSpacing = 83
      If HeaderFontSize = 0 Then HeaderFontSize = 15
      If FooterFontSize = 0 Then FooterFontSize = 27
      If HeaderTopRow = 0 Then HeaderTopRow = 60
      If HeaderBottomRow = 0 Then HeaderBottomRow = 61
      If TitleFontSize = 0 Then TitleFontSize = 12
      If ColumnLabelRow = 0 Then ColumnLabelRow = 50
      If ColumnValueRow = 0 Then ColumnValueRow = 51
      If RowLabelColumn = 0 Then RowLabelColumn = 70
      If RowValueColumn = 0 Then RowValueColumn = 71
      If TotalColumn = 0 Then TotalColumn = 72
      If NoteFontSize = 0 Then NoteFontSize = 23
      If CaptionFontSize = 0 Then CaptionFontSize = 24
      If FooterTopRow = 0 Then FooterTopRow = 62
      If FooterBottomRow = 0 Then FooterBottomRow = 63
      If FootnoteRow = 0 Then FootnoteRow = 64
      If BodyFontSize = 0 Then BodyFontSize = 17
      If LabelFontSize = 0 Then LabelFontSize = 25
      If ValueFormatRow = 0 Then ValueFormatRow = 52
      If CountRow = 0 Then CountRow = 53
      If PercentRow = 0 Then PercentRow = 54
      If TotalRow = 0 Then TotalRow = 55
      If MaxRows = 0 Then MaxRows = 100
      If MaxColumns = 0 Then MaxColumns = 101
    End Sub
  End Structure

  <Serializable()> _
  Public Structure WilcoxonType
    Implements ICloneable

    ''' <summary>
    ''' The Hypo2Type fields go through their own Clone, while the Object fields are assigned
    ''' directly without any Clone call.
    ''' </summary>
    Friend Function Clone() As Object Implements ICloneable.Clone
      Dim X As WilcoxonType
      X.AltHypo = AltHypo
      X.Z = CType(Z.Clone, TestResultTypes.Hypo2Type)
      X.ZccStatistic = CType(ZccStatistic.Clone, TestResultTypes.Hypo2Type)
      X.HypoProb = HypoProb
      X.SumRanks = SumRanks
      X.NumTieSets = NumTieSets
      X.NumZeros = NumZeros
      X.Numlowers = Numlowers
      X.Numuppers = Numuppers
      X.MeanRanks = MeanRanks
      X.StddevRanks = StddevRanks
      X.Multiplicity = Multiplicity
      X.BinomProb = CType(BinomProb.Clone, TestResultTypes.Hypo2Type)
      X.ZProb = CType(ZProb.Clone, TestResultTypes.Hypo2Type)
      X.ZccProb = CType(ZccProb.Clone, TestResultTypes.Hypo2Type)
      X.ExactProb = CType(ExactProb.Clone, TestResultTypes.Hypo2Type)
      ' Assigning to the function name sets the return value, and the structure X is boxed into
      ' the returned Object.
      Clone = X
    End Function
    Public AltHypo As Integer
    Public Z As TestResultTypes.Hypo2Type
    Public ZccStatistic As TestResultTypes.Hypo2Type
    Public HypoProb As Object
    Public SumRanks As Object
    Public NumTieSets As Object
    Public NumZeros As Object
    Public Numlowers As Object
    Public Numuppers As Object
    Public MeanRanks As Object
    Public StddevRanks As Object
    Public Multiplicity As Object
    Public BinomProb As TestResultTypes.Hypo2Type
    Public ZProb As TestResultTypes.Hypo2Type
    Public ZccProb As TestResultTypes.Hypo2Type
    Public ExactProb As TestResultTypes.Hypo2Type
  End Structure

End Module
End Namespace
