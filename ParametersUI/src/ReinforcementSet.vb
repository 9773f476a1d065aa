''' <summary>
''' Holds a list of reinforcement materials, created empty, together with one units value.
''' </summary>
Public Class ReinforcementSet
    Public reinfMats As List(Of Parameters.ReinforcementMaterial) = New List(Of Parameters.ReinforcementMaterial)
    Public units As Parameters.Units
End Class
