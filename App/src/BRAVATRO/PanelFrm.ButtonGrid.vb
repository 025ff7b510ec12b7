' Routes clicks from a shared grid of buttons on PanelFrm to actions chosen per mode. The handler
' finds the clicked button's position in the Button1 array, then branches on ProcIdNum and, inside
' that, on the button position; nothing happens unless Charting.ReportSettings.Mode is 0. Each
' branch does one of three things. It passes a fixed list of indices to CheckItem or UncheckItem,
' or it calls ToggleRunState and then LoadCellValues. Otherwise it builds text with
' Charting.ModelBuilder, runs it through Charting.ParserHelpers.SubstituteLabels, stores it in
' Records(target).Values(0) and copies it into Textbox1 at the same index. ProcIdNum, Records and
' Textbox1 are form state shared with the rest of the partial class.
Namespace BRAVATRO
Partial Public Class PanelFrm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Uses the standard EventHandler signature but reads only sender, never e. The action depends
    ''' on both ProcIdNum and the button position, so the same button can do different things, or
    ''' nothing, depending on which ProcIdNum is active.
    ''' </summary>
    Private Sub ButtonGridClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Array.IndexOf finds the clicked button's slot in Button1. A sender not in the array
        ' gives -1, which matches no Case below, so such a click does nothing.
        Dim IndexVar As Integer = System.Array.IndexOf(Button1, sender)
        ' Any other Mode value skips the whole dispatch, so clicks are ignored outside mode 0.
        If Charting.ReportSettings.Mode = 0 Then
            ' A ProcIdNum value absent from this Select gets no action. So does any button
            ' position that a mode does not list, since no branch has a Case Else.
            Select Case ProcIdNum
                ' ProcIdNum 74 is matched but runs nothing, so every button is inert in that mode.
                Case 74
                ' Modes 157, 158, 159 and 373 share one button layout. Only buttons 12 and 21 vary
                ' their lists, through an inner Select on the same ProcIdNum.
                Case 157, 158, 159, 373
                    Select Case IndexVar
                        ' Buttons 10 and 13 use the same 33 indices, so 10 checks exactly what 13
                        ' unchecks. Buttons 11 and 14 pair the same way over their 11 indices.
                        Case 10
                            Dim items() As Integer = {67, 68, 113, 116, 119, 198, 199, 201, 212, 213, 214, 215, 216, 217, 218, 219, 220, 221, 222, 223, 224, 225, 226, 227, 228, 229, 230, 242, 255, 256, 257, 258, 288}
                            ' items.Count is the LINQ Count on the array and equals its Length, so
                            ' the loop visits each entry once, in the listed order.
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 11
                            Dim items() As Integer = {3, 157, 231, 232, 233, 234, 235, 236, 237, 238, 239}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        ' Button 12 unchecks a mode-specific subset of button 10's list: 17
                        ' indices for 157 or 373, 10 for 158 and 11 for 159. For example, with
                        ' ProcIdNum 158 it unchecks 67, 68, 113, 116, 119, 212, 214, 215, 242 and
                        ' 257, and leaves the other 23 indices of button 10 as they were.
                        Case 12
                            Dim items() As Integer
                            ' This inner Select covers all four outer ProcIdNum values, so items
                            ' is always assigned before the loop uses it.
                            Select Case ProcIdNum
                                Case 157, 373
                                    items = {67, 68, 116, 119, 198, 199, 212, 214, 215, 216, 221, 223, 224, 242, 255, 257, 288}
                                Case 158
                                    items = {67, 68, 113, 116, 119, 212, 214, 215, 242, 257}
                                Case 159
                                    items = {198, 199, 212, 213, 214, 215, 223, 242, 255, 257, 288}
                            End Select
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        ' Button 21 plays the same role for button 11's list. It unchecks five
                        ' indices for 157 or 373, but only 234 for 158 and 159.
                        Case 21
                            Dim items() As Integer
                            Select Case ProcIdNum
                                Case 157, 373
                                    items = {157, 231, 232, 235, 234}
                                Case 158
                                    items = {234}
                                Case 159
                                    items = {234}
                            End Select
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 13
                            Dim items() As Integer = {67, 68, 113, 116, 119, 198, 199, 201, 212, 213, 214, 215, 216, 217, 218, 219, 220, 221, 222, 223, 224, 225, 226, 227, 228, 229, 230, 242, 255, 256, 257, 258, 288}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 14
                            Dim items() As Integer = {3, 157, 231, 232, 233, 234, 235, 236, 237, 238, 239}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        ' Buttons 15 to 18 each uncheck a fixed subset of button 10's list, and
                        ' buttons 22, 23, 26 and 27 a subset of button 11's list. Unlike 12 and
                        ' 21, these lists are the same in all four modes. The interleaved Case
                        ' order has no effect because each button value appears once.
                        Case 15
                            Dim items() As Integer = {116, 119, 198, 214, 216, 257}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 22
                            Dim items() As Integer = {231, 235}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 16
                            Dim items() As Integer = {113, 198, 222, 223, 224, 230, 255, 256, 257, 258}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 23
                            Dim items() As Integer = {231, 232, 234, 235, 236}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 17
                            Dim items() As Integer = {198, 199, 213, 215, 216, 257, 288}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 26
                            Dim items() As Integer = {231, 232, 234}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 18
                            Dim items() As Integer = {198, 199, 214, 217, 218, 225, 226, 227, 257}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 27
                            Dim items() As Integer = {234}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        ' Button 31 calls LoadCellValues without toggling. Button 33 calls
                        ' ToggleRunState first, so its reload happens after the state change.
                        Case 31
                            LoadCellValues()
                        Case 33
                            ToggleRunState()
                            LoadCellValues()
                        ' Button 246 rebuilds the text for entry 245 from the other indices given
                        ' to BuildModel, then writes it to two places.
                        Case 246
                            Dim modelText As String = ""
                            Dim target As Integer = 245
                            ' modelText starts empty and is handed to BuildModel as its last
                            ' argument. The steps below work on whatever it holds after the call.
                            Charting.ModelBuilder.BuildModel(Records, 204, 205, 247, 243, target, 244, modelText)
                            ' Label substitution runs before anything is stored, so the record and
                            ' the textbox both get the substituted text.
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            ' The record is written before the textbox, so Records keeps the new
                            ' text even if the textbox update below throws.
                            Records(target).Values(0) = modelText
                            ' Any exception from the Textbox1 lookup, the cast to TextBox or the
                            ' assignment is caught and discarded. The record stays updated and the
                            ' on-screen text stays as it was.
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Mode 160 uses other button positions. Buttons 71 and 72 check and uncheck the
                ' same 15 indices, while 73 unchecks 11 of them and leaves 25, 27, 28 and 29
                ' untouched.
                Case 160
                    Select Case IndexVar
                        Case 71
                            Dim items() As Integer = {19, 20, 21, 23, 24, 25, 26, 27, 28, 29, 30, 31, 196, 197, 198}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 72
                            Dim items() As Integer = {19, 20, 21, 23, 24, 25, 26, 27, 28, 29, 30, 31, 196, 197, 198}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 73
                            Dim items() As Integer = {19, 20, 21, 23, 24, 26, 30, 31, 196, 197, 198}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        ' Buttons 75 and 76 check and uncheck six indices. Modes 386, 389 and 383
                        ' below use the same list without 36.
                        Case 75
                            Dim items() As Integer = {37, 33, 32, 34, 35, 36}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 76
                            Dim items() As Integer = {37, 33, 32, 34, 35, 36}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        ' Button 66 toggles and then reloads here, as button 33 does for the 157
                        ' group.
                        Case 66
                            ToggleRunState()
                            LoadCellValues()
                        ' Button 191 rebuilds entry 148 in the same build, substitute, store and
                        ' display order as button 246. Modes 386, 389 and 383 repeat the same
                        ' arguments 1, 3, 98, 110, 148 and 128.
                        Case 191
                            Dim modelText As String = ""
                            Dim target As Integer = 148
                            Charting.ModelBuilder.BuildModel(Records, 1, 3, 98, 110, target, 128, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Modes 386 and 389 share one branch. It repeats mode 160's buttons 75, 76, 66 and
                ' 191 with the five-index list, and adds buttons 163 and 167.
                Case 386, 389
                    Select Case IndexVar
                        Case 75
                            Dim items() As Integer = {37, 33, 32, 34, 35}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 76
                            Dim items() As Integer = {37, 33, 32, 34, 35}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        ' Button 163 triggers the same toggle and reload as button 66.
                        Case 66, 163
                            ToggleRunState()
                            LoadCellValues()
                        Case 191
                            Dim modelText As String = ""
                            Dim target As Integer = 148
                            Charting.ModelBuilder.BuildModel(Records, 1, 3, 98, 110, target, 128, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                        ' Button 167 builds into entry 164 instead of 148, from different source
                        ' indices, in the same store-then-display order.
                        Case 167
                            Dim modelText As String = ""
                            Dim target As Integer = 164
                            Charting.ModelBuilder.BuildModel(Records, 1, 70, 71, 161, target, 162, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Mode 383 matches 386 and 389 except that it has no 163 or 167 branch, so those
                ' buttons do nothing here.
                Case 383
                    Select Case IndexVar
                        Case 75
                            Dim items() As Integer = {37, 33, 32, 34, 35}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 76
                            Dim items() As Integer = {37, 33, 32, 34, 35}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 66
                            ToggleRunState()
                            LoadCellValues()
                        Case 191
                            Dim modelText As String = ""
                            Dim target As Integer = 148
                            Charting.ModelBuilder.BuildModel(Records, 1, 3, 98, 110, target, 128, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Mode 161 uses a 17-index list for buttons 71 and 72. Button 73 unchecks the
                ' first 14 and leaves 43, 45 and 46 as they were.
                Case 161
                    Select Case IndexVar
                        Case 71
                            Dim items() As Integer = {36, 37, 12, 127, 33, 34, 35, 188, 38, 168, 20, 166, 5, 42, 43, 45, 46}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 72
                            Dim items() As Integer = {36, 37, 12, 127, 33, 34, 35, 188, 38, 168, 20, 166, 5, 42, 43, 45, 46}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 73
                            Dim items() As Integer = {36, 37, 12, 127, 33, 34, 35, 188, 38, 168, 20, 166, 5, 42}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 66
                            ToggleRunState()
                            LoadCellValues()
                        ' Button 25 rebuilds entry 23, here and in mode 390, with the same
                        ' arguments.
                        Case 25
                            Dim modelText As String = ""
                            Dim target As Integer = 23
                            Charting.ModelBuilder.BuildModel(Records, 1, 3, 21, 22, target, 24, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Mode 390 repeats mode 161 with index 187 added to all three lists. That gives 18
                ' indices for buttons 71 and 72 and 15 for 73.
                Case 390
                    Select Case IndexVar
                        Case 71
                            Dim items() As Integer = {36, 37, 12, 127, 33, 34, 35, 188, 187, 38, 168, 20, 166, 5, 42, 43, 45, 46}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 72
                            Dim items() As Integer = {36, 37, 12, 127, 33, 34, 35, 188, 187, 38, 168, 20, 166, 5, 42, 43, 45, 46}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 73
                            Dim items() As Integer = {36, 37, 12, 127, 33, 34, 35, 188, 187, 38, 168, 20, 166, 5, 42}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 66
                            ToggleRunState()
                            LoadCellValues()
                        Case 25
                            Dim modelText As String = ""
                            Dim target As Integer = 23
                            Charting.ModelBuilder.BuildModel(Records, 1, 3, 21, 22, target, 24, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Mode 162 has its own lists. Buttons 71 and 72 share 14 indices, and 73 unchecks
                ' seven of them in a non-numeric order; each index is visited once, so that order
                ' only sets the sequence of UncheckItem calls.
                Case 162
                    Select Case IndexVar
                        Case 71
                            Dim items() As Integer = {19, 23, 24, 25, 26, 27, 28, 29, 30, 31, 34, 196, 197, 198}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 72
                            Dim items() As Integer = {19, 23, 24, 25, 26, 27, 28, 29, 30, 31, 34, 196, 197, 198}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 73
                            Dim items() As Integer = {19, 30, 31, 23, 24, 197, 198}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        ' Unlike mode 160, buttons 75 and 76 here cover 16 and 48 as well as 32,
                        ' 33, 35, 36 and 37, and leave out 34.
                        Case 75
                            Dim items() As Integer = {16, 32, 33, 35, 36, 37, 48}
                            For k As Integer = 0 To items.Count - 1
                                CheckItem(items(k))
                            Next
                        Case 76
                            Dim items() As Integer = {16, 32, 33, 35, 36, 37, 48}
                            For k As Integer = 0 To items.Count - 1
                                UncheckItem(items(k))
                            Next
                        Case 66
                            ToggleRunState()
                            LoadCellValues()
                        ' Button 191 still targets entry 148, but passes 9 and 10 where mode 160
                        ' passes 3 and 98.
                        Case 191
                            Dim modelText As String = ""
                            Dim target As Integer = 148
                            Charting.ModelBuilder.BuildModel(Records, 1, 9, 10, 110, target, 128, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Mode 381 lists buttons 72, 73, 75 and 76 with no action, so they are inert here,
                ' like any position not listed at all.
                Case 381
                    Select Case IndexVar
                        Case 72, 73, 75, 76
                        Case 66
                            ToggleRunState()
                            LoadCellValues()
                        Case 191
                            Dim modelText As String = ""
                            Dim target As Integer = 148
                            ' Same call as mode 162's button 191, except that the second argument
                            ' is 4 instead of 1.
                            Charting.ModelBuilder.BuildModel(Records, 4, 9, 10, 110, target, 128, modelText)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                            End Try
                            modelText = ""
                    End Select
                ' Modes 201 and 202 use only buttons 170 and 171. Button 170 toggles and reloads,
                ' and button 171 builds entry 8 from two lists.
                Case 201, 202
                    Select Case IndexVar
                        Case 170
                            ToggleRunState()
                            LoadCellValues()
                        Case 171
                            Dim modelText As String = ""
                            Dim target As Integer = 8
                            Dim resultCount As Integer
                            ' firstItems and secondItems both have seven entries. They are passed
                            ' side by side to BuildModelFromLists, along with 167, target 8, 169
                            ' and 100.
                            Dim firstItems() As Integer = {27, 130, 60, 149, 150, 151, 152}
                            Dim secondItems() As Integer = {28, 148, 203, 205, 211, 216, 220}
                            Charting.ModelBuilder.BuildModelFromLists(Records, 0, 1, firstItems, secondItems, 167, target, 169, 100, modelText, resultCount)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                                ' Here a failed textbox update is not silent. The handler writes
                                ' the text from StringTable2.GetText(402207) into the same entry
                                ' instead, while Records(target) still holds the built text.
                                CType(Textbox1(target), TextBox).Text = Charting.StringTable2.GetText(402207)
                            End Try
                            modelText = ""
                    End Select
                ' Mode 203 is the same as 201 and 202 except for the sign of the first entry in
                ' secondItems.
                Case 203
                    Select Case IndexVar
                        Case 170
                            ToggleRunState()
                            LoadCellValues()
                        Case 171
                            Dim modelText As String = ""
                            Dim target As Integer = 8
                            Dim resultCount As Integer
                            Dim firstItems() As Integer = {27, 130, 60, 149, 150, 151, 152}
                            ' -28 replaces the 28 used by modes 201 and 202. How a negative entry
                            ' is read is decided inside BuildModelFromLists.
                            Dim secondItems() As Integer = {-28, 148, 203, 205, 211, 216, 220}
                            Charting.ModelBuilder.BuildModelFromLists(Records, 0, 1, firstItems, secondItems, 167, target, 169, 100, modelText, resultCount)
                            modelText = Charting.ParserHelpers.SubstituteLabels(modelText)
                            Records(target).Values(0) = modelText
                            Try
                                CType(Textbox1(target), TextBox).Text = modelText
                            Catch ex As Exception
                                CType(Textbox1(target), TextBox).Text = Charting.StringTable2.GetText(402207)
                            End Try
                            modelText = ""
                    End Select
            End Select
        End If

    End Sub

End Class
End Namespace
