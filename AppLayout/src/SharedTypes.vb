''' <summary>
''' Declares the program's shared value types: settings, factor descriptions, plot and report
''' options, panel layouts, and calculation inputs and results, all as public Structures in one
''' module. The types nest inside one another. FactorType carries an MxM_InVarType, which carries a
''' CovItemType and a ClassItemType, and many option structures end with a PassChartType and a
''' PassPlotType. Because these are value types, assigning one copies its fields, but every array or
''' Object field in the copy still refers to the same instance. The Clone methods on several of the
''' types allocate new arrays one level deep, so a copy can be edited without touching its source.
''' Counts such as NumCovItems, NItem or Count sit beside their arrays, and nothing here keeps them
''' equal to the array lengths.
''' </summary>
Module SharedTypes
''' <summary>
''' Three value fields and no arrays, so a plain assignment already gives an independent copy.
''' CovItemType.Clone still calls Clone on each element of its array.
''' </summary>
<Serializable()> _
    Public Structure CovItem1Type
    Implements System.ICloneable

    ''' <summary>
    ''' Builds a fresh instance and copies the three fields into it. The result comes back boxed as
    ''' Object, so callers convert it with CType, as CovItemType.Clone does.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim CItem As New CovItem1Type
        With CItem
            .Type = Type
            .Value = Value
            .Percentile = Percentile
        End With
        Return CItem
    End Function
    Public Type As Integer
    Public Value As Double
    Public Percentile As Double
End Structure
''' <summary>
''' Pairs NumCovItems with an array of CovItem1Type entries. Clone copies the count as a plain
''' number and never compares it with the array's bounds, so code that fills CovItem must keep the
''' two in step itself.
''' </summary>
<Serializable()> _
    Public Structure CovItemType
    Implements System.ICloneable
    ''' <summary>
    ''' Produces a copy that shares nothing with the source. The new array is sized from the
    ''' source's upper bound, and each element is copied through its own Clone. Example: a source
    ''' whose CovItem has upper bound 2 gets ReDim .CovItem(2), which gives three slots, and the
    ''' loop copies indexes 0, 1 and 2.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Cov As New CovItemType
        With Cov
            .NumCovItems = NumCovItems
            ' An array that was never allocated stays Nothing in the copy. Without this test,
            ' GetUpperBound would throw a NullReferenceException on a default structure.
            If Not CovItem Is Nothing Then
                ' GetUpperBound(0) is the highest index, not the length. A zero-length array gives
                ' -1, so ReDim creates an empty array and the loop body never runs.
                Dim i As Integer = CovItem.GetUpperBound(0)
                ReDim .CovItem(i)
                For j As Integer = 0 To i
                    ' Clone returns Object, so CType unboxes it back to CovItem1Type before it is
                    ' stored in the new array.
                    .CovItem(j) = CType(CovItem(j).Clone, CovItem1Type)
                Next j
            End If
        End With
        Return Cov
    End Function
    Public NumCovItems As Integer
    Public CovItem() As CovItem1Type
End Structure
''' <summary>
''' Holds a base identifier and name, a Cat string array and two Double arrays. Each array has its
''' own count field (NumCat, NCust1, NCust2), which Clone copies without checking it against the
''' array.
''' </summary>
<Serializable()> _
    Public Structure ClassItemType
    Implements System.ICloneable

    'sets this value to the corresponding value in the  VariableItem structure
    Public BaseId As Integer
    Public Base As String
    Public Cat() As String
    'sets this value to the corresponding value in the  VariableItem structure
    Public C_Type As Integer
    Public Cust1() As Double
    Public Cust2() As Double
    Public NCust1 As Integer
    Public NCust2 As Integer
    Public NumCat As Integer
    ''' <summary>
    ''' Copies the scalar fields directly and gives the copy its own Cat, Cust1 and Cust2 arrays
    ''' through Array.Clone, so writing an element of the copy leaves the original unchanged. Arrays
    ''' that are Nothing stay Nothing.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Cls As New ClassItemType
        With Cls
            .BaseId = BaseId
            ' Base is a String, which cannot be changed in place, so sharing the reference between
            ' the original and the copy has the same effect as copying the text.
            .Base = Base
            ' Array.Clone copies the element references. For String elements that is enough, since
            ' no element can be modified through the other array.
            If Not Cat Is Nothing Then .Cat = CType(Cat.Clone, String())
            .C_Type = C_Type
            ' For a Double array, Array.Clone copies the numbers themselves. For example, a source
            ' {1.5, 2.0} yields a new two-element array holding 1.5 and 2.0 that can be
            ' overwritten independently.
            If Not Cust1 Is Nothing Then .Cust1 = CType(Cust1.Clone, Double())
            If Not Cust2 Is Nothing Then .Cust2 = CType(Cust2.Clone, Double())
            .NCust1 = NCust1
            .NCust2 = NCust2
            .NumCat = NumCat
        End With
        Return Cls
    End Function
End Structure
''' <summary>
''' Groups one CovItemType and one ClassItemType. Both have their own Clone methods, and Clone calls
''' each one so their nested arrays are duplicated too.
''' </summary>
<Serializable()> _
    Public Structure MxM_InVarType
    Implements System.ICloneable
    Public COV As CovItemType
    Public Class_Item As ClassItemType
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New MxM_InVarType
        With M
            ' COV.Clone also works on a default instance: its Nothing test leaves a
            ' never-allocated CovItem array as Nothing instead of failing.
            .COV = CType(COV.Clone, CovItemType)
            .Class_Item = CType(Class_Item.Clone, ClassItemType)
        End With
        Return M
    End Function
End Structure

''' <summary>
''' Describes one variable (factor): coefficient settings, category levels, contrasts, interval
''' settings, a value list, a nested MxM_InVarType and a Var of Charting.ValueModule.ValueType.
''' Counts such as NumLevels, NumContrasts, NumMixedContrasts, NumValues, NumIntervals and NumVLs
''' are plain integers, and nothing here ties them to the sizes of Levels, Contrast, MixedContrast
''' or Values.
''' </summary>
<Serializable()> _
    Public Structure FactorType
    Implements System.ICloneable

    Public CatVarIdUsed As Integer
    Public Contrast(,) As Double                      'contrast for Hypo tests between group differences
    'The next line sets this value to the default C_TypeDef
    Public C_Type As Integer                          'coefficient type:  binary/logical
    Public CTypeDef As Integer                      'Default Coeff Type
    Public DecimalPlaces As Integer                 '  used to round for a list box formatted display
    Public Fixed As Integer
    Public C() As Object
    Public CI() As Integer
    Public CIS() As Integer
    ''' <summary>
    ''' Because MxM is a structure, every FactorType contains one. In a default FactorType, MxM's
    ''' arrays are Nothing and its counts are 0.
    ''' </summary>
    Public MxM As MxM_InVarType
    Public HasMissing As Integer                    'True if there is missing data
    Public inputtype As Integer
    Public IntervalIndex As Integer                 ' The current interval
    Public IntervalMin As Double
    Public IntervalWidth As Double
    Public Levels() As Integer                       'Levels is used for Categorical Variables and Continuous Gp Sequential Designs
    Public MixedContrast(,) As Double                 'contrast for Hypo tests between a cont var and a cat var level
    Public NumValues As Integer                     'number of  values the variable(factor) can take
    Public Mean As Double
    Public MeanCnt As Double
    Public NumCs As Integer                         'number of coefficients that need to be set for a continuous var
    Public NumIntervals As Integer
    Public NumVLs As Integer                         'number of value levels - should only be 1,2,3 - only used for continuious group sequential design- maximum number of levels (3) is plus/minus 1 sd(s1) and the mean
    Public NumLevels As Integer                     'number of levels of a categorical variable
    Public NumMixedContrasts As Integer             'When Categorical and Continuous the number of contrasts would be NumC*(NumLevels-1)
    Public NumContrasts As Integer
    Public RefIndex As Integer                      'the ref index is the value level of the categorical variable that will be
    Public RefFlag As Integer
    Public RefDef As Integer                        'Default Reference the last level
    Public Ref As Object
    Public SubjectType As Integer                   'under contrast description
    Public UpperLimits As String                   'Stores the interval parameters set by the polychoric parameters dialog
    Public Var As Charting.ValueModule.ValueType
    Public VarName As String                       'The name of the variable, used as axis labels etc in reports.
    Public VarLabel As String                      'Describes the variable, may be the same as the VarName, used in the output as the axis label.
    Public Varin As Object
    Public Values() As Double                        'array of values associated with the factor used by the group sequential gui  interface
    ''' <summary>
    ''' Builds the copy field by field in declaration order. Scalars and Strings are assigned, each
    ''' array that is not Nothing gets its own Array.Clone, and MxM and Var go through their own
    ''' Clone methods. A field added to FactorType must also be added here; otherwise every clone
    ''' carries that field's default (0, Nothing or False).
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim F As New FactorType
        With F
            .CatVarIdUsed = CatVarIdUsed
            ' Array.Clone on a two-dimensional array keeps its shape and bounds. For example, a
            ' 3-by-2 Contrast yields a new 3-by-2 array with the same six numbers, so editing the
            ' clone's contrasts does not alter the source's.
            If Not Contrast Is Nothing Then .Contrast = CType(Contrast.Clone, Double(,))                      'contrast for Hypo tests between group differences
            'The next line sets this value to the default C_TypeDef
            .C_Type = C_Type                          'coefficient type:  binary/logical
            .CTypeDef = CTypeDef                      'Default Coeff Type
            .DecimalPlaces = DecimalPlaces                 '  used to round for a list box formatted display
            .Fixed = Fixed
            ' Array.Clone creates a new Object array but does not duplicate the objects in it. Any
            ' element of reference type is therefore shared by the factor and its clone.
            If Not C Is Nothing Then .C = CType(C.Clone, Object())
            If Not CI Is Nothing Then .CI = CType(CI.Clone, Integer())
            If Not CIS Is Nothing Then .CIS = CType(CIS.Clone, Integer())
            ' Calls MxM_InVarType.Clone, which in turn clones COV and Class_Item. The copy's
            ' covariance items and category arrays therefore belong only to the copy.
            .MxM = CType(MxM.Clone, MxM_InVarType)
            .HasMissing = HasMissing                    'True if there is missing data
            .inputtype = inputtype
            .IntervalIndex = IntervalIndex                 ' The current interval
            .IntervalMin = IntervalMin
            .IntervalWidth = IntervalWidth
            If Not Levels Is Nothing Then .Levels = CType(Levels.Clone, Integer())                       'Levels is used for Categorical Variables and Continuous Gp Sequential Designs
            If Not MixedContrast Is Nothing Then .MixedContrast = CType(MixedContrast.Clone, Double(,))                 'contrast for Hypo tests between a cont var and a cat var level
            .NumValues = NumValues                     'number of  values the variable(factor) can take
            .Mean = Mean
            .MeanCnt = MeanCnt
            .NumCs = NumCs                         'number of coefficients that need to be set for a continuous var
            .NumIntervals = NumIntervals
            .NumVLs = NumVLs                         'number of value levels - should only be 1,2,3 - only used for continuious group sequential design- maximum number of levels (3) is plus/minus 1 sd(s1) and the mean
            .NumLevels = NumLevels                     'number of levels of a categorical variable
            .NumMixedContrasts = NumMixedContrasts             'When Categorical and Continuous the number of contrasts would be NumC*(NumLevels-1)
            .NumContrasts = NumContrasts
            .RefIndex = RefIndex                      'the ref index is the value level of the categorical variable that will be
            .RefFlag = RefFlag
            .RefDef = RefDef                        'Default Reference the last level
            ' Ref and Varin are Object fields assigned as they are rather than cloned. When they
            ' hold an instance of a reference type, the original and the clone point to the same
            ' object, and a change made through one is seen through the other.
            .Ref = Ref
            .SubjectType = SubjectType                   'under contrast description
            .UpperLimits = UpperLimits                  'Stores the interval parameters set by the polychoric parameters dialog
            ' Var is copied through its own Clone. What that copies is defined by
            ' Charting.ValueModule.ValueType, not here.
            .Var = CType(Var.Clone, Charting.ValueModule.ValueType)
            .VarName = VarName                     'The name of the variable, used as axis labels etc in reports.
            .VarLabel = VarLabel                   'Describes the variable, may be the same as the VarName, used in the output as the axis label.
            .Varin = Varin
            If Not Values Is Nothing Then .Values = CType(Values.Clone, Double())                        'array of values associated with the factor used by the group sequential gui  interface
        End With
        Return F
    End Function

End Structure
''' <summary>
''' Twenty-three Double fields plus the Index, Count and Status integers, all value types. Clone's
''' result is therefore identical to what a plain assignment produces.
''' </summary>
Public Structure NumericStateType
    Implements System.ICloneable
    Public Index As Integer
    Public Value01 As Double
    Public Value02 As Double
    Public Value03 As Double
    Public Value04 As Double
    Public Value05 As Double
    Public Value06 As Double
    Public Value07 As Double
    Public Value08 As Double
    Public Value09 As Double
    Public Count As Integer
    Public Value10 As Double
    Public Value11 As Double
    Public Value12 As Double
    Public Value13 As Double
    Public Value14 As Double
    Public Value15 As Double
    Public Value16 As Double
    Public Value17 As Double
    Public Value18 As Double
    Public Value19 As Double
    Public Value20 As Double
    Public Value21 As Double
    Public Value22 As Double
    Public Status As Integer
    Public Value23 As Double

    ''' <summary>
    ''' Copies every field one by one. A field added to the structure must be added here too, or the
    ''' clone will hold that field's default value.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New NumericStateType
        With M
            .Index = Index
            .Value01 = Value01
            .Value02 = Value02
            .Value03 = Value03
            .Value04 = Value04
            .Value05 = Value05
            .Value06 = Value06
            .Value07 = Value07
            .Value08 = Value08
            .Value09 = Value09
            .Count = Count
            .Value10 = Value10
            .Value11 = Value11
            .Value12 = Value12
            .Value13 = Value13
            .Value14 = Value14
            .Value15 = Value15
            .Value16 = Value16
            .Value17 = Value17
            .Value18 = Value18
            .Value19 = Value19
            .Value20 = Value20
            .Value21 = Value21
            .Value22 = Value22
            .Status = Status
            .Value23 = Value23
        End With
        Return M
    End Function
End Structure
''' <summary>
''' Holds NumItems and two arrays, TB and Style. Nothing here checks NumItems against the length of
''' either array.
''' </summary>
<Serializable()> Public Structure RulerType
    Implements System.ICloneable
    Public NumItems As Integer
    Public TB() As Single
    Public Style() As Integer

    ''' <summary>
    ''' Declared Friend, so code outside the assembly can reach it only through the ICloneable
    ''' interface. The copy receives its own TB and Style arrays when they exist; arrays that are
    ''' Nothing stay Nothing.
    ''' </summary>
    Friend Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New RulerType
        With M
            .NumItems = NumItems
            If Not TB Is Nothing Then .TB = CType(TB.Clone, Single())
            If Not Style Is Nothing Then .Style = CType(Style.Clone, Integer())
        End With
        Return M
    End Function
End Structure
''' <summary>
''' Holds graph counters, titles, an image file name, a metafile name and a GroupName array.
''' NumGroups is a separate integer that nothing here ties to the length of GroupName.
''' </summary>
<Serializable()> _
Public Structure CHType
    Public NumSets As Integer
    Public NumPoints As Integer
    Public ThisSet As Integer
    Public ThisPoint As Integer
    Public GraphData As Double
    Public ThickLines As Integer
    Public PatternData As Integer
    Public ImageFile As String
    Public RightTitle As String
    Public BottomTitle As String
    Public LeftTitle As String
    Public GraphTitle As String
    Public MetaFileName As String
    Public NumRows As Integer
    Public NumGroups As Integer
    Public GroupName() As String
    Public Sub SetLabel(ByVal I As Integer, ByVal A As String)

    End Sub
    Public Sub SetValue(ByVal I As Integer, ByVal A As Double)

    End Sub
    Public Sub SetTitle(ByVal X As Integer, ByVal I As String)

    End Sub
    ''' <summary>
    ''' Returns the integer as text via CStr; for example 42 gives "42" and -7 gives "-7". Inside
    ''' CHType, this member hides the Visual Basic runtime's FormatNumber function of the same name.
    ''' </summary>
    Public Function FormatNumber(ByVal I As Integer) As String
        ' Assigning to the function name sets the return value. The function ends immediately
        ' afterwards, so the effect is the same as a Return statement.
        FormatNumber = CStr(I)
    End Function
    Public Sub SetCaption(ByVal X As Integer, ByVal I As String)

    End Sub
End Structure
''' <summary>
''' A title, five pairs of text lines (a and b) and five Integer fields named Bold1 to Bold5. All of
''' them are Strings or Integers.
''' </summary>
<Serializable()> Public Structure PageTitleType
    Implements System.ICloneable
    Public Title As String
    Public Line1a As String
    Public Line1b As String
    Public Line2a As String
    Public Line2b As String
    Public Line3a As String
    Public Line3b As String
    Public Line4a As String
    Public Line4b As String
    Public Line5a As String
    Public Line5b As String
    Public Bold1 As Integer
    Public Bold2 As Integer
    Public Bold3 As Integer
    Public Bold4 As Integer
    Public Bold5 As Integer

    ''' <summary>
    ''' Every field is a String or an Integer, so this field-by-field copy matches a plain
    ''' assignment. Being Friend, it is reached from outside the assembly only through ICloneable.
    ''' </summary>
    Friend Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New PageTitleType
        With M
            .Title = Title
            .Line1a = Line1a
            .Line1b = Line1b
            .Line2a = Line2a
            .Line2b = Line2b
            .Line3a = Line3a
            .Line3b = Line3b
            .Line4a = Line4a
            .Line4b = Line4b
            .Line5a = Line5a
            .Line5b = Line5b
            .Bold1 = Bold1
            .Bold2 = Bold2
            .Bold3 = Bold3
            .Bold4 = Bold4
            .Bold5 = Bold5
        End With
        Return M
    End Function
End Structure
''' <summary>
''' Plot settings: integer options, axis and legend parameter indexes, enum-typed modes, and the
''' arrays stored by LoadSettings. It defines no Clone, so assigning a PassPlotType, or any
''' structure that contains one, copies the scalars but leaves Num, iFmt, Indx, D, G, ParmIdStr,
''' LabelIdStr, TargetBetaPower and FileNames shared between the copies.
''' </summary>
<Serializable()> _
Public Structure PassPlotType
    Public ShowPlots As Integer
    Public DecimalPltProbs As Integer
    Public DecimalPltPower As Integer
    Public DecimalPltAlpha As Integer
    Public DecimalPltCorr As Integer
    Public DecimalPltParm As Integer
    Public DecimalPltRho As Integer
    Public DecimalPltSigma As Integer
    Public DecimalPltDelta As Integer
    Public DecimalPltLambda As Integer
    Public DecimalPltRatio As Integer
    Public DecimalPltCOV As Integer
    Public DecimalPltHR As Integer
    Public DecimalPltS1S2 As Integer
    Public DecimalPltSP As Integer
    Public DecimalPltMS As Integer
    Public DecimalPltTime As Integer
    Public DecimalPltK As Integer
    Public DecimalPltM As Integer
    Public DecimalPltEvent As Integer
    Public Interactive As Integer
    Public NP As Integer
    Public PowerId As Integer
    Public PowerDisplay As PlotEnums.PowerDisplayKind
    Public Show3VarPlots As Integer
    Public Show4VarPlots As Integer
    Public DisplayEvents As Integer
    Public DisplayTotalN As Integer
    ''' <summary>
    ''' PlotSubType is typed by PlotEnums.PlotSubTypes here, while PanelObjType.PlotSubType is a
    ''' plain Integer. Moving a value from the panel into this field needs CType when Option Strict
    ''' is on.
    ''' </summary>
    Public PlotSubType As PlotEnums.PlotSubTypes
    Public iYAxisParm As Integer
    Public iXAxisParm As Integer
    Public iZAxisParm As Integer
    Public iLegendParm As Integer
    Public ShowWhen As PlotEnums.ShowWhenMode
    Public ProcIDNum As PASS_15.Enums.ProcedureId
    Public IgnoreXAxis As Integer
    Public IgnoreZAxis As Integer
    Public jStartAxes As Integer
    Public UseR As PASS_15.Enums._UseRType
    Public UseTargetBetaPower As Boolean
    Public TitleType As Integer
    Public PlotDataInputType As PASS_15.Enums._PlotDataInputType
    Public SampleSizeType As PASS_15.Enums._SampleSizeType
    Public GroupSequentialSolveForAdjustIndex As Integer
    Public InVal1 As Double
    Public InVal2 As Double
    Public iN1 As Integer
    Public iN2_R_Perc As Integer
    Public N1_is_TotalN_if_Using_Percent As Boolean
    Public iN2_alt_if_Using_Percent As Integer
    Public TitleAddText As String
    Public TotalNTitle As String
    Public ShowPlots2 As Integer
    Public Show3VarPlots2 As Integer
    Public Show4VarPlots2 As Integer
    ''' <summary>
    ''' Filled by LoadSettings from a Double through CInt, so a fractional argument arrives here
    ''' rounded.
    ''' </summary>
    Public NumJs As Integer
    Public Num() As Integer
    Public iFmt() As Integer
    Public Indx(,) As Integer
    Public D(,) As Double
    Public G(,) As String
    Public ParmIdStr() As String
    Public LabelIdStr() As String
    Public TargetBetaPower() As Double
    Public Ct As PassChartTitlesType
    Public NumPlots As Integer
    Public FileNames() As String
    ''' <summary>
    ''' Stores the caller's values into this structure. The arrays are kept by reference, not
    ''' copied, so later writes by the caller to Num, D or the others show up here, and the reverse.
    ''' Because a Structure is a value type, calling this on a temporary copy, such as a value
    ''' returned by a property or a ByVal parameter, changes only that copy.
    ''' </summary>
    Public Sub LoadSettings(ByVal NumJs As Double, ByVal Num() As Integer,
    ByVal iFmt() As Integer, ByVal Indx(,) As Integer, ByVal D(,) As Double,
    ByVal G(,) As String, ByVal ParmIdStr() As String,
    ByVal LabelIdStr() As String, ByVal Ct As PassChartTitlesType,
    ByVal TargetBetaPower() As Double, ByVal UseTargetBetaPower As Boolean)
        ' CInt rounds halves to the nearest even integer, so 2.5 gives 2 and 3.5 gives 4. It
        ' throws OverflowException for values outside the Integer range.
        Me.NumJs = CInt(NumJs)
        Me.Num = Num
        Me.iFmt = iFmt
        Me.Indx = Indx
        Me.D = D
        Me.G = G
        Me.ParmIdStr = ParmIdStr
        Me.LabelIdStr = LabelIdStr
        Me.Ct = Ct
        Me.TargetBetaPower = TargetBetaPower
        Me.UseTargetBetaPower = UseTargetBetaPower
    End Sub
    ''' <summary>
    ''' Shorter overload for callers that have no G or LabelIdStr data. It creates placeholder
    ''' arrays and forwards everything to the eleven-argument LoadSettings.
    ''' </summary>
    Public Sub LoadSettings(ByVal NumJs As Double, ByVal Num() As Integer, ByVal iFmt() As Integer, ByVal Indx(,) As Integer, ByVal D(,) As Double, ByVal ParmIdStr() As String, ByVal Ct As PassChartTitlesType, ByVal TargetBetaPower() As Double, ByVal UseTargetBetaPower As Boolean)
        ' New String(0, 0) {} is a 1-by-1 array whose single element is Nothing, and LabelIdStr
        ' below gets one Nothing element. Code that later reads G or LabelIdStr after this
        ' overload therefore finds arrays of length 1, not Nothing.
        Dim G(,) As String = New String(0, 0) {}
        Dim LabelIdStr() As String = New String(0) {}
        ' The eleven arguments select the full overload rather than this one, so the call does not
        ' recurse.
        LoadSettings(NumJs, Num, iFmt, Indx, D, G, ParmIdStr, LabelIdStr, Ct, TargetBetaPower, UseTargetBetaPower)
    End Sub
End Structure

''' <summary>
''' An Index and an Enabled value. The type serves both as the Item entries of ChildIndexType and as
''' the Parent entries of PanelObjType.
''' </summary>
<Serializable()> Public Structure ChildDetailType
    Public Index As Short
    Public Enabled As Integer
End Structure

''' <summary>
''' NItem is stored apart from the Item array, so code that adds or removes an item must update
''' both. Nothing here resizes one to match the other.
''' </summary>
<Serializable()> Public Structure ChildIndexType
    Public Item() As ChildDetailType
    Public NItem As Integer
End Structure

<Serializable()> Public Structure DistTitleType
    Public Label As String
    Public Word1 As String
    Public Word2 As String
    Public N As Integer
End Structure

<Serializable()> Public Structure Hypo2Type
    Public Upper As Double
    Public Lower As Double
    Public Both As Double
End Structure

''' <summary>
''' Every field is a Double, N included, and there are no arrays or Objects, so an assignment gives
''' a fully independent copy.
''' </summary>
<Serializable()> Public Structure MeanType
    Public Alpha As Double
    Public LCL As Double
    Public LCLMedian As Double
    Public Mean As Double
    Public median As Double
    Public N As Double
    Public SE As Double
    Public StdDev As Double
    Public SumSquares As Double
    Public TAlpha As Double
    Public UCL As Double
    Public UCLMedian As Double
End Structure

''' <summary>
''' Holds Alpha, Power, MuT, N1, N2, L1, L2, Ratio and k as Doubles, next to enum-typed choices. The
''' integer code fields accept only the values their comments list, but nothing in the structure
''' rejects other numbers.
''' </summary>
<Serializable()> Public Structure NegBin2Structure
    Public Alpha As Double
    Public Power As Double

    Public MuT As Double
    Public N1 As Double
    Public N2 As Double
    Public UseR As PASS_15.Enums._UseRType

    Public L1 As Double
    Public L2 As Double
    Public Ratio As Double
    Public k As Double

    Public AltHypo As PASS_15.Enums._AltHypo2
    Public NullVarianceType As Integer  'either 1 or 2, 1=1/(1+µk), 2=1/(2+µk)
    Public L2EntryType As Integer   'either 1 or 2, 1 = Direct L2 entry, 2 = Ratio based entry
    Public RatioSearchDirection As PASS_15.Enums._Search
End Structure

''' <summary>
''' PC0 and PC1 are arrays with NumCats stored beside them. Nothing here ties NumCats to either
''' array's length or makes the two arrays equal in size.
''' </summary>
<Serializable()> Public Structure OrderCategoryStructure
    Public Alpha As Double
    Public AltHypo As Integer
    Public Beta As Double
    Public PC0() As Double
    Public PC1() As Double
    Public I As Double
    Public Theta As Double
    Public N1 As Double
    Public N2 As Double
    Public NumCats As Integer
    Public Power As Double
    Public UseR As Integer
End Structure

''' <summary>
''' Describes one panel element: child and parent links, enable states, range settings, list
''' contents, hiding data, position, tab order, spin settings and label settings. Nothing here ties
''' NChild, NParent, NumControls or NumXHide to the lengths of ChildIndex, Parent, ControlType or
''' XHide. Assigning a PanelObjType shares all of its arrays with the source.
''' </summary>
<Serializable()> Public Structure PanelObjType
    Public Nd As Integer
    Public V() As Object
    Public D() As Object
    Public NChild As Integer
    Public ChildIndex() As ChildIndexType
    Public ChildType As Integer
    Public Active As Short
    Public LblActive As Short
    Public BtnActive As Short
    Public Btn1Active As Short
    Public NParent As Integer
    Public MParent As Integer
    ''' <summary>
    ''' Reuses ChildDetailType, so each parent entry carries the same Index and Enabled pair as a
    ''' child entry.
    ''' </summary>
    Public Parent() As ChildDetailType
    Public Type As Integer
    'now we add range information
    Public RangeType As PASS_15.Enums._RangeType
    ''' <summary>
    ''' RangeMin and RangeMax are plain Doubles. Nothing here keeps RangeMin at or below RangeMax or
    ''' checks them against RangeType.
    ''' </summary>
    Public RangeMin As Double
    Public RangeMax As Double
    Public RangeString As String
    'listbox value storage options
    Public CommonListVals() As Object
    Public MultiListVals() As Object
    Public QuickListVals() As Object
    'Kaplan Meier Base Letter for proper Help files
    Public KMBaseLetter As String
    Public KMtype As Integer                    'typing controls for Kaplan Meier's Log Rank function
    Public NumControls As Integer
    Public ControlType() As Integer
    Public XHide() As Integer
    Public NumXHide As Integer
    Public XHideFlag As Boolean 'indicates whether hiding was done for effective N
    Public Disabled As Integer
    Public Enabled As Integer
    Public CurrentOption As Integer
    Public Page As Integer
    Public Top As Integer
    Public LeftEdge As Integer
    Public Height As Integer
    Public Width As Integer
    Public Tag As String
    Public TabIndex As Integer
    Public ComboList As Integer
    Public LblFlag As Short
    Public LblWidth As Integer
    Public LblCaption As String
    Public LblColor As Integer
    Public SpinInc As Integer
    Public SpinMax As Integer
    Public SpinMin As Integer
    Public NewVersion As Integer
    Public LeftEdge2 As Integer 'panel element left edge field (when needed)
    Public InvisibleAllowed As Integer 'determines if invisible property can be set
    Public PlotSubType As Integer   'major panel subtype determination
    Public LblCaptionOut As String 'button label captions
    Public TrialDisable As Boolean
End Structure

''' <summary>
''' Two integers that many structures below embed as their Chart field. PowerDisplay here is a plain
''' Integer, while PassPlotType.PowerDisplay is a PlotEnums.PowerDisplayKind, so copying this value
''' into it needs CType under Option Strict.
''' </summary>
<Serializable()> Public Structure PassChartType
    Public Interactive As Integer
    Public PowerDisplay As Integer
End Structure


''' <summary>
''' Shares field names with NegBin2Structure and Poisson2Structure, such as Alpha, Power, N1, N2,
''' UseR, AltHypo, L2EntryType and RatioSearchDirection, but it is a separate type. Values must be
''' moved between them field by field.
''' </summary>
<Serializable()> Public Structure PoisDif2Structure
    Public Alpha As Double
    Public Power As Double
    Public PowerTrial As Double
    Public L1 As Double
    Public L2 As Double
    Public Diff As Double
    Public Ratio As Double
    Public MuT As Double
    Public k As Double
    Public N1 As Double
    Public N2 As Double
    Public UseR As PASS_15.Enums._UseRType
    Public AltHypo As PASS_15.Enums._AltHypo2
    Public TestType As Integer
    Public L2EntryType As Integer
    Public RatioSearchDirection As PASS_15.Enums._Search
End Structure

''' <summary>
''' N is an Integer here, while the two-group structures hold their sample sizes as Doubles. Moving
''' a Double into N needs a conversion that rounds it.
''' </summary>
<Serializable()> Public Structure Poisson1Structure
    Public AlphaActual As Double
    Public AlphaTarget As Double
    Public AltHypo As Integer
    Public Beta As Double
    Public I As Double
    Public Mean0 As Double
    Public Mean1 As Double
    Public N As Integer
    Public Power As Double
End Structure

''' <summary>
''' Stores N beside N1, N2, RatioNi and PctG1. Nothing here derives any of them from the others;
''' each is whatever was last assigned.
''' </summary>
<Serializable()> Public Structure Poisson2DiffStructure
    Public Alpha As Double
    Public Diff As Double
    Public L1 As Double
    Public L2 As Double
    Public N As Double
    Public N1 As Double
    Public N2 As Double
    Public Power As Double
    Public RatioNi As Double
    Public RatioLm As Double
    Public PctG1 As Double
    Public PowerTrial As Double
End Structure

''' <summary>
''' TestType uses the RateTestEnums.RateTestType enum, as TestOptionsType does. Most option
''' structures below keep TestType as a plain Int32, so copying between them needs a conversion.
''' </summary>
<Serializable()> Public Structure Poisson2Structure
    Public Alpha As Double
    Public Power As Double
    Public T1 As Double
    Public T2 As Double
    Public N1 As Double
    Public N2 As Double
    Public UseR As PASS_15.Enums._UseRType
    Public L1 As Double
    Public L2a As Double
    Public RRa As Double
    Public RR0 As Double
    Public RL As Double
    Public RU As Double
    Public Disp As Double
    Public AltHypo As PASS_15.Enums._AltHypo2
    Public AltHypoDirectionNI As PASS_15.Enums._AltHypoDirection3
    Public TestType As RateTestEnums.RateTestType
    Public L2EntryType As Integer                           'either 1 or 2, 1 = Direct L2 entry only implc'd right now, 2 = Ratio based entry
    Public RatioSearchDirection As PASS_15.Enums._Search
    Public LimitsEqual As Integer                       '0 = not equal, 1 = equal
End Structure

''' <summary>
''' Four string arrays and two frame captions, with no count fields. Callers rely on the array
''' lengths alone, and nothing keeps the input or output pairs the same size.
''' </summary>
<Serializable()> Public Structure ProbCalcType
    Public HelpId As Integer
    Public ProbName As String
    Public InLab() As String
    Public OutLab() As String
    Public InText() As String
    Public OutText() As String
    Public InFrameLab As String
    Public OutFrameLab As String
End Structure

''' <summary>
''' NumSettings is kept apart from the Label and Value arrays. Nothing here ties it to their lengths
''' or makes the two arrays equal in size.
''' </summary>
<Serializable()> Public Structure ProcSettingsPageType
    Public Title As String
    Public NumSettings As Integer
    Public Label() As String
    Public Value() As String
End Structure

''' <summary>
''' Two levels deep: NumPages beside a Page array, where each page holds its own label and value
''' arrays and count. Assigning the report shares the Page array, and through it every page's
''' arrays.
''' </summary>
<Serializable()> Public Structure ProcSettingsReportType
    Public NumPages As Integer
    Public Page() As ProcSettingsPageType
End Structure

'QuickCurve Plotting Data Types
<Serializable()> Public Structure ScatterPlotCreateType
    ''' <summary>
    ''' Uses the same PlotEnums.PlotSubTypes enum as PassPlotType.PlotSubType, so the two can be
    ''' assigned to each other directly.
    ''' </summary>
    Public PlotSubType As PlotEnums.PlotSubTypes
    Public InPlotString As String
    Public EditInteractive As Integer
    Public NumVaryingParms As Integer
    Public iYAxisParm As Integer
    Public iXAxisParm As Integer
    Public iZAxisParm As Integer
    Public iLegendParm As Integer
    Public iFmt() As Integer
    Public NumJs As Integer
    Public Num() As Integer
    Public Indx(,) As Integer
    Public D(,) As Double
    Public ParmIdStr() As String
    Public Ct As PassChartTitlesType
    ''' <summary>
    ''' P embeds a full PassPlotType, while NumJs, Num, iFmt, Indx, D, ParmIdStr and Ct are also
    ''' stored directly in this structure. The same data can therefore exist in two places, and
    ''' nothing here keeps them in step.
    ''' </summary>
    Public P As PassPlotType
    Public Num2DPlots As Integer
    Public Num3DPlots As Integer
    ''' <summary>
    ''' FileNames2D and FileNames3D are counted separately by Num2DPlots and Num3DPlots, which
    ''' nothing here ties to the array lengths.
    ''' </summary>
    Public FileNames2D() As String
    Public FileNames3D() As String
End Structure

<Serializable()> Public Structure SectionListType
    Public SectionId As Integer
    Public Id As Integer
End Structure

''' <summary>
''' Its fields are Doubles plus one Integer and one String, with no arrays or Objects, so assigning
''' a TolIntType gives a copy that shares nothing mutable with its source.
''' </summary>
<Serializable()> Public Structure TolIntType
    Public A As Double
    Public Ap As Double
    Public AltHypo As Integer
    Public AlfPrm As Double
    Public AlfPrmTrial As Double
    Public Atom As Double
    Public B As Double
    Public Bp As Double
    Public C As Double
    Public CapK1 As Double
    Public CapK2 As Double
    Public CL As Double
    Public CovDelta As Double
    Public CovDelta1 As Double
    Public CovDeltaTrial As Double
    Public CovProb As Double
    Public CovProbTrial As Double
    Public Delta As Double
    Public DF As Double
    Public eMessage As String
    Public K As Double
    Public K0 As Double
    Public K1 As Double
    Public K1p As Double
    Public K1Lower As Double
    Public K1pLower As Double
    Public K1Upper As Double
    Public K1pUpper As Double
    Public K2 As Double
    Public K2p As Double
    Public LastCovDelta As Double
    Public Lower As Double
    Public N As Double
    Public R As Double
    Public R0 As Double
    Public Rk1 As Double
    Public Rk2 As Double
    Public Rk1p As Double
    Public Rk2p As Double
    Public Rk2pLower As Double
    Public Rk2pUpper As Double
    Public Rp As Double
    Public Tol As Double
    Public Upper As Double
End Structure

<Serializable()> Public Structure WilliamsStructure
    Public Alpha As Double
    Public AlphaType As Integer
    Public Beta As Double
    Public Delta As Double
    Public G As Integer
    Public N As Double
    Public Power As Double
    Public Sigma As Double
End Structure

''' <summary>
''' Each WindowRectType field is a structure stored inline, so assigning a WindowPlacementType
''' copies all eleven rectangles by value.
''' </summary>
<Serializable()> Public Structure WindowPlacementType
    Public Force00 As Integer
    Public PASSHome As WindowRectType
    Public Output As WindowRectType
    Public PanelFrm As WindowRectType
    Public Spreadsheet_Input As WindowRectType
    Public Spreadsheet_Output As WindowRectType
    Public SigmaFrm As WindowRectType
    Public OddsRatioFrm As WindowRectType
    Public ProbCalcFrm As WindowRectType
    Public ChiSquareFrm As WindowRectType
    Public SurviveFrm As WindowRectType
    Public Means2SmFrm As WindowRectType
End Structure

''' <summary>
''' Holds a numeric value and a text value side by side with an IsText integer. Both fields exist in
''' every instance whatever IsText holds. SeriesGroupType.Conditions is an array of these.
''' </summary>
Public Structure ItemDetailType
    Public Combine As Int32
    Public CompareOp As Int32
    Public IsText As Int32
    Public NumValue As Double
    Public TextValue As String
    Public ObjIndex As Int32
End Structure

''' <summary>
''' Embeds a RulerType and a PageTitleType. A plain assignment shares the ruler's TB and Style
''' arrays, so call Ruler.Clone when the copy's ruler will be edited.
''' </summary>
Public Structure PageLayoutType
    Public Setting01 As Int32
    Public Setting02 As Int32
    Public Setting03 As Int32
    Public Setting04 As Int32
    Public Setting05 As Int32
    Public Setting06 As Int32
    Public Setting07 As Int32
    Public Text As String
    Public Setting08 As Int32
    Public Setting09 As Int32
    Public Scale1 As Double
    Public Scale2 As Double
    Public Scale3 As Double
    Public Setting10 As Int32
    Public Ruler As RulerType
    Public Setting11 As Int32
    Public PageTitle As PageTitleType
    Public Setting12 As Int32
    Public Setting13 As Int32
End Structure

''' <summary>
''' Text01 to Text15 and Option01 to Option19 settings, plus Chart and Plot. Copying it duplicates
''' the numbers and string references, but Plot's arrays stay shared with the source because
''' PassPlotType has no Clone.
''' </summary>
Public Structure PlotOptionsType
    Public Text01 As String
    Public Text02 As String
    Public Text03 As String
    Public Text04 As String
    Public Text05 As String
    Public UseR As Int32
    Public Option01 As Int32
    Public TestType As Int32
    Public Text06 As String
    Public Text07 As String
    Public Text08 As String
    Public Text09 As String
    Public Text10 As String
    Public Text11 As String
    Public Text12 As String
    Public Text13 As String
    Public Text14 As String
    Public Text15 As String
    Public Option02 As Int32
    Public Option03 As Int32
    Public AltHypo As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option17 As Int32
    Public Option18 As Int32
    Public Option19 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Shares many field names with PlotOptionsType but is a distinct type with no conversion defined
''' between them, so settings move across only field by field.
''' </summary>
Public Structure ReportOptionsType
    Public Text16 As String
    Public Text17 As String
    Public Text03 As String
    Public TestType As Int32
    Public Text06 As String
    Public Text07 As String
    Public Text08 As String
    Public Text09 As String
    Public Text10 As String
    Public Text18 As String
    Public Text19 As String
    Public AltHypo As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option17 As Int32
    Public Option18 As Int32
    Public Option19 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

Public Structure FlagSetType
    Public Flag1 As Int32
    Public Flag2 As Int32
    Public Flag3 As Int32
    Public Flag4 As Int32
    Public Flag5 As Int32
End Structure

Public Structure IntPairType
    Public First As Int32
    Public Second As Int32
End Structure

''' <summary>
''' Unlike PlotOptionsType, this type gives UseR, TestType, AltHypo and the direction fields their
''' enum types. Assigning from the Int32 fields of the other option structures needs CType under
''' Option Strict.
''' </summary>
Public Structure TestOptionsType
    Public Text09 As String
    Public Text20 As String
    Public Text21 As String
    Public Text22 As String
    Public Text23 As String
    Public Text24 As String
    Public Dropout As LayoutConstants.DropoutType
    Public UseR As PASS_15.Enums._UseRType
    Public Text25 As String
    Public Text26 As String
    Public Text27 As String
    Public Text28 As String
    Public Text29 As String
    Public Text30 As String
    Public Option20 As Int32
    Public Text31 As String
    Public TestType As RateTestEnums.RateTestType
    Public Option21 As Int32
    Public RatioSearchDirection As PASS_15.Enums._Search
    Public AltHypo As PASS_15.Enums._AltHypo2
    Public AltHypoDirection As PASS_15.Enums._AltHypoDirection2
    Public AltHypoDirectionNI As PASS_15.Enums._AltHypoDirection3
    Public Text32 As String
    Public Option22 As Int32
    Public Option04 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option23 As Int32
    Public Option24 As Int32
    Public Option25 As Int32
    Public Option16 As Int32
    Public Option26 As Int32
    Public Option27 As Int32
    Public Option28 As Int32
    Public Option29 As Int32
    Public Option30 As Int32
    Public Option31 As Int32
    Public Option32 As Int32
    Public Option33 As Int32
    Public Option34 As Int32
    Public Option35 As Int32
    Public Option36 As Int32
    Public Option37 As Int32
    Public Option38 As Int32
    Public Option39 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Fourteen Doubles plus the Int32 fields Result04 and Result05. It holds values only, so an
''' assignment gives an independent copy.
''' </summary>
Public Structure SampleResultType
    Public Result01 As Double
    Public Result02 As Double
    Public Result03 As Double
    Public Result04 As Int32
    Public Result05 As Int32
    Public Result06 As Double
    Public Result07 As Double
    Public Result08 As Double
    Public Result09 As Double
    Public Result10 As Double
    Public Result11 As Double
    Public Result12 As Double
    Public Result13 As Double
    Public Result14 As Double
    Public Result15 As Double
    Public Result16 As Double
End Structure

Public Structure IndexPairType
    Public Index1 As Int32
    Public Index2 As Int32
End Structure

''' <summary>
''' In a new instance the Color fields are Color.Empty and Steps is Nothing until they are set.
''' StepCount and ColumnCount are stored separately from the size of Steps.
''' </summary>
Public Structure ColorSchemeType
    Public HighlightColor As System.Drawing.Color
    Public SelectedColor As System.Drawing.Color
    Public OriginalBackColor As System.Drawing.Color
    Public OriginalLabelColor As System.Drawing.Color
    Public BackColor As System.Drawing.Color
    ''' <summary>
    ''' Nothing here keeps CurrentStep between FirstStep and LastStep or within the bounds of Steps.
    ''' </summary>
    Public CurrentStep As Int32
    Public FirstStep As Int32
    ''' <summary>
    ''' Each step is a SeriesGroupType with its own Conditions array. Assigning a ColorSchemeType
    ''' copies only the reference to Steps, so both copies see the same steps and conditions.
    ''' </summary>
    Public Steps() As SeriesGroupType
    Public StepCount As Int32
    Public ColumnCount As Int32
    Public LastStep As Int32
    Public HasScript As Int32
    Public EntryCount As Int32
    Public Halted As Int32
End Structure

''' <summary>
''' Target and Data are Object references that an assignment shares. How Value is copied depends on
''' Charting.ValueModule.ValueType itself.
''' </summary>
Public Structure VariableValueType
    Public Kind As Int32
    Public Index As Int32
    Public Target As Object
    Public Value As Charting.ValueModule.ValueType
    Public Data As Object
End Structure

''' <summary>
''' Count is an independent integer. Nothing here limits it to the nine Label fields or requires the
''' first Count labels to be set.
''' </summary>
Public Structure LabelSetType
    Public Count As Int32
    Public Label1 As String
    Public Label2 As String
    Public Label3 As String
    Public Label4 As String
    Public Label5 As String
    Public Label6 As String
    Public Label7 As String
    Public Label8 As String
    Public Label9 As String
End Structure

''' <summary>
''' Laid out like PlotOptionsType but without Text01, Text02, Text04, Text05, Option02 and Option03,
''' with Text33 and Text34 at the front. Assigning it still shares the embedded Plot's arrays.
''' </summary>
Public Structure ExportOptionsType
    Public Text33 As String
    Public Text34 As String
    Public Text03 As String
    Public UseR As Int32
    Public Option01 As Int32
    Public TestType As Int32
    Public Text06 As String
    Public Text07 As String
    Public Text08 As String
    Public Text09 As String
    Public Text10 As String
    Public Text11 As String
    Public Text12 As String
    Public Text13 As String
    Public Text14 As String
    Public Text15 As String
    Public AltHypo As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option17 As Int32
    Public Option18 As Int32
    Public Option19 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Wraps a single Object. Copying the wrapper copies only the reference, so both copies hold the
''' same object.
''' </summary>
Public Structure ObjectHolderType
    Public Item As Object
End Structure

''' <summary>
''' Rows and Columns are stored apart from Cells, and nothing here sizes Cells from them. For
''' example, Rows = 3 and Columns = 4 still leave Cells as Nothing until code allocates it.
''' </summary>
Public Structure MatrixSpecType
    Public Rows As Int32
    Public Columns As Int32
    Public Name As String
    Public Kind As String
    Public Count As Int32
    Public Cells As Int32(,)
    Public StartRow As Int32
    Public StartColumn As Int32
End Structure

''' <summary>
''' Count is kept beside the Items array. Header is a single VariableValueType stored inline, whose
''' Object fields an assignment still shares.
''' </summary>
Public Structure GroupEntryType
    Public Count As Int32
    Public Header As VariableValueType
    Public Items As VariableValueType()
End Structure

''' <summary>
''' Counter and MaxCount are independent integers. Nothing here stops Counter from exceeding
''' MaxCount.
''' </summary>
Public Structure ScaleSettingsType
    Public Scale As Double
    Public Setting1 As Int32
    Public Setting2 As Int32
    Public Setting3 As Int32
    Public Setting4 As Int32
    Public Setting5 As Int32
    Public Setting6 As Int32
    Public Setting7 As Int32
    Public Ratio As Double
    Public Counter As Int32
    Public MaxCount As Int32
End Structure

Public Structure StringListType
    Public Item1 As String
    Public Item2 As String
    Public Item3 As String
    Public Item4 As String
    Public Item5 As String
    Public Item6 As String
End Structure

''' <summary>
''' OptionValue1 is the only Double among the Int32 options, so it can carry a fractional setting
''' that the integer options cannot.
''' </summary>
Public Structure OutputOptionsType
    Public Text35 As String
    Public Text36 As String
    Public Text37 As String
    Public Text09 As String
    Public Option40 As Int32
    Public OptionValue1 As Double
    Public Option41 As Int32
    Public Text38 As String
    Public Text18 As String
    Public Dropout As LayoutConstants.DropoutType
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option19 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Integers, three Doubles (Setting07, Setting16, Setting17) and four Strings, with no arrays, so
''' an assignment gives an independent copy.
''' </summary>
Public Structure SimulationOptionsType
    Public Setting01 As Int32
    Public Setting02 As Int32
    Public Setting03 As Int32
    Public Setting04 As Int32
    Public Setting05 As Int32
    Public Setting06 As Int32
    Public Setting07 As Double
    Public Setting08 As Int32
    Public Setting09 As Int32
    Public Setting10 As Int32
    Public Setting11 As Int32
    Public Setting12 As Int32
    Public Setting13 As Int32
    Public Setting14 As Int32
    Public Setting15 As Int32
    Public Setting16 As Double
    Public Setting17 As Double
    Public Setting18 As Int32
    Public Setting19 As String
    Public Setting20 As Int32
    Public Setting21 As Int32
    Public Setting22 As Int32
    Public Setting23 As Int32
    Public Setting24 As Int32
    Public Setting25 As Int32
    Public Setting26 As Int32
    Public Setting27 As Int32
    Public Setting28 As Int32
    Public Setting29 As Int32
    Public Setting30 As String
    Public Setting31 As String
    Public Setting32 As String
End Structure

''' <summary>
''' Mostly scalar settings, plus Groups and IndexArrays arrays and an inline CovarianceEntryType. An
''' assignment copies the scalars, but those two arrays and Covariance's Indexes and Values remain
''' shared.
''' </summary>
Public Structure ProjectSettingsType
    Public Setting01 As Int32
    Public Setting02 As Int32
    Public Setting03 As Int32
    Public Setting04 As Int32
    ''' <summary>
    ''' Three levels of arrays: each PlotGroupType holds an IndexArrayType array, and each of those
    ''' holds an Int32 array. Copying one level never duplicates the levels below it.
    ''' </summary>
    Public Groups As PlotGroupType()
    Public Setting05 As Int32
    Public Setting06 As Int32
    Public Setting07 As Int32
    Public Setting08 As Int32
    Public Setting09 As Int32
    Public Setting10 As Int32
    Public Setting11 As Int32
    ''' <summary>
    ''' Setting12 is an Int16, so storing an Int32 above 32767 through CShort throws
    ''' OverflowException.
    ''' </summary>
    Public Setting12 As Int16
    Public Setting13 As String
    Public Setting14 As Int32
    Public Setting15 As Int32
    Public IndexArrays As IndexArrayType()
    Public Setting16 As Int32
    Public Setting17 As Int32
    Public Setting18 As Int32
    Public Setting19 As Int32
    Public Setting20 As Int32
    Public Setting21 As Int32
    Public Setting22 As Int32
    Public Setting23 As Int32
    Public Setting24 As Int32
    Public Setting25 As Int32
    Public Setting26 As Int32
    Public Setting27 As Int32
    Public Setting28 As Int32
    Public Setting29 As Int32
    Public Setting30 As Int32
    Public Setting31 As Int32
    Public Setting32 As Int32
    Public Setting33 As String
    Public Setting34 As Int32
    Public Setting35 As Int32
    Public Setting36 As Int32
    Public Setting37 As Int32
    Public Setting38 As Int32
    Public Setting39 As Int32
    Public Setting40 As Int32
    Public Setting41 As Int32
    Public Setting42 As Int32
    Public Setting43 As Int32
    Public Setting44 As Int32
    Public Setting45 As Int32
    Public Setting46 As Int32
    Public Setting47 As Int32
    Public Setting48 As Int32
    Public Setting49 As String
    Public Setting50 As Int32
    Public Setting51 As Int32
    ''' <summary>
    ''' Covariance is a structure stored inline, so its Value, Count and Total are copied by value
    ''' while its arrays are not.
    ''' </summary>
    Public Covariance As CovarianceEntryType
End Structure

''' <summary>
''' Mixes Int32 option codes with string fields and an inline Dropout value. Chart and Plot are
''' embedded as in the other option structures, with Plot's arrays shared on assignment.
''' </summary>
Public Structure ExtendedOptionsType
    Public Option42 As Int32
    Public Text35 As String
    Public Text39 As String
    Public Text40 As String
    Public Text41 As String
    Public UseR As Int32
    Public Text06 As String
    Public Text07 As String
    Public Text08 As String
    Public Option43 As Int32
    Public Text09 As String
    Public Text38 As String
    Public Text11 As String
    Public Text12 As String
    Public Dropout As LayoutConstants.DropoutType
    Public Option02 As Int32
    Public Option03 As Int32
    Public Option44 As Int32
    Public AltHypo As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option17 As Int32
    Public Option18 As Int32
    Public Option19 As Int32
    Public Option22 As Int32
    Public Option27 As Int32
    Public Option28 As Int32
    Public Option45 As Int32
    Public Option46 As Int32
    Public Option47 As Int32
    Public Option48 As Int32
    Public Option31 As Int32
    Public Option32 As Int32
    Public Option49 As Int32
    Public Option50 As Int32
    Public Option34 As Int32
    Public Option39 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

Public Structure SeriesInfoType
    Public Value1 As Int32
    Public Value2 As Int32
    Public Value3 As Int32
    Public Value4 As Int32
    Public Value5 As Int32
    Public Name As String
End Structure

''' <summary>
''' Count sits beside the Indexes and Values arrays, and Total is a stored field rather than a
''' computed one. For example, Values {1, 2} can sit beside any Total until code sets it to 3.
''' </summary>
Public Structure CovarianceEntryType
    Public Value As Double
    Public Count As Int32
    Public Indexes As Int32()
    Public Values As Double()
    Public Total As Double
End Structure

Public Structure CountSetType
    Public Count1 As Int32
    Public Count2 As Int32
    Public Count3 As Int32
    Public Count4 As Int32
    Public Count5 As Int32
End Structure

Public Structure ThreeIndexType
    Public Index1 As Int32
    Public Index2 As Int32
    Public Index3 As Int32
End Structure

''' <summary>
''' Int64 values, two Strings and an Int32, with no arrays, so an assignment gives an independent
''' copy.
''' </summary>
Public Structure LongRecordType
    Public Value1 As Int64
    Public Value2 As Int64
    Public Text1 As String
    Public Text2 As String
    Public Flags As Int32
    Public Value3 As Int64
    Public Value4 As Int64
    Public Value5 As Int64
End Structure

Public Structure ShortOptionsType
    Public Option42 As Int32
    Public Text42 As String
    Public Text01 As String
    Public Text08 As String
    Public Option43 As Int32
    Public Text09 As String
    Public Text38 As String
    Public Text18 As String
    Public AltHypo As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option19 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Value1 to Value4 are Single, with about seven significant digits, and Value5 and Value6 are
''' Double. Storing a Double in a Single field rounds it, so 0.1234567891 becomes about 0.1234568.
''' </summary>
Public Structure FloatSettingsType
    Public Value1 As Single
    Public Value2 As Single
    Public Value3 As Single
    Public Value4 As Single
    Public Value5 As Double
    Public Value6 As Double
    Public Enabled As Boolean
End Structure

''' <summary>
''' Holds a Name of its own and a SeriesInfoType that has its own Name too. Nothing here keeps the
''' two names equal.
''' </summary>
Public Structure NamedSeriesType
    Public Name As String
    Public Series As SeriesInfoType
    Public Index As Int32
End Structure

''' <summary>
''' Two levels of arrays: Entries, and inside each entry an Items array. Count is independent of the
''' length of Entries.
''' </summary>
Public Structure GroupListType
    Public Count As Int32
    Public Entries As GroupEntryType()
End Structure

''' <summary>
''' Like TestOptionsType, it gives UseR, RatioSearchDirection, AltHypo and AltHypoDirection their
''' enum types, but it has neither a TestType nor an AltHypoDirectionNI field.
''' </summary>
Public Structure ExtendedTestType
    Public Text09 As String
    Public Text20 As String
    Public Text43 As String
    Public Text23 As String
    Public Text24 As String
    Public Dropout As LayoutConstants.DropoutType
    Public UseR As PASS_15.Enums._UseRType
    Public Text25 As String
    Public Text44 As String
    Public Text45 As String
    Public Text46 As String
    Public Option51 As Int32
    Public Option21 As Int32
    Public RatioSearchDirection As PASS_15.Enums._Search
    Public AltHypo As PASS_15.Enums._AltHypo2
    Public AltHypoDirection As PASS_15.Enums._AltHypoDirection2
    Public Text32 As String
    Public Option22 As Int32
    Public Option04 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option27 As Int32
    Public Option28 As Int32
    Public Option23 As Int32
    Public Option16 As Int32
    Public Option24 As Int32
    Public Option52 As Int32
    Public Option25 As Int32
    Public Option29 As Int32
    Public Option30 As Int32
    Public Option31 As Int32
    Public Option32 As Int32
    Public Option33 As Int32
    Public Option34 As Int32
    Public Option36 As Int32
    Public Option53 As Int32
    Public Option37 As Int32
    Public Option38 As Int32
    Public Option39 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

Public Structure TripleIntType
    Public Kind As Int32
    Public Index As Int32
    Public Value As Int32
End Structure

''' <summary>
''' Seven Int32 items plus a Value of Charting.ValueModule.ValueType, whose copy behaviour is
''' defined by that type.
''' </summary>
Public Structure ValueRecordType
    Public Item1 As Int32
    Public Item2 As Int32
    Public Item3 As Int32
    Public Item4 As Int32
    Public Item5 As Int32
    Public Item6 As Int32
    Public Item7 As Int32
    Public Value As Charting.ValueModule.ValueType
End Structure

''' <summary>
''' Count and StepCount stand beside the Indexes and Groups arrays. Position is a plain integer that
''' nothing here checks against either array.
''' </summary>
Public Structure IndexedGroupType
    Public Indexes As Int32()
    Public Count As Int32
    Public StepCount As Int32
    Public Position As Int32
    Public Groups As PlotGroupType()
End Structure

''' <summary>
''' Wraps one Int32 array. PlotGroupType and ProjectSettingsType hold arrays of this type, which
''' gives them arrays of Int32 arrays of varying lengths.
''' </summary>
Public Structure IndexArrayType
    Public Indexes As Int32()
End Structure

Public Structure CountOptionsType
    Public Count1 As Int32
    Public Count2 As Int32
    Public Count3 As Int32
    Public Count4 As Int32
    Public Count5 As Int32
    Public Count6 As Int32
    Public Count7 As Int32
    Public Count8 As Int32
End Structure

Public Structure StringSetType
    Public Item1 As String
    Public Item2 As String
    Public Item3 As String
    Public Item4 As String
    Public Item5 As String
End Structure

Public Structure NamedIntType
    Public Value1 As Int32
    Public Value2 As Int32
    Public Value3 As Int32
    Public Name As String
End Structure

''' <summary>
''' Same layout as ReportOptionsType, with Text47, Text48 and Text49 in place of Text16, Text18 and
''' Text19.
''' </summary>
Public Structure OutputSpecType
    Public Text47 As String
    Public Text17 As String
    Public Text03 As String
    Public TestType As Int32
    Public Text06 As String
    Public Text07 As String
    Public Text08 As String
    Public Text09 As String
    Public Text10 As String
    Public Text48 As String
    Public Text49 As String
    Public AltHypo As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option17 As Int32
    Public Option18 As Int32
    Public Option19 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Its side field is named AltHypoSide but uses the same _AltHypoDirection2 enum as the
''' AltHypoDirection fields elsewhere, while TestType stays a plain Int32.
''' </summary>
Public Structure AnalysisOptionsType
    Public Text09 As String
    Public Text20 As String
    Public Text25 As String
    Public Text44 As String
    Public Text50 As String
    Public Text51 As String
    Public Text23 As String
    Public Text24 As String
    Public Dropout As LayoutConstants.DropoutType
    Public UseR As PASS_15.Enums._UseRType
    Public TestType As Int32
    Public Option21 As Int32
    Public RatioSearchDirection As PASS_15.Enums._Search
    Public AltHypo As PASS_15.Enums._AltHypo2
    Public AltHypoSide As PASS_15.Enums._AltHypoDirection2
    Public Text32 As String
    Public Option22 As Int32
    Public Option04 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option27 As Int32
    Public Option28 As Int32
    Public Option23 As Int32
    Public Option16 As Int32
    Public Option54 As Int32
    Public Option52 As Int32
    Public Option25 As Int32
    Public Option29 As Int32
    Public Option30 As Int32
    Public Option31 As Int32
    Public Option32 As Int32
    Public Option33 As Int32
    Public Option34 As Int32
    Public Option55 As Int32
    Public Option53 As Int32
    Public Option37 As Int32
    Public Option38 As Int32
    Public Option39 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Setting49 is the only array field. An assignment copies every other setting by value and shares
''' that one array.
''' </summary>
Public Structure LargeSettingsType
    Public Setting01 As Int32
    Public Setting02 As Int32
    Public Setting03 As Int32
    Public Setting04 As Int32
    Public Setting05 As Int32
    Public Setting06 As Int32
    Public Setting07 As Int32
    Public Setting08 As Int32
    Public Setting09 As Int32
    Public Setting10 As Int32
    Public Setting11 As Int32
    Public Setting12 As Int32
    Public Setting13 As Int32
    Public Setting14 As Int32
    Public Setting15 As Int32
    Public Setting16 As Int32
    Public Setting17 As Int32
    Public Setting18 As Int32
    Public Setting19 As Int32
    Public Setting20 As Int32
    Public Setting21 As Int32
    Public Setting22 As Int32
    Public Setting23 As Int32
    Public Setting24 As Int32
    Public Setting25 As Int32
    Public Setting26 As Int32
    Public Setting27 As Int32
    Public Setting28 As Int32
    Public Setting29 As Int32
    Public Setting30 As Int32
    Public Setting31 As Int32
    Public Setting32 As Int32
    Public Setting33 As Int32
    Public Setting34 As Int32
    Public Setting35 As Int32
    Public Setting36 As Int32
    Public Setting37 As Int32
    Public Setting38 As Int32
    Public Setting39 As Int32
    Public Setting40 As Int32
    Public Setting41 As Int32
    Public Setting42 As Int32
    Public Setting43 As Int32
    Public Setting44 As Int32
    Public Setting45 As Int32
    Public Setting46 As Int32
    Public Setting47 As Int32
    Public Setting48 As Int32
    Public Setting49() As Int32
    Public Setting50 As Int32
    Public Setting51 As Int32
    Public Setting52 As Int32
    Public Setting53 As Int32
    Public Setting54 As Double
    Public Setting55 As Double
    Public Setting56 As Int32
    Public Setting57 As Double
    Public Setting58 As Int32
    Public Setting59 As Int32
    Public Setting60 As Int32
    Public Setting61 As Int32
    Public Setting62 As Int32
    Public Setting63 As Int32
    Public Setting64 As Int32
    Public Setting65 As Int32
    Public Setting66 As Int32
    Public Setting67 As Int32
    Public Setting68 As Int32
    Public Setting69 As Int32
    Public Setting70 As Int32
    Public Setting71 As Int32
End Structure

Public Structure DataSpecType
    Public Text52 As String
    Public Text53 As String
    Public UseR As Int32
    ''' <summary>
    ''' Values is the only array and has no count beside it, so its length alone tells how many
    ''' values it holds.
    ''' </summary>
    Public Values As Double()
    Public Text09 As String
    Public Text38 As String
    Public Text11 As String
    Public Text12 As String
    Public Dropout As LayoutConstants.DropoutType
    Public Option22 As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option56 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option57 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option27 As Int32
    Public Option28 As Int32
    Public Option58 As Int32
    Public Option25 As Int32
    Public Option59 As Int32
    Public Option16 As Int32
    Public Option47 As Int32
    Public Option48 As Int32
    Public Option31 As Int32
    Public Option32 As Int32
    Public Option60 As Int32
    Public Option37 As Int32
    Public Option34 As Int32
    Public Option39 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

Public Structure DoublePairType
    Public First As Double
    Public Second As Double
    Public Kind As Int32
End Structure

''' <summary>
''' Count is stored apart from Indexes. Nothing here ties it to the array's length or stops it from
''' going negative.
''' </summary>
Public Structure IndexListType
    Public Count As Int32
    Public Indexes As Int32()
End Structure

Public Structure ResultValuesType
    Public Result1 As Double
    Public Result2 As Double
    Public Result3 As Double
    Public Result4 As Double
    Public Result5 As Double
    Public Result6 As Double
    Public Result7 As Double
    Public Result8 As Double
    Public Status As Int32
End Structure

Public Structure IntPair2Type
    Public Height As Int32
    Public Width As Int32
    Public First As Int32
    Public Second As Int32
End Structure

''' <summary>
''' Values and Items are two arrays with no count. Nothing here keeps their lengths equal.
''' </summary>
Public Structure MixedListType
    Public Values As Double()
    Public Items As Object()
End Structure

Public Structure NamedRefType
    Public Value1 As Int32
    Public Value2 As Int32
    Public Name As String
End Structure

''' <summary>
''' FontColor starts as Color.Empty in a new instance, which does not equal Color.Black. Code that
''' reads it before it is set gets the empty color.
''' </summary>
Public Structure FontSettingsType
    Public Font As PlotDataTypes.FontType
    Public FontColor As System.Drawing.Color
    Public Value1 As Int32
    Public Value2 As Int32
End Structure

''' <summary>
''' Plain integer rectangle plus WindowState. Nothing here keeps Width or Height non-negative.
''' </summary>
Public Structure WindowRectType
    Public Left As Int32
    Public Top As Int32
    Public Width As Int32
    Public Height As Int32
    Public WindowState As Int32
End Structure

Public Structure LabelTextType
    Public Id As Int32
    Public Text As String
End Structure

''' <summary>
''' Combines field names found in PlotOptionsType and ReportOptionsType into one type. Like them, it
''' embeds Chart and Plot, with Plot's arrays shared on assignment.
''' </summary>
Public Structure FullOptionsType
    Public Text42 As String
    Public Text01 As String
    Public Text35 As String
    Public Text03 As String
    Public Text36 As String
    Public UseR As Int32
    Public TestType As Int32
    Public Text06 As String
    Public Text07 As String
    Public Text08 As String
    Public Text09 As String
    Public Text10 As String
    Public Text18 As String
    Public Text19 As String
    Public Option02 As Int32
    Public AltHypo As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option17 As Int32
    Public Option18 As Int32
    Public Option19 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Holds five Int32 arrays, a two-dimensional Int32 array, a TripleIntType array, and ColorIndex
''' and BrushIndex with their counts. An assignment shares all of these arrays with the source.
''' </summary>
Public Structure GridSpecType
    Public Item01 As Int32()
    Public Item02 As Int32()
    Public Item03 As Int32()
    Public Item04 As Int32
    Public Item05 As TripleIntType()
    Public Item06 As Int32
    Public Item07 As Int32
    Public Item08 As Int32
    Public Item09 As Int32
    Public Item10 As Int32()
    Public Item11 As Int32
    Public Item12 As Int32
    Public Item13 As Int32
    Public Item14 As Int32(,)
    Public Item15 As Int32()
    ''' <summary>LookupTable slots of the colours 1 to ColorCount and of the brushes 1 to BrushCount.</summary>
    Public ColorIndex As Int32()
    Public ColorCount As Int32
    Public BrushIndex As Int32()
    Public BrushCount As Int32
End Structure

''' <summary>
''' Besides its Text and Option fields, it carries both an Int32 AltHypo and an enum-typed
''' AltHypoType and AltHypoDirection. UseDirection and TailType are separate integers that nothing
''' here derives from those fields.
''' </summary>
Public Structure LargeOptionsType
    ''' <summary>
    ''' IndexPair is an inline IndexPairType, so it is copied by value with the rest of the scalars.
    ''' </summary>
    Public IndexPair As IndexPairType
    Public Option42 As Int32
    Public Text01 As String
    Public Text02 As String
    Public Text40 As String
    Public Text41 As String
    Public UseR As Int32
    Public Option22 As Int32
    Public TestType As Int32
    Public Text06 As String
    Public Text07 As String
    Public Text08 As String
    Public Option43 As Int32
    Public Option61 As Int32
    Public Option62 As Int32
    Public Text54 As String
    Public Text55 As String
    Public Text33 As String
    Public Text56 As String
    Public OptionValue2 As Double
    Public OptionValue3 As Double
    Public Text51 As String
    Public Text57 As String
    Public Text58 As String
    Public Option63 As Int32
    Public Text09 As String
    Public Text38 As String
    Public Text11 As String
    Public Text12 As String
    Public Dropout As LayoutConstants.DropoutType
    Public Option02 As Int32
    Public Option03 As Int32
    Public Option44 As Int32
    Public AltHypo As Int32
    Public AltHypoType As PASS_15.Enums._AltHypo2
    Public AltHypoDirection As PASS_15.Enums._AltHypoDirection2
    ''' <summary>1 when AltHypoDirection chooses the tail, else AltHypoType does.</summary>
    Public UseDirection As Int32
    ''' <summary>1 upper, 2 lower, 3 two-sided.</summary>
    Public TailType As Int32
    Public UseNormal As Int32
    Public EqualVariances As Int32
    ''' <summary>0: rows 7 and 8 are n1 and n2; 1: n2 is n1 times row 8; 2: row 7 is the total, row 8 the percent in group 1.</summary>
    Public SampleSizeMode As Int32
    Public Option64 As Int32
    Public Option04 As Int32
    Public Option05 As Int32
    Public Option65 As Int32
    Public Option06 As Int32
    Public Option07 As Int32
    Public Option08 As Int32
    Public Option66 As Int32
    Public Option09 As Int32
    Public Option10 As Int32
    Public Option11 As Int32
    Public Option12 As Int32
    Public Option13 As Int32
    Public Option14 As Int32
    Public Option67 As Int32
    Public Option15 As Int32
    Public Option16 As Int32
    Public Option47 As Int32
    Public Option48 As Int32
    Public Option17 As Int32
    Public Option18 As Int32
    Public Option19 As Int32
    Public Option68 As Int32
    Public Option27 As Int32
    Public Option28 As Int32
    Public Option69 As Int32
    Public Option70 As Int32
    Public Option71 As Int32
    Public Option72 As Int32
    Public Option73 As Int32
    Public Option74 As Int32
    Public Option31 As Int32
    Public Option32 As Int32
    Public Option50 As Int32
    Public Option75 As Int32
    Public Option76 As Int32
    Public Option34 As Int32
    Public Option39 As Int32
    Public Option77 As Int32
    Public Option78 As Int32
    Public Option79 As Int32
    Public Option80 As Int32
    Public Chart As PassChartType
    Public Plot As PassPlotType
End Structure

''' <summary>
''' Count is independent of the length of Indexes, and ValueIndex is a plain integer that nothing
''' here checks against any array.
''' </summary>
Public Structure PlotGroupType
    Public Count As Int32
    Public Indexes As IndexArrayType()
    Public ValueIndex As Int32
End Structure

Public Structure TitleIndexType
    Public Index1 As Int32
    Public Index2 As Int32
    Public Index3 As Int32
    Public Index4 As Int32
    Public Title As String
End Structure

''' <summary>
''' ConditionCount is stored separately from the length of Conditions.
''' </summary>
Public Structure SeriesGroupType
    ''' <summary>
    ''' Each condition is an ItemDetailType. Copying a SeriesGroupType, or a ColorSchemeType that
    ''' holds it in Steps, shares this array.
    ''' </summary>
    Public Conditions As ItemDetailType()
    Public Name As String
    ''' <summary>
    ''' LastStep here belongs to one group and is separate from ColorSchemeType.LastStep. Nothing
    ''' links the two values.
    ''' </summary>
    Public LastStep As Int32
    Public ConditionCount As Int32
    Public StepType As Int32
    Public Target As Int32
End Structure
End Module
