' Handles the input dialogs and context menu that create or edit single reinforcement bars,
' point-defined polygons and rectangles on the control. A Flags event opens a dialog, binds its
' controls and preselects the last material used; clicks then feed the Specify methods, which grow
' PolygonBeingInserted. The dialog's FormClosing handler either validates and stores a new figure
' in Section.GeometricData.Figures, applies the edits to FigureBeingModified, or restores it from
' FigureBeingModified_Initial. Each stored change is followed by SortFigures, a snap-point
' rebuild, a fresh IntersectionPoints check and a PossibleModelChange event, and the mode flags
' are cleared.
Imports GeneralTools
Imports GeometricEntities
Imports Geometry
Imports Parameters
Imports Section
Imports System.ComponentModel

Partial Public Class Control
    Inherits UserControl

#Region "Events"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Runs when the bar dialog closes and has two modes. When ModifyingSpecificFigure is set, it
    ''' edits the circle in FigureBeingModified. Otherwise it inserts a new bar. Setting e.Cancel on
    ''' a failed check keeps the dialog open so the user can correct the input.
    ''' </summary>
    Private Sub InputFormSingleReinforcementBarForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles InputFormSingleReinforcementBarForm.FormClosing
        If Me.ModifyingSpecificFigure Then
            If Me.InputFormSingleReinforcementBarForm.DialogResult = DialogResult.OK Then
                Dim ModifiedCircle As Circle
                ModifiedCircle = FigureBeingModified
                ' The circle gets its own clone of the section units instead of sharing the
                ' section's instance.
                ModifiedCircle.Units = Me.Section.Units.Clone
                Dim Diameter As Double
                ' The rebar catalog gives diameters in RebarDiameter units, while figures use
                ' Length units, so the diameter is converted before it is assigned to the circle.
                Diameter = UnitsConverter.ConvertLength(CType(Me.InputFormSingleReinforcementBarForm.ComboBox2.SelectedItem, ReinforcementRebar).Diameter, Me.Section.Units.RebarDiameter, Me.Section.Units.Length)
                If ModifiedCircle.Diameter < GeometricParameters.ZeroDist Then
                    MessageBox.Show("Rebar diameter should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    ' On a failed check, the edited figure is rebuilt from the clone of its
                    ' initial state. The rebuilt figure is written back at PolygonIndexProperties
                    ' so the Figures list holds the restored instance. The material index is
                    ' copied over explicitly as well.
                    FigureBeingModified = CType(FigureBeingModified_Initial, Circle).Clone
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Me.Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    Return
                End If
                ' A grow factor is only checked when the bar may change during design. Bars kept
                ' constant accept any value.
                If Not (Me.InputFormSingleReinforcementBarData.KeepConstantDuringDesign) Then
                    If Me.InputFormSingleReinforcementBarData.GrowFactor <= 0 Then
                        MessageBox.Show("Grow factor should be positive!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        FigureBeingModified = CType(FigureBeingModified_Initial, Circle).Clone
                        FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                        Me.Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                        Return
                    End If
                End If
                ' The converted diameter is assigned only after both checks pass, so a rejected
                ' edit never touches the circle's size.
                ModifiedCircle.Diameter = Diameter
                ModifiedCircle.DrawReinforcementScaled = Me.Parameters.ShowReinforcementsWithScale
                ' When bars are drawn unscaled, this fixed pixel size is turned into a world
                ' length so the circle knows its on-screen drawing diameter.
                ModifiedCircle.UnscaledReinforcementDiameter = Me.PixelsToWorldHorizontal(Me.Parameters.UnscaledReinforcementDiameterPixels)

                ' Assigns the entry of Section.ParametersData.ReinforcementRebars whose Name
                ' equals the selected combo item's Name, rather than the combo item itself.
                ModifiedCircle.Rebar = Me.Section.ParametersData.ReinforcementRebars(Me.Section.ParametersData.ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), CType(Me.InputFormSingleReinforcementBarForm.ComboBox2.SelectedItem, ReinforcementRebar).Name))
                ModifiedCircle.KeepConstantDuringDesign = Me.InputFormSingleReinforcementBarData.KeepConstantDuringDesign
                ModifiedCircle.GrowFactor = Me.InputFormSingleReinforcementBarData.GrowFactor

                ' The material is stored as an index into GetAllMaterials, found by matching
                ' NameUI, so the index depends on that list's order.
                ModifiedCircle.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(Me.InputFormSingleReinforcementBarForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                ' The new center is the clicked center point plus the dialog offsets. For example,
                ' centerPoint (10, 5) with Dx 2 and Dy -1 gives (12, 4).
                CType(FigureBeingModified, Circle).Center = New Point(Me.centerPoint.x + Me.InputFormSingleReinforcementBarData.CenterPointOffsetDx, Me.centerPoint.y + Me.InputFormSingleReinforcementBarData.CenterPointOffsetDy)
                ' Sorting comes first, then snap points and intersection points are rebuilt from
                ' the updated list, so all three reflect the edited bar.
                SortFigures(Me.Section.GeometricData.Figures)
                FillAdditionalSnapPointsAndMidPointsToSnap()
                Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()

                ' The center point is reset so the next insertion or edit starts from the origin
                ' plus offsets.
                Me.centerPoint.x = 0
                Me.centerPoint.y = 0
                Me.ModifyingSpecificFigure = False
                ' Remembers the material name so the next bar dialog can preselect it.
                Me.lastMaterialused_reinf = CType(Me.InputFormSingleReinforcementBarForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
                Refresh()
            ElseIf Me.InputFormSingleReinforcementBarForm.DialogResult = DialogResult.Cancel Then
                ' On Cancel, the figure in the list is replaced by a clone of its initial state,
                ' which undoes any live edits made while the dialog was open.
                FigureBeingModified = CType(FigureBeingModified_Initial, Circle).Clone
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                Me.Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                Me.ModifyingSpecificFigure = False
            End If
        Else
            If Me.InputFormSingleReinforcementBarForm.DialogResult = DialogResult.OK Then
                ' A new bar needs a confirmed center point. Setting DialogResult back to None
                ' together with e.Cancel keeps the dialog open and leaves the insert flags
                ' untouched.
                If centerPointSpecified = False Then
                    Me.InputFormSingleReinforcementBarForm.DialogResult = DialogResult.None
                    MessageBox.Show("Center point should be specified first! Please make sure you have clicked on the corresponding small button on the right of the coordinates to use the provided values.", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Return
                End If

                Dim Diameter As Double
                Diameter = UnitsConverter.ConvertLength(CType(Me.InputFormSingleReinforcementBarForm.ComboBox2.SelectedItem, ReinforcementRebar).Diameter, Me.Section.Units.RebarDiameter, Me.Section.Units.Length)
                If Diameter < GeometricParameters.ZeroDist Then
                    Me.InputFormSingleReinforcementBarForm.DialogResult = DialogResult.None
                    MessageBox.Show("Rebar diameter should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Return
                End If
                If Not (Me.InputFormSingleReinforcementBarData.KeepConstantDuringDesign) Then
                    If Me.InputFormSingleReinforcementBarData.GrowFactor <= 0 Then
                        Me.InputFormSingleReinforcementBarForm.DialogResult = DialogResult.None
                        MessageBox.Show("Grow factor should be positive!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True
                        Return
                    End If
                End If
                ' The bar is only created in insertion mode. By this point the center-point check
                ' above has already passed.
                If (Me.Flags.InsertSingleReinforcementBar = True) And (centerPointSpecified = True) Then
                    'NEW REINFORCEMENT BAR:
                    Dim barCenter As Point
                    barCenter = New Point(Me.centerPoint.x + Me.InputFormSingleReinforcementBarData.CenterPointOffsetDx, Me.centerPoint.y + Me.InputFormSingleReinforcementBarData.CenterPointOffsetDy)
                    ' Builds the bar's circle at the offset center with the converted diameter. It
                    ' is marked as reinforcement and as defined by center and diameter rather than
                    ' by two points.
                    Dim SingleReinforcementBefore As New Circle(barCenter, Diameter, Me.Section.Units)
                    SingleReinforcementBefore.Units = Me.Section.Units.Clone()
                    SingleReinforcementBefore.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(Me.InputFormSingleReinforcementBarForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    SingleReinforcementBefore.IsReinforcement = True
                    SingleReinforcementBefore.DrawReinforcementScaled = Me.Parameters.ShowReinforcementsWithScale
                    SingleReinforcementBefore.UnscaledReinforcementDiameter = Me.PixelsToWorldHorizontal(Me.Parameters.UnscaledReinforcementDiameterPixels)
                    SingleReinforcementBefore.specifiedUsing2Points = False

                    SingleReinforcementBefore.Rebar = Me.Section.ParametersData.ReinforcementRebars(Me.Section.ParametersData.ReinforcementRebars.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), CType(Me.InputFormSingleReinforcementBarForm.ComboBox2.SelectedItem, ReinforcementRebar).Name))
                    SingleReinforcementBefore.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(Me.InputFormSingleReinforcementBarForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)

                    SingleReinforcementBefore.KeepConstantDuringDesign = Me.InputFormSingleReinforcementBarData.KeepConstantDuringDesign
                    SingleReinforcementBefore.GrowFactor = Me.InputFormSingleReinforcementBarData.GrowFactor

                    ' The bar is added before the intersection test, so the test includes it. When
                    ' the test finds any intersection, InvalidPolygonInserted is raised, but the
                    ' bar stays in Figures.
                    Me.Section.GeometricData.Figures.Add(SingleReinforcementBefore)
                    Dim CheckInsertionOfInvalidPoly As Boolean
                    CheckInsertionOfInvalidPoly = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures).Count > 0
                    PolygonBeingInserted = Nothing
                    SortFigures(Me.Section.GeometricData.Figures)
                    If CheckInsertionOfInvalidPoly = True Then
                        RaiseEvent InvalidPolygonInserted()
                    End If
                End If
                If (Me.Flags.InsertSingleReinforcementBar = True) And (centerPointSpecified = False) Then
                    e.Cancel = True
                    Exit Sub
                End If
                ' Snap points, intersection points and the model-change event are refreshed even
                ' when no bar was inserted because the insert flag was not set.
                FillAdditionalSnapPointsAndMidPointsToSnap()
                Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()
                Me.lastMaterialused_reinf = CType(Me.InputFormSingleReinforcementBarForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
            End If
            ' Reached after OK or Cancel alike, unless a check returned early. Insertion mode ends
            ' and reinforcementInserted is raised in both cases.
            Me.Flags.InsertSingleReinforcementBar = False
            Me.centerPointSpecified = False
            Refresh()
            RaiseEvent reinforcementInserted()
        End If
    End Sub

    ''' <summary>
    ''' Hands the dialog's cancel request to the control's shared CancelAction.
    ''' </summary>
    Private Sub InputFormSingleReinforcementBarForm_cancelAction() Handles InputFormSingleReinforcementBarForm.cancelAction
        CancelAction()
    End Sub

    ''' <summary>
    ''' Any change to the bound bar data, such as an offset, triggers a redraw so the preview
    ''' follows the dialog.
    ''' </summary>
    Private Sub InputFormSingleReinforcementBarData_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles InputFormSingleReinforcementBarData.PropertyChanged
        Refresh()
    End Sub
    ''' <summary>
    ''' A new bar dialog is created on each request. It receives the lock state, units and axis
    ''' convention, and is shown as owned by this control.
    ''' </summary>
    Private Sub Flags_ShowSingleReinforcementBarForm() Handles Flags.ShowSingleReinforcementBarForm
        InputFormSingleReinforcementBarForm = New SingleReinforcementBarForm()
        InputFormSingleReinforcementBarForm.Locked = Me.Section.modelIsLocked
        InputFormSingleReinforcementBarForm.units = Me.Section.Units
        InputFormSingleReinforcementBarForm.axesConvcention = Me.Section.UserViewOptions.AxesConvention
        InputFormSingleReinforcementBarForm.Show(Me)
        ' Bindings are set after Show and before the material preselection, because the combo must
        ' have its data before an index can be selected.
        AddInputFormSingleReinforcementBarFormDataBindings()
        Dim index As Integer
        ' The index is looked up in ReinforcementMaterials and applied directly to ComboBox1, so
        ' this relies on the combo listing materials in that same order. A missing name leaves the
        ' default selection.
        index = Me.Section.ParametersData.Materials.ReinforcementMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused_reinf)
        If index > -1 Then
            InputFormSingleReinforcementBarForm.ComboBox1.SelectedIndex = index
        End If
    End Sub


    ''' <summary>
    ''' Only closes the polygon context menu. Insertion continues.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        PointPolygon_SegmentPolContextMenuStrip.Close()
    End Sub

    ''' <summary>
    ''' Lets the context menu abort the current insertion through CancelAction.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        CancelAction()
    End Sub

    ''' <summary>
    ''' Removes the most recently added point of the polygon or polyline being inserted. At least
    ''' one point always remains, so the first point is never removed.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem3.Click
        If Me.Flags.InsertPolygon Then
            Dim PointPol As PointPolygon = CType(PolygonBeingInserted, PointPolygon)
            If PointPol.Pts.Count > 1 Then
                PointPol.Pts.RemoveAt(PointPol.Pts.Count - 1)
                ' ApplyChanges is called after each point-list change so the figure's derived data
                ' matches its points before the redraw.
                PointPol.ApplyChanges()
                RaiseEvent PossibleModelChange()
                Refresh()
            End If
        ElseIf Me.Flags.InsertSegmentFromPolyline Then
            Dim segmentPolygon As SegmentFromPolyline = CType(PolygonBeingInserted, SegmentFromPolyline)
            If segmentPolygon.Pts.Count > 1 Then
                segmentPolygon.Pts.RemoveAt(segmentPolygon.Pts.Count - 1)
                segmentPolygon.ApplyChanges()
                RaiseEvent PossibleModelChange()
                Refresh()
            End If
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        ' The polygon is stored as a click on its first point stores it, with the dialog's
        ' material or as a hole.
        If Me.Flags.InsertPolygon Then
            AddPointPolygon(CType(PolygonBeingInserted, PointPolygon))
        ElseIf Me.Flags.InsertSegmentFromPolyline Then
            Dim segmentPolygon As SegmentFromPolyline = CType(PolygonBeingInserted, SegmentFromPolyline)
            ' A polyline is closed by adding its first point again as the last point, and only
            ' then is it stored.
            AddPoint_SegmentFromPolylinePolygon(segmentPolygon, segmentPolygon.Pts(0))
            AddSegmentFromPolylinePolygon(segmentPolygon)
        End If
    End Sub

    ''' <summary>
    ''' Enables the Finish item only when the shape has at least three points and closing it would
    ''' not make segments intersect. Undo is enabled when more than one point exists.
    ''' </summary>
    Private Sub PointPolygonContextMenuStrip_Opened(sender As Object, e As EventArgs) Handles PointPolygon_SegmentPolContextMenuStrip.Opened
        If Me.Flags.InsertPolygon Then
            Dim PointPol As PointPolygon = CType(PolygonBeingInserted, PointPolygon)
            Dim CanExitPointPoly As Boolean = True
            ' The self-intersection test runs on a clone, so the figure being drawn is left as it
            ' is.
            If CType(PointPol.Clone, PointPolygon).GetIntersectionsBetweenSegments(False).Count > 0 Then CanExitPointPoly = False
            ToolStripMenuItem1.Enabled = If(PointPol Is Nothing, False, If(PointPol.Pts.Count <= 2, False, CanExitPointPoly))
            ToolStripMenuItem3.Enabled = If(PointPol Is Nothing, False, PointPol.Pts.Count > 1)
        ElseIf Me.Flags.InsertSegmentFromPolyline Then
            Dim segmentPolygon As SegmentFromPolyline = CType(PolygonBeingInserted, SegmentFromPolyline)
            Dim CanExitPointPoly As Boolean = True
            ' For polylines, the test appends the first point to a clone so the closing segment is
            ' checked too. For example, points (0,0), (1,0), (0,1) become a closed four-point path
            ' ending at (0,0).
            If segmentPolygon.Pts.Count > 2 Then
                Dim t As SegmentFromPolyline = segmentPolygon.Clone
                t.Pts.Add(segmentPolygon.Pts(0))
                t.ApplyChanges()
                If t.GetIntersectionsBetweenSegments.Count > 0 Then CanExitPointPoly = False
            Else
                CanExitPointPoly = False
            End If
            ToolStripMenuItem1.Enabled = If(segmentPolygon Is Nothing, False, If(segmentPolygon.Pts.Count <= 2, False, CanExitPointPoly))
            ToolStripMenuItem3.Enabled = If(segmentPolygon Is Nothing, False, segmentPolygon.Pts.Count > 1)
        End If
    End Sub
    ''' <summary>
    ''' Adds the point first, then tests it, and removes it again if it fails. The point is rejected
    ''' when the segment check with argument True reports more than one intersection. It is also
    ''' rejected when it now appears two or more times, which means it duplicates an existing point.
    ''' </summary>
    Private Sub AddPoint_PointPolygon(PointPol As PointPolygon, point As Point)
        PointPol.Pts.Add(point)
        PointPol.ApplyChanges()
        ' ResetBindings makes the point grid, which is bound to Pts, show the new row.
        PointPol.Pts.ResetBindings()

        Dim canAddPoint As Boolean = True
        If PointPol.GetIntersectionsBetweenSegments(True).Count > 1 Then canAddPoint = False
        If PointPol.GetNumberOfPointsEqualTo(point) >= 2 Then
            canAddPoint = False
        End If
        If canAddPoint = False Then
            PointPol.Pts.RemoveAt(PointPol.Pts.Count - 1)
            PointPol.ApplyChanges()
        Else
            ' datagrid highlighting:
            InputFormPointPolygonForm.DataGridView2.FirstDisplayedScrollingRowIndex = InputFormPointPolygonForm.DataGridView2.RowCount - 1
            InputFormPointPolygonForm.DataGridView2.ClearSelection()
            InputFormPointPolygonForm.DataGridView2.Item(0, InputFormPointPolygonForm.DataGridView2.RowCount - 1).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Starts the polygon with its first point and rebuilds snap points so later clicks can snap to
    ''' it.
    ''' </summary>
    Private Sub SpecifyFirstPoint_PointPolygon(p As Point)
        CType(Me.PolygonBeingInserted, PointPolygon).Pts.Add(p)
        CType(Me.PolygonBeingInserted, PointPolygon).ApplyChanges()
        CType(Me.PolygonBeingInserted, PointPolygon).Pts.ResetBindings()
        FillAdditionalSnapPointsAndMidPointsToSnap()
    End Sub
    ''' <summary>
    ''' A click equal to the first point closes the polygon, but only if it has no crossing segments
    ''' and an area above ZeroDist squared, a squared length that matches area units. Any other
    ''' click is tried as a new vertex.
    ''' </summary>
    Private Sub SpecifyNextPoint_PointPolygon(p As Point)
        Dim PointPol As PointPolygon
        PointPol = CType(Me.PolygonBeingInserted, PointPolygon)

        If (PointPol.Pts(0).Equals(p) And PointPol.GetIntersectionsBetweenSegments(False).Count = 0 And PointPol.Area > Math.Pow(GeometricParameters.ZeroDist, 2)) Then
            'True if the point to be inserted is = to the 1st point 
            'AND if polygon being inserted does not have intersections AND 
            'polygon has positive area. So new PointPolygon will be created
            AddPointPolygon(PointPol)
        Else
            'If conditions above are not met, new point is added and REfresh is called
            AddPoint_PointPolygon(PointPol, p)
            Refresh()
        End If
        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Polygon: Specify next point")
    End Sub

    ''' <summary>
    ''' Stores the finished polygon. A checked Hole box gives material index -1. Otherwise the
    ''' selected material's index in GetAllMaterials is used.
    ''' </summary>
    Private Sub AddPointPolygon(PointPol As PointPolygon)
        If InputFormPointPolygonForm.CheckBoxHole.Checked = True Then
            PointPol.MaterialIndexProperty = -1
        Else
            PointPol.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(
                TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(Me.InputFormPointPolygonForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
        End If
        ' The stored figure is a clone, and the working instance is dropped just below.
        Me.Section.GeometricData.Figures.Add(PointPol.Clone)
        'An updated copy of PointPol is added to Figures
        SortFigures(Me.Section.GeometricData.Figures)
        Me.Flags.InsertPolygon = False
        Me.Refresh()
        ' PolygonBeingInserted is cleared before Close, so the closing handler finds no polygon
        ' and skips its checks. With DialogResult OK, this method was called from that handler
        ' while the form was already closing, so Close is not repeated.
        PolygonBeingInserted = Nothing
        If InputFormPointPolygonForm.DialogResult <> DialogResult.OK Then
            InputFormPointPolygonForm.Close()
        End If
        Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
        RaiseEvent PossibleModelChange()
    End Sub

    ''' <summary>
    ''' Binds the point grid directly to the polygon's Pts list, so edits in the grid change the
    ''' points. Column headers show the axis names and length unit.
    ''' </summary>
    Private Overloads Sub AddInputFormPointPolygonFormDataBindings()
        Me.InputFormPointPolygonForm.DataGridView2.DataSource = CType(Me.PolygonBeingInserted, PointPolygon).Pts
        Me.InputFormPointPolygonForm.DataGridView2.Columns(0).HeaderText = Me.Section.UserViewOptions.AxesConvention.getHorAxisName + " [" + Me.Section.Units.Length_string + "]"
        Me.InputFormPointPolygonForm.DataGridView2.Columns(1).HeaderText = Me.Section.UserViewOptions.AxesConvention.getVerAxisName + " [" + Me.Section.Units.Length_string + "]"

        ' The material combo lists only non-reinforcement materials, because reinforcement belongs
        ' to the bar dialog.
        Me.InputFormPointPolygonForm.ComboBox1.DataSource = Me.Section.ParametersData.Materials.GetMaterialsNonReinforcement
        Me.InputFormPointPolygonForm.ComboBox1.DisplayMember = "NameUI"
        Dim initialIndex As Integer
        Dim initialMaterial As String
        ' The default choice is the first concrete material, which requires at least one concrete
        ' material to exist. Its position is looked up in the same non-reinforcement list the
        ' combo uses.
        initialMaterial = Me.Section.ParametersData.Materials.ConcreteMaterials(0).NameUI
        initialIndex = Me.Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), initialMaterial)
        Me.InputFormPointPolygonForm.ComboBox1.SelectedIndex = initialIndex

    End Sub
    ''' <summary>
    ''' Hands the polygon dialog's cancel request to CancelAction.
    ''' </summary>
    Private Sub InputFormPointPolygonForm_cancelAction() Handles InputFormPointPolygonForm.cancelAction
        CancelAction()
    End Sub

    ''' <summary>
    ''' Validates the polygon when the dialog closes with OK. The checks run in a fixed order:
    ''' duplicate points, then at least three points, then crossing edges. The first failure shows a
    ''' message and cancels the close. Valid input either updates the edited figure or stores a new
    ''' one.
    ''' </summary>
    Private Sub InputFormPointPolygonForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles InputFormPointPolygonForm.FormClosing
        Dim pp As PointPolygon
        pp = CType(Me.PolygonBeingInserted, PointPolygon)
        If pp IsNot Nothing Then
            If Me.InputFormPointPolygonForm.DialogResult = DialogResult.OK Then
                'clicking Ok
                'Validating the user input:
                'Check if there are duplicate points in the polygon 
                Dim DublicatePointExists As Boolean = False
                ' Each point matches itself once, so a count above one means a duplicate. For
                ' example, (0,0), (1,0), (0,0) gives the count 2 for (0,0).
                For Each p1 As Point In pp.Pts
                    Dim CountNumOfPointsEqualP1 As Integer = 0
                    For Each p2 As Point In pp.Pts
                        If p1.Equals(p2) Then
                            CountNumOfPointsEqualP1 += 1
                        End If
                    Next
                    If CountNumOfPointsEqualP1 > 1 Then
                        DublicatePointExists = True
                        Exit For
                    End If
                    If DublicatePointExists Then Exit For
                Next
                If DublicatePointExists Then
                    MessageBox.Show("Dublicate points have been found, please check!",
                    "Polygon definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                ElseIf pp.Pts.Count <= 2 Then
                    'LESS THAN 3 POINTS
                    MessageBox.Show("At least 3 edges should be defined!",
                    "Polygon definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                ElseIf pp.GetIntersectionsBetweenSegments(False).Count > 0 Then
                    'Segment overlapping
                    MessageBox.Show("There are overlapping edges in the defined polygon, please proceed to correction of edge coordinates!", "Overlaping edges", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                ElseIf Me.ModifyingSpecificFigure Then
                    ' In edit mode the figure's points were edited in place, so only derived data
                    ' and the material index need updating before the list is re-sorted.
                    CType(FigureBeingModified, PointPolygon).ApplyChanges()
                    If InputFormPointPolygonForm.CheckBoxHole.Checked = True Then
                        FigureBeingModified.MaterialIndexProperty = -1
                    Else
                        FigureBeingModified.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(
                            TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(Me.InputFormPointPolygonForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    End If
                    SortFigures(Me.Section.GeometricData.Figures)
                    Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
                    Me.ModifyingSpecificFigure = False
                    Me.PolygonBeingInserted = Nothing

                    RaiseEvent PossibleModelChange()
                Else
                    ' None of the checks failed, so the polygon is stored as a new figure.
                    AddPointPolygon(pp)
                    'If no intersections between segments are detected 
                    'no duplicate points
                    '3 edges defined at minimum
                    'Figure gets added to collection
                End If
                ' Remembers the material for preselection when the polygon dialog opens next time.
                Me.lastMaterialused = CType(Me.InputFormPointPolygonForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
                Me.Refresh()
            ElseIf Me.InputFormPointPolygonForm.DialogResult = DialogResult.Cancel Then
                If Me.ModifyingSpecificFigure Then
                    ' Cancelling an edit puts back the initial point list and material, then
                    ' recomputes the figure from them.
                    CType(FigureBeingModified, PointPolygon).Pts = CType(FigureBeingModified_Initial, PointPolygon).Pts
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    CType(FigureBeingModified, PointPolygon).ApplyChanges()
                    Me.ModifyingSpecificFigure = False
                Else
                    Me.Flags.InsertPolygon = False
                End If
                Me.PolygonBeingInserted = Nothing
                Me.Refresh()
            Else
                ' A close with any other DialogResult, for example None, is refused, so the dialog
                ' stays open.
                e.Cancel = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Raised by the dialog when its data changes. The polygon is recomputed and redrawn so the
    ''' preview follows the grid.
    ''' </summary>
    Private Sub InputFormPointPolygonForm_Changes() Handles InputFormPointPolygonForm.Changes
        CType(PolygonBeingInserted, PointPolygon).ApplyChanges()
        Me.Refresh()
    End Sub
    Private Sub Flags_ShowPointPolygonForm() Handles Flags.ShowPolygonForm
        ' An empty polygon is created before the dialog opens, so the data bindings have a Pts
        ' list to attach to.
        Dim polygonPts As New BindingList(Of Point)
        PolygonBeingInserted = New PointPolygon(polygonPts, PointPolygon.PointPolygonType.Polygon)
        InputFormPointPolygonForm = New PointPolygonForm()
        InputFormPointPolygonForm.Locked = Me.Section.modelIsLocked
        InputFormPointPolygonForm.units = Me.Section.Units
        InputFormPointPolygonForm.axesConvcention = Me.Section.UserViewOptions.AxesConvention
        InputFormPointPolygonForm.Show(Me)
        AddInputFormPointPolygonFormDataBindings()
        Dim index As Integer
        ' Preselects the last material used if it is still in the non-reinforcement list,
        ' replacing the default concrete selection.
        index = Me.Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused)
        If index > -1 Then
            InputFormPointPolygonForm.ComboBox1.SelectedIndex = index
        End If
    End Sub
    ''' <summary>
    ''' Completes the rectangle from its stored first corner and the opposite corner. The three
    ''' added corners run in order around the shape. For example, corners (0,0) and (2,3) give
    ''' (0,0), (2,0), (2,3), (0,3).
    ''' </summary>
    Private Sub SpecifySecondPoint_Rectangle(Rectangle As PointPolygon, point As Point)
        Dim FirstPoint As Point
        FirstPoint = Rectangle.Pts(0)

        Rectangle.Pts.Add(New Point(point.x, FirstPoint.y))
        Rectangle.Pts.Add(New Point(point.x, point.y))
        Rectangle.Pts.Add(New Point(FirstPoint.x, point.y))

        Rectangle.ApplyChanges()

    End Sub

    ''' <summary>
    ''' Records the first corner in Point1 and starts a rectangle-type polygon that holds only that
    ''' point.
    ''' </summary>
    Private Sub SpecifyFirstPoint_Rectangle(p As Point)
        Point1.x = p.x
        Point1.y = p.y
        Point1Specified = True

        Dim polygonPts As New BindingList(Of Point)
        polygonPts.Add(p)
        PolygonBeingInserted = New PointPolygon(polygonPts, PointPolygon.PointPolygonType.Rectangle)

        ' FirstPoint stores a clone, so later changes to p do not affect it.
        CType(PolygonBeingInserted, PointPolygon).FirstPoint = p.Clone
        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Rectangle: Specify opposite corner")

    End Sub
    ''' <summary>
    ''' Finishes the rectangle on the second click, unless the click would make a degenerate
    ''' rectangle.
    ''' </summary>
    Private Sub SpecifySecondPoint_Rectangle(p As Point)
        Dim Rectangle As PointPolygon

        Rectangle = CType(Me.PolygonBeingInserted, PointPolygon)

        Dim DistanceX As Double
        Dim DistanceY As Double
        DistanceX = Point1.x - p.x
        DistanceY = Point1.y - p.y


        ' Rejects a click with no width or no height. For example, with Point1 at (0,0), a click
        ' at (2,0) gives DistanceY 0, which is below ZeroDist, so nothing is added and insertion
        ' continues.
        If Rectangle.Pts(0).Equals(p) Or Math.Abs(DistanceX) < GeometricParameters.ZeroDist Or Math.Abs(DistanceY) < GeometricParameters.ZeroDist Then
            'Don't insert the second point as:
            'p equals the First Point of the Rectangle collection OR
            'the distance in X is less than ZeroDist, which in fact implies
            'that the point lies on the same Y level OR
            'the distance in Y is less than ZeroDist, which in fact implies
            'that the point lies on the same X level  
        Else

            Point2.x = p.x
            Point2.y = p.y
            Point2Specified = True
            SpecifySecondPoint_Rectangle(Rectangle, p)
            CType(PolygonBeingInserted, PointPolygon).SecondPoint = p.Clone


            ' The Hole box gives index -1. Otherwise the selected material's index in
            ' GetAllMaterials is used, as in the other dialogs.
            If InputFormRectangleForm.CheckBoxHole.Checked = True Then
                PolygonBeingInserted.MaterialIndexProperty = -1
            Else
                PolygonBeingInserted.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(Me.InputFormRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
            End If


            'New Rectangle was defined. Insert  it to the collection of Figures of the section
            Me.Section.GeometricData.Figures.Add(CType(Rectangle.Clone, IFigure))

            SortFigures(Me.Section.GeometricData.Figures)

            ' Insertion mode and both corner flags are cleared, so the next click starts a new
            ' shape.
            Me.Flags.InsertRectangle = False
            Refresh()
            Point1Specified = False
            Point2Specified = False
            PolygonBeingInserted = Nothing

            'Snap collections are unloaded and filled again with all available entities for snaping
            FillAdditionalSnapPointsAndMidPointsToSnap()
            ' The rectangle dialog closes automatically once the shape is stored.
            InputFormRectangleForm.Close()
            Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
            RaiseEvent PossibleModelChange()

            ' The combo is still read after Close to remember the material for the next rectangle.
            lastMaterialused = CType(Me.InputFormRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
        End If
    End Sub

#End Region

End Class
