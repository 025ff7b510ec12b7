Namespace Charting
Partial Friend NotInheritable Class ReportTableBuilder
  Private Sub BuildLongestSequence()
    Level = 0
    ' Rows gathers each distinct non-Nothing value of Scratch once, in first-seen order, in slots
    ' 1 to Level, so Scratch A, B, A, C gives Rows A, B, C and Level 3.
    ReDim Rows(_sampleCount)
    Dim pos() As Integer
    If Not Horizon <= 0 Then
      For LastRank = 1 To _sampleCount Step 1
        If Not Scratch(LastRank) Is _
        Nothing Then
          _currentValue = Scratch(LastRank)
          Width = Level
          If Width > 0 Then
            Stride = 0
            ' Setting CurrentRank to Width ends the search at the first match, and Stride 1 marks
            ' the value as already stored.
            For CurrentRank = 1 To Width Step 1
              If _currentValue = Rows(CurrentRank) _
              Then
                Stride = 1
                CurrentRank = Width
              End If
            Next CurrentRank
            If Stride = 0 Then
              Width = Width + _
              1
              Rows(Width) = _
              _currentValue
              Level = Width
            End If
          Else
            Level = 1
            Rows(1) = _currentValue
          End If
        End If
      Next LastRank
      LastVisible = 0
      ' LastVisible becomes k when Level equals 2^k, for example 2 for Level 4, and stays 0
      ' otherwise, as for Level 3.
      For CurrentRank = 0 To Level Step 1
        If (2 ^ CurrentRank = Level) Then
          LastVisible = CurrentRank
          CurrentRank = Level
        End If
      Next CurrentRank
      LastIndex = Level - 1
    Else
      LastVisible = 0
      Level = 1
    End If
    If Not Horizon <= 0 Then
      ReDim Extras(Level)
      ReDim pos(Level)
      For CurrentRank = 1 To Level _
      Step 1
        Extras(CurrentRank) = _
        Rows(CurrentRank)
      Next CurrentRank
      ' Rows is rebuilt so that slot i holds Extras(pos(i)), the order that this call writes into
      ' pos.
      Call StorageHelper.ReorderMatches(Level, Extras, pos, DataValues(Horizon) _
      )
      ReDim Rows(Level)
      For CurrentRank = 1 To Level _
      Step 1
        Rows(CurrentRank) = _
        Extras(pos(CurrentRank))
      Next CurrentRank
      Extras = Nothing
      Array.Clear(pos, 0, pos.Length)
      ReDim Ends(_sampleCount)
      For LastRank = 1 To _sampleCount _
      Step 1
        ' AppHelpers.Tick runs once every 20 samples during the lookup.
        If LastRank Mod 20 = 0 Then
          AppHelpers.Tick()
        End If
        ' Ends maps each sample to its slot in the reordered Rows; a sample that matches no slot
        ' leaves 0, which sets the error and stops the build.
        For FirstVisible = 1 To Level _
        Step 1
          If Rows(FirstVisible) = _
          Scratch(LastRank) Then
            Ends(LastRank) = _
            FirstVisible
            FirstVisible = Level
          End If
        Next FirstVisible
        If Ends(LastRank) = 0 _
        Then
          _errorMessage = StringTable2.GetText(909612)
          Exit Sub
        End If
      Next LastRank
    End If
  End Sub
End Class
End Namespace
