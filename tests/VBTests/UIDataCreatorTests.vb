Imports System.ComponentModel
Imports GeometricEntities
Imports Parameters
Imports Xunit
Imports ZedGraph
Imports P = Geometry.Point

Public Class UIDataCreatorTests

    <Fact>
    Public Sub InteractionDataCreatorDrawsOneClosedCurvePerAxialForce()
        Dim s As New Section.Section
        Dim lc As New LoadCaseInteraction With {.Name = "I1", .Type = LoadCaseInteraction.InteractionType.MyMz, .Variation = LoadCaseInteraction.ValueToVary.AxialForce}
        Dim res As New Results.InteractionResults("I1") With {.Type = LoadCaseInteraction.InteractionType.MyMz, .valuesMM = New List(Of Results.SingleInteractionCurveMM)}
        For Each n As Double In {0, -500}
            Dim curve As New Results.SingleInteractionCurveMM With {.value = n, .InteractionList = New Results.SingleInteractionCurveMM.InteractionMM}
            curve.InteractionList.My_values.AddRange({100, 0, -100, 0})
            curve.InteractionList.Mz_values.AddRange({0, 60, 0, -60})
            res.valuesMM.Add(curve)
        Next

        Using zg As New ZedGraphControl
            Dim creator As New UIDataCreator.InteractionDataCreator(s) With {.RCCode = s.ParametersData.RCRegulation}
            ' The trailing arguments are an empty path and zero sizes, the same values the
            ' material test passes to otherMaterial.
            creator.Interaction(True, lc, res, zg, False, "", 0, 0)

            ' One chart curve per axial force value, in the order the results list them.
            Assert.Equal(2, zg.GraphPane.CurveList.Count)
            For i As Integer = 0 To 1
                Dim c = zg.GraphPane.CurveList(i)
                ' Four input points plus the first one repeated at the end, so the curve closes;
                ' this is why point 0 and point 4 share an X.
                Assert.Equal(5, c.Points.Count)
                Assert.Equal(c.Points(0).X, c.Points(4).X)
                Assert.True(c.Label.IsVisible)
            Next
            ' The label of the second curve, the N = -500 one, must carry its axial force.
            Assert.StartsWith("N=", zg.GraphPane.CurveList(1).Label.Text)
            ' The camera picture is on the screen chart only.
            Assert.Single(zg.GraphPane.GraphObjList.OfType(Of ImageObj)())
        End Using
    End Sub

    <Fact>
    Public Sub MaterialDataCreatorPlotsTheSegments()
        Dim m As New OtherMaterial With {.units = New Units, .NameUI = "M1"}
        ' A linear segment from (-0.002, -20) to the origin, followed by a parabola from the
        ' origin to (0.002, 10) passing through (0.001, 7.5).
        m.Segments.Add(New Material_Segment With {.Type = Material_Segment.SegmentType.Linear, .eStart = -0.002, .sStart = -20, .eEnd = 0, .sEnd = 0})
        m.Segments.Add(New Material_Segment With {.Type = Material_Segment.SegmentType.Quadratic, .eStart = 0, .sStart = 0, .eEnd = 0.002, .sEnd = 10, .e3 = 0.001, .s3 = 7.5})

        Using zg As New ZedGraphControl
            Dim creator As New UIDataCreator.MaterialDataCreator(New Units) With {.vo = New Section.UserViewOptions}
            creator.otherMaterial(m, zg, False, "", 0, 0)

            Dim curve = zg.GraphPane.CurveList(0)
            ' Two points of the line, then the parabola sampled at 31 strains.
            Assert.Equal(2 + 31, curve.Points.Count)
            ' The first plotted point is the start of the linear segment, at stress -20.
            Assert.Equal(-20, curve.Points(0).Y, 6)
            ' Index 2 + 15 is the sixteenth of the 31 parabola samples; with even spacing its
            ' strain is 0 + 15 × 0.002 / 30 = 0.001, where the curve passes through s3 = 7.5.
            Assert.Equal(7.5, curve.Points(2 + 15).Y, 6)
            ' The segment ends are marked: three of them.
            Assert.Equal(3, zg.GraphPane.CurveList(1).Points.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ModelDataCreatorWritesAnImageOfTheSection()
        Dim s As New Section.Section
        ' A 0.3 by 0.5 rectangle with a single reinforcement bar of radius 0.02 at its centre.
        s.GeometricData.Figures.Add(New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3, 0), New P(0.3, 0.5), New P(0, 0.5)}, PointPolygon.PointPolygonType.Rectangle))
        s.GeometricData.Figures.Add(New Circle(New P(0.15, 0.25), 0.02, s.Units) With {.IsReinforcement = True, .MaterialIndexProperty = 1})
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".jpg")
        Try
            Dim creator As New UIDataCreator.ModelDataCreator(s)
            ' A path with a 400 by 300 size is given, so a JPEG file is expected to be written
            ' there.
            creator.Model(False, True, False, path, 400, 300)

            Assert.True(IO.File.Exists(path))
            ' Image.FromFile keeps the file locked until it is disposed, so the Using block must
            ' close it before the delete in Finally.
            Using img = Drawing.Image.FromFile(path)
                Assert.True(img.Width > 0 AndAlso img.Height > 0)
            End Using
        Finally
            ' Runs even when an assertion fails, so the temporary image never stays on disk.
            If IO.File.Exists(path) Then IO.File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ModelDataCreatorKeepsTheCallersBackground()
        Dim s As New Section.Section
        Dim path = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".jpg")
        Try
            Call New UIDataCreator.ModelDataCreator(s).Model(False, True, False, path, 400, 300)
            ' Writing the image must leave the section's view options as they were, with LightCyan
            ' still set as the first background colour.
            Assert.Equal(Color.LightCyan, s.UserViewOptions.BackgroundColor1)
        Finally
            If IO.File.Exists(path) Then IO.File.Delete(path)
        End Try
    End Sub

End Class
