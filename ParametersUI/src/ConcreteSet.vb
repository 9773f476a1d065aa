''' <summary>
''' Groups a list of concrete materials with one Units value, both as public fields.
''' </summary>
Public Class ConcreteSet
    Public concMats As List(Of Parameters.ConcreteMaterial) = New List(Of Parameters.ConcreteMaterial)
    Public units As Parameters.Units
End Class
