Imports System.ComponentModel
Imports GeometricEntities
Imports Xunit
Imports P = Geometry.Point

''' <summary>
''' Saves a section holding one 0.3 by 0.5 rectangle to a temporary file and opens it through the
''' shown main form. It then checks that the drawing control works on the form's own loaded section
''' and that the figure keeps its area of 0.15.
''' </summary>
Public Class MainProgramTests

    <Fact>
    Public Sub OpenLoadsASavedSectionIntoTheDrawing()
        Dim saved As New Section.Section
        saved.GeometricData.Figures.Add(New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3, 0), New P(0.3, 0.5), New P(0, 0.5)}, PointPolygon.PointPolygonType.Rectangle))
        Dim path = IO.Path.GetTempFileName()
        saved.Save(path)
        Using f As New MainProgram.MainForm()
            f.Show()
            f.OpenFile(path)
            Assert.Same(f.Section, f.DrawingControl.Section)
            Assert.Equal(1, f.DrawingControl.Section.GeometricData.Figures.Count)
            Assert.Equal(0.15, f.DrawingControl.Section.GeometricData.Figures(0).Area, 6)
        End Using
        IO.File.Delete(path)
    End Sub

End Class
