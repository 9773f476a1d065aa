Imports Parameters

''' <summary>
''' The options of an interaction load case: which value its diagram is repeated for.
''' </summary>
Public Class OptionsInteractionForm
    Inherits OptionsValuesForm

    Public loadCase As LoadCaseInteraction

    Public Sub New()
        Me.Text = "Interaction options"
    End Sub

    Protected Overrides Sub ShowLoadCase()
        ' Only a moment-moment interaction keeps an axial force variation (see LoadCaseInteraction.Type).
        ShowValues(loadCase.Type = LoadCaseInteraction.InteractionType.MyMz, loadCase.Variation, loadCase.AxialForceValues, loadCase.ReinforcementRatioValues)
    End Sub

    Protected Overrides Sub KeepValues(variation As Integer, forces As List(Of Double), ratios As List(Of Double))
        loadCase.AxialForceValues = forces
        loadCase.ReinforcementRatioValues = ratios
        loadCase.Variation = variation
    End Sub

End Class
