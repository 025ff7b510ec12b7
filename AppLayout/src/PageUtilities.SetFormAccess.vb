Partial Module PageUtilities
    ''' <summary>
    ''' Refreshes, in a window's menus, the procedure list that mode names: the favourites
    ''' (Unset), the recent procedures (Selected) or the open ones (Locked). The main window lists
    ''' them in its Favorites, Recent and Window menus. Every caller passes False for reload.
    ''' </summary>
    Public Sub SetFormAccess(ByVal mode As AccessMode, ByVal frm As Object, ByVal reload As Boolean)
        Dim main As PASSFrm = TryCast(frm, PASSFrm)
        If main IsNot Nothing Then main.FillProcedureMenu(mode)
    End Sub
End Module
