' Holds axis limits and group counts for chart data, stored as text split by
' ReportSettings.LimitsDelimiter. Parse and Serialize use the same field order, so text written by
' Serialize reads back through Parse, and the last two fields are optional on read. A second
' structure holds factor counts and copies them field by field in Clone.
Option Explicit On
Namespace Charting
Partial Module ChartStructures
   <Serializable()> _
   Public Structure DataLimitsType
      Implements ICloneable

      Dim Version As Integer
      Dim Custom As Integer
      Dim NumGroups As Integer
      Dim NumSubGroups As Integer
      Dim NumPointsPerGroup As Integer
      Dim YMin As Double
      Dim YMax As Double
      Dim XMin As Double
      Dim XMax As Double
      Dim YIntsOnly As Integer
      Dim XIntsOnly As Integer

#Region "Cloning Functions"

      ''' <summary>
      ''' All fields are value types, so MemberwiseClone already gives a fully independent copy.
      ''' </summary>
      Public Function Clone() As Object Implements System.ICloneable.Clone
         Return Me.MemberwiseClone
      End Function

#End Region

#Region "Methods"


      Friend Sub Parse(ByVal S As String)
         Dim E() As String = {""}
         Dim Ec As Integer = LineParser.ParseFields(S, ReportSettings.LimitsDelimiter, E)
         ' Fewer than 9 fields cannot hold the required values, so defaults apply instead: 3
         ' groups, 1 subgroup, 20 points per group, and X and Y ranges of 0 to 100.
         If Ec < 9 Then
            Version = 0
            NumGroups = 3
            NumSubGroups = 1
            NumPointsPerGroup = 20
            Custom = 0
            XMin = 0
            XMax = 100
            XIntsOnly = 0
            YMin = 0
            YMax = 100
            YIntsOnly = 0
            Exit Sub
         End If
         ' NVer is incremented before each read, so fields come from index 1 upward and Ec is the
         ' last usable index.
         Dim NVer As Integer = 0
         NVer += 1 : Version = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : NumGroups = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : NumSubGroups = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : NumPointsPerGroup = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : XMin = ColorConversion.ToDouble2(E(NVer))
         NVer += 1 : XMax = ColorConversion.ToDouble2(E(NVer))
         NVer += 1 : XIntsOnly = CInt(ColorConversion.ToDouble2(E(NVer)))
         NVer += 1 : YMin = ColorConversion.ToDouble2(E(NVer))
         NVer += 1 : YMax = ColorConversion.ToDouble2(E(NVer))
         ' YIntsOnly and Custom are read only when present. With Ec = 9 both become 0, and with Ec
         ' = 10 only Custom does, so older, shorter text still parses.
         NVer += 1 : If NVer <= Ec Then YIntsOnly = CInt(ColorConversion.ToDouble2(E(NVer))) Else YIntsOnly = 0
         NVer += 1 : If NVer <= Ec Then Custom = CInt(ColorConversion.ToDouble2(E(NVer))) Else Custom = 0
      End Sub

      ''' <summary>
      ''' Writes the fields in Parse's order with Custom last, giving 11 fields that Parse reads in
      ''' full.
      ''' </summary>
      Friend Function Serialize() As String
         Dim D As String = ReportSettings.LimitsDelimiter
         Dim S As String
         S = Version.ToString & D & NumGroups.ToString
         S = S & D & NumSubGroups.ToString
         S = S & D & NumPointsPerGroup.ToString
         S = S & D & XMin.ToString
         S = S & D & XMax.ToString
         S = S & D & XIntsOnly.ToString
         S = S & D & YMin.ToString
         S = S & D & YMax.ToString
         S = S & D & YIntsOnly.ToString
         S = S & D & Custom.ToString
         Return S
      End Function


#End Region
   End Structure

   <Serializable()> _
   Partial Public Structure DataLimitsMosaicType
      Implements ICloneable


       ''' <summary>
       ''' Returns a boxed copy that callers cast back to DataLimitsMosaicType. Structure fields go through their own
       ''' Clone and arrays are copied, so the copy shares nothing with the original.
       ''' </summary>
       Friend Function Clone() As Object Implements ICloneable.Clone
           Dim Copy As New DataLimitsMosaicType
           With Copy
               .Version = Version
               .NumFactor1 = NumFactor1
               .NumFactor2 = NumFactor2
               .NumFactor3 = NumFactor3
               .NumFactor4 = NumFactor4
           End With
           Return Copy
       End Function
   End Structure



End Module
End Namespace
