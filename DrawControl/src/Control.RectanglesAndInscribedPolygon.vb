' Handles the dialogs that let the user insert or edit three figure kinds on the section canvas: a
' rectangle from two corner points, a rectangle from a centre plus length and width, and a regular
' polygon inscribed in a circle from a centre and a point on that circle. The two rectangle
' dialogs are created on a Flags event and shown modeless with this control as owner. Their text
' boxes are then bound to shared control fields (Point1, Point2, centerPoint) or to a data object,
' and their material combo is preset. Canvas clicks fill those same fields through the Specify
' methods. The FormClosing handlers, or the second click for the inscribed polygon, then validate
' the input, build PointPolygon vertices, write them into Section.GeometricData.Figures, sort the
' figures, recompute IntersectionPoints and raise PossibleModelChange. When
' ModifyingSpecificFigure is set, the rectangle handlers edit FigureBeingModified instead and
' restore it from FigureBeingModified_Initial on cancel or bad input.
Imports GeneralTools
Imports GeometricEntities
Imports GeometricEntities.PointPolygon
Imports Geometry
Imports Geometry.GeometricParameters
Imports Geometry.Tools
Imports Parameters
Imports Section
Imports System.ComponentModel
Imports DrawControl.Flags
Imports Geometry.Maths

Partial Public Class Control
    Inherits UserControl

#Region "Events"
#End Region

#Region "Rectangle specified by points"
    ''' <summary>
    ''' Binds the two-point rectangle dialog to Point1 and Point2, so typed coordinates and canvas
    ''' picks share one state. It must run after the form is created, since it reaches into the
    ''' form's text boxes and combo.
    ''' </summary>
    Private Sub AddInputFormRectangleFormDataBindings()

        ' Formatting is enabled and the source updates on every property change, so each keystroke
        ' that parses writes straight into Point1. FormatDoubleValue shapes the number for
        ' display, and ForceRepaint runs on the parse back, so the canvas preview follows the
        ' typing.
        Dim myBinding0 As New Binding("Text", Me.Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding0.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding0.Parse, AddressOf ForceRepaint
        InputFormRectangleForm.TextBox2.DataBindings.Add(myBinding0)

        Dim myBinding1 As New Binding("Text", Me.Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding1.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding1.Parse, AddressOf ForceRepaint
        InputFormRectangleForm.TextBox3.DataBindings.Add(myBinding1)

        Dim myBinding2 As New Binding("Text", Me.Point2, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding2.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding2.Parse, AddressOf ForceRepaint
        InputFormRectangleForm.TextBox4.DataBindings.Add(myBinding2)

        Dim myBinding3 As New Binding("Text", Me.Point2, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding3.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding3.Parse, AddressOf ForceRepaint
        InputFormRectangleForm.TextBox5.DataBindings.Add(myBinding3)

        ' The combo lists only non-reinforcement materials and shows each one's NameUI. The
        ' default selection is found by matching the first concrete material's NameUI in that same
        ' list, so the selection is a position in the non-reinforcement list.
        InputFormRectangleForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement()
        InputFormRectangleForm.ComboBox1.DisplayMember = "NameUI"

        Dim material = Section.ParametersData.Materials.ConcreteMaterials(0).NameUI

        InputFormRectangleForm.ComboBox1.SelectedIndex = Section.ParametersData.Materials.GetMaterialsNonReinforcement().FindIndexByProperty _
            (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), material)

    End Sub

    ''' <summary>
    ''' Forwards the dialog's own cancel event to the control's general CancelAction.
    ''' </summary>
    Private Sub InputFormRectangleForm_cancelAction() Handles InputFormRectangleForm.cancelAction
        CancelAction()
    End Sub

    ''' <summary>
    ''' Commits or rolls back the two-point rectangle when its dialog closes. Commit and rollback
    ''' only happen while an existing figure is being edited.
    ''' </summary>
    Private Sub InputFormRectangleForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormRectangleForm.FormClosing

        'Case while rectangle is being inserted
        If (Flags.InsertRectangle) Then
            ' While the rectangle is still being inserted, the dialog refuses to close; insertion
            ' must finish or be cancelled first.
            e.Cancel = True
            Exit Sub
        End If

        'Case while rectangle is being edited
        If (ModifyingSpecificFigure) Then

            ' OK commits the edited points, and Cancel restores the snapshot. Any other
            ' DialogResult leaves the figure and ModifyingSpecificFigure as they are.
            If (InputFormRectangleForm.DialogResult = DialogResult.OK) Then

                'Case where given points are coincident
                Dim deltaX = Point1.x - Point2.x
                Dim deltaY = Point1.y - Point2.y
                ' The test rejects the input when either coordinate difference is below ZeroDist,
                ' so two points on the same horizontal or vertical line are refused as well as
                ' identical ones. For example, (0,0) and (5,0) give deltaY = 0 and are rejected.
                If (Math.Abs(deltaX) < ZeroDist Or Math.Abs(deltaY) < ZeroDist) Then
                    MessageBox.Show("Given points are coincident, please check!", "Rectangle definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Before keeping the dialog open, the figure's corner points and material are
                    ' reset from the initial snapshot. Clones are used, so later edits to the
                    ' figure do not reach the snapshot.
                    CType(FigureBeingModified, PointPolygon).FirstPoint = CType(FigureBeingModified_Initial, PointPolygon).FirstPoint.Clone()
                    CType(FigureBeingModified, PointPolygon).SecondPoint = CType(FigureBeingModified_Initial, PointPolygon).SecondPoint.Clone()
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    e.Cancel = True
                    Exit Sub
                End If

                'Case where given points are fine
                CType(FigureBeingModified, PointPolygon).FirstPoint = Point1.Clone()
                CType(FigureBeingModified, PointPolygon).SecondPoint = Point2.Clone()

                ' The vertex list is rebuilt from scratch: it is seeded with the first corner, and
                ' SpecifySecondPoint_Rectangle completes it from Point2. ApplyChanges then runs on
                ' the finished vertex list.
                CType(FigureBeingModified, PointPolygon).Pts = New BindingList(Of Point)
                CType(FigureBeingModified, PointPolygon).Pts.Add(Point1.Clone())
                SpecifySecondPoint_Rectangle(CType(FigureBeingModified, PointPolygon), Point2)
                CType(FigureBeingModified, PointPolygon).ApplyChanges()

                'Specify material and geometry properties 
                If InputFormRectangleForm.CheckBoxHole.Checked Then
                    ' A material index of -1 marks the figure as a hole instead of a solid
                    ' material.
                    FigureBeingModified.MaterialIndexProperty = -1
                Else
                    ' The stored index is a position in GetAllMaterials, while the combo lists
                    ' only non-reinforcement materials. The lookup by NameUI maps the selected
                    ' item from one list to the other, so the combo's SelectedIndex cannot be used
                    ' directly.
                    FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials().FindIndexByProperty _
                                                             (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                End If

                ' Every figure change in this file is followed by re-sorting, recomputing
                ' intersection points and raising PossibleModelChange, so ordering, overlap
                ' markers and listeners stay in step with Figures.
                SortFigures(Section.GeometricData.Figures)
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()

                'Finally reset values
                Point1.x = 0
                Point1.y = 0
                Point2.x = 0
                Point2.y = 0
                ModifyingSpecificFigure = False
                ' The chosen material's name is remembered, and the next opening of either
                ' rectangle dialog preselects it.
                lastMaterialused = CType(InputFormRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
                Refresh()

            ElseIf (InputFormRectangleForm.DialogResult = DialogResult.Cancel) Then

                ' Cancel puts back the snapshot's corners and material and reapplies them, then
                ' leaves edit mode.
                CType(FigureBeingModified, PointPolygon).FirstPoint = CType(FigureBeingModified_Initial, PointPolygon).FirstPoint.Clone()
                CType(FigureBeingModified, PointPolygon).SecondPoint = CType(FigureBeingModified_Initial, PointPolygon).SecondPoint.Clone()
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty

                CType(FigureBeingModified, PointPolygon).ApplyChanges()
                ModifyingSpecificFigure = False

            End If

        End If

    End Sub

#End Region

#Region "Rectangle specified by center point and width-height"

    ''' <summary>
    ''' Builds a fresh rectangle dialog each time, passing the lock state, units and axes
    ''' convention, and shows it modeless. Bindings are added after Show. The combo first defaults
    ''' to the first concrete material and is then moved to the last used material if that name is
    ''' still in the list.
    ''' </summary>
    Private Sub Flags_ShowRectangleForm() Handles Flags.ShowRectangleForm

        InputFormRectangleForm = New RectangleForm
        InputFormRectangleForm.Locked = Section.modelIsLocked
        InputFormRectangleForm.units = Section.Units
        InputFormRectangleForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormRectangleForm.units = Section.Units
        InputFormRectangleForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormRectangleForm.Show(Me)
        AddInputFormRectangleFormDataBindings()

        Dim indexLastUsedMaterial = Section.ParametersData.Materials.GetMaterialsNonReinforcement().FindIndexByProperty _
            (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused)

        ' A search result of -1 means the remembered name was not found, and the concrete default
        ' is kept.
        If indexLastUsedMaterial > -1 Then
            InputFormRectangleForm.ComboBox1.SelectedIndex = indexLastUsedMaterial
        End If

    End Sub

    ''' <summary>
    ''' Builds an axis-aligned rectangle with length along x and width along y around the centre,
    ''' listing corners bottom-left, bottom-right, top-right, top-left for a y-up axis. For centre
    ''' (10,5), length 4 and width 2 the corners are (8,4), (12,4), (12,6), (8,6).
    ''' </summary>
    Private Function CreateRectangle2(ByVal center As Point, ByVal length As Double, ByVal width As Double) As PointPolygon

        ' The centre is copied into a new Point before use, so the corners are computed from its x
        ' and y at call time.
        Dim cp = New Point(center.x, center.y)
        Dim vPts As New BindingList(Of Point)

        vPts.Add(New Point(cp.x - length / 2.0, cp.y - width / 2.0))
        vPts.Add(New Point(cp.x + length / 2.0, cp.y - width / 2.0))
        vPts.Add(New Point(cp.x + length / 2.0, cp.y + width / 2.0))
        vPts.Add(New Point(cp.x - length / 2.0, cp.y + width / 2.0))
        Dim res = New PointPolygon(vPts, PointPolygon.PointPolygonType.Rectangle)
        res.ApplyChanges()

        Return res

    End Function

#End Region

#Region "Rectangle2 specified by a center point"

    ''' <summary>
    ''' Records the picked centre in the shared centerPoint, which the Rectangle2 text boxes are
    ''' bound to. centerPointSpecified is what the OK path checks before it builds anything.
    ''' </summary>
    Private Sub SpecifyCenterPoint_Rectangle2(ByVal p As Point)

        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True

        ' Snap points are refilled so the new centre can be snapped to; the user is then prompted
        ' for the remaining inputs.
        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Rectangle: Specify dimensions and material property")

    End Sub

    ''' <summary>
    ''' Binds the centre text boxes to centerPoint and the length and width text boxes to
    ''' InputFormRectangle2Data. Each edit repaints through ForceRepaint, and the data object's
    ''' PropertyChanged handler also triggers a repaint.
    ''' </summary>
    Private Sub AddInputFormRectangle2FormDataBindings()

        Dim myBinding2 As New Binding("Text", Me.centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding2.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding2.Parse, AddressOf ForceRepaint
        InputFormRectangle2Form.TextBox2.DataBindings.Add(myBinding2)

        Dim myBinding3 As New Binding("Text", Me.centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding3.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding3.Parse, AddressOf ForceRepaint
        InputFormRectangle2Form.TextBox3.DataBindings.Add(myBinding3)

        Dim myBinding0 As New Binding("Text", InputFormRectangle2Data, "length", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding0.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding0.Parse, AddressOf ForceRepaint
        InputFormRectangle2Form.TextBox4.DataBindings.Add(myBinding0)

        Dim myBinding1 As New Binding("Text", InputFormRectangle2Data, "width", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding1.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding1.Parse, AddressOf ForceRepaint
        InputFormRectangle2Form.TextBox5.DataBindings.Add(myBinding1)

        InputFormRectangle2Form.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement()
        InputFormRectangle2Form.ComboBox1.DisplayMember = "NameUI"

        Dim material = Section.ParametersData.Materials.ConcreteMaterials(0).NameUI

        InputFormRectangle2Form.ComboBox1.SelectedIndex = Section.ParametersData.Materials.GetMaterialsNonReinforcement().FindIndexByProperty _
            (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), material)

    End Sub

    ''' <summary>
    ''' Validates and commits the centre-and-size rectangle on close. In edit mode it updates
    ''' FigureBeingModified in place; otherwise it creates and adds a new figure when insertion is
    ''' active.
    ''' </summary>
    Private Sub InputFormRectangle2Form_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormRectangle2Form.FormClosing

        If (ModifyingSpecificFigure) Then
            If (InputFormRectangle2Form.DialogResult = DialogResult.OK) Then

                Dim newRectangle As PointPolygon
                Dim tmpPp As PointPolygon

                ' tmpPp is the same object as FigureBeingModified, so the new length, width and
                ' centre are written to the live figure before they are validated.
                tmpPp = CType(FigureBeingModified, PointPolygon)
                tmpPp.length = InputFormRectangle2Data.length
                tmpPp.width = InputFormRectangle2Data.width
                CType(FigureBeingModified, PointPolygon).CenterPoint = New Point(centerPoint.x, centerPoint.y)

                'Case where length is not acceptable
                If tmpPp.length < ZeroDist Then
                    MessageBox.Show("Rectangle length should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    ' The live figure was already changed above, so the rollback replaces it with
                    ' a clone of the snapshot and writes that clone back into Figures at
                    ' PolygonIndexProperties; otherwise the list would keep the changed object.
                    FigureBeingModified = CType(FigureBeingModified_Initial, PointPolygon).Clone()
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures.Item(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If

                'Case where width is not acceptable
                If tmpPp.width < ZeroDist Then
                    MessageBox.Show("Rectangle width should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    FigureBeingModified = CType(FigureBeingModified_Initial, PointPolygon).Clone()
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Section.GeometricData.Figures.Item(PolygonIndexProperties) = FigureBeingModified
                    Exit Sub
                End If

                'Case where all is fine
                newRectangle = CreateRectangle2(centerPoint, InputFormRectangle2Data.length, InputFormRectangle2Data.width)
                tmpPp.Pts = newRectangle.Pts
                tmpPp.ApplyChanges()

                'Specify material and geometry properties 
                If InputFormRectangle2Form.CheckBoxHole.Checked Then
                    FigureBeingModified.MaterialIndexProperty = -1
                Else
                    FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials().FindIndexByProperty _
                                                             (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormRectangle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                End If

                'Finally
                FillAdditionalSnapPointsAndMidPointsToSnap()
                SortFigures(Section.GeometricData.Figures)
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()
                ' Only centerPoint is zeroed here; unlike the two-point path, centerPointSpecified
                ' is not touched in edit mode.
                centerPoint.x = 0
                centerPoint.y = 0
                ModifyingSpecificFigure = False
                lastMaterialused = CType(InputFormRectangle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
                Refresh()

            ElseIf (InputFormRectangle2Form.DialogResult = DialogResult.Cancel) Then

                ' Cancel restores the snapshot into both FigureBeingModified and its slot in
                ' Figures, and then leaves edit mode.
                FigureBeingModified = CType(FigureBeingModified_Initial, PointPolygon).Clone()
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                Section.GeometricData.Figures.Item(PolygonIndexProperties) = FigureBeingModified
                ModifyingSpecificFigure = False

            End If
        Else

            If (InputFormRectangle2Form.DialogResult = DialogResult.OK) Then

                'Case where arguments are not acceptable
                If InputFormRectangle2Data.length < ZeroDist Then
                    ' For a zero or negative size, DialogResult is reset to None as well as
                    ' cancelling the close, so the dialog stays open and a later close is not
                    ' taken as OK. The missing-centre check below cancels the close but leaves
                    ' DialogResult unchanged.
                    InputFormRectangle2Form.DialogResult = DialogResult.None
                    MessageBox.Show("Rectangle length should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If
                If InputFormRectangle2Data.width < ZeroDist Then
                    InputFormRectangle2Form.DialogResult = DialogResult.None
                    MessageBox.Show("Rectangle width should be greater than zero!", "Action needed", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If
                If centerPointSpecified = False Then
                    MessageBox.Show("Center Point should be specified! Please make sure you have clicked on the corresponding small button on the right of the coordinates to use the provided values.", "Rectangle definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    Exit Sub
                End If

                ' A new figure is added only while Flags.InsertRectangle2 is set; an OK without
                ' that flag skips creation but still recomputes intersections.
                If Flags.InsertRectangle2 And centerPointSpecified Then

                    Dim rect = CreateRectangle2(centerPoint, InputFormRectangle2Data.length, InputFormRectangle2Data.width)
                    rect.length = InputFormRectangle2Data.length
                    rect.width = InputFormRectangle2Data.width
                    rect.CenterPoint = New Point(centerPoint.x, centerPoint.y)
                    ' The figure is tagged as built from a centre and size, with length, width and
                    ' centre stored on it alongside the vertices.
                    rect.RectangleSpecifiedUsing2Point = False

                    'Specify material and geometry properties
                    If InputFormRectangle2Form.CheckBoxHole.Checked Then
                        rect.MaterialIndexProperty = -1
                    Else
                        rect.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials().FindIndexByProperty _
                                                             (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormRectangle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    End If

                    Section.GeometricData.Figures.Add(rect)
                    ' Intersections are checked after the rectangle is added. An overlapping
                    ' rectangle stays in Figures, and InvalidPolygonInserted reports it.
                    Dim intersectionPts = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                    Dim invalidGeometryCreated = intersectionPts.Count > 0

                    ' The preview polygon is cleared because the figure now lives in Figures.
                    PolygonBeingInserted = Nothing
                    FillAdditionalSnapPointsAndMidPointsToSnap()
                    SortFigures(Section.GeometricData.Figures)

                    If invalidGeometryCreated = True Then
                        RaiseEvent InvalidPolygonInserted()
                    End If
                End If

                If Flags.InsertRectangle2 And Not centerPointSpecified Then
                    e.Cancel = True
                    Exit Sub
                End If

                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                RaiseEvent PossibleModelChange()

                lastMaterialused = CType(InputFormRectangle2Form.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

            End If

            ' Every close that reaches this point, whether OK or not, ends rectangle insertion
            ' mode and forgets the picked centre.
            Flags.InsertRectangle2 = False
            centerPointSpecified = False

            Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Repaints on every change to length or width so the preview follows the dialog values.
    ''' </summary>
    Private Sub InputFormRectangle2Data_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles InputFormRectangle2Data.PropertyChanged
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Builds and shows a fresh centre-and-size dialog in the same order as the two-point one:
    ''' settings, modeless Show, bindings, then preselecting the last used material when it is
    ''' found.
    ''' </summary>
    Private Sub Flags_ShowRectangle2Form() Handles Flags.ShowRectangle2Form

        InputFormRectangle2Form = New Rectangle2Form
        InputFormRectangle2Form.Locked = Section.modelIsLocked
        InputFormRectangle2Form.units = Section.Units
        InputFormRectangle2Form.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormRectangle2Form.Show(Me)

        AddInputFormRectangle2FormDataBindings()

        Dim indexLastUsedMaterial = Section.ParametersData.Materials.GetMaterialsNonReinforcement().FindIndexByProperty _
            (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused)

        If indexLastUsedMaterial > -1 Then
            InputFormRectangle2Form.ComboBox1.SelectedIndex = indexLastUsedMaterial
        End If

    End Sub

#End Region

#Region "Inscribed Polygon"

    ''' <summary>
    ''' Records the polygon centre in the shared centerPoint and marks it as picked. The user is
    ''' then prompted for a point on the circumcircle.
    ''' </summary>
    Private Sub SpecifyCenter_InscribedPolygon(ByVal p As Point)

        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True

        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Inscribed Polygon: Specify point on circumcircle around polygon")

    End Sub

    ''' <summary>
    ''' Handles the second pick of an inscribed polygon. The preview is rebuilt on every call, but a
    ''' figure is committed only when the point differs from the centre and the side count is
    ''' between 3 and 50. For example, sidesNr = 2 or 51 leaves only the preview, and nothing is
    ''' stored.
    ''' </summary>
    Private Sub SpecifyOtherPoint_InscribedPolygon(ByVal p As Point, ByVal sidesNr As Integer)

        PolygonBeingInserted = CreateInscribedPolygon(centerPoint, p, sidesNr)

        If centerPoint.Equals(p) = False And sidesNr > 2 And sidesNr <= 50 Then

            ' The picked point is copied into Point1, which the dialog's second pair of text boxes
            ' shows.
            Point1.x = p.x
            Point1.y = p.y
            Point1Specified = True

            CType(PolygonBeingInserted, PointPolygon).CenterPoint = centerPoint.Clone()
            CType(PolygonBeingInserted, PointPolygon).OtherPoint = p.Clone()
            ' The side count stored on the figure is read from the dialog's data object, not from
            ' the sidesNr argument.
            CType(PolygonBeingInserted, PointPolygon).NumberOfSides = InputFormInscribedPolygonData.sidesNr

            'Specify material and geometry properties 
            If InputFormInscribedPolygonForm.CheckBoxHole.Checked Then
                PolygonBeingInserted.MaterialIndexProperty = -1
            Else
                PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials().FindIndexByProperty _
                                                             (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormInscribedPolygonForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
            End If

            ' A clone of the preview is added to Figures, and the preview reference is set to
            ' Nothing a few lines later.
            Section.GeometricData.Figures.Add(PolygonBeingInserted.Clone())
            SortFigures(Section.GeometricData.Figures)

            ' Insertion mode and both pick flags are cleared, snap points refreshed and the dialog
            ' closed. The intersections and model-change event then reflect the new figure.
            Flags.InsertInscribedPolygon = False
            Refresh()
            Point1Specified = False
            centerPointSpecified = False
            PolygonBeingInserted = Nothing
            FillAdditionalSnapPointsAndMidPointsToSnap()
            InputFormInscribedPolygonForm.Close()
            IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
            RaiseEvent PossibleModelChange()

            ' The material combo is read here, after the dialog has been closed, to remember the
            ' last used material.
            lastMaterialused = CType(InputFormInscribedPolygonForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

        End If

    End Sub

    ''' <summary>
    ''' Builds a regular polygon whose first vertex is the picked point, and whose remaining
    ''' vertices lie at the same distance from the centre at equal angular steps. With sides of 1 or
    ''' less the loop does not run, and the polygon holds only the picked point.
    ''' </summary>
    Private Function CreateInscribedPolygon(ByVal center As Point, ByVal otherPoint As Point, ByVal sides As Integer) As PointPolygon

        ' The step angle is a full turn divided by the side count; 6 sides give π/3 ≈ 1.047
        ' radians between vertices.
        Dim ang As Double = 2.0 * Math.PI / sides
        Dim vPts As New BindingList(Of Point)
        Dim radius As Double, orientation As Double
        Dim pt As New Point
        Dim auxPt As New Point

        'Calculate first point
        auxPt = otherPoint.Clone()
        vPts.Add(auxPt)

        For ctr = 1 To sides - 1
            ' radius is the distance from the centre to the picked point and orientation is that
            ' point's angle about the centre; both are the same on every pass. Centre (0,0) and
            ' point (0,3) give radius = 3 and orientation = π/2.
            radius = DistanceBetweenPoints(center, otherPoint)
            orientation = (Math.Atan2(otherPoint.y - center.y, otherPoint.x - center.x))
            ' Each vertex starts as (radius, 0) and passes through RotateSystem by the negated
            ' orientation, RotateSystem by the negated multiple of the step angle, and
            ' TranslateOrigin by the negated centre. The resulting point is added as vertex ctr.
            pt = New Point(radius, 0.0).RotateSystem(-orientation).RotateSystem(-ctr * ang).TranslateOrigin(-center.x, -center.y).Clone
            vPts.Add(pt)
            auxPt = pt.Clone()
        Next

        ' The result is typed as a general polygon, and unlike CreateRectangle2, ApplyChanges is
        ' not called here.
        Dim res = New PointPolygon(vPts, PointPolygon.PointPolygonType.Polygon)

        Return res
    End Function

    ''' <summary>
    ''' Binds the inscribed polygon dialog. The side count uses a plain binding without the shared
    ''' Format and Parse handlers, the centre goes to centerPoint, and the circumcircle point goes
    ''' to Point1.
    ''' </summary>
    Private Sub AddInputFormInscribedPolygonFormDataBindings()

        InputFormInscribedPolygonForm.TextBox1.DataBindings.Add(New Binding("Text", InputFormInscribedPolygonData, "sidesNr", True, DataSourceUpdateMode.OnPropertyChanged))

        Dim myBinding2 As New Binding("Text", Me.centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding2.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding2.Parse, AddressOf ForceRepaint
        InputFormInscribedPolygonForm.TextBox2.DataBindings.Add(myBinding2)

        Dim myBinding3 As New Binding("Text", Me.centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding3.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding3.Parse, AddressOf ForceRepaint
        InputFormInscribedPolygonForm.TextBox3.DataBindings.Add(myBinding3)

        Dim myBinding0 As New Binding("Text", Me.Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding0.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding0.Parse, AddressOf ForceRepaint
        InputFormInscribedPolygonForm.TextBox4.DataBindings.Add(myBinding0)

        Dim myBinding1 As New Binding("Text", Me.Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler myBinding1.Format, New ConvertEventHandler(AddressOf Me.FormatDoubleValue)
        AddHandler myBinding1.Parse, AddressOf ForceRepaint
        InputFormInscribedPolygonForm.TextBox5.DataBindings.Add(myBinding1)

        ' As in the rectangle dialogs, the combo lists non-reinforcement materials and defaults to
        ' the first concrete material found by its NameUI.
        InputFormInscribedPolygonForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement()
        InputFormInscribedPolygonForm.ComboBox1.DisplayMember = "NameUI"

        Dim material = Section.ParametersData.Materials.ConcreteMaterials(0).NameUI

        InputFormInscribedPolygonForm.ComboBox1.SelectedIndex = Section.ParametersData.Materials.GetMaterialsNonReinforcement().FindIndexByProperty _
            (TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), material)

    End Sub

#End Region

End Class
