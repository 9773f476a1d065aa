Imports Xunit

Public Class MainAnalysisTests

    ''' <summary>
    ''' The main window with a rectangle drawn through its control, one corner at the origin and
    ''' the other at (b, h) as drawn (the clicks land on pixels).
    ''' </summary>
    Private Shared Function WindowWithRectangle(ByRef b As Double, ByRef h As Double) As MainProgram.MainForm
        Dim f As New MainProgram.MainForm()
        f.Show()
        Dim ctl = f.DrawingControl
        ctl.VO.xmin = -0.2 : ctl.VO.xmax = 0.8 : ctl.VO.ymin = -0.2 : ctl.VO.ymax = 0.8
        ctl.Refresh()
        ctl.Flags.InsertRectangle = True
        ctl.ClickAt(0, 0)
        ctl.ClickAt(0.3, 0.5)
        Dim pts = f.Section.GeometricData.Figures(0).Polygons(0).GetPoints
        b = pts.Max(Function(p) p.x) - pts.Min(Function(p) p.x)
        h = pts.Max(Function(p) p.y) - pts.Min(Function(p) p.y)
        Return f
    End Function

    <Fact>
    Public Sub SectionPropertiesOfADrawnRectangleHaveItsArea()
        Dim b, h As Double
        Using f = WindowWithRectangle(b, h)
            f.ShowSectionProperties()

            Assert.Equal(b * h, f.Section.Results.InertiaResults.A, 8)
            Assert.InRange(b * h, 0.1, 0.2)
            Assert.True(f.DrawingControl.Parameters.DrawInertiaResults)
            Assert.True(f.Section.modelIsLocked())
        End Using
    End Sub

    <Fact>
    Public Sub UnlockClearsTheResultsAndTheirDrawing()
        Dim b, h As Double
        Using f = WindowWithRectangle(b, h)
            f.Section.ParametersData.LoadCases.LoadCasesDeformed.Add(New Parameters.LoadCaseNMM With {.Name = "D1", .AnalysisParamsName = f.Section.ParametersData.AnalysisParams(0).Name, .N = -100})
            f.ShowDeformed()
            Assert.NotNull(f.DrawingControl.Parameters.DeformedResultsToDraw)
            ' The contour cells cover the section.
            Assert.Equal(b * h, f.Section.DividedPolgygons.Sum(Function(c) Math.Abs(c.SignedAreaStraightEdges())), 6)

            f.UnlockModel()

            Assert.False(f.Section.modelIsLocked())
            Assert.Null(f.DrawingControl.Parameters.DeformedResultsToDraw)
            Assert.Empty(f.Section.DividedPolgygons)
            ' The contour's scale, which moves the camera icon, goes with it.
            Assert.False(f.DrawingControl.Parameters.ShowStressStrainContour)
        End Using
    End Sub

    ''' <summary>
    ''' The drawn rectangle with one 20 mm bar of the second material (the steel) at (0.1, 0.2), and
    ''' its deformed state under an axial force shown.
    ''' </summary>
    Private Shared Function WindowWithDeformedBar() As MainProgram.MainForm
        Dim b, h As Double
        Dim f = WindowWithRectangle(b, h)
        Dim s = f.Section
        s.GeometricData.Figures.Add(New GeometricEntities.Circle(New Geometry.Point(0.1, 0.2), 0.02, s.Units) With {.Rebar = New Parameters.ReinforcementRebar("20", 20), .IsReinforcement = True, .MaterialIndexProperty = 1, .GrowFactor = 1})
        s.ParametersData.LoadCases.LoadCasesDeformed.Add(New Parameters.LoadCaseNMM With {.Name = "D1", .AnalysisParamsName = s.ParametersData.AnalysisParams(0).Name, .N = -100})
        f.ShowDeformed()
        Return f
    End Function

    <Fact>
    Public Sub ContourCellsInsideABarHaveTheBarsMaterial()
        Using f = WindowWithDeformedBar()
            ' A cell lies in the bar when the average of its vertices does.
            Dim inBar = f.Section.DividedPolgygons.Where(Function(c) Math.Sqrt((c.GetPoints.Average(Function(p) p.x) - 0.1) ^ 2 + (c.GetPoints.Average(Function(p) p.y) - 0.2) ^ 2) < 0.0095).ToList
            Assert.NotEmpty(inBar)
            Assert.All(inBar, Sub(c) Assert.Equal(1, c.MaterialIndexProperty))
        End Using
    End Sub

    <Fact>
    Public Sub DeformedStateOpensOnItsZoomExtents()
        Using f = WindowWithDeformedBar()
            Dim vo = f.DrawingControl.VO
            Dim xmin = vo.xmin, xmax = vo.xmax
            ' Section, strain diagram, resultants and the contour's scale; a text measured in
            ' drawing units would add a metre.
            Assert.True(xmax - xmin < 2, (xmax - xmin).ToString)
            ' Zoom extents again, now that the results were painted at this zoom, frames the same
            ' (the texts' widths in drawing units follow the zoom).
            f.DrawingControl.FullZoom()
            Assert.InRange(vo.xmin, xmin - 0.05, xmin + 0.05)
            Assert.InRange(vo.xmax, xmax - 0.05, xmax + 0.05)
        End Using
    End Sub

    <Fact>
    Public Sub StatusBarShowsTheStressOnlyOverTheSection()
        Using f = WindowWithDeformedBar()
            Dim stress = f.Controls.OfType(Of StatusStrip).First.Items(2)
            f.DrawingControl.MoveCursorTo(0.1, 0.1)
            Assert.StartsWith("stress = ", stress.Text)
            f.DrawingControl.MoveCursorTo(0.4, -0.1)
            Assert.Equal("", stress.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EditMenuDeletesNothingWhileTheModelIsLocked()
        Dim b, h As Double
        Using f = WindowWithRectangle(b, h)
            f.ShowSectionProperties()
            Dim edit = f.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "&Edit")
            Dim delete = edit.DropDownItems.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = "Delete")
            f.DrawingControl.SelectAll()
            edit.ShowDropDown()
            delete.PerformClick()
            Assert.Single(f.Section.GeometricData.Figures)
            edit.HideDropDown()

            f.UnlockModel()
            f.DrawingControl.SelectAll()
            edit.ShowDropDown()
            delete.PerformClick()
            Assert.Empty(f.Section.GeometricData.Figures)
        End Using
    End Sub

End Class
