' Prepares category levels and reference levels for a range of model variables. Slot 0 of
' model.Cat stands for the response and maps to Vars(responseIndex); any other slot i maps to
' Vars(i + varOffset). The first loop reorders each slot's labels through its CI order and copies
' that order into the variable's Levels. The second loop then works out which level is the
' reference and stores its position in both Vars and Cat.
Namespace Charting
Partial Module RegressionEngine
    Public Sub SetupCategories(ByRef firstIndex As Integer, ByRef varOffset As Integer, ByRef lastIndex As Integer, ByRef responseIndex As Integer, ByRef category As Statistics.MLCatType, ByRef model As Statistics.MdlModelType)
        Dim sub_temp1 As Statistics.MLCatType
        Dim i, I2, k As Integer
        For i = firstIndex To lastIndex
            ' The clone keeps the labels in their original order, so reading through CI while
            ' model.Cat(i).C is overwritten in place never picks up a value that was already
            ' replaced. Because category is ByRef, it ends up holding the clone of the last slot
            ' handled.
            sub_temp1 = CType(model.Cat(i).Clone, Statistics.MLCatType)
            category = sub_temp1
            ' A predictor with fewer than two categories stops the whole setup with FormError, and
            ' later slots are left unprocessed; the response slot is exempt from this check.
            If (category.NumC < 2) And (i > 0) Then
                model.FormError = StringTable2.GetText(402307) & model.VLab(i + varOffset) & StringTable2.GetText(997821)
                Exit Sub
            End If
            If i = 0 Then
                I2 = responseIndex
            Else
                I2 = i + varOffset
            End If
            model.Vars(I2).NumLevels = category.NumC
            ReDim model.Vars(I2).Levels(category.NumC)
            For k = 1 To category.NumC
                ' Labels that look numeric are stored as Double, so later comparisons work on
                ' numbers rather than text.
                If IsNumeric(category.C(category.CI(k))) Then
                    model.Cat(i).C(k) = MathHelper.ReadDouble(category.C(category.CI(k)))
                Else
                    model.Cat(i).C(k) = category.C(category.CI(k))
                End If
                model.Vars(I2).Levels(k) = model.Cat(i).CI(k)
            Next k
        Next i

        'Go through the reference codes for each variable so that the reference index is set properly
        For i = firstIndex To lastIndex
            If i = 0 Then
                I2 = responseIndex
            Else
                I2 = i + varOffset
            End If
            ' With RefFlag 1, the stored Ref is matched against the reordered labels. The fallback
            ' runs only when RefIndex is still 0 and compares Ref with two table strings: one
            ' picks the last level, and the other picks the position one past the last with a
            ' suffixed label. Any other value falls back to the first level.
            If model.Vars(I2).RefFlag = 1 Then
                For k = 1 To model.Cat(i).NumC
                    If StatisticsFunctions.AreVariantsEqual(model.Vars(I2).Var.DataType, model.Vars(I2).Ref, model.Cat(i).C(k)) Then
                        model.Vars(I2).RefIndex = k
                        Exit For
                    End If
                Next k
                If model.Vars(I2).RefIndex = 0 Then
                    If CStr(model.Vars(I2).Ref) = StringTable2.GetText(1062387) Then
                        model.Vars(I2).RefIndex = model.Cat(i).NumC
                        model.Vars(I2).Ref = model.Cat(i).C(model.Cat(i).NumC)
                    ElseIf CStr(model.Vars(I2).Ref) = StringTable2.GetText(1062416) Then
                        model.Vars(I2).RefIndex = model.Cat(i).NumC + 1
                        model.Vars(I2).Ref = model.Cat(i).C(model.Cat(i).NumC) & StringTable2.GetText(1062441)
                    Else
                        model.Vars(I2).RefIndex = 1
                        model.Vars(I2).Ref = model.Cat(i).C(1)
                    End If
                End If
            Else
                ' Without RefFlag, the last level of the reordered list becomes the reference.
                model.Vars(I2).RefIndex = model.Cat(i).NumC
                model.Vars(I2).Ref = model.Cat(i).C(model.Cat(i).NumC)
            End If
            model.Cat(i).RefIndex = model.Vars(I2).RefIndex
        Next i
    End Sub

End Module
End Namespace
