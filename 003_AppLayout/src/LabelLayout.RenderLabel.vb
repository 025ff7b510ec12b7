Imports PASS_15.Enums
Imports FarPoint.Win.Spread.CellType
Imports System.Math
Imports Extreme.Statistics
Imports Nevron.Chart
Imports FarPoint.Win.Spread

Partial Module LabelLayout


#Region " MES1 "


    ''' <summary>
    ''' Each HorV slot is used as an index into Row, so Row must reach the largest slot or the
    ''' assignment throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub RenderLabel( _
    ByVal Line As Integer, _
    ByVal HorV As ControlIds, _
    ByRef Row() As String, _
    ByRef Idx As PanelState, _
    ByVal TableTop As Integer, _
    ByVal HV_2 As ControlIds.LabelStyle)


        HorV.ApplyDefaults()
        ' This must run before the list buttons below, because their labels append PrimaryKey1 to
        ' PrimaryKey5.
        HorV.InitPrimaryKeys(Line)


        ' Every style except Initial passes the extra -2 to Add.
        If HV_2 <> ControlIds.LabelStyle.Initial Then
            Idx.Add(140, TableTop, -2)
        Else
            Idx.Add(140, TableTop)
        End If

        ' Initial and any style not listed add no top heading or check box, so Slot100 and Slot101
        ' keep whatever Row already held.
        Select Case HV_2
            Case ControlIds.LabelStyle.Setup
                Row(HorV.Slot100) = Idx.BuildHeading(ResourceStrings.Lookup(315051))
                Row(HorV.Slot101) = Idx.AddCheckBox(ResourceStrings.Lookup(320533), 0, 3059)
            Case ControlIds.LabelStyle.Confirm
                Row(HorV.Slot100) = Idx.BuildHeading(ResourceStrings.Lookup(315051))
                Row(HorV.Slot101) = Idx.AddCheckBox(ResourceStrings.Lookup(320683), 0, 3062)
            Case ControlIds.LabelStyle.Finish
                Row(HorV.Slot100) = Idx.BuildHeading(ResourceStrings.Lookup(315051))
                Row(HorV.Slot101) = Idx.AddCheckBox(ResourceStrings.Lookup(320833), 0, 3063)
            Case ControlIds.LabelStyle.Review
                Row(HorV.Slot100) = Idx.BuildHeading(ResourceStrings.Lookup(320977))
                Row(HorV.Slot101) = Idx.AddCheckBox(ResourceStrings.Lookup(320990), 0, 3049)
            Case ControlIds.LabelStyle.Cancel
                Row(HorV.Slot100) = Idx.BuildHeading(ResourceStrings.Lookup(320977))
                Row(HorV.Slot101) = Idx.AddCheckBox(ResourceStrings.Lookup(321124), 0, 3548)
            Case ControlIds.LabelStyle.Initial
                'Nothing
            Case Else

        End Select


        ' y is how far TableTop sits from 150, so the default 150 gives 0 and an offset of 310.
        ' TableTop 250 gives y 100 and an offset of 260. y / 2 is a floating division, and CInt
        ' rounds a half to even.
        Dim y As Integer = TableTop - 150

        Row(HorV.Slot80) = Idx.BuildHeading(ResourceStrings.Lookup(321233))


        ' This PushState is matched by the PopState before the offset is set. The StoreState below
        ' is matched by the RestoreStored after this group's list buttons. The second group
        ' repeats the same order.
        Idx.PushState()

        ' The fourth argument is built from Slot70, the slot that the list button on the next line
        ' fills.
        Row(HorV.Slot12) = Idx.AddCheckBox(ResourceStrings.Lookup(321250), 1, 1033, HorV.Slot70 & ResourceStrings.Lookup(320198))
        Row(HorV.Slot70) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321269), ResourceStrings.Lookup(321292), 173, Idx.Indent + 23, 47)

        Row(HorV.Slot17) = Idx.ScatterPlotButton()
        Idx.Deactivate()
        Idx.StoreState()

        Row(HorV.Slot25) = Idx.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
        Idx.Activate()
        Idx.PopState()
        Idx.SetControlOffset(CInt(310 - y / 2))

        Row(HorV.Slot81) = Idx.BuildSubHeading(ResourceStrings.Lookup(321322), NumericConverter.Convert(300 + y, 340))
        Row(HorV.Slot15) = Idx.AddLabel(ResourceStrings.Lookup(321375))
        Idx.Deactivate()
        Row(HorV.Slot27) = Idx.AddLabel(ResourceStrings.Lookup(321412), Idx.Indent + Idx.Margin - 3)
        Idx.Activate()

        Row(HorV.Slot23) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321455) & HorV.PrimaryKey1, ResourceStrings.Lookup(321470), TableTop)

        Row(HorV.Slot24) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321511) & HorV.PrimaryKey2, ResourceStrings.Lookup(321526), TableTop)

        Idx.RestoreStored()

        Row(HorV.Slot82) = Idx.BuildHeading(ResourceStrings.Lookup(321541))
        Idx.PushState()

        Row(HorV.Slot50) = Idx.AddCheckBox(ResourceStrings.Lookup(321558), 1, 1033, HorV.Slot71 & ResourceStrings.Lookup(320198))
        Row(HorV.Slot71) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321581), ResourceStrings.Lookup(321292), 173, Idx.Indent + 23, 47)
        Row(HorV.Slot52) = Idx.ScatterPlot3DButton(PlotEnums.PlotSubTypes.Standard)
        Idx.Deactivate()
        Row(HorV.Slot53) = Idx.AddCheckBox(ResourceStrings.Lookup(321604), 0, 3045, 166)
        Idx.Activate()


        Row(HorV.Slot51) = Idx.AddCheckBox(ResourceStrings.Lookup(321637), 1, 1033, HorV.Slot72 & ResourceStrings.Lookup(320198))
        Row(HorV.Slot72) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321684), ResourceStrings.Lookup(321292), 215, Idx.Indent + 23, 47)
        Row(HorV.Slot54) = Idx.ScatterPlot3DButton(PlotEnums.PlotSubTypes.Alternate)
        Idx.Deactivate()
        Idx.StoreState()

        Row(HorV.Slot55) = Idx.AddCheckBox(ResourceStrings.Lookup(321604), 0, 3045, 166)
        Idx.Activate()
        Idx.PopState()
        Idx.SetControlOffset(CInt(310 - y / 2))
        Row(HorV.Slot83) = Idx.BuildSubHeading(ResourceStrings.Lookup(321322), NumericConverter.Convert(300 + y, 340))
        Row(HorV.Slot60) = Idx.AddLabel(ResourceStrings.Lookup(321375))
        Idx.Deactivate()
        Row(HorV.Slot61) = Idx.AddLabel(ResourceStrings.Lookup(321412), Idx.Indent + Idx.Margin - 3)
        Idx.Activate()

        Row(HorV.Slot62) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321707) & HorV.PrimaryKey3, ResourceStrings.Lookup(321470), TableTop)

        Row(HorV.Slot63) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321722) & HorV.PrimaryKey4, ResourceStrings.Lookup(321737), TableTop)
        Row(HorV.Slot64) = Idx.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321768) & HorV.PrimaryKey5, ResourceStrings.Lookup(321526), TableTop)


        Idx.RestoreStored()

    End Sub


    Public Sub RenderLabelText( _
    ByVal RespVar As String, _
    ByVal Alphanum As String, _
    ByVal RespVar_No As Integer, _
    ByRef Row() As String, _
    ByRef Idx As PanelState, _
    Optional ByVal TableTop As Integer = 150, _
    Optional ByVal Inter_Exter As Integer = 0)

        ' Nothing is passed as BuildPage's fourth argument.
        BuildPage(RespVar, Alphanum, RespVar_No, Nothing, Row, Idx, TableTop, Inter_Exter)

    End Sub

#End Region


End Module
