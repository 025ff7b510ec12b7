''' <summary>
''' Puts the value of a radio-column item (panel type 39) onto its panel for
''' LabelLayout.UpdatePanelControls: the item's radio button is checked when its first value is
''' set (not 0) and cleared otherwise, as for a radio-button item (type 25).
''' </summary>
Module ConversionHelper

    Public Sub FillRadioColumn(ByVal index As Integer, ByRef item As SharedTypes.PanelObjType, ByRef panel As BRAVATRO.PanelFrm)
        panel.RadioButton1(index).Checked = (Val(CStr(item.V(0))) <> 0)
    End Sub

End Module
