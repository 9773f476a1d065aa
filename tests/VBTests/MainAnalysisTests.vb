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
