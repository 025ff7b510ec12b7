' Defines the value structures used for chart legends, grid settings, label tokens and gradient
' colour stops, all inside the partial ChartStructures module. Each structure implements
' ICloneable by copying its fields into a fresh local and returning it boxed as Object, and nested
' text and line settings are copied through their own Clone. GridParmsType and LegendBPType
' rebuild themselves from a delimited string through LineParser.ParseFields, reading fields from
' index 1 onward in a fixed order. When too few fields come back, they fall back to built-in
' defaults instead. GradientStructure gains helpers that fill a 1-based table of evenly spaced
' colour stops.
Namespace Charting
Partial Module ChartStructures

<Serializable()> _
    Partial Structure LabelSubstitutesType : Implements System.ICloneable

        ''' <summary>
        ''' Each string field holds a token text, and the three DataKind fields at the end record a
        ''' ValueModule.DataKind for the X, Y and Z variables. A is declared with Dim, which on a
        ''' structure field means Public, so it is as reachable as the others.
        ''' </summary>
        Dim A As String
        Public B As String
        Public C As String
        Public D As String
        Public DateValue As String
        Public Distribution As String
        Public E As String
        Public F As String
        Public G As String
        Public GV As String
        Public H As String
        Public I As String
        Public J As String
        Public K As String
        Public L As String
        Public M As String
        Public MidX As String
        Public MidY As String
        Public Model As String
        Public N As String
        Public O As String
        Public P As String
        Public Q As String
        Public R As String
        Public S As String
        Public T As String
        Public T1 As String
        Public T2 As String
        Public T3 As String
        Public T4 As String
        Public TimeValue As String
        Public U As String
        Public V As String
        Public W As String
        Public X As String
        Public XVar As String
        Public XErr As String
        Public Y As String
        Public YVar As String
        Public YErr As String
        Public Z As String
        Public ZVar As String
        Public ZErr As String
        Public XVarDataType As ValueModule.DataKind
        Public YVarDataType As ValueModule.DataKind
        Public ZVarDataType As ValueModule.DataKind

        ''' <summary>
        ''' Every field is a String or a DataKind, so a field-by-field copy gives an independent
        ''' value. Temp needs no New because a structure local starts with default fields, and all
        ''' 46 fields are then assigned before it is boxed and returned.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As LabelSubstitutesType
            Temp.A = A
            Temp.B = B
            Temp.C = C
            Temp.D = D
            Temp.DateValue = DateValue
            Temp.Distribution = Distribution
            Temp.E = E
            Temp.F = F
            Temp.G = G
            Temp.GV = GV
            Temp.H = H
            Temp.I = I
            Temp.J = J
            Temp.K = K
            Temp.L = L
            Temp.M = M
            Temp.MidX = MidX
            Temp.MidY = MidY
            Temp.Model = Model
            Temp.N = N
            Temp.O = O
            Temp.P = P
            Temp.Q = Q
            Temp.R = R
            Temp.S = S
            Temp.T = T
            Temp.T1 = T1
            Temp.T2 = T2
            Temp.T3 = T3
            Temp.T4 = T4
            Temp.TimeValue = TimeValue
            Temp.U = U
            Temp.V = V
            Temp.W = W
            Temp.X = X
            Temp.XVar = XVar
            Temp.XErr = XErr
            Temp.Y = Y
            Temp.YVar = YVar
            Temp.YErr = YErr
            Temp.Z = Z
            Temp.ZVar = ZVar
            Temp.ZErr = ZErr
            Temp.XVarDataType = XVarDataType
            Temp.YVarDataType = YVarDataType
            Temp.ZVarDataType = ZVarDataType
            Clone = Temp
        End Function

        ''' <summary>
        ''' Gives each string field a token of the form ##n##. Some tokens are shared: DateValue and
        ''' F both get ##5##, MidY and N both get ##31##, and Model and Q both get ##34##.
        ''' XVarDataType, YVarDataType and ZVarDataType are not assigned here and keep whatever
        ''' values they already had.
        ''' </summary>
        Public Sub SetDefaults()
            A = "##1##"
            B = "##2##"
            C = "##3##"
            D = "##4##"
            DateValue = "##5##"
            Distribution = "##8##"
            E = "##7##"
            F = "##5##"
            G = "##10##"
            GV = "##11##"
            H = "##21##"
            I = "##22##"
            J = "##23##"
            K = "##24##"
            L = "##25##"
            M = "##26##"
            MidX = "##30##"
            MidY = "##31##"
            Model = "##34##"
            N = "##31##"
            O = "##32##"
            P = "##33##"
            Q = "##34##"
            R = "##35##"
            S = "##36##"
            T = "##6##"
            T1 = "##11##"
            T2 = "##7##"
            T3 = "##12##"
            T4 = "##13##"
            TimeValue = "##41##"
            U = "##51##"
            V = "##52##"
            W = "##53##"
            X = "##2##"
            XErr = "##7##"
            XVar = "##37##"
            Y = "##13##"
            YErr = "##8##"
            YVar = "##38##"
            Z = "##3##"
            ZErr = "##9##"
            ZVar = "##39##"
        End Sub

    End Structure

    Partial Structure GradientStructure : Implements System.ICloneable

        ''' <summary>
        ''' Replaces the stop table with five colours at 0, 0.25, 0.5, 0.75 and 1, and resets
        ''' Version to 0. ReDim without Preserve discards earlier stops. Arrays are sized N, so slot
        ''' 0 exists but stays at its default and the stops live at indices 1 to N.
        ''' </summary>
        Friend Sub SetColors(ByVal C1 As Integer, ByVal C2 As Integer, ByVal C3 As Integer, ByVal C4 As Integer, ByVal C5 As Integer)
            Version = 0
            N = 5
            ReDim Color(N)
            ' The name is fully qualified because the structure's own Color field would otherwise
            ' be found first. FromArgb(Integer) reads the value as packed 32-bit ARGB with alpha
            ' in the top byte, so &HFF0000 with no alpha byte comes out as a fully transparent
            ' red.
            Color(1) = System.Drawing.Color.FromArgb(C1)
            Color(2) = System.Drawing.Color.FromArgb(C2)
            Color(3) = System.Drawing.Color.FromArgb(C3)
            Color(4) = System.Drawing.Color.FromArgb(C4)
            Color(5) = System.Drawing.Color.FromArgb(C5)
            ReDim Position(N)
            Position(1) = 0.0
            Position(2) = 0.25
            Position(3) = 0.5
            Position(4) = 0.75
            Position(5) = 1
        End Sub

        ''' <summary>
        ''' Same five-stop layout as the Integer overload, storing the given Color values without
        ''' conversion.
        ''' </summary>
        Friend Sub SetColors(ByVal C1 As Color, ByVal C2 As Color, ByVal C3 As Color, ByVal C4 As Color, ByVal C5 As Color)
            Version = 0
            N = 5
            ReDim Color(N)
            Color(1) = C1
            Color(2) = C2
            Color(3) = C3
            Color(4) = C4
            Color(5) = C5
            ReDim Position(N)
            Position(1) = 0.0
            Position(2) = 0.25
            Position(3) = 0.5
            Position(4) = 0.75
            Position(5) = 1
        End Sub

        ''' <summary>
        ''' Six stops spaced 0.2 apart, so stop k sits at (k - 1) / 5; for example stop 4 lands at
        ''' 0.6.
        ''' </summary>
        Friend Sub SetColors(ByVal C1 As Integer, ByVal C2 As Integer, ByVal C3 As Integer, ByVal C4 As Integer, ByVal C5 As Integer, ByVal C6 As Integer)
            Version = 0
            N = 6
            ReDim Color(N)
            Color(1) = System.Drawing.Color.FromArgb(C1)
            Color(2) = System.Drawing.Color.FromArgb(C2)
            Color(3) = System.Drawing.Color.FromArgb(C3)
            Color(4) = System.Drawing.Color.FromArgb(C4)
            Color(5) = System.Drawing.Color.FromArgb(C5)
            Color(6) = System.Drawing.Color.FromArgb(C6)
            ReDim Position(N)
            Position(1) = 0.0
            Position(2) = 0.2
            Position(3) = 0.4
            Position(4) = 0.6
            Position(5) = 0.8
            Position(6) = 1
        End Sub

        ''' <summary>
        ''' Color-valued twin of the six-stop overload, with the same positions.
        ''' </summary>
        Friend Sub SetColors(ByVal C1 As Color, ByVal C2 As Color, ByVal C3 As Color, ByVal C4 As Color, ByVal C5 As Color, ByVal C6 As Color)
            Version = 0
            N = 6
            ReDim Color(N)
            Color(1) = C1
            Color(2) = C2
            Color(3) = C3
            Color(4) = C4
            Color(5) = C5
            Color(6) = C6
            ReDim Position(N)
            Position(1) = 0.0
            Position(2) = 0.2
            Position(3) = 0.4
            Position(4) = 0.6
            Position(5) = 0.8
            Position(6) = 1
        End Sub

    End Structure

    ''' <summary>
    ''' Holds the same label layout fields as LegendGroupType below, but uses a TextPieLineStructure
    ''' for its text and has no Version or ShowGroup.
    ''' </summary>
    <Serializable()> _
    Structure LegendPieLabelGroupType : Implements System.ICloneable
        Dim TxT As TextPieLineStructure
        Dim Title As TextLineStructure
        Dim CustomFont As Integer
        Dim CustomLabel As Integer
        Dim CustomLayout As Integer
        Dim CustomLength As Integer
        Dim CustomSize As Integer
        Dim CustomWidth As Integer
        Dim CustomTitle As Integer
        Dim RefLineLabel As String
        Dim NewColumn As Integer
        Dim Show As Integer
        Dim ShowByGroups As Integer
        Dim ShowSymbols As Integer
        Dim SymbolSize As Integer
        Dim TWidth As Single
        Dim THeight As Single
        Dim TitleWidth As Single
        Dim TitleHeight As Single
        Dim Width As Integer
        Dim Length As Integer
        Dim LabelOrder As Integer
        Dim CombiningText As String
        Dim LineLength As Single
        Dim LineWidth As Single
        Dim SymRadius As Single
        Dim SymWidth As Single
        Dim SymRadiusTrend As Single
        Dim ShowVertSpace As Integer 'ENABLE OR DISABLE THE OFFSET OF GROUPS
        Dim VerticalSpace As Integer 'HOW FAR FROM TOP OF SECOND GROUP ON INCREASING COLUMN TO TOP OF FIRST GROUP, (% OF HEIGHT OF STOP&START ENTRIES W/O GROUP TITLES)

        ''' <summary>
        ''' TxT and Title are copied through their own Clone, and every other field is a value or
        ''' string copied directly.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As LegendPieLabelGroupType
            Temp.TxT = Me.TxT.Clone
            Temp.Title = Me.Title.Clone
            Temp.CustomFont = CustomFont
            Temp.CustomLabel = CustomLabel
            Temp.CustomLayout = CustomLayout
            Temp.CustomLength = CustomLength
            Temp.CustomSize = CustomSize
            Temp.CustomWidth = CustomWidth
            Temp.CustomTitle = CustomTitle
            Temp.RefLineLabel = RefLineLabel
            Temp.NewColumn = NewColumn
            Temp.Show = Show
            Temp.ShowByGroups = ShowByGroups
            Temp.ShowSymbols = ShowSymbols
            Temp.SymbolSize = SymbolSize
            Temp.TWidth = TWidth
            Temp.THeight = THeight
            Temp.TitleWidth = TitleWidth
            Temp.TitleHeight = TitleHeight
            Temp.Width = Width
            Temp.Length = Length
            Temp.LabelOrder = LabelOrder
            Temp.CombiningText = CombiningText
            Temp.LineLength = LineLength
            Temp.LineWidth = LineWidth
            Temp.SymRadius = SymRadius
            Temp.SymWidth = SymWidth
            Temp.SymRadiusTrend = SymRadiusTrend
            Temp.ShowVertSpace = ShowVertSpace
            Temp.VerticalSpace = VerticalSpace
            Clone = Temp
        End Function

    End Structure

    ''' <summary>
    ''' Grid line settings: a version, a line group, the line end extensions, and Integer colour,
    ''' pattern, active flag and width. Parse reads these back in the same field order that
    ''' Serialize writes them.
    ''' </summary>
    <Serializable()> _
        Structure GridParmsType : Implements System.ICloneable
        Dim Version As Integer
        Dim Line As LineGroupsStructure
        Dim LineAddEnds As LineAddEndsType
        Dim Color As Integer
        Dim Pattern As Integer
        Dim Active As Integer
        Dim Width As Integer

        ''' <summary>
        ''' Nested structures go through their own Clone. If one returns Nothing, the copy gets
        ''' Nothing, which for a structure variable means every field at its default.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As GridParmsType
            Temp.Version = Version
            Dim o1 As Object = Line.Clone
            Dim Temp1 As LineGroupsStructure
            If (o1 IsNot Nothing) Then
                Temp1 = DirectCast(o1, LineGroupsStructure)
            Else
                Temp1 = Nothing
            End If
            Temp.Line = Temp1
            Dim o2 As Object = LineAddEnds.Clone
            Dim Temp2 As LineAddEndsType
            If (o2 IsNot Nothing) Then
                Temp2 = DirectCast(o2, LineAddEndsType)
            Else
                Temp2 = Nothing
            End If
            Temp.LineAddEnds = Temp2
            Temp.Color = Color
            Temp.Pattern = Pattern
            Temp.Active = Active
            Temp.Width = Width
            Clone = Temp
        End Function

        ''' <summary>
        ''' Splits the text with ParseFields into Delims and reads fields from index 1. When
        ''' ParseFields reports at most one field, defaults are used: version 0, the line group
        ''' parsed from a fixed string, add-ends active with nothing added at either end, pattern 0,
        ''' and Active and Width set to 1. Color is not assigned in that branch and keeps its
        ''' previous value.
        ''' </summary>
        Friend Sub Parse(ByVal Line As String)
            Dim Delims() As String = {Chr(9)}
            Dim N As Integer = LineParser.ParseFields(Line, Tolerances.GridParmsSeparator, Delims)
            If N <= 1 Then
                Version = 0
                ' Me is required because the parameter named Line hides the Line field inside this
                ' method.
                Me.Line.Parse("1  True  11111111  Color.Gray  0.1  Color.LightGray  0.6  Solid  1")
                Me.LineAddEnds.Active = 1
                Me.LineAddEnds.AddToStart = 0
                Me.LineAddEnds.AddToEnd = 0
                Pattern = 0
                Active = 1
                Width = 1
            Else
                Dim Ptr As Integer = 0
                Ptr = Ptr + 1
                Version = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                Me.Line.Parse(Delims(Ptr))
                Ptr = Ptr + 1
                ' The add-ends are read with Deserialize while the line group uses Parse. The
                ' field order here must match Serialize exactly, or every later field shifts by
                ' one.
                Me.LineAddEnds.Deserialize(Delims(Ptr))
                Ptr = Ptr + 1
                Color = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                Pattern = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                Active = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                Width = ColorConversion.ToDouble2(Delims(Ptr))
            End If
        End Sub

        ''' <summary>
        ''' Writes Version, the line group, the add-ends, Color, Pattern, Active and Width in the
        ''' order Parse reads them.
        ''' </summary>
        Friend Function Serialize() As String
            Dim d As String = Tolerances.GridParmsSeparator
            Return Version.ToString & d & Line.Serialize() & d & LineAddEnds.Serialize() & d & Color.ToString & d & Pattern.ToString & d & Active.ToString & d & Width.ToString
        End Function

        ''' <summary>
        ''' The default grid that Parse gives for an empty string, with Active set to a. Init,
        ''' Reset, Defaults, Make, SetValues, DefinePen and Erase_FrameStructure are the same setting.
        ''' </summary>
        Friend Sub Initialize(ByVal a As Integer)
            Parse("")
            ' Active is assigned after Parse because Parse's default branch forces it to 1, which
            ' would otherwise replace the caller's value.
            Active = a
        End Sub

        ''' <summary>
        ''' This and the following wrappers forward unchanged to Initialize, so changing the default
        ''' grid means changing Parse's default branch.
        ''' </summary>
        Friend Sub Init(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Reset(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Defaults(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Make(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub SetValues(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub DefinePen(ByVal a As Integer)
            Initialize(a)
        End Sub

        Friend Sub Erase_FrameStructure(ByVal a As Integer)
            Initialize(a)
        End Sub

    End Structure

''' <summary>
''' Text, title and layout flags for one legend label group, plus a Version and a ShowGroup flag.
''' LegendBPType.Parse fills all of it except CustomWidth, CustomLength and ShowGroup.
''' </summary>
<Serializable()> _
    Structure LegendGroupType : Implements System.ICloneable

        Dim Version As Integer
        Dim TxT As TextLineStructure
        Dim Title As TextLineStructure
        Dim CustomFont As Integer
        Dim CustomLabel As Integer
        Dim CustomLayout As Integer
        Dim CustomLength As Integer
        Dim CustomSize As Integer
        Dim CustomWidth As Integer
        Dim CustomTitle As Integer
        Dim RefLineLabel As String
        Dim NewColumn As Integer
        Dim Show As Integer
        Dim ShowByGroups As Integer
        Dim ShowSymbols As Integer
        Dim SymbolSize As Integer
        Dim TWidth As Single
        Dim THeight As Single
        Dim TitleWidth As Single
        Dim TitleHeight As Single
        Dim Width As Integer
        Dim Length As Integer
        Dim LabelOrder As Integer
        Dim CombiningText As String
        Dim LineLength As Single
        Dim LineWidth As Single
        Dim SymRadius As Single
        Dim SymWidth As Single
        Dim SymRadiusTrend As Single
        Dim ShowVertSpace As Integer 'enable or disable the offset of groups
        Dim VerticalSpace As Integer 'how far from top of second group on increasing column to top of first group, (% of height of stop&start entries w/o group titles)
        Dim ShowGroup As Boolean

        ''' <summary>
        ''' Text and title go through their own Clone with a Nothing fallback to the default
        ''' structure, and the rest is copied field by field.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As LegendGroupType
            Temp.Version = Version
            Dim o1 As Object = TxT.Clone
            Dim Temp1 As TextLineStructure
            If (o1 IsNot Nothing) Then
                Temp1 = DirectCast(o1, TextLineStructure)
            Else
                Temp1 = Nothing
            End If
            Temp.TxT = Temp1
            Dim o2 As Object = Title.Clone
            Dim Temp2 As TextLineStructure
            If (o2 IsNot Nothing) Then
                Temp2 = DirectCast(o2, TextLineStructure)
            Else
                Temp2 = Nothing
            End If
            Temp.Title = Temp2
            Temp.CustomFont = CustomFont
            Temp.CustomLabel = CustomLabel
            Temp.CustomLayout = CustomLayout
            Temp.CustomLength = CustomLength
            Temp.CustomSize = CustomSize
            Temp.CustomWidth = CustomWidth
            Temp.CustomTitle = CustomTitle
            Temp.RefLineLabel = RefLineLabel
            Temp.NewColumn = NewColumn
            Temp.Show = Show
            Temp.ShowByGroups = ShowByGroups
            Temp.ShowSymbols = ShowSymbols
            Temp.SymbolSize = SymbolSize
            Temp.TWidth = TWidth
            Temp.THeight = THeight
            Temp.TitleWidth = TitleWidth
            Temp.TitleHeight = TitleHeight
            Temp.Width = Width
            Temp.Length = Length
            Temp.LabelOrder = LabelOrder
            Temp.CombiningText = CombiningText
            Temp.LineLength = LineLength
            Temp.LineWidth = LineWidth
            Temp.SymRadius = SymRadius
            Temp.SymWidth = SymWidth
            Temp.SymRadiusTrend = SymRadiusTrend
            Temp.ShowVertSpace = ShowVertSpace
            Temp.VerticalSpace = VerticalSpace
            Temp.ShowGroup = ShowGroup
            Clone = Temp
        End Function

    End Structure

<Serializable()> _
    Partial Structure LegendBPType : Implements System.ICloneable
        ''' <summary>
        ''' Version, Active, LabColorSource and DisplayAs are read as plain integers by Parse, which
        ''' gives them no further meaning.
        ''' </summary>
        Dim Version As Integer
        Dim Active As Integer
        Dim LabColorSource As Integer
        ''' <summary>
        ''' NumLab is the highest index of Lab, not its count: Parse does ReDim Lab(NumLab), which
        ''' gives NumLab + 1 entries.
        ''' </summary>
        Dim NumLab As Integer
        Dim DisplayAs As Integer
        Dim Lab() As LegendGroupType
        Dim SegLabel() As String

        ''' <summary>
        ''' New gives a zeroed copy whose arrays are Nothing, so a Nothing Lab or SegLabel stays
        ''' Nothing in the copy. Lab is sized from its own upper bound, not from NumLab, and each
        ''' label is cloned in turn. SegLabel uses Array.Clone, a shallow copy, which is enough
        ''' because strings are immutable.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Dim Temp As New LegendBPType
            Temp.Version = Version
            Temp.Active = Active
            Temp.LabColorSource = LabColorSource
            Temp.NumLab = NumLab
            Temp.DisplayAs = DisplayAs
            If Lab IsNot Nothing Then
                Dim N As Integer = Lab.GetUpperBound(0)
                ReDim Temp.Lab(N)
                Dim I As Integer
                For I = 0 To N
                    Dim o1 As Object = Lab(I).Clone
                    Dim Temp1 As LegendGroupType
                    If (o1 IsNot Nothing) Then
                        Temp1 = DirectCast(o1, LegendGroupType)
                    Else
                        Temp1 = Nothing
                    End If
                    Temp.Lab(I) = Temp1
                Next I
            End If
            If SegLabel IsNot Nothing Then Temp.SegLabel = CType(SegLabel.Clone, String())
            Clone = Temp
        End Function

        ''' <summary>
        ''' With at most four fields, builds 16 default labels at indices 0 to 15. Otherwise it
        ''' reads a five-field header and then 16 fields per label. For example, NumLab = 2 gives
        ''' three labels: the header uses indices 1 to 5, label 0 uses 6 to 21, and label 2 ends at
        ''' index 53.
        ''' </summary>
        Friend Sub Parse(ByVal line As String)
            Dim Delims() As String = {Chr(9)}
            Dim N As Integer = LineParser.ParseFields(line, Tolerances.LegendBPSeparator, Delims)
            If N <= 4 Then
                Version = 0
                Active = 0
                DisplayAs = 0
                LabColorSource = 0
                NumLab = 15
                ReDim Lab(NumLab)
                Dim I As Integer
                For I = 0 To NumLab
                    With Lab(I)
                        ' Default labels are named Label0 to Label15, and text and title get
                        ' ResetLayout(2). Fields not assigned here, such as CustomSize,
                        ' RefLineLabel and ShowGroup, stay at the defaults that ReDim just
                        ' created.
                        .TxT.Init(1, "Label" & I.ToString)
                        .Title.Init(1, "")
                        .TxT.ResetLayout(2)
                        .Title.ResetLayout(2)
                        .Show = 1
                        .CustomLabel = 0
                        .CustomFont = 0
                        .CustomWidth = 0
                        .CustomLength = 0
                        .CustomLayout = 0
                        .CustomTitle = 0
                        .ShowByGroups = 0
                        .SymbolSize = 100
                        .LabelOrder = 0
                        .CombiningText = ""
                        .ShowSymbols = 0
                        .NewColumn = 0
                        .ShowVertSpace = 0
                        .VerticalSpace = 10
                    End With
                Next I
            Else
                Dim Ptr As Integer = 0
                Ptr = Ptr + 1
                ' The header order is Version, Active, DisplayAs, LabColorSource, NumLab, which
                ' differs from the declaration order, so any writer must emit the fields in this
                ' order.
                Version = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                Active = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                DisplayAs = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                LabColorSource = ColorConversion.ToDouble2(Delims(Ptr))
                Ptr = Ptr + 1
                NumLab = ColorConversion.ToDouble2(Delims(Ptr))
                ' The size comes from the text itself and earlier labels are discarded. A NumLab
                ' of 0 still yields one label.
                ReDim Lab(NumLab)
                Dim I As Integer
                For I = 0 To NumLab
                    Ptr = Ptr + 1
                    ' Per label, the order is text, title, CustomFont, CustomLabel, CustomLayout,
                    ' CustomSize, CustomTitle, Show, ShowByGroups, LabelOrder, CombiningText,
                    ' ShowSymbols, SymbolSize, NewColumn, ShowVertSpace and VerticalSpace.
                    ' CustomWidth and CustomLength are not in the string and stay 0 from the
                    ' ReDim.
                    Lab(I).TxT.ParseFromString(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).Title.ParseFromString(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).CustomFont = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).CustomLabel = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).CustomLayout = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).CustomSize = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).CustomTitle = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).Show = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).ShowByGroups = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).LabelOrder = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    ' CombiningText is the one per-label field taken as raw text without numeric
                    ' conversion.
                    Lab(I).CombiningText = Delims(Ptr)
                    Ptr = Ptr + 1
                    Lab(I).ShowSymbols = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).SymbolSize = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).NewColumn = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).ShowVertSpace = ColorConversion.ToDouble2(Delims(Ptr))
                    Ptr = Ptr + 1
                    Lab(I).VerticalSpace = ColorConversion.ToDouble2(Delims(Ptr))
                    ' RefLineLabel is not stored in the string and is reset to empty for every
                    ' parsed label.
                    Lab(I).RefLineLabel = ""
                Next I
            End If
        End Sub

    End Structure

    ''' <summary>
    ''' Measured sizes and offsets for one legend entry: heights, widths, a vertical position,
    ''' horizontal offsets for the entry, text and symbols, and an Integer vertical spacing. It has
    ''' no parsing, and Clone is a plain field copy.
    ''' </summary>
    <Serializable()> _
        Structure LegendEntryStructure : Implements System.ICloneable
            Dim Height As Single
            Dim TitleHeight As Single
            Dim TitleWidth As Single
            Dim MaxHeight As Single
            Dim MaxTitleHeight As Single
            Dim WidthText As Single
            Dim WidthSymbol As Single
            Dim WidthEntry As Single
            Dim Vert As Single
            Dim Hort As Single   'Horizontal position offset
            Dim HortText As Single   'Horizontal offset for texts
            Dim HortSymbol As Single 'Horizontal offset for symbols
            Dim SymbolSpace As Single 'Width needed for symbols
            Dim VerticalSpace As Integer  'Vertical spacing for text

            Friend Function Clone() As Object Implements System.ICloneable.Clone
                Dim Temp As LegendEntryStructure
                Temp.Height = Height
                Temp.TitleHeight = TitleHeight
                Temp.TitleWidth = TitleWidth
                Temp.MaxHeight = MaxHeight
                Temp.MaxTitleHeight = MaxTitleHeight
                Temp.WidthText = WidthText
                Temp.WidthSymbol = WidthSymbol
                Temp.WidthEntry = WidthEntry
                Temp.Vert = Vert
                Temp.Hort = Hort
                Temp.HortText = HortText
                Temp.HortSymbol = HortSymbol
                Temp.SymbolSpace = SymbolSpace
                Temp.VerticalSpace = VerticalSpace
                Clone = Temp
            End Function

    End Structure

End Module
End Namespace
