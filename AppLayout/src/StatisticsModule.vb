' Declares value types that hold statistical figures, series data, sampler and iteration settings,
' and a record of fitted-model parameters. ConLimType is reused inside ReportRecord and
' ModelParameters for lower and upper bounds. HypoType and ConLimType are serializable and
' cloneable. The other structures hold arrays, and assigning a structure copies only the array
' references, so copies share their array contents.
Option Strict Off

Module StatisticsModule

	<Serializable()> Public Structure HypoType
		Implements ICloneable
		
		''' <summary>
		''' Builds a new instance field by field and returns it boxed as Object, so callers cast it
		''' back; every field is a Double, an Integer or an immutable String, so the copy shares
		''' nothing mutable with the original.
		''' </summary>
		Function Clone() As Object Implements ICloneable.Clone
			' New shallow copy
			Dim copy As HypoType
			copy.Alpha = Alpha
			copy.Decision = Decision
			copy.HypoValue = HypoValue
			copy.Prob = Prob
			copy.Prob1 = Prob1
			copy.Prob2 = Prob2
			copy.SE = SE
			copy.Ts = Ts
			copy.TS1 = TS1
			copy.TS2 = TS2
			copy.WFlag = WFlag
			copy.Value = Value
			Clone = copy
		End Function
		
		Public Alpha As Double
		Public Decision As String
		Public HypoValue As Double
		Public Prob As Double
		Public Prob1 As Double
		Public Prob2 As Double
		Public SE As Double
		Public Ts As Double
		Public TS1 As Double
		Public TS2 As Double
		Public WFlag As Integer
		Public Value As Double
	End Structure
	
	<Serializable()> Public Structure ConLimType
		Implements ICloneable
		''' <summary>
		''' Copies all four fields into a fresh value; as with HypoType.Clone, the result is boxed
		''' and independent because every field is a Double.
		''' </summary>
		Function Clone() As Object Implements ICloneable.Clone
			' New shallow copy
			Dim copy As ConLimType
			copy.Lower = Lower
			copy.Value = Value
			copy.Upper = Upper
			copy.SE = SE
			Clone = copy
		End Function
		Public Lower As Double
		Public Value As Double
		Public Upper As Double
		Public SE As Double
	End Structure
	
	Public Structure SeriesGroup
		''' <summary>
		''' Trend, LowerBand and UpperBand are arrays left as Nothing until a caller ReDims them,
		''' while Baseline is a single embedded series.
		''' </summary>
		Dim Trend() As DataSeries
		Dim Baseline As DataSeries
		Dim LowerBand() As DataSeries
		Dim UpperBand() As DataSeries
	End Structure
	
	Public Structure DataSeries
		''' <summary>
		''' Mean, Variance, StdDev, Median and Total are stored fields, not computed ones, so they
		''' go stale if Values changes unless the caller recalculates them.
		''' </summary>
		Dim Values() As Double
		Dim Mean As Double
		Dim Variance As Double
		Dim StdDev As Double
		Dim Median As Double
		Dim Weights() As Double
		Dim Total As Double
		Dim Residuals() As Double
	End Structure
	
	Public Structure SeriesTriple
		Dim Observed As DataSeries
		Dim Predicted As DataSeries
		Dim Residual As DataSeries
	End Structure
	
	Public Structure SeriesSet
		Dim First As DataSeries
		Dim Second As DataSeries
		Dim Third As DataSeries
	End Structure
	
	Public Structure SeriesCollection
		Dim Primary As DataSeries
		Dim Secondary As DataSeries
		Dim Tertiary As DataSeries
		Dim Quaternary As DataSeries
		Dim Auxiliary As DataSeries
		Dim Baseline As DataSeries
		Dim Reference As DataSeries
		Dim LowerSeries() As DataSeries
		Dim UpperSeries() As DataSeries
	End Structure
	
	Public Structure SampleSettings
		Dim Iterations As Integer
		Dim BurnIn As Integer
		Dim Tolerance As Double
		Dim Seed As Integer
		Dim Thinning As Integer
		Dim Chains As Integer
		Dim StepSize As Double
		Dim Confidence As Double
		Dim Threshold As Double
		Dim Scale As Double
		Dim Offset As Double
		Dim Damping As Double
		Dim Momentum As Double
	End Structure
	
	Public Structure IndexedValues
		Dim Indexes() As Integer
		Dim Precision As Double
		Dim Checkpoint As Integer
		Dim Stride As Integer
		Dim Delay As Double
	End Structure
	
	Public Structure IterationSettings
		Dim [Step] As Integer
		Dim MaxRetries As Integer
		Dim Attempts As Integer
		Dim Epsilon As Double
		Dim Restarts As Integer
		Dim Checkpoint As Integer
		Dim Delay As Double
	End Structure
	
	Public Structure ReportRecord
		Dim Score As Double
		''' <summary>
		''' Holds a ConLimType by value, so assigning a ReportRecord copies the interval too, with
		''' no Clone needed.
		''' </summary>
		Dim Interval As ConLimType
		Dim Title As String
		Dim Summary As String
		Dim Notes As String
		Dim Low As Double
		Dim High As Double
		Dim Weight As Double
		Dim Ratio As Double
		Dim Margin As Double
		Dim Cost As Double
		Dim Benefit As Double
	End Structure
	
	Public Structure ModelParameters
		Dim Indices() As Integer
		Dim Coefficients() As Double
		Dim StandardErrors() As Double
		Dim Predictors() As Double
		Dim Intercepts() As Double
		Dim Estimates() As Double
		Dim ColumnCount As Integer
		Dim Gradients() As Double
		Dim LogLikelihood As Double
		Dim RowCount As Integer
		''' <summary>
		''' Limits and ConfidenceBounds are separate ConLimType arrays; nothing here ties their
		''' lengths to ParamCount, RowCount or ColumnCount, so their sizes are set wherever they are
		''' allocated.
		''' </summary>
		Dim Limits() As ConLimType
		Dim Order As Integer
		Dim Fitted() As Double
		Dim Sigma As Double
		Dim Deviance As Double
		Dim ParamCount As Integer
		Dim Ranks() As Integer
		Dim ConfidenceBounds() As ConLimType
		Dim Dimension As Integer
		Dim Aic As Double
		Dim Scores() As Double
		Dim Residuals() As Double
		Dim Fits() As Double
		Dim Flags As Integer
		Dim Groups() As Integer
		Dim Version As Integer
	End Structure
End Module
