' Computes the position at which the next element of a layout is placed, and moves the structure's
' running cursor, IntegerDigits, past that element. The element kind is first mapped to a
' ButtonMode. Unless the caller supplies an explicit position, a gap is then chosen from a table
' keyed by that kind and by the structure's current Mode. In Highlight mode the gap and offset
' advance the cursor, and the element's height may push it further. Otherwise elements are packed
' with no table gap, apart from a one-unit bump after certain kinds. Dirty may be cleared while a
' gap is chosen, and UpdateState is called at the end only when commit is True.
Imports BRAVATRO.Enums

Namespace Charting
    Partial Module ButtonFactory
        Partial Structure LayoutState

            ''' <summary>
            ''' Returns the position for one element of the given kind. A nonzero explicitPosition
            ''' wins and leaves the cursor alone. In Highlight mode offset is added on top of the
            ''' chosen gap, except for VertSpacer, where offset is the gap itself. A nonzero height
            ''' extends the cursor past the element for some kinds. Because this is a structure
            ''' method, assignments to IntegerDigits and Dirty change the instance it is called on.
            ''' </summary>
            Public Function ComputeSize(ByVal buttonType As _ButtonType, Optional ByVal explicitPosition As Integer = 0, Optional ByVal offset As Integer = 0, Optional ByVal height As Integer = 0, Optional ByVal commit As Boolean = False) As Integer
                ' All branching below uses the mapped ButtonMode, never the raw _ButtonType.
                Dim buttonID As ButtonMode = MapElementKind(buttonType)

                ' Locals start at zero, so gap stays 0 for any kind or Mode pairing that assigns
                ' nothing below, such as None2 or kinds with no case in the outer Select.
                Dim gap As Integer
                Dim position As Integer

                ' An Integer used as a condition is True for any nonzero value, so 0 means no
                ' explicit position was given. A nonzero value, even a negative one, is returned
                ' as-is, and the cursor, the gap tables and Dirty are not touched.
                If explicitPosition Then
                    position = explicitPosition
                Else

                    ' Highlight selects spaced layout, where the gap from the tables is applied;
                    ' without it, elements are packed against the cursor.
                    If Highlight Then
                        ' The gap depends on the kind being placed (outer Select) and on Mode as
                        ' it stood on entry (inner Select), since UpdateState, if it runs at all,
                        ' runs only after this. Most rows add one of the state's offset fields, so
                        ' the same pairing can give different gaps as those fields change.
                        Select Case buttonID


                            ' None2 takes no gap, so gap stays 0.
                            Case ButtonMode.None2


                            ' A spacer's gap is the caller's offset. Below, the cursor advances by
                            ' gap alone, so offset is not counted twice.
                            Case ButtonMode.VertSpacer
                                gap = offset


                            ' Default2 uses the caller's height as its gap, or 50 when height is
                            ' 0; height 0 gives 50 and height 80 gives 80.
                            Case ButtonMode.Default2
                                Dim defaultHeight As Integer = 50


                                Dim chosenHeight As Integer = If(height = 0, defaultHeight, height)
                                gap = If(height = 0, defaultHeight, height)

                            Case ButtonMode.HeadingPanel

                                ' Headings sit 10 units after None2 or Default2 and otherwise use
                                ' LowerBound. After Button3 the base is 130 instead of 45, so with
                                ' LowerBound 5 the gap is 135 rather than 50.
                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.Default2
                                        gap = 10
                                    Case ButtonMode.Button3
                                        gap = 130 + LowerBound
                                    Case Else
                                        gap = 45 + LowerBound
                                End Select

                            ' Medium offsets by Step after HeadingPanel and by UpperBound after
                            ' anything other than None2.
                            Case ButtonMode.Medium

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.Button3
                                        gap = 120 + UpperBound
                                    Case Else
                                        gap = 35 + UpperBound
                                End Select

                            ' Line2 uses Step after headings, Medium and Line2, and AnchorValue
                            ' after most other kinds. Caption and Compact give fixed gaps of 12
                            ' that ignore every offset field.
                            Case ButtonMode.Line2

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.Medium
                                        gap = 27 + [Step]
                                    Case ButtonMode.Line2
                                        gap = 27 + [Step]
                                    Case ButtonMode.Label3
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Divider
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.CheckedListBox2
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.CheckBox2
                                        gap = 35 + AnchorValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 35 + AnchorValue
                                    Case ButtonMode.Action2
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Lattice
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Caption
                                        gap = 12
                                    Case ButtonMode.Extended
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        gap = 120 + AnchorValue
                                    Case Else
                                        gap = 30 + AnchorValue
                                End Select

                            ' These four kinds share one table. It matches Line2's table except
                            ' that Caption gives 22 rather than 12. For example, with AnchorValue
                            ' 4 the gap is 34 after Label3 and 39 after CheckBox2.
                            Case ButtonMode.Label3,
                             ButtonMode.Divider,
                             ButtonMode.DateTimeBox,
                             ButtonMode.CheckedListBox2

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.Medium
                                        gap = 27 + [Step]
                                    Case ButtonMode.Line2
                                        gap = 27 + [Step]
                                    Case ButtonMode.Label3
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Divider
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.CheckedListBox2
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.CheckBox2
                                        gap = 35 + AnchorValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 35 + AnchorValue
                                    Case ButtonMode.Action2
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Lattice
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Caption
                                        gap = 22
                                    Case ButtonMode.Extended
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        gap = 120 + AnchorValue
                                    Case Else
                                        gap = 30 + AnchorValue
                                End Select

                            ' Pair uses the same table as the label group above, including 22
                            ' after Caption.
                            Case ButtonMode.Pair

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.Medium
                                        gap = 27 + [Step]
                                    Case ButtonMode.Line2
                                        gap = 27 + [Step]
                                    Case ButtonMode.Label3
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Divider
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.CheckedListBox2
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.CheckBox2
                                        gap = 35 + AnchorValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 35 + AnchorValue
                                    Case ButtonMode.Action2
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Lattice
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Caption
                                        gap = 22
                                    Case ButtonMode.Extended
                                        gap = 30 + AnchorValue
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        gap = 120 + AnchorValue
                                    Case Else
                                        gap = 30 + AnchorValue
                                End Select

                            ' Check boxes offset by LastValue after most kinds. After headings,
                            ' Medium and Line2, the term Math.Min(0, Step + 2) can only lower the
                            ' gap. With Step 4 it adds 0, and after HeadingPanel the gap is 23.
                            ' With Step -5 it adds -3, and the gap is 20.
                            Case ButtonMode.CheckBox2

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 23 + Math.Min(0, [Step] + 2)
                                    Case ButtonMode.Medium
                                        gap = 28 + Math.Min(0, [Step] + 2)
                                    Case ButtonMode.Line2
                                        gap = 28 + Math.Min(0, [Step] + 2)
                                    Case ButtonMode.Label3,
                                       ButtonMode.Divider,
                                       ButtonMode.CheckedListBox2
                                        ' After a label-like kind, the Dirty flag picks the
                                        ' smaller base of 30 over 33 and is then cleared. A later
                                        ' call through this branch gets 33 unless something sets
                                        ' Dirty again; with LastValue 2 the gaps are 32, then 35.
                                        If Dirty Then
                                            gap = 30 + LastValue

                                            Dirty = False
                                        Else
                                            gap = 33 + LastValue
                                        End If

                                    Case ButtonMode.CheckBox2
                                        gap = 25 + LastValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 25 + LastValue
                                    Case ButtonMode.Action2
                                        gap = 25 + LastValue
                                    Case ButtonMode.Lattice
                                        gap = 25 + LastValue
                                    Case ButtonMode.Caption
                                        gap = 22
                                    Case ButtonMode.Extended
                                        gap = 30 + LastValue
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        gap = 125 + LastValue
                                    Case Else
                                        gap = 30 + LastValue
                                End Select

                            ' This table is identical to the CheckBox2 table except after Button3,
                            ' where the gap is a fixed 3 with no LastValue.
                            Case ButtonMode.CheckBoxButton

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 23 + Math.Min(0, [Step] + 2)
                                    Case ButtonMode.Medium
                                        gap = 28 + Math.Min(0, [Step] + 2)
                                    Case ButtonMode.Line2
                                        gap = 28 + Math.Min(0, [Step] + 2)
                                    Case ButtonMode.Label3,
                                       ButtonMode.Divider,
                                       ButtonMode.CheckedListBox2
                                        If Dirty Then
                                            gap = 30 + LastValue

                                            Dirty = False
                                        Else
                                            gap = 33 + LastValue
                                        End If

                                    Case ButtonMode.CheckBox2
                                        gap = 25 + LastValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 25 + LastValue
                                    Case ButtonMode.Action2
                                        gap = 25 + LastValue
                                    Case ButtonMode.Lattice
                                        gap = 25 + LastValue
                                    Case ButtonMode.Caption
                                        gap = 22
                                    Case ButtonMode.Extended
                                        gap = 30 + LastValue
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        ' This small gap pairs with the position step below, where
                                        ' a CheckBoxButton following Button3 is placed at cursor +
                                        ' gap + offset without moving the cursor.
                                        gap = 3
                                    Case Else
                                        gap = 30 + LastValue
                                End Select

                            ' Lattice uses PeakValue as its offset and, after Medium or Line2, a
                            ' base of 30 rather than the 27 used by Line2.
                            Case ButtonMode.Lattice

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.Medium
                                        gap = 30 + [Step]
                                    Case ButtonMode.Line2
                                        gap = 30 + [Step]
                                    Case ButtonMode.Label3,
                                       ButtonMode.Divider,
                                       ButtonMode.CheckedListBox2
                                        ' Same Dirty rule as the check-box tables: 30 and clear
                                        ' the flag, otherwise 33, here plus PeakValue.
                                        If Dirty Then
                                            gap = 30 + PeakValue

                                            Dirty = False
                                        Else
                                            gap = 33 + PeakValue
                                        End If

                                    Case ButtonMode.CheckBox2
                                        gap = 25 + PeakValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 25 + PeakValue
                                    Case ButtonMode.Action2
                                        gap = 25 + PeakValue
                                    Case ButtonMode.Lattice
                                        gap = 25 + PeakValue
                                    Case ButtonMode.Caption
                                        gap = 22
                                    Case ButtonMode.Extended
                                        gap = 30 + PeakValue
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        gap = 120 + PeakValue
                                    Case Else
                                        gap = 30 + PeakValue
                                End Select
                            ' Extended offsets by StartValue. Its label-like branch clears Dirty
                            ' but yields 30 + StartValue either way, so Dirty only matters for
                            ' later calls.
                            Case ButtonMode.Extended
                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.Medium
                                        gap = 27 + [Step]
                                    Case ButtonMode.Line2
                                        gap = 27 + [Step]
                                    Case ButtonMode.Label3,
                                    ButtonMode.Divider,
                                    ButtonMode.CheckedListBox2
                                        If Dirty Then
                                            gap = 30 + StartValue

                                            Dirty = False
                                        Else
                                            gap = 30 + StartValue
                                        End If
                                    Case ButtonMode.CheckBox2
                                        gap = 35 + StartValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 35 + StartValue
                                    Case ButtonMode.Action2
                                        gap = 35 + StartValue
                                    Case ButtonMode.Lattice
                                        gap = 35 + StartValue
                                    Case ButtonMode.Caption
                                        gap = 22
                                    Case ButtonMode.Extended
                                        gap = 30 + StartValue
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        gap = 120 + StartValue
                                    Case Else
                                        gap = 35 + StartValue
                                End Select
                            ' Caption also clears Dirty in its label-like branch, with 35 +
                            ' StartValue either way. After Lattice, Caption, Extended, Compact and
                            ' Button3, its gaps are fixed numbers with no StartValue.
                            Case ButtonMode.Caption


                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.Medium
                                        gap = 25 + [Step]
                                    Case ButtonMode.Line2
                                        gap = 25 + [Step]
                                    Case ButtonMode.Label3,
                                  ButtonMode.Divider,
                                  ButtonMode.CheckedListBox2
                                        If Dirty Then
                                            gap = 35 + StartValue

                                            Dirty = False
                                        Else
                                            gap = 35 + StartValue
                                        End If
                                    Case ButtonMode.CheckBox2
                                        gap = 33 + StartValue
                                    Case ButtonMode.CheckBoxButton
                                        gap = 30 + StartValue
                                    Case ButtonMode.Action2
                                        gap = 30 + StartValue
                                    Case ButtonMode.Lattice
                                        gap = 40
                                    Case ButtonMode.Caption
                                        gap = 17
                                    Case ButtonMode.Extended
                                        gap = 28
                                    Case ButtonMode.Compact
                                        gap = 12
                                    Case ButtonMode.Button3
                                        gap = 126
                                    Case Else

                                        gap = 40 + StartValue
                                End Select

                            ' Compact gaps are all fixed: 10 after None2, 13 after headings,
                            ' Medium or Line2, 120 after Button3, and 35 otherwise. The position
                            ' step below does not advance the cursor for Compact.
                            Case ButtonMode.Compact

                                Select Case Mode
                                    Case ButtonMode.None2
                                        gap = 10
                                    Case ButtonMode.HeadingPanel,
                                          ButtonMode.Medium,
                                          ButtonMode.Line2
                                        gap = 13
                                    Case ButtonMode.Button3
                                        gap = 120
                                    Case Else
                                        gap = 35
                                End Select

                            ' Button3 has no None2 row, so after None2 it falls through to 30 +
                            ' EndValue.
                            Case ButtonMode.Button3

                                Select Case Mode
                                    Case ButtonMode.HeadingPanel
                                        gap = 22 + [Step]
                                    Case ButtonMode.CheckBox2
                                        gap = 25
                                    Case ButtonMode.CheckBoxButton
                                        gap = 25
                                    Case ButtonMode.Caption
                                        gap = 20
                                    Case Else
                                        gap = 30 + EndValue
                                End Select

                            ' Action2 has the same shape as Button3, with BaseValue as its offset
                            ' and fixed gaps after check boxes and Caption.
                            Case ButtonMode.Action2

                                Select Case Mode
                                    Case ButtonMode.HeadingPanel
                                        gap = 25 + [Step]
                                    Case ButtonMode.CheckBox2
                                        gap = 35
                                    Case ButtonMode.CheckBoxButton
                                        gap = 35
                                    Case ButtonMode.Caption
                                        gap = 25
                                    Case Else
                                        gap = 30 + BaseValue
                                End Select

                        End Select

                        ' Second step: turn gap into a position. Most kinds advance the cursor by
                        ' gap + offset and sit at the new cursor. The height rules then move the
                        ' cursor past the part of the element's height beyond a base of 24 or 26,
                        ' so an element of exactly that height adds nothing extra.
                        Select Case buttonID

                            ' Compact is placed gap + offset past the cursor without advancing it,
                            ' so the next element measures from the same cursor.
                            Case ButtonMode.Compact
                                position = IntegerDigits + gap + offset
                            ' Example: cursor 100, gap 30, offset 0 and height 40 give position
                            ' 130 and leave the cursor at 146. A nonzero height below 24 moves the
                            ' cursor back.
                            Case ButtonMode.Divider, ButtonMode.CheckedListBox2
                                IntegerDigits += (gap + offset)
                                position = IntegerDigits
                                ' Any nonzero height, including a negative one, takes this path; 0
                                ' means no height was given.
                                If height Then
                                    IntegerDigits += (height - 24)
                                End If
                            ' Offset is already the gap for VertSpacer, so only gap is added.
                            Case ButtonMode.VertSpacer
                                IntegerDigits += gap

                                position = IntegerDigits

                            Case ButtonMode.CheckBoxButton

                                ' After Button3, a CheckBoxButton is positioned without consuming
                                ' space, using the gap of 3 from its table; after any other Mode
                                ' it advances the cursor as usual.
                                If Mode = ButtonMode.Button3 Then
                                    position = IntegerDigits + gap + offset

                                Else
                                    IntegerDigits += (gap + offset)
                                    position = IntegerDigits
                                End If
                            ' Action2 uses a base height of 26 instead of 24, so height 40 moves
                            ' the cursor 14 further after the element's position.
                            Case ButtonMode.Action2
                                IntegerDigits += (gap + offset)
                                position = IntegerDigits
                                If height Then
                                    IntegerDigits += (height - 26)
                                End If

                            ' Pair adds 29 on top of the height beyond 24. Height 24 still pushes
                            ' the cursor 29 further, and height 40 pushes it 45 further.
                            Case ButtonMode.Pair
                                IntegerDigits += (gap + offset)
                                position = IntegerDigits
                                If height Then
                                    IntegerDigits += (height - 24) + 29
                                End If


                            ' Label3, DateTimeBox and the remaining kinds advance by gap + offset,
                            ' with no height term in this mode.
                            Case Else
                                IntegerDigits += (gap + offset)
                                position = IntegerDigits

                        End Select
                    Else


                        ' Packed mode uses no table gap. Only a label-like kind that follows
                        ' CheckBox2, Lattice or CheckBoxButton bumps the cursor by 1 before
                        ' placement.
                        Select Case buttonID


                            Case ButtonMode.Label3,
                                 ButtonMode.Divider,
                                 ButtonMode.Extended,
                                 ButtonMode.DateTimeBox,
                                 ButtonMode.CheckedListBox2


                                Select Case Mode

                                    Case ButtonMode.CheckBox2, ButtonMode.Lattice, ButtonMode.CheckBoxButton
                                        gap = 1
                                        IntegerDigits += gap
                                    Case Else
                                        ' Every other pairing places the element flush against the
                                        ' cursor.
                                        gap = 0
                                End Select
                        End Select


                        ' Offset shifts the position but, unlike in Highlight mode, is not added
                        ' to the cursor. Cursor 200 and offset 5 give 205, and the cursor stays at
                        ' 200 unless the height rules below move it.
                        position = IntegerDigits + offset

                        ' Only height grows the cursor here: by height - 24 for Divider,
                        ' DateTimeBox and CheckedListBox2, and by height - 26 for Action2. Label3,
                        ' Extended and other kinds leave it where it is.
                        Select Case buttonID
                            Case ButtonMode.Divider, ButtonMode.DateTimeBox, ButtonMode.CheckedListBox2
                                If height Then
                                    IntegerDigits += (height - 24)
                                End If
                            Case ButtonMode.Action2
                                If height Then
                                    IntegerDigits += (height - 26)
                                End If
                            Case ButtonMode.CheckBoxButton
                                If Mode = ButtonMode.Button3 Then
                                    ' After Button3, the position is 3 past the cursor, replacing
                                    ' the offset-based value computed above.
                                    position = IntegerDigits + 3
                                End If
                            Case Else

                        End Select
                    End If
                End If
                ' UpdateState is called only on commit, after the position is known. It receives
                ' the mapped kind and the current Mode, Dirty, explicitPosition and Highlight, and
                ' Dirty already reflects any clearing done above.
                If commit Then
                    UpdateState(buttonID, Mode, Dirty, explicitPosition, Highlight)
                End If

                ' The result is the explicit position, or else the position chosen in the
                ' Highlight or packed step.
                Return position
            End Function

        End Structure
    End Module
End Namespace
