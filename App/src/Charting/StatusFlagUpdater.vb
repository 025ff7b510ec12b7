Namespace Charting
''' <summary>
''' Friend NotInheritable means the class is visible only inside its own assembly and cannot be
''' subclassed. SetSectionFlags is its one method, and it reads and writes only Metrics; none of the
''' other fields take part in it.
''' </summary>
Friend NotInheritable Class StatusFlagUpdater
    Dim bootKind As Network.BootType
    Dim printMode As Integer
    Dim errorMessage As String   '### TITLE

    Dim panel As BRAVATRO.PanelFrm   '--- Display Panel...
    Dim reportWriter As PlotData.HeType
    Dim itemCount As Integer
    Dim dataRecords() As PlotData.VariableInfo
    Dim rowValues() As Object
    ''' <summary>
    ''' SetSectionFlags reads the numbered Proc fields of this object and writes its flag fields.
    ''' Those flags are the method's only output, so whatever reads them must see this same Metrics
    ''' instance.
    ''' </summary>
    Dim Metrics As Statistics.AnalysisInput
    Dim messages() As String
    Dim rulers() As PlotData.RulerType
    Dim sectionCount As Integer
    Dim sectionList() As PlotData.SectionListType
    Dim stepSize As Integer   '--- ProcessBar Step Size

    Dim progressValue As Integer
    Dim elapsedTime As Double '--- Time...

    Dim tableSettings As PlotData.AnalysisRow
    Dim captionText As String
    Dim labelsExtra() As String

    '--------------------
    Private Sub SetSectionFlags()
        ' Metrics is a field, not a property, so assignments inside this With land on the field
        ' itself whether AnalysisInput is a class or a structure. If it is a class and the field
        ' is Nothing, the first member access throws a NullReferenceException.
        With Metrics

            ' For integers the Or is bitwise, and the result is nonzero exactly when at least one
            ' operand is nonzero, so each test reads as "any of these is set". Proc001 to Proc008
            ' split across three flags: General takes 001 to 003, Column 004 and 005, and Response
            ' 006 to 008.
            If (.Proc001 Or .Proc002 Or .Proc003) <> 0 Then
                .GeneralFlag = 1 '### GENERAL
            End If
            If (.Proc004 Or .Proc005) <> 0 Then
                .ColumnFlag = 1 '### COLUMN
            End If
            If (.Proc006 Or .Proc007 Or .Proc008) <> 0 Then
                .ResponseFlag = 1 '### RESPONSE
            End If

            ' ChartFlag covers the contiguous run Proc009 to Proc029.
            If (.Proc009 Or .Proc010 _
              Or .Proc011 Or .Proc012 Or .Proc013 Or .Proc014 _
              Or .Proc015 Or .Proc016 Or .Proc017 Or .Proc018 _
              Or .Proc019 Or .Proc020 Or .Proc021 Or .Proc022 _
              Or .Proc023 Or .Proc024 Or .Proc025 Or .Proc026 _
              Or .Proc027 Or .Proc028 Or .Proc029) <> 0 Then
                .ChartFlag = 1 '### CHART
            End If

            ' GroupFlag covers the contiguous run Proc030 to Proc094, and LevelFlag below covers
            ' Proc095 to Proc166. The ranges do not overlap, so any field from 030 to 166 raises
            ' exactly one of the two.
            If (.Proc030 Or .Proc031 Or .Proc032 Or .Proc033 Or .Proc034 Or .Proc035 Or .Proc036 Or .Proc037 _
              Or .Proc038 Or .Proc039 Or .Proc040 Or .Proc041 Or .Proc042 Or .Proc043 Or .Proc044 Or .Proc045 _
              Or .Proc046 Or .Proc047 Or .Proc048 Or .Proc049 Or .Proc050 Or .Proc051 Or .Proc052 Or .Proc053 _
              Or .Proc054 Or .Proc055 Or .Proc056 Or .Proc057 Or .Proc058 Or .Proc059 Or .Proc060 Or .Proc061 _
              Or .Proc062 Or .Proc063 Or .Proc064 Or .Proc065 Or .Proc066 Or .Proc067 Or .Proc068 Or .Proc069 _
              Or .Proc070 Or .Proc071 Or .Proc072 Or .Proc073 Or .Proc074 Or .Proc075 Or .Proc076 Or .Proc077 _
              Or .Proc078 Or .Proc079 Or .Proc080 Or .Proc081 Or .Proc082 Or .Proc083 Or .Proc084 Or .Proc085 _
              Or .Proc086 Or .Proc087 Or .Proc088 Or .Proc089 Or .Proc090 Or .Proc091 Or .Proc092 Or .Proc093 _
              Or .Proc094) <> 0 Then
                .GroupFlag = 1
            End If
            If (.Proc095 Or .Proc096 Or .Proc097 Or .Proc098 Or .Proc099 Or .Proc099 Or .Proc100 Or .Proc101 _
              Or .Proc102 Or .Proc103 Or .Proc104 Or .Proc105 Or .Proc106 Or .Proc107 Or .Proc108 Or .Proc109 _
              Or .Proc110 Or .Proc111 Or .Proc112 Or .Proc113 Or .Proc114 Or .Proc115 Or .Proc116 Or .Proc117 _
              Or .Proc118 Or .Proc119 Or .Proc120 Or .Proc121 Or .Proc122 Or .Proc123 Or .Proc124 Or .Proc125 _
              Or .Proc126 Or .Proc127 Or .Proc128 Or .Proc129 Or .Proc130 Or .Proc131 Or .Proc132 Or .Proc133 _
              Or .Proc134 Or .Proc135 Or .Proc136 Or .Proc137 Or .Proc138 Or .Proc139 Or .Proc140 Or .Proc141 _
              Or .Proc142 Or .Proc143 Or .Proc144 Or .Proc145 Or .Proc146 Or .Proc147 Or .Proc148 Or .Proc149 _
              Or .Proc150 Or .Proc151 Or .Proc152 Or .Proc153 Or .Proc154 Or .Proc155 Or .Proc156 Or .Proc157 _
              Or .Proc158 Or .Proc159 Or .Proc160 Or .Proc161 Or .Proc162 Or .Proc163 Or .Proc164 Or .Proc165 _
              Or .Proc166) <> 0 Then
                .LevelFlag = 1
            End If
            ' The Factor, Series and Subject lists share no field and together cover Proc030 to
            ' Proc166. Factor takes 030-040, 057-062, 095-109 and 126-134; Series takes 041-048,
            ' 063-094, 110-117 and 135-166; Subject takes 049-056 and 118-125. These lists are not
            ' in numeric order, so check by number when editing them.
            If (.Proc095 Or .Proc096 Or .Proc097 Or .Proc098 Or .Proc099 Or .Proc100 Or .Proc101 Or .Proc030 _
              Or .Proc031 Or .Proc032 Or .Proc033 Or .Proc034 Or .Proc102 Or .Proc103 Or .Proc104 Or .Proc105 _
              Or .Proc035 Or .Proc036 Or .Proc037 Or .Proc106 Or .Proc107 Or .Proc108 Or .Proc109 Or .Proc038 _
              Or .Proc039 Or .Proc040 Or .Proc126 Or .Proc057 Or .Proc127 Or .Proc128 Or .Proc060 Or .Proc129 _
              Or .Proc058 Or .Proc130 Or .Proc131 Or .Proc061 Or .Proc132 Or .Proc059 Or .Proc133 Or .Proc134 _
              Or .Proc062) <> 0 Then
                .FactorFlag = 1 '### FACTOR
            End If

            If (.Proc110 Or .Proc111 Or .Proc112 Or .Proc041 Or .Proc042 Or .Proc043 Or .Proc113 Or .Proc114 _
              Or .Proc115 Or .Proc044 Or .Proc045 Or .Proc046 Or .Proc116 Or .Proc117 Or .Proc047 Or .Proc048 _
              Or .Proc063 Or .Proc064 Or .Proc065 Or .Proc066 Or .Proc067 Or .Proc068 Or .Proc069 Or .Proc070 _
              Or .Proc071 Or .Proc072 Or .Proc073 Or .Proc074 Or .Proc075 Or .Proc076 Or .Proc077 Or .Proc078 _
              Or .Proc079 Or .Proc080 Or .Proc081 Or .Proc082 Or .Proc083 Or .Proc084 Or .Proc085 Or .Proc086 _
              Or .Proc087 Or .Proc088 Or .Proc089 Or .Proc090 Or .Proc091 Or .Proc092 Or .Proc093 Or .Proc094 _
              Or .Proc135 Or .Proc136 Or .Proc137 Or .Proc138 Or .Proc139 Or .Proc140 Or .Proc141 Or .Proc142 _
              Or .Proc143 Or .Proc144 Or .Proc145 Or .Proc146 Or .Proc147 Or .Proc148 Or .Proc149 Or .Proc150 _
              Or .Proc151 Or .Proc152 Or .Proc153 Or .Proc154 Or .Proc155 Or .Proc156 Or .Proc157 Or .Proc158 _
              Or .Proc159 Or .Proc160 Or .Proc161 Or .Proc162 Or .Proc163 Or .Proc164 Or .Proc165 Or .Proc166) <> 0 Then
                .SeriesFlag = 1 '### SERIES
            End If

            ' TableFlag draws only from the Factor and Series ranges: 030-034, 041-048, 057, 060,
            ' 095-101, 110-117 and 126-128. No Subject field and no field from 001 to 029 raises
            ' it.
            If (.Proc095 Or .Proc096 Or .Proc097 Or .Proc098 Or .Proc099 Or .Proc100 Or .Proc101 Or .Proc030 _
              Or .Proc031 Or .Proc032 Or .Proc033 Or .Proc034 Or .Proc110 Or .Proc111 Or .Proc112 Or .Proc041 _
              Or .Proc042 Or .Proc043 Or .Proc126 Or .Proc057 Or .Proc113 Or .Proc114 Or .Proc115 Or .Proc044 _
              Or .Proc045 Or .Proc046 Or .Proc116 Or .Proc117 Or .Proc047 Or .Proc048 Or .Proc127 Or .Proc128 _
              Or .Proc060) <> 0 Then
                .TableFlag = 1 '### TABLE
            End If

            ' EffectFlag and CauseFlag share no field. Effect takes 035-037, 058, 061, 063-070,
            ' 079-086, 102-105, 129-131, 135-142 and 151-158, while Cause takes the matching
            ' 038-040, 059, 062, 071-078, 087-094, 106-109, 132-134, 143-150 and 159-166. Some
            ' fields raise neither flag, for instance Proc030 and Proc041.
            If (.Proc102 Or .Proc103 Or .Proc104 Or .Proc105 Or .Proc035 Or .Proc036 Or .Proc037 Or .Proc129 _
              Or .Proc058 Or .Proc130 Or .Proc131 Or .Proc061 Or .Proc063 Or .Proc064 Or .Proc065 Or .Proc066 _
              Or .Proc067 Or .Proc068 Or .Proc069 Or .Proc070 Or .Proc079 Or .Proc080 Or .Proc081 Or .Proc082 _
              Or .Proc083 Or .Proc084 Or .Proc085 Or .Proc086 Or .Proc135 Or .Proc136 Or .Proc137 Or .Proc138 _
              Or .Proc139 Or .Proc140 Or .Proc141 Or .Proc142 Or .Proc151 Or .Proc152 Or .Proc153 Or .Proc154 _
              Or .Proc155 Or .Proc156 Or .Proc157 Or .Proc158) <> 0 Then
                .EffectFlag = 1 '### EFFECT
            End If

            If (.Proc106 Or .Proc107 Or .Proc108 Or .Proc109 Or .Proc038 Or .Proc039 Or .Proc040 _
             Or .Proc132 Or .Proc059 Or .Proc133 Or .Proc134 Or .Proc062 Or .Proc071 Or .Proc072 Or .Proc073 _
             Or .Proc074 Or .Proc075 Or .Proc076 Or .Proc077 Or .Proc078 Or .Proc087 Or .Proc088 Or .Proc089 _
             Or .Proc090 Or .Proc091 Or .Proc092 Or .Proc093 Or .Proc094 Or .Proc143 Or .Proc144 Or .Proc145 _
             Or .Proc146 Or .Proc147 Or .Proc148 Or .Proc149 Or .Proc150 Or .Proc159 Or .Proc160 _
             Or .Proc161 Or .Proc162 Or .Proc163 Or .Proc164 Or .Proc165 Or .Proc166) <> 0 Then
                .CauseFlag = 1 '### CAUSE
            End If

            If (.Proc118 Or .Proc119 Or .Proc120 Or .Proc049 Or .Proc050 Or .Proc051 Or .Proc121 Or .Proc122 _
              Or .Proc123 Or .Proc052 Or .Proc053 Or .Proc054 Or .Proc124 Or .Proc125 Or .Proc055 Or .Proc056) <> 0 Then
                .SubjectFlag = 1 '### SUBJECT
            End If
            ' The eight tests from AnovaFlag to MaFlag follow one pattern. Flag k, counting 0 for
            ' Anova up to 7 for Ma, lists Proc041+k, Proc049+k, Proc063+k, Proc071+k, Proc079+k
            ' and Proc087+k; for example, RaFlag is k=3 and lists 044, 052, 066, 074, 082 and 090.
            ' Each field in those six runs of eight raises exactly one of these flags, and fields
            ' outside the runs raise none.
            If (.Proc041 Or .Proc079 Or .Proc087 Or .Proc063 Or .Proc071 Or .Proc049) <> 0 Then
                .AnovaFlag = 1 '### ANOVA
            End If
            If (.Proc042 Or .Proc080 Or .Proc088 Or .Proc064 Or .Proc072 Or .Proc050) <> 0 Then
                .MixedFlag = 1 '### MIXED
            End If
            If (.Proc043 Or .Proc081 Or .Proc089 Or .Proc065 Or .Proc073 Or .Proc051) <> 0 Then
                .GlcFlag = 1 '### GLC
            End If
            If (.Proc044 Or .Proc082 Or .Proc090 Or .Proc066 Or .Proc074 Or .Proc052) <> 0 Then
                .RaFlag = 1 '### RA
            End If
            If (.Proc045 Or .Proc083 Or .Proc091 Or .Proc067 Or .Proc075 Or .Proc053) <> 0 Then
                .CaFlag = 1 '### CA
            End If
            If (.Proc046 Or .Proc084 Or .Proc092 Or .Proc068 Or .Proc076 Or .Proc054) <> 0 Then
                .VcFlag = 1 '### VC
            End If
            If (.Proc047 Or .Proc085 Or .Proc093 Or .Proc069 Or .Proc077 Or .Proc055) <> 0 Then
                .BayesianFlag = 1 '### BAYESIAN
            End If
            If (.Proc048 Or .Proc086 Or .Proc094 Or .Proc070 Or .Proc078 Or .Proc056) <> 0 Then
                .MaFlag = 1 '### MA
            End If

            ' Among the first 29 fields, EFlag takes 001, 004, 006 and 009-015. For example, with
            ' only Proc041 nonzero the method raises GroupFlag, SeriesFlag, TableFlag, AnovaFlag
            ' and EFlag, and leaves every other flag as it was.
            If (.Proc030 Or .Proc031 Or .Proc032 Or .Proc033 Or .Proc034 Or .Proc035 Or .Proc036 Or .Proc037 _
              Or .Proc038 Or .Proc039 Or .Proc040 Or .Proc041 Or .Proc042 Or .Proc043 Or .Proc049 Or .Proc050 _
              Or .Proc051 Or .Proc063 Or .Proc064 Or .Proc065 Or .Proc071 Or .Proc072 Or .Proc073 Or .Proc079 _
              Or .Proc080 Or .Proc081 Or .Proc087 Or .Proc088 Or .Proc089 Or .Proc095 Or .Proc096 Or .Proc097 _
              Or .Proc098 Or .Proc099 Or .Proc099 Or .Proc100 Or .Proc101 Or .Proc102 Or .Proc103 Or .Proc104 _
              Or .Proc105 Or .Proc106 Or .Proc107 Or .Proc108 Or .Proc109 Or .Proc110 Or .Proc111 Or .Proc112 _
              Or .Proc118 Or .Proc119 Or .Proc120 Or .Proc135 Or .Proc136 Or .Proc137 Or .Proc144 Or .Proc145 _
              Or .Proc151 Or .Proc152 Or .Proc143 Or .Proc153 Or .Proc159 Or .Proc160 Or .Proc161 _
              Or .Proc009 Or .Proc010 Or .Proc011 Or .Proc012 Or .Proc013 Or .Proc014 Or .Proc015 Or .Proc001 _
              Or .Proc004 Or .Proc006) <> 0 Then
                .EFlag = 1 '### E
            End If
            ' Among the first 29 fields, RFlag takes 002, 005, 007 and 016-021. For example, with
            ' only Proc044 nonzero the method raises GroupFlag, SeriesFlag, TableFlag, RaFlag and
            ' RFlag.
            If (.Proc044 Or .Proc045 Or .Proc046 Or .Proc052 Or .Proc053 Or .Proc054 Or .Proc057 Or .Proc058 _
              Or .Proc059 Or .Proc066 Or .Proc067 Or .Proc068 Or .Proc074 Or .Proc075 Or .Proc076 Or .Proc082 _
              Or .Proc083 Or .Proc084 Or .Proc090 Or .Proc091 Or .Proc092 Or .Proc113 Or .Proc114 Or .Proc115 _
              Or .Proc121 Or .Proc122 Or .Proc123 Or .Proc126 Or .Proc129 Or .Proc132 Or .Proc138 Or .Proc139 _
              Or .Proc140 Or .Proc146 Or .Proc147 Or .Proc148 Or .Proc154 Or .Proc155 Or .Proc156 Or .Proc162 _
              Or .Proc163 Or .Proc164 Or .Proc016 Or .Proc017 Or .Proc018 Or .Proc019 Or .Proc020 Or .Proc021 _
              Or .Proc002 Or .Proc005 Or .Proc007) <> 0 Then
                .RFlag = 1 '### R
            End If
            ' Among the first 29 fields, SFlag takes 003, 008 and 022-029, so together with E and
            ' R every field from 001 to 029 raises exactly one of the three. For example, with
            ' only Proc003 nonzero the method raises just GeneralFlag and SFlag.
            If (.Proc047 Or .Proc048 Or .Proc055 Or .Proc056 Or .Proc060 Or .Proc061 Or .Proc062 Or .Proc069 _
             Or .Proc070 Or .Proc077 Or .Proc078 Or .Proc085 Or .Proc086 Or .Proc093 Or .Proc094 _
             Or .Proc116 Or .Proc117 Or .Proc124 Or .Proc125 Or .Proc127 Or .Proc128 Or .Proc130 Or .Proc131 _
             Or .Proc133 Or .Proc134 Or .Proc141 Or .Proc142 Or .Proc149 Or .Proc150 Or .Proc157 Or .Proc158 _
             Or .Proc165 Or .Proc166 Or .Proc022 Or .Proc023 Or .Proc024 Or .Proc025 Or .Proc026 Or .Proc027 _
             Or .Proc028 Or .Proc029 Or .Proc003 _
             Or .Proc008) <> 0 Then
                .SFlag = 1 '### S
            End If
        End With
    End Sub
End Class
End Namespace
