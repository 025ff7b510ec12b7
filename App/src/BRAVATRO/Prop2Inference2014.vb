Imports System.Math

Namespace BRAVATRO
''' <summary>
''' Contains procedure Prop2Inference2014 and all of its local variables,
''' controls, and other objects.
''' </summary>
Partial Public NotInheritable Class Prop2Inference2014

#Region " Declarations "

    Private _bootOptions As Charting.Network.BootType
    Private _rowIndex As Integer
    Private _panel As PanelFrm
    Private _heReport As Charting.PlotData.HeType
    Private _crossTab As Charting.CrossTabModule.CrossTab22Type
    ''' <summary>
    ''' These arrays start as Nothing, so any read before they are assigned fails.
    ''' </summary>
    Private _cellRows As Charting.PlotData.VariableInfo()
    ''' <summary>
    ''' Entries are typed Object, so each value must be cast or checked before use.
    ''' </summary>
    Private _rowValues As Object()
    Private _columnIndex As Integer
    Private _options As Charting.Statistics.AnalysisInput
    Private _labels As String()
    Private _rulers As Charting.PlotData.RulerType()
    ''' <summary>
    ''' This count is a separate field, so nothing here keeps it equal to the length of _rulers.
    ''' </summary>
    Private _rulerCount As Integer
    Private _sectionLists As Charting.PlotData.SectionListType()
    Private _offsets As Integer()
    Private _width As Integer
    Private _height As Integer
    Private _scale As Double
    Private _layout As Charting.PlotData.AnalysisRow
    Private _plotFiles As String()
    Private _suffix As String
    Private _plotCount As Integer
    Private _isEnabled As Boolean
    Private _depth As Integer
    Private _plotSettingsCell As Integer
    Private _plotEditCell As Integer
    Private _pageFlags As Integer()
    Private _reportKind As Integer

#End Region


    ''' <summary>
    ''' The entry PanelFrm.RunProcedure calls for this procedure: it takes the panel's records and
    ''' the panel, from which the steps read their inputs, and runs the steps the fragments hold in
    ''' their order (reading and set-up first).
    ''' </summary>
    Friend Sub Run(ByVal ProcIdNum As Integer, ByRef Records() As Charting.PlotData.VariableInfo, ByVal Frm As BRAVATRO.PanelFrm)
        _cellRows = Records
        _panel = Frm
        _reportKind = ProcIdNum
        ReDim _rulers(15)
        ConfigureCrossTab()
        BuildReport2()
    End Sub
End Class
End Namespace
