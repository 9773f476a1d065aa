Imports System.ComponentModel
Imports GeometricEntities
Imports Xunit
Imports P = Geometry.Point

Public Class MainModelTests

    <Fact>
    Public Sub ApplyingConcreteEditsReplacesTheListAndKeepsFiguresOnTheirMaterial()
        Using f As New MainProgram.MainForm()
            Dim figure As New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3, 0), New P(0.3, 0.5), New P(0, 0.5)}, PointPolygon.PointPolygonType.Rectangle)
            figure.MaterialIndexProperty = 1 ' "Reinforcement 1", after "Concrete 1"
            f.Section.GeometricData.Figures.Add(figure)
            Dim data = f.Section.ParametersData.Clone
            Dim figs = f.Section.GeometricData.Figures.Select(Function(x) CType(x.Clone, IFigure)).ToList
            Using dlg = f.ModelDialog("Concrete", data, figs)
                dlg.Show()
                ' The dialog's add button inserts "Concrete 2", which sorts before "Reinforcement 1".
                DirectCast(dlg.Controls.Find("Button1", True)(0), Button).PerformClick()
            End Using
            f.ApplyModelData(data, figs)
            Assert.Same(data.Materials.ConcreteMaterials, f.Section.ParametersData.Materials.ConcreteMaterials)
            Assert.Equal(2, f.Section.ParametersData.Materials.ConcreteMaterials.Count)
            Assert.Equal("Reinforcement 1", f.Section.ParametersData.Materials.GetAllMaterials(figure.MaterialIndexProperty).NameUI)
        End Using
    End Sub

End Class
