Imports System.ComponentModel
Imports GeometricEntities
Imports Xunit
Imports P = Geometry.Point

''' <summary>
''' Drives the drawing control through its click, cursor, menu and dialog entry points on a shown
''' window, then checks the figures, dimension lines, dialogs and view limits that result.
''' ShownControl maps world units one to one onto the 400 px control, so a click given in world
''' coordinates lands on a known pixel. Each test sets a tool flag, then finds that tool's dialog
''' among Application.OpenForms and works its controls by their names. Some tests end with
''' CancelAction to close an open tool.
''' </summary>
Public Class DrawControlTests

    ''' <summary>
    ''' A control on a shown window, painted once with a view of one world unit per pixel.
    ''' </summary>
    Private Shared Function ShownControl(host As Form) As DrawControl.Control
        ' The control is placed on the host before the section is set and the window is shown.
        Dim ctl As New DrawControl.Control With {.Size = New Size(400, 400)}
        host.Controls.Add(ctl)
        ctl.Section = New Section.Section
        host.Show()
        ' The limits are set after Show, and one paint follows. Later clicks therefore map through
        ' a 400-unit span over 400 px, with the origin at the centre.
        ctl.VO.xmin = -200 : ctl.VO.xmax = 200 : ctl.VO.ymin = -200 : ctl.VO.ymax = 200
        ctl.Refresh()
        Return ctl
    End Function

    <Fact>
    Public Sub RectangleToolAddsTheRectangleBetweenTwoClicks()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ' The first click fixes one corner and the second the opposite one; nothing is added
            ' before the second click.
            ctl.Flags.InsertRectangle = True
            ctl.ClickAt(-100, -50)
            ctl.ClickAt(100, 50)

            ' The tool flag clears itself once the rectangle is placed.
            Assert.False(ctl.Flags.InsertRectangle)
            Assert.Equal(1, ctl.Section.GeometricData.Figures.Count)
            ' Corners at (−100, −50) and (100, 50) give 200 × 100 = 20 000 square units.
            Assert.Equal(200 * 100, ctl.Section.GeometricData.Figures(0).Area, 6)
        End Using
    End Sub

    <Fact>
    Public Sub TypedCentreKeepsEachKeystrokeAfterAnotherDialogOnThePointClosed()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ' Another point-based tool is opened and cancelled first, which is the situation the
            ' test name describes.
            ctl.Flags.InsertInscribedPolygon = True
            ctl.CancelAction()
            ctl.Flags.InsertRectangle2 = True
            ' Single also checks that exactly one Rectangle2 dialog is open.
            Dim box = Application.OpenForms.OfType(Of DrawControl.Rectangle2Form)().Single().Controls.Find("TextBox2", True)(0)
            For i = 1 To 8
                ' Each prefix, "1", "1.", "1.2" and so on, must stay exactly as typed rather than
                ' being reformatted between keystrokes.
                box.Text = "1.234567".Substring(0, i)
                Assert.Equal("1.234567".Substring(0, i), box.Text)
            Next
            ctl.CancelAction()
        End Using
    End Sub

    <Fact>
    Public Sub ClosePolygonFromTheMenuMakesAHoleWhenTicked()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ' The close-polygon menu item is a non-public instance property, read by reflection so
            ' it can be clicked directly.
            Dim closeItem = CType(GetType(DrawControl.Control).GetProperty("ToolStripMenuItem1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(ctl), ToolStripMenuItem)
            ctl.Flags.InsertPolygon = True
            ' The hole box is ticked before any point is clicked.
            CType(Application.OpenForms.OfType(Of DrawControl.PointPolygonForm)().Single().Controls.Find("CheckBoxHole", True)(0), CheckBox).Checked = True
            ' Three points give a triangle in the lower-left quadrant; the menu item then closes
            ' it.
            ctl.ClickAt(-100, -100) : ctl.ClickAt(-20, -100) : ctl.ClickAt(-20, -20)
            closeItem.PerformClick()
            ' The same sequence with a polyline band, placed in the upper-right quadrant so the
            ' two figures do not overlap.
            ctl.Flags.InsertSegmentFromPolyline = True
            CType(Application.OpenForms.OfType(Of DrawControl.SegmentFromPolylineForm)().Single().Controls.Find("CheckBoxHole", True)(0), CheckBox).Checked = True
            ctl.ClickAt(20, 20) : ctl.ClickAt(100, 20) : ctl.ClickAt(100, 100)
            closeItem.PerformClick()

            Assert.Equal(2, ctl.Section.GeometricData.Figures.Count)
            ' Both figures carry material index −1, which the test expects of a figure made as a
            ' hole.
            Assert.All(ctl.Section.GeometricData.Figures, Sub(f) Assert.Equal(-1, f.MaterialIndexProperty))
        End Using
    End Sub

    <Fact>
    Public Sub DonutSegmentEditedWithItsSecondPointFixedKeepsOneOuterRadius()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ' Centre at the origin, inner points at radius 10 and outer points at radius 20,
            ' counter-clockwise.
            Dim donut As New DoubleArcPolygon(New P(0, 0), New P(10, 0), New P(0, 10), New P(20, 0), New P(0, 20), DoubleArcPolygon.ArcDirection.CounterClockwise) With {.MaterialIndexProperty = -1}
            ctl.Section.GeometricData.Figures.Add(donut)
            ' Opens the properties dialog of figure 0, which is found below as the only open
            ' DoubleArcForm.
            ctl.ShowPropertiesForPolygon(0)
            Dim frm = Application.OpenForms.OfType(Of DrawControl.DoubleArcForm)().Single()
            CType(frm.Controls.Find("CheckBox2", True)(0), CheckBox).Checked = True
            frm.Controls.Find("TextBox6", True)(0).Text = "5" ' second point moved to radius 5
            CType(frm.Controls.Find("ButtonOK", True)(0), Button).PerformClick()

            ' The centre to point D distance must still be the outer radius of 20, not 5.
            Assert.Equal(20, Geometry.Tools.DistanceBetweenPoints(donut.DoubleArcCenter, donut.DoubleArcPointD), 6)
        End Using
    End Sub

    <Fact>
    Public Sub CircleEditedToZeroDiameterIsRefusedAndKeepsItsSize()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ' With specifiedUsing2Points off, the circle's dialog is the Circle2Form found below.
            ctl.Section.GeometricData.Figures.Add(New Circle(New P(0, 0), 50, ctl.Section.Units) With {.MaterialIndexProperty = -1, .specifiedUsing2Points = False})
            ctl.ShowPropertiesForPolygon(0)
            Dim frm = Application.OpenForms.OfType(Of DrawControl.Circle2Form)().Single()
            frm.Controls.Find("TextBox3", True)(0).Text = "0"
            Dim boxes As New List(Of String)
            ' While this block is open, the lambda records each box's caption and closes it with
            ' OK, so the OK click cannot block the test.
            Using ParametersUITests.Answer({frm}, Sub(box)
                                                      boxes.Add(box.Text)
                                                      box.DialogResult = DialogResult.OK
                                                  End Sub)
                CType(frm.Controls.Find("ButtonOK", True)(0), Button).PerformClick()
            End Using

            ' Exactly one box, with this caption, was shown.
            Assert.Equal({"Action needed"}, boxes.ToArray())
            ' The refused edit leaves the diameter at 50.
            Assert.Equal(50, CType(ctl.Section.GeometricData.Figures(0), Circle).Diameter)
            ctl.CancelAction()
        End Using
    End Sub

    <Fact>
    Public Sub RightClickWhilePickingADimensionLineEndsThePickWithoutMovingIt()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ctl.Flags.InsertCustomDimensionLine_Linear = True
            ' The first two clicks set the measured ends on y = 0; the third sets the line's
            ' offset at y = 50.
            ctl.ClickAt(-100, 0) : ctl.ClickAt(100, 0) : ctl.ClickAt(0, 50)
            Dim dimLine = ctl.Section.GeometricData.DimensionLines.Single()
            Dim placed = dimLine.extendDistance
            ctl.Flags.ModifyDimLine = True
            ctl.MoveCursorTo(0, 50)
            ' OnMouseDown is protected, so it is invoked by reflection. Pixel (200, 150) is world
            ' (−200 + 200, 200 − 150) = (0, 50), the point just moved to.
            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctl, {New MouseEventArgs(MouseButtons.Right, 1, 200, 150, 0)})
            ' A later cursor move must not drag the line, since the pick has already ended.
            ctl.MoveCursorTo(0, 120)
            ctl.Refresh()

            Assert.Equal(placed, dimLine.extendDistance)
            Assert.False(ctl.Flags.ModifyDimLine)
        End Using
    End Sub

    <Fact>
    Public Sub FullZoomWithoutResultsFramesTheFigures()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ctl.Section.GeometricData.Figures.Add(New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(3, 0), New P(3, 1), New P(0, 1)}, PointPolygon.PointPolygonType.Polygon))
            ' With the ruler off, FullZoom leaves no room for its labels.
            ctl.Parameters.DrawRuler = False

            ctl.FullZoom(False)

            ' The 0 to 3 wide polygon is framed with at most 0.2 of margin on each side.
            Assert.InRange(ctl.VO.xmin, -0.2, 0)
            Assert.InRange(ctl.VO.xmax, 3, 3.2)
        End Using
    End Sub

    <Fact>
    Public Sub FullZoomLeavesRoomForTheRulerLabelsOnly()
        Using host As New Form With {.ClientSize = New Size(400, 400)}
            Dim ctl = ShownControl(host)
            ctl.Section.GeometricData.Figures.Add(New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3, 0), New P(0.3, 0.5), New P(0, 0.5)}, PointPolygon.PointPolygonType.Rectangle))

            ' The ruler is painted at 400 px per unit, as the start view paints it, then measured.
            ctl.VO.xmin = -0.5 : ctl.VO.xmax = 0.5 : ctl.VO.ymin = -0.5 : ctl.VO.ymax = 0.5
            ctl.Refresh()
            ctl.FullZoom(False)

            ' Margins are kept under 0.2 to the left and above the 0.5 m top edge.
            Assert.InRange(ctl.VO.xmin, -0.2, 0)
            Assert.InRange(ctl.VO.ymax, 0.5, 0.7)
        End Using
    End Sub

    <Fact>
    Public Sub RebarSpacingDefaultIsTheSameLengthInEveryUnit()
        Dim units As New Parameters.Units
        units.Length = Parameters.UnitsEnums.Length.mm
        ' The default spacing is 100 in mm and 0.1 in m, both the same 100 mm.
        Assert.Equal(100, New DrawControl.ReinforcementLineFormData(units).RebarDistance)
        units.Length = Parameters.UnitsEnums.Length.m
        Assert.Equal(0.1, New DrawControl.ReinforcementLineFormData(units).RebarDistance)
    End Sub

End Class
