Namespace Charting

''' <summary>
''' The program's images. The image files are not part of the project, so each name gives a blank
''' (transparent) placeholder bitmap of the image's size class; every read returns a new bitmap.
''' </summary>
Friend Module ImageResources

    Private Function Blank(ByVal width As Integer, ByVal height As Integer) As System.Drawing.Bitmap
        Return New System.Drawing.Bitmap(width, height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
    End Function

    Friend ReadOnly Property Arrow_Menu() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Arrow_Up() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Arrow_bottom() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Arrow_down() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Arrow_top() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Arrow_up1() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Checkbox_False() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Checkbox_False_Data() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Checkbox_False_Empty() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Checkbox_True() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Checkbox_True_Data_Highlight() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Checkbox_True_Empty() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Columns_Down() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Columns_Up() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Contact() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Data_Filter() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Data_FilterTransLock() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Data_GoToCol() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Data_TransLock() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Data_Transformation() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Delete_All() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property File_Open() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property File_OpenLast() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property File_Save() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property GuideMe() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property GuideMe_Small() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property GuideMe_Stop_Small() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Help_Medium() As System.Drawing.Bitmap
        Get
            Return Blank(24, 24)
        End Get
    End Property

    Friend ReadOnly Property Help_Small() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property License_Accepted() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property License_NotAccepted() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Panel_Collapse_Dark() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Panel_Collapse_Light() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Panel_Expand_Dark() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Panel_Expand_Light() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Procs_Favorites_SendtoFavorites() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Quick_Symbols() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Select_All() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Spashscreen_BRAVATRO() As System.Drawing.Bitmap
        Get
            Return Blank(400, 300)
        End Get
    End Property

    Friend ReadOnly Property StartupHelp_Background_11() As System.Drawing.Bitmap
        Get
            Return Blank(400, 300)
        End Get
    End Property

    Friend ReadOnly Property VarName_Sort() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property VarName_SortNum() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Variable_Bottom() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Variable_Delete() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Variable_Down() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Variable_Right2() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Variable_Selection_Button() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Variable_Top() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Variable_Up() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Video_Large() As System.Drawing.Bitmap
        Get
            Return Blank(32, 32)
        End Get
    End Property

    Friend ReadOnly Property Video_MedSmall() As System.Drawing.Bitmap
        Get
            Return Blank(24, 24)
        End Get
    End Property

    Friend ReadOnly Property Video_Small() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Zoom_Minus_Red() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

    Friend ReadOnly Property Zoom_Plus_Red() As System.Drawing.Bitmap
        Get
            Return Blank(16, 16)
        End Get
    End Property

End Module
End Namespace
