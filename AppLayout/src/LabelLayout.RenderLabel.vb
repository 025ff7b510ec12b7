' Fills a string array with the controls of a settings panel, such as headings, check boxes, list
' buttons and plot buttons, storing each result at the index that a ControlIds slot gives.
' RenderLabel lays out two similar sections in order, and it steers the layout through paired
' PushState/PopState calls and StoreState/RestoreStored calls on the shared PanelState, which is
' passed ByRef. RenderLabelText hands its arguments unchanged to BuildPage, passing Nothing as the
' fourth argument.
Imports PASS_15.Enums
Imports FarPoint.Win.Spread.CellType
Imports System.Math
Imports Extreme.Statistics
Imports Nevron.Chart
Imports FarPoint.Win.Spread

Partial Module LabelLayout


#Region " MES1 "


    ''' <summary>
    ''' Each ids slot is used as an index into labels, so labels must reach the largest slot or the
    ''' assignment throws IndexOutOfRangeException.
    ''' </summary>
    Private Sub RenderLabel( _
    ByVal id As Integer, _
    ByVal ids As ControlIds, _
    ByRef labels() As String, _
    ByRef panel As PanelState, _
    ByVal width As Integer, _
    ByVal style As ControlIds.LabelStyle)


        ' These two calls run before any slot is read. Every later assignment indexes labels
        ' through ids, and the list button captions append PrimaryKey1 to PrimaryKey5.
        ids.ApplyDefaults()
        ids.InitPrimaryKeys(id)


        ' Every style except Initial passes an extra -2 to panel.Add. Initial uses the
        ' two-argument form.
        If style <> ControlIds.LabelStyle.Initial Then
            panel.Add(140, width, -2)
        Else
            panel.Add(140, width)
        End If

        ' Initial and any style not listed add no top heading or check box, so Slot100 and Slot101
        ' keep whatever labels already held.
        Select Case style
            Case ControlIds.LabelStyle.Setup
                labels(ids.Slot100) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                labels(ids.Slot101) = panel.AddCheckBox(ResourceStrings.Lookup(320533), 0, 3059)
            Case ControlIds.LabelStyle.Confirm
                labels(ids.Slot100) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                labels(ids.Slot101) = panel.AddCheckBox(ResourceStrings.Lookup(320683), 0, 3062)
            Case ControlIds.LabelStyle.Finish
                labels(ids.Slot100) = panel.BuildHeading(ResourceStrings.Lookup(315051))
                labels(ids.Slot101) = panel.AddCheckBox(ResourceStrings.Lookup(320833), 0, 3063)
            Case ControlIds.LabelStyle.Review
                labels(ids.Slot100) = panel.BuildHeading(ResourceStrings.Lookup(320977))
                labels(ids.Slot101) = panel.AddCheckBox(ResourceStrings.Lookup(320990), 0, 3049)
            Case ControlIds.LabelStyle.Cancel
                labels(ids.Slot100) = panel.BuildHeading(ResourceStrings.Lookup(320977))
                labels(ids.Slot101) = panel.AddCheckBox(ResourceStrings.Lookup(321124), 0, 3548)
            Case ControlIds.LabelStyle.Initial
                'Nothing
            Case Else

        End Select


        ' y is how far width sits from 150, so the default 150 gives 0 and an offset of 310.
        ' A width of 250 gives y 100 and an offset of 260. y / 2 is a floating division, and CInt
        ' rounds a half to even.
        Dim y As Integer = width - 150

        labels(ids.Slot80) = panel.BuildHeading(ResourceStrings.Lookup(321233))


        ' The pushed state is popped again at the sub-heading column. StoreState, called after the
        ' plot button, saves a second point that RestoreStored returns to once the section ends,
        ' so the next heading starts from there.
        panel.PushState()

        ' The last argument joins the Slot70 number to a looked-up string, which ties this check
        ' box to the list button built on the next line.
        labels(ids.Slot12) = panel.AddCheckBox(ResourceStrings.Lookup(321250), 1, 1033, ids.Slot70 & ResourceStrings.Lookup(320198))
        labels(ids.Slot70) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321269), ResourceStrings.Lookup(321292), 173, panel.Indent + 23, 47)

        labels(ids.Slot17) = panel.ScatterPlotButton()
        ' Deactivate and Activate bracket the check box that follows, so only that control is
        ' added while the panel is deactivated.
        panel.Deactivate()
        panel.StoreState()

        labels(ids.Slot25) = panel.AddCheckBox(ResourceStrings.Lookup(321303), 0, 1045, 166)
        panel.Activate()
        panel.PopState()
        ' For a width of 155, y is 5, so 310 - 2.5 gives 307.5 and CInt rounds it to 308. For a
        ' width of 150, the sub-heading gets 300 + 0 alongside the 340 limit.
        panel.SetControlOffset(CInt(310 - y / 2))

        labels(ids.Slot81) = panel.BuildSubHeading(ResourceStrings.Lookup(321322), NumericConverter.CapAt(300 + y, 340))
        labels(ids.Slot15) = panel.AddLabel(ResourceStrings.Lookup(321375))
        panel.Deactivate()
        ' This label is placed at the current indent plus the margin, less 3.
        labels(ids.Slot27) = panel.AddLabel(ResourceStrings.Lookup(321412), panel.Indent + panel.Margin - 3)
        panel.Activate()

        labels(ids.Slot23) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321455) & ids.PrimaryKey1, ResourceStrings.Lookup(321470), width)

        labels(ids.Slot24) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321511) & ids.PrimaryKey2, ResourceStrings.Lookup(321526), width)

        panel.RestoreStored()

        ' The second section repeats the first pattern with two check-box rows, each with its own
        ' 3D plot button, and then three list buttons instead of two.
        labels(ids.Slot82) = panel.BuildHeading(ResourceStrings.Lookup(321541))
        panel.PushState()

        labels(ids.Slot50) = panel.AddCheckBox(ResourceStrings.Lookup(321558), 1, 1033, ids.Slot71 & ResourceStrings.Lookup(320198))
        labels(ids.Slot71) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321581), ResourceStrings.Lookup(321292), 173, panel.Indent + 23, 47)
        labels(ids.Slot52) = panel.ScatterPlot3DButton(PlotEnums.PlotSubTypes.Standard)
        panel.Deactivate()
        labels(ids.Slot53) = panel.AddCheckBox(ResourceStrings.Lookup(321604), 0, 3045, 166)
        panel.Activate()


        ' This second row follows the first without another PushState, so the PopState at 116
        ' returns to the state pushed at 98.
        labels(ids.Slot51) = panel.AddCheckBox(ResourceStrings.Lookup(321637), 1, 1033, ids.Slot72 & ResourceStrings.Lookup(320198))
        labels(ids.Slot72) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321684), ResourceStrings.Lookup(321292), 215, panel.Indent + 23, 47)
        labels(ids.Slot54) = panel.ScatterPlot3DButton(PlotEnums.PlotSubTypes.Alternate)
        panel.Deactivate()
        panel.StoreState()

        labels(ids.Slot55) = panel.AddCheckBox(ResourceStrings.Lookup(321604), 0, 3045, 166)
        panel.Activate()
        panel.PopState()
        ' The offset is set again after PopState, with the same value as in the first section.
        panel.SetControlOffset(CInt(310 - y / 2))
        labels(ids.Slot83) = panel.BuildSubHeading(ResourceStrings.Lookup(321322), NumericConverter.CapAt(300 + y, 340))
        labels(ids.Slot60) = panel.AddLabel(ResourceStrings.Lookup(321375))
        panel.Deactivate()
        labels(ids.Slot61) = panel.AddLabel(ResourceStrings.Lookup(321412), panel.Indent + panel.Margin - 3)
        panel.Activate()

        labels(ids.Slot62) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321707) & ids.PrimaryKey3, ResourceStrings.Lookup(321470), width)

        labels(ids.Slot63) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321722) & ids.PrimaryKey4, ResourceStrings.Lookup(321737), width)
        labels(ids.Slot64) = panel.AddListButton(_ButtonType.ListBox, ResourceStrings.Lookup(321768) & ids.PrimaryKey5, ResourceStrings.Lookup(321526), width)


        ' This returns the panel to the state stored at 112, which leaves it ready for whatever
        ' follows this layout.
        panel.RestoreStored()

    End Sub


    Public Sub RenderLabelText( _
    ByVal RespVar As String, _
    ByVal Alphanum As String, _
    ByVal RespVar_No As Integer, _
    ByRef labels() As String, _
    ByRef panel As PanelState, _
    Optional ByVal width As Integer = 150, _
    Optional ByVal offset As Integer = 0)

        ' The width and offset defaults of 150 and 0 are passed through as given.
        BuildPage(RespVar, Alphanum, RespVar_No, Nothing, labels, panel, width, offset)

    End Sub

#End Region


End Module
