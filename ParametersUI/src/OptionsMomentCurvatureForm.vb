Imports Parameters

''' <summary>
''' The options of a moment curvature load case: which value its curve is repeated for.
''' </summary>
Public Class OptionsMomentCurvatureForm
    Inherits OptionsValuesForm

    Public loadCase As LoadCaseMomentCurvature

    Public Sub New()
        Me.Text = "Moment curvature options"
    End Sub

    Protected Overrides Sub ShowLoadCase()
        ' An axial moment curvature case cannot vary the axial force (see LoadCaseMomentCurvature.Type).
        ShowValues(loadCase.Type <> LoadCaseMomentCurvature.MomentCurvatureType.Axial, loadCase.Variation, loadCase.AxialForceValues, loadCase.ReinforcementRatioValues)
    End Sub

    Protected Overrides Sub KeepValues(variation As Integer, forces As List(Of Double), ratios As List(Of Double))
        loadCase.AxialForceValues = forces
        loadCase.ReinforcementRatioValues = ratios
        loadCase.Variation = variation
    End Sub

End Class
