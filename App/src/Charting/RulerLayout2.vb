' Builds a table of design rows from text fragments chosen by designType and factorCount.
' ProcessGrid picks a row count nc, sets pnPanelsPerSection in most branches, and joins fragments
' from StringTable2 into designText. It then hands off to EvaluateGridDims, which splits that text
' into designRows, takes a trailing digit off each row into pointTypes, and records the largest in
' maxPointType. Run is the entry point: it stores the records and panel, then starts ProcessGrid.
' The two steps share state only through the class fields, so nc and designText must be set before
' EvaluateGridDims runs.
Namespace Charting
    Friend NotInheritable Class RulerLayout2

        ''' <summary>
        ''' Only the branches where designType is not 0 set this; the designType 0 branches leave it
        ''' at whatever value it already had.
        ''' </summary>
        Private pnPanelsPerSection As Double
        Private pointTypes As Integer()
        Private columnNames As String()
        Private columnIndexes As Integer()
        Private lowValues As Double()
        Private highValues As Double()
        Private variableCount As Integer
        Private factorNames As String()
        Private designText As String
        Private designRows As String()
        Private designType As Integer
        Private responseCount As Integer
        Private factorColumns As Integer()
        Private responseColumns As Integer()
        Private rowCount As Integer
        Private errorMessage As String
        Private panel As BRAVATRO.PanelFrm
        Private reportWriter As PlotData.HeType
        Private centerValues As Double()
        Private paramIndex As Integer
        Private colLoop As Integer
        Private innerLoop As Integer
        Private outputRow As Integer
        Private scaleValues As Double()
        Private labels As String()
        Private outputTable As String(,)
        Private outputColumns As Integer
        Private outputRows As Integer
        Private titleText As String
        Private matWriter As MatrixPrinter.MatPrintType
        Private validRowsCount As Integer
        Private nc As Integer
        Private maxPointType As Integer
        Private replicateCount As Integer
        Private factorCount As Integer
        Private centerPointCount As Integer
        Private dataRecords As PlotData.VariableInfo()
        Private codedValues As Double()
        Private runOrder As Integer()
        Private spacing As Double
        Private messages As String()
        Private rulers As PlotData.RulerType()
        Private sectionCount As Integer
        Private sectionList As PlotData.SectionListType()
        Private blockCount As Integer
        Private extraFlagB As Integer
        Private formatText As String
        Private predictedSums As Integer()
        Private cellText As String(,)

        ''' <summary>
        ''' Chooses a branch by designType (0 or anything else) and then by factorCount. Each
        ''' accepted branch sets nc to the number of rows its text holds and appends its fragments
        ''' in order, because EvaluateGridDims reads rows 1 through nc from the joined text. Some
        ''' fragment ids, such as 922905, 923335 and 923774, appear in more than one branch.
        ''' </summary>
        Private Sub ProcessGrid()

            Select Case designType
                Case 0

                    If factorCount = 3 Then

                        nc = 15
                        designText = StringTable2.GetText(921822)
                        EvaluateGridDims()

                    ElseIf factorCount = 4 Then

                        nc = 27
                        designText = StringTable2.GetText(921972)
                        designText = designText & StringTable2.GetText(922081)
                        designText = designText & StringTable2.GetText(922190)
                        EvaluateGridDims()

                    ElseIf factorCount = 5 Then

                        nc = 46
                        designText = StringTable2.GetText(922297)
                        designText = designText & StringTable2.GetText(922422)
                        designText = designText & StringTable2.GetText(922564)
                        designText = designText & StringTable2.GetText(922621)
                        designText = designText & StringTable2.GetText(922763)
                        designText = designText & StringTable2.GetText(922905)
                        EvaluateGridDims()

                    ElseIf factorCount = 6 Then

                        nc = 54
                        designText = StringTable2.GetText(922948)
                        designText = designText & StringTable2.GetText(923075)
                        designText = designText & StringTable2.GetText(923205)
                        designText = designText & StringTable2.GetText(923335)
                        designText = designText & StringTable2.GetText(923384)
                        designText = designText & StringTable2.GetText(923514)
                        designText = designText & StringTable2.GetText(923644)
                        designText = designText & StringTable2.GetText(923774)
                        EvaluateGridDims()

                    Else

                        ' Only designType 0 rejects a count. Outside 3 to 6 it records a message
                        ' and returns without calling EvaluateGridDims, so designRows, pointTypes
                        ' and maxPointType keep their earlier contents.
                        errorMessage = StringTable2.GetText(923823)
                        Return

                    End If

                Case Else

                    If factorCount = 2 Then

                        pnPanelsPerSection = 1.41
                        nc = 13
                        designText = StringTable2.GetText(923930)
                        EvaluateGridDims()

                    ElseIf factorCount = 3 Then

                        pnPanelsPerSection = 1.73
                        nc = 20
                        designText = StringTable2.GetText(924033)
                        designText = designText & StringTable2.GetText(924142)
                        EvaluateGridDims()

                    ElseIf factorCount = 4 Then

                        pnPanelsPerSection = 2.0
                        nc = 33
                        designText = StringTable2.GetText(924233)
                        designText = designText & StringTable2.GetText(924365)
                        designText = designText & StringTable2.GetText(924499)
                        EvaluateGridDims()

                    ElseIf factorCount = 5 Then

                        pnPanelsPerSection = 2.0
                        nc = 32
                        designText = StringTable2.GetText(924633)
                        designText = designText & StringTable2.GetText(924773)
                        designText = designText & StringTable2.GetText(924900)
                        designText = designText & StringTable2.GetText(922905)
                        EvaluateGridDims()

                    Else

                        ' Every factorCount other than 2, 3, 4 or 5 lands here, so a count of 1 or
                        ' 7 also gets nc 53 and this text.
                        pnPanelsPerSection = 2.24
                        nc = 53
                        designText = StringTable2.GetText(925042)
                        designText = designText & StringTable2.GetText(925169)
                        designText = designText & StringTable2.GetText(923335)
                        designText = designText & StringTable2.GetText(925299)
                        designText = designText & StringTable2.GetText(925429)
                        designText = designText & StringTable2.GetText(923774)
                        designText = designText & StringTable2.GetText(925559)
                        designText = designText & StringTable2.GetText(925689)

                        EvaluateGridDims()

                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Must run after nc and designText are set. ReDim with nc gives indices 0 through nc, but
        ''' the loop below works on 1 through nc and never touches index 0.
        ''' </summary>
        Private Sub EvaluateGridDims()

            Dim c As Integer

            ReDim designRows(nc)
            ReDim pointTypes(nc)
            maxPointType = 0
            ' GetColumnCount receives designText, a separator from StringTable2 and designRows,
            ' and its return goes to validRowsCount. The loop below does not consult that count
            ' and relies on nc instead.
            validRowsCount = LineParser.GetColumnCount(designText, StringTable2.GetText(37146), designRows)

            For c = 1 To nc
                ' Calls AppHelpers.Tick on rows 5, 10, 15 and so on, so nc 46 gives nine calls.
                If c Mod 5 = 0 Then AppHelpers.Tick()
                ' The last character of each row is read as its point type. A row ending in 3
                ' stores 3 here, and the Left call below then removes that character. Each row
                ' from 1 to nc therefore needs at least one character, so that Left gets a length
                ' of zero or more.
                pointTypes(c) = CInt(MathHelper.ParseIntegerPart(Right(designRows(c), 1)))
                If pointTypes(c) > maxPointType Then
                    maxPointType = pointTypes(c)
                End If
                designRows(c) = Left(designRows(c), Len(designRows(c)) - 1)
            Next

            ' Cleared once parsed, so after this the fragments exist only as the rows in
            ' designRows.
            designText = ""

        End Sub


        ''' <summary>
        ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
        ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
        ''' their order (reading and set-up first).
        ''' </summary>
        Public Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
            ' ProcessGrid reads neither of these fields. It works from designType and factorCount
            ' as they already stand when Run is called.
            dataRecords = Records
            panel = Frm
            ProcessGrid()
        End Sub
    End Class
End Namespace
