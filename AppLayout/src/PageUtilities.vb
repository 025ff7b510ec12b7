' Maintains the recent-page and favorites lists held in SharedState, persists them to INI
' settings, and builds an index of slots whose status is 1. After each of these changes, the same
' group of forms is swept: the main form, each panel form whose slot has a nonzero status (except
' listed slot numbers), the secondary and main output forms, and each non-null output form. Each
' form in the sweep gets one AccessMode value through SetFormAccess. ApplyFrameStates walks the
' same group through SyncFormTexts, which uses late binding to fill numbered items on each form
' with the texts of the open output forms.
Partial Module PageUtilities

    ''' <summary>
    ''' Each value is used by one routine: Unset by LoadFavoritesView, Selected by AddRecentPage and
    ''' Locked by IndexActiveItems.
    ''' </summary>
    Public Enum AccessMode As Integer
        Unset = 0
        Selected = 1
        Locked = 2
    End Enum

    '=========
    Public Sub LoadFavoritesView()
        Dim text As String
        Dim n As Integer, j As Integer, k As Integer
        SetFormAccess(AccessMode.Unset, My.Forms.PASSFrm, False)
        For n = 1 To SharedState.SlotCount
            If SharedState.RecordTable(n).Status <> 0 Then
                Select Case n
                    Case 72, 75, 137, 138, 144, 72, 305
                    Case Else
                        SetFormAccess(AccessMode.Unset, SharedState.PanelForms(n), False)
                End Select
            End If
        Next
        SetFormAccess(AccessMode.Unset, SharedState.SecondaryOutputForm, False)
        SetFormAccess(AccessMode.Unset, SharedState.MainOutputForm, False)
        For j = 1 To SharedState.OutputFormCount
            If SharedState.OutputForms(j) IsNot Nothing Then
                SetFormAccess(AccessMode.Unset, SharedState.OutputForms(j), False)
            End If
        Next
        ' The text is the count followed by each id, each id preceded by the resource separator.
        ' For example, a count of 2 with ids 5 and 9 gives "2", separator, "5", separator, "9". A
        ' count of 0 writes just "0".
        text = CStr(SharedState.FavoriteIds(0))
        For k = 1 To SharedState.FavoriteIds(0)
            text = text & ResourceStrings.Lookup(33410) & CStr(SharedState.FavoriteIds(k))
        Next
        IniFile.WriteValue(IniFile.IniSections.Settings, ResourceStrings.Lookup(294600), ResourceStrings.Lookup(294621), text, True)
        ' The list box is refilled only when the first 19 characters of the header label match the
        ' resource text.
        If Left(My.Forms.PASSFrm.HeaderLabel.Text, 19) = ResourceStrings.Lookup(229902) Then
            My.Forms.PASSFrm.FillListBoxfromNode(PASS_15.Enums._OutLineTop.Favorites)
        End If
    End Sub

    Public Sub AddRecentPage(ByVal pageId As Integer)
        Dim n As Integer
        Dim found As Integer
        Dim j As Integer
        ' RecentIds(0) holds the list length and entries 1 to that length hold page ids, newest
        ' first.
        For n = 1 To SharedState.RecentIds(0)
            ' A repeat id is removed by shifting later entries up one place. Setting found then
            ' keeps the length unchanged, so the id only moves to the front.
            If SharedState.RecentIds(n) = pageId Then
                found = 1
                For j = n To SharedState.RecentIds(0) - 1
                    SharedState.RecentIds(j) = SharedState.RecentIds(j + 1)
                Next
                Exit For
            End If
        Next

        ' A new id grows the list by one, capped at 8. At the cap, the shift below pushes the
        ' entry at position 8 out.
        If found = 0 Then
            SharedState.RecentIds(0) = CInt(NumericConverter.MinOf(SharedState.RecentIds(0) + 1, 8))
        End If
        ' Example: the list [4,7,9] receives 7. The removal gives 4,9,9, and this shift plus the
        ' assignment to position 1 gives 7,4,9.
        For n = SharedState.RecentIds(0) To 2 Step -1
            SharedState.RecentIds(n) = SharedState.RecentIds(n - 1)
        Next
        SharedState.RecentIds(1) = pageId
        SetFormAccess(AccessMode.Selected, My.Forms.PASSFrm, False)
        For j = 1 To SharedState.SlotCount
            If SharedState.RecordTable(j).Status <> 0 Then
                Select Case j
                    Case 72, 75, 137, 138, 144, 72, 305
                    Case Else
                        SetFormAccess(AccessMode.Selected, SharedState.PanelForms(j), False)
                End Select
            End If
        Next
        SetFormAccess(AccessMode.Selected, SharedState.SecondaryOutputForm, False)
        SetFormAccess(AccessMode.Selected, SharedState.MainOutputForm, False)
        For j = 1 To SharedState.OutputFormCount
            If SharedState.OutputForms(j) IsNot Nothing Then
                SetFormAccess(AccessMode.Selected, SharedState.OutputForms(j), False)
            End If
        Next
        ' The length is written first, then each entry under a key made from a resource prefix and
        ' its 1-based position.
        IniFile.WriteValue(IniFile.IniSections.Settings, ResourceStrings.Lookup(294636), ResourceStrings.Lookup(294657), CStr(SharedState.RecentIds(0)), True)
        For n = 1 To SharedState.RecentIds(0)
            IniFile.WriteValue(IniFile.IniSections.Settings, ResourceStrings.Lookup(294636), ResourceStrings.Lookup(294684) & CStr(n), CStr(SharedState.RecentIds(n)), True)
        Next
    End Sub

    '===================================================================================
    Public Sub IndexActiveItems()
        ' ReDim clears earlier contents; index 0 gets the count, and the buffer holds at least
        ' 20 entries and never fewer than the number of slots.
        ReDim SharedState.OpenProcedureIds(Math.Max(20, SharedState.SlotCount))
        Dim count As Integer = 0
        Dim n As Integer, j As Integer, k As Integer
        For n = 1 To SharedState.SlotCount
            ' Only status 1 is indexed, while the form sweeps act on any nonzero status.
            If SharedState.RecordTable(n).Status = 1 Then
                count = count + 1
                SharedState.OpenProcedureIds(count) = n
            End If
        Next
        ' Example: if only slots 2 and 5 have status 1, then entries 0 to 2 are 2, 2 and 5.
        SharedState.OpenProcedureIds(0) = count
        SetFormAccess(AccessMode.Locked, My.Forms.PASSFrm, False)
        For j = 1 To SharedState.SlotCount
            If SharedState.RecordTable(j).Status <> 0 Then
                Select Case j
                    ' This exclusion list also skips slot 80, which the other sweeps in this
                    ' module do not skip.
                    Case 72, 137, 138, 144, 305, 75, 80
                    Case Else
                        SetFormAccess(AccessMode.Locked, SharedState.PanelForms(j), False)
                End Select
            End If
        Next
        SetFormAccess(AccessMode.Locked, SharedState.SecondaryOutputForm, False)
        SetFormAccess(AccessMode.Locked, SharedState.MainOutputForm, False)
        For k = 1 To SharedState.OutputFormCount
            If SharedState.OutputForms(k) IsNot Nothing Then
                SetFormAccess(AccessMode.Locked, SharedState.OutputForms(k), False)
            End If
        Next
    End Sub

    '===================================================================
    Public Sub ApplyFrameStates()
        Dim n As Integer, j As Integer
        ' The slots skipped here are the same as in LoadFavoritesView and AddRecentPage, without
        ' slot 80.
        SyncFormTexts(My.Forms.PASSFrm)
        For n = 1 To SharedState.SlotCount
            If SharedState.RecordTable(n).Status <> 0 Then
                Select Case n
                    Case 138, 144, 72, 137, 305, 75
                    Case Else
                        SyncFormTexts(SharedState.PanelForms(n))
                End Select
            End If
        Next
        SyncFormTexts(SharedState.SecondaryOutputForm)
        SyncFormTexts(SharedState.MainOutputForm)
        For j = 1 To SharedState.OutputFormCount
            If SharedState.OutputForms(j) IsNot Nothing Then
                SyncFormTexts(SharedState.OutputForms(j))
            End If
        Next
    End Sub

    ''' <summary>
    ''' The form is late-bound, and its members are reached by names from ResourceStrings. The form
    ''' must expose an indexed member that accepts indexes 4 to 8.
    ''' </summary>
    Public Sub SyncFormTexts(ByRef frm As Object)
        Dim slot As Integer, g As Integer, i As Integer
        ' All five numbered items and the separate member are first reset to False and an empty
        ' string, so items left over from an earlier call do not remain.
        For g = 4 To 8
            CallByName(CallByName(frm, ResourceStrings.Lookup(294920), CallType.Get, g), ResourceStrings.Lookup(294939), CallType.Let, False)
            CallByName(CallByName(frm, ResourceStrings.Lookup(294920), CallType.Get, g), ResourceStrings.Lookup(243044), CallType.Let, "")
        Next
        CallByName(CallByName(frm, ResourceStrings.Lookup(112031), CallType.Get), ResourceStrings.Lookup(294939), CallType.Let, False)
        ' The slot advances only for non-null output forms, so the k-th present output form fills
        ' item 3+k. The reset loop covers items 4 to 8 only.
        slot = 4
        For i = 1 To SharedState.OutputFormCount
            If SharedState.OutputForms(i) IsNot Nothing Then
                Dim item As Object = CallByName(frm, ResourceStrings.Lookup(294920), CallType.Get, slot)
                CallByName(item, ResourceStrings.Lookup(294939), CallType.Let, True)
                CallByName(item, ResourceStrings.Lookup(243044), CallType.Let, SharedState.OutputForms(i).Text)
                item = Nothing
                ' The separate member becomes True once at least one output form exists and stays
                ' False when none does.
                CallByName(CallByName(frm, ResourceStrings.Lookup(112031), CallType.Get), ResourceStrings.Lookup(294939), CallType.Let, True)
                slot = slot + 1
            End If
        Next
    End Sub

End Module
