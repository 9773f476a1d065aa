' Handles the interactive creation and editing of circles, inscribed polygons and arc polygons in
' the drawing control. Mouse clicks and the bound text boxes of modeless input forms write into
' the same shared point objects (centerPoint, Point1, Point2), and their Specified flags record
' how far insertion has progressed. The Specify methods run in a fixed order: centre first, then
' the other point or points. The final click builds the figure, adds a clone to
' Section.GeometricData.Figures, re-sorts the figures, recomputes IntersectionPoints and raises
' PossibleModelChange. Each form is opened from a Flags event and has its bindings added after
' Show. The FormClosing handlers either block closing while an insertion is active or, when an
' existing figure is being edited, commit the validated values or roll back to the
' FigureBeingModified_Initial snapshot.
#Region "Imports"

Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DrawControl.Flags
Imports GeneralTools
Imports GeometricEntities
Imports Geometry
Imports Parameters
Imports Results
Imports Section

#End Region ' Imports

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

#Region " Circle "

#End Region ' Circle

#End Region  ' Fields

#Region " Methods "

#Region " Inscribed Polygon "

    ''' <summary>
    ''' While Flags.InsertInscribedPolygon is set, every close request is cancelled, so the form can
    ''' only close once that flag is cleared. In edit mode, OK validates and commits the values and
    ''' Cancel restores the snapshot. Any other dialog result lets the form close without touching
    ''' the figure.
    ''' </summary>
    Private Sub InputFormInscribedPolygonForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormInscribedPolygonForm.FormClosing
        If Flags.InsertInscribedPolygon Then
            e.Cancel = True
        ElseIf ModifyingSpecificFigure Then
            If InputFormInscribedPolygonForm.DialogResult = Windows.Forms.DialogResult.OK Then

                ' A circumradius below ZeroDist counts as zero. For example, a centre at (2,2)
                ' with Point1 also at (2,2) gives a distance of 0 and is rejected.
                If DistanceBetweenPoints(centerPoint, Point1) < ZeroDist Then
                    MessageBox.Show(
                        "Outscribed circle radius should be greater than zero, please check!", "Inscribed polygon definition",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Cancelling the close keeps the form open so the user can correct the input.
                    ' The figure's centre, other point, side count and material are put back from
                    ' the initial snapshot, but centerPoint and Point1 keep the rejected values
                    ' shown in the form.
                    e.Cancel = True
                    DirectCast(FigureBeingModified, PointPolygon).CenterPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).CenterPoint.Clone
                    DirectCast(FigureBeingModified, PointPolygon).OtherPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).OtherPoint.Clone
                    DirectCast(FigureBeingModified, PointPolygon).NumberOfSides = DirectCast(FigureBeingModified_Initial, PointPolygon).NumberOfSides
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                ElseIf InputFormInscribedPolygonData.sidesNr < 3 Then
                    MessageBox.Show(
                        "Minimum polygon sides number is 3, please check!", "Inscribed polygon definition",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    DirectCast(FigureBeingModified, PointPolygon).CenterPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).CenterPoint.Clone
                    DirectCast(FigureBeingModified, PointPolygon).OtherPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).OtherPoint.Clone
                    DirectCast(FigureBeingModified, PointPolygon).NumberOfSides = DirectCast(FigureBeingModified_Initial, PointPolygon).NumberOfSides
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                ElseIf InputFormInscribedPolygonData.sidesNr > 50 Then
                    MessageBox.Show(
                        "Maximum polygon sides number is 50, please check!", "Inscribed polygon definition",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True
                    DirectCast(FigureBeingModified, PointPolygon).CenterPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).CenterPoint.Clone
                    DirectCast(FigureBeingModified, PointPolygon).OtherPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).OtherPoint.Clone
                    DirectCast(FigureBeingModified, PointPolygon).NumberOfSides = DirectCast(FigureBeingModified_Initial, PointPolygon).NumberOfSides
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                Else
                    ' Clones are stored rather than the shared centerPoint and Point1 objects
                    ' themselves. Those shared objects stay bound to the form and are reset to
                    ' zero further down.
                    DirectCast(FigureBeingModified, PointPolygon).CenterPoint = centerPoint.Clone
                    DirectCast(FigureBeingModified, PointPolygon).OtherPoint = Point1.Clone
                    DirectCast(FigureBeingModified, PointPolygon).NumberOfSides = InputFormInscribedPolygonData.sidesNr
                    ' The vertex list is not edited in place. A fresh polygon is generated from
                    ' the accepted centre, other point and side count, and its Pts replace the
                    ' figure's points.
                    Dim inscribedPolygon As PointPolygon = CreateInscribedPolygon(centerPoint.Clone, Point1.Clone, InputFormInscribedPolygonData.sidesNr)
                    DirectCast(FigureBeingModified, PointPolygon).Pts = New BindingList(Of Point)
                    DirectCast(FigureBeingModified, PointPolygon).Pts = inscribedPolygon.Pts
                    ' ApplyChanges runs only after CenterPoint, OtherPoint, NumberOfSides and Pts
                    ' have all been set, so it sees the complete new definition.
                    DirectCast(FigureBeingModified, PointPolygon).ApplyChanges()
                    ' A material index of -1 marks the figure as a hole. Otherwise the index is
                    ' looked up by NameUI in GetAllMaterials, because the combo box lists only
                    ' non-reinforcement materials and its SelectedIndex does not match positions
                    ' in the full list.
                    If InputFormInscribedPolygonForm.CheckBoxHole.Checked Then
                        FigureBeingModified.MaterialIndexProperty = -1
                    Else
                        FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), DirectCast(InputFormInscribedPolygonForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    End If
                    ' Any change to a figure is followed by re-sorting the figures, recomputing
                    ' polygon intersections and notifying listeners, in that order, so the
                    ' intersection check works on the sorted list.
                    SortFigures(Section.GeometricData.Figures)
                    IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                    RaiseEvent PossibleModelChange()
                    ' The shared input points are zeroed and edit mode is ended. The chosen
                    ' material name is remembered so that the next form opened preselects it.
                    Point1.x = 0.0
                    Point1.y = 0.0
                    centerPoint.x = 0.0
                    centerPoint.y = 0.0
                    ModifyingSpecificFigure = False
                    lastMaterialused = (DirectCast(InputFormInscribedPolygonForm.ComboBox1.SelectedItem, MaterialBaseClass)).NameUI
                    Me.Refresh()
                End If
            ElseIf InputFormInscribedPolygonForm.DialogResult = Windows.Forms.DialogResult.Cancel Then
                ' Cancel rolls the figure back to its snapshot. ApplyChanges is then called so the
                ' polygon's state matches the restored centre, other point and side count.
                DirectCast(FigureBeingModified, PointPolygon).CenterPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).CenterPoint.Clone
                DirectCast(FigureBeingModified, PointPolygon).OtherPoint = DirectCast(FigureBeingModified_Initial, PointPolygon).OtherPoint.Clone
                DirectCast(FigureBeingModified, PointPolygon).NumberOfSides = DirectCast(FigureBeingModified_Initial, PointPolygon).NumberOfSides
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                DirectCast(FigureBeingModified, PointPolygon).ApplyChanges()
                ModifyingSpecificFigure = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Any property change in the polygon input data repaints the control, so the preview follows
    ''' the form.
    ''' </summary>
    Private Sub InputFormInscribedPolygonData_PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Handles InputFormInscribedPolygonData.PropertyChanged
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' The form is shown modeless, owned by this control, and its data bindings are added only
    ''' after Show. The last used material is then preselected if it is still in the
    ''' non-reinforcement list.
    ''' </summary>
    Private Sub Flags_ShowInscribedPolygonForm() Handles Flags.ShowInscribedPolygonForm
        InputFormInscribedPolygonForm = New InscribedPolygonForm
        InputFormInscribedPolygonForm.Locked = Section.modelIsLocked
        InputFormInscribedPolygonForm.units = Section.Units
        InputFormInscribedPolygonForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormInscribedPolygonForm.Show(Me)
        AddInputFormInscribedPolygonFormDataBindings()
        Dim indexMat As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"),
                                                                                                                    lastMaterialused)
        ' FindIndexByProperty returning -1 means the remembered name was not found. In that case
        ' the combo keeps whatever selection the bindings set.
        If indexMat > -1 Then InputFormInscribedPolygonForm.ComboBox1.SelectedIndex = indexMat
    End Sub

#End Region ' Inscribed Polygon

#Region " Circle "

    ''' <summary>
    ''' The coordinates are copied into the existing centerPoint instead of replacing the object.
    ''' The form's text boxes are bound to that instance and would otherwise stop tracking it.
    ''' </summary>
    Private Sub SpecifyCenter_Circle(ByVal p As Point)
        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True
        ' The snap point lists are rebuilt once the centre is known. The status text then prompts
        ' for the second click.
        FillAdditionalSnapPointsAndMidPointsToSnap()
        RaiseEvent ShowUserInfo("Inserting Circle: Specify point on circle")
    End Sub

    ''' <summary>
    ''' The radius is the distance from the centre to the click, and the circle is built with a
    ''' diameter of 2R. For example, a centre at (1,1) and a click at (4,5) give R = 5 and a
    ''' diameter of 10. When R is not above ZeroDist nothing is stored and Flags.InsertCircle stays
    ''' set, so the next click is tried again as the point on the circle.
    ''' </summary>
    Private Sub SpecifyOtherPoint_Circle(ByVal p As Point)
        Dim R As Double = DistanceBetweenPoints(centerPoint, p)
        PolygonBeingInserted = New Circle(centerPoint, 2 * R, Section.Units)
        If R > ZeroDist Then
            Point1.x = p.x
            Point1.y = p.y
            Point1Specified = True
            DirectCast(PolygonBeingInserted, Circle).OtherPoint = p.Clone
            ' The same material rule applies as in editing: a hole gets -1, and any other figure
            ' gets the index in GetAllMaterials of the material selected in the combo box.
            If InputFormCircleForm.CheckBoxHole.Checked Then
                PolygonBeingInserted.MaterialIndexProperty = -1
            Else
                PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), DirectCast(InputFormCircleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
            End If

            ' A clone is added to the model, so setting PolygonBeingInserted to Nothing below
            ' leaves the stored figure in place.
            Section.GeometricData.Figures.Add(PolygonBeingInserted.Clone())
            SortFigures(Section.GeometricData.Figures)
            ' Flags.InsertCircle is cleared before InputFormCircleForm.Close. Otherwise
            ' InputFormCircleForm_FormClosing would cancel the close.
            Flags.InsertCircle = False
            Me.Refresh()
            centerPointSpecified = False
            Point1Specified = False
            PolygonBeingInserted = Nothing
            FillAdditionalSnapPointsAndMidPointsToSnap()
            InputFormCircleForm.Close()
            ' Intersections are recomputed only after the figures are sorted and the form is
            ' closed. PossibleModelChange follows the recomputation.
            IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
            RaiseEvent PossibleModelChange()
            ' The material name is read from the combo box after Close, and it becomes the
            ' preselection the next time a form is shown.
            lastMaterialused = DirectCast(InputFormCircleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
        End If
    End Sub

    ''' <summary>
    ''' TextBox2 and TextBox3 edit the centre's x and y, and TextBox4 and TextBox5 edit Point1.
    ''' OnPropertyChanged pushes every edit straight into the shared points. The Format handler
    ''' controls how the doubles are displayed, and the Parse handler triggers a repaint.
    ''' </summary>
    Private Sub AddInputFormCircleFormDataBindings()
        Dim bndg As New Binding("Text", centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormCircleForm.TextBox2.DataBindings.Add(bndg)
        bndg = New Binding("Text", centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormCircleForm.TextBox3.DataBindings.Add(bndg)

        bndg = New Binding("Text", Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormCircleForm.TextBox4.DataBindings.Add(bndg)
        bndg = New Binding("Text", Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormCircleForm.TextBox5.DataBindings.Add(bndg)

        ' The combo box lists non-reinforcement materials by NameUI and defaults to the first
        ' concrete material. This needs ConcreteMaterials to have at least one entry.
        InputFormCircleForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement
        InputFormCircleForm.ComboBox1.DisplayMember = "NameUI"
        Dim concreteMaterialName As String = Section.ParametersData.Materials.ConcreteMaterials(0).NameUI
        Dim indexMat As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"),
                                                                                                                    concreteMaterialName)
        ' If the concrete name is not in the list, indexMat is -1 and the combo box is left with
        ' no selection.
        InputFormCircleForm.ComboBox1.SelectedIndex = indexMat
    End Sub

    ''' <summary>
    ''' The form's cancelAction event is routed to the control's general CancelAction.
    ''' </summary>
    Private Sub InputFormCircleForm_cancelAction() Handles InputFormCircleForm.cancelAction
        CancelAction()
    End Sub

    ''' <summary>
    ''' This follows the same pattern as the inscribed polygon handler. Closing is blocked during
    ''' insertion, and in edit mode OK validates the radius and commits while Cancel restores the
    ''' snapshot.
    ''' </summary>
    Private Sub InputFormCircleForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormCircleForm.FormClosing
        If Flags.InsertCircle Then
            e.Cancel = True
        ElseIf ModifyingSpecificFigure Then
            If InputFormCircleForm.DialogResult = Windows.Forms.DialogResult.OK Then

                ' The radius is the distance from centerPoint to Point1. For example, a centre at
                ' (0,0) and Point1 at (3,4) give R = 5, so the committed diameter is 10.
                Dim R As Double = DistanceBetweenPoints(centerPoint, Point1)
                If R < ZeroDist Then
                    MessageBox.Show(
                        "Circle radius should be greater than zero, please check!", "Circle definition",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' The close is cancelled and the centre, other point and material are restored
                    ' from the snapshot. The form keeps the rejected values for correction.
                    e.Cancel = True
                    DirectCast(FigureBeingModified, Circle).Center = DirectCast(FigureBeingModified_Initial, Circle).Center.Clone
                    DirectCast(FigureBeingModified, Circle).OtherPoint = DirectCast(FigureBeingModified_Initial, Circle).OtherPoint.Clone
                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                Else
                    ' The centre, other point and diameter are all set from the same accepted
                    ' input, so they stay consistent with one another.
                    DirectCast(FigureBeingModified, Circle).Center = centerPoint.Clone
                    DirectCast(FigureBeingModified, Circle).OtherPoint = Point1.Clone
                    DirectCast(FigureBeingModified, Circle).Diameter = 2.0 * R
                    If InputFormCircleForm.CheckBoxHole.Checked Then
                        FigureBeingModified.MaterialIndexProperty = -1
                    Else
                        FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), DirectCast(InputFormCircleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    End If
                    SortFigures(Section.GeometricData.Figures)
                    IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                    RaiseEvent PossibleModelChange()
                    Point1.x = 0.0
                    Point1.y = 0.0
                    centerPoint.x = 0.0
                    centerPoint.y = 0.0
                    ModifyingSpecificFigure = False
                    lastMaterialused = (DirectCast(InputFormCircleForm.ComboBox1.SelectedItem, MaterialBaseClass)).NameUI
                    Me.Refresh()
                End If
            ElseIf InputFormCircleForm.DialogResult = Windows.Forms.DialogResult.Cancel Then
                ' Cancel restores the centre, other point and material from the snapshot and ends
                ' edit mode. No ApplyChanges call follows here.
                DirectCast(FigureBeingModified, Circle).Center = DirectCast(FigureBeingModified_Initial, Circle).Center.Clone
                DirectCast(FigureBeingModified, Circle).OtherPoint = DirectCast(FigureBeingModified_Initial, Circle).OtherPoint.Clone
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                ModifyingSpecificFigure = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' This opens the form the same way as for inscribed polygons.
    ''' AddInputFormCircleFormDataBindings first selects the default concrete material, and the last
    ''' used material then overrides it if it is found.
    ''' </summary>
    Private Sub Flags_ShowCircleForm() Handles Flags.ShowCircleForm
        InputFormCircleForm = New CircleForm
        InputFormCircleForm.Locked = Section.modelIsLocked
        InputFormCircleForm.units = Section.Units
        InputFormCircleForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormCircleForm.Show(Me)
        AddInputFormCircleFormDataBindings()
        Dim indexMat As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"),
                                                                                                                    lastMaterialused)
        If indexMat > -1 Then InputFormCircleForm.ComboBox1.SelectedIndex = indexMat
    End Sub

#End Region ' Circle

#Region " Arcs "

    ''' <summary>
    ''' This is the first arc click. The snap lists are rebuilt and the centre is then appended to
    ''' AdditionalSnapPoints, so the later clicks can snap to it.
    ''' </summary>
    Private Sub SpecifyCenter_Arc(ByVal p As Point)
        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True
        FillAdditionalSnapPointsAndMidPointsToSnap()
        ' The point is added after FillAdditionalSnapPointsAndMidPointsToSnap, which would
        ' otherwise rebuild the list without it.
        AdditionalSnapPoints.Add(p)
        RaiseEvent ShowUserInfo("Inserting Arc: Specify starting point of arc")
    End Sub

    ''' <summary>
    ''' A click that equals the centre is ignored, so a start point at zero radius is never accepted
    ''' and the step waits for another click.
    ''' </summary>
    Private Sub SpecifyPoint1_Arc(ByVal p As Point)
        If centerPoint.Equals(p) Then Exit Sub

        Point1.x = p.x
        Point1.y = p.y
        Point1Specified = True
        ' After the rebuild, both the centre and the start point are appended so the end point can
        ' snap to either one.
        FillAdditionalSnapPointsAndMidPointsToSnap()
        AdditionalSnapPoints.Add(centerPoint)
        AdditionalSnapPoints.Add(p)
        RaiseEvent ShowUserInfo("Inserting Arc: Specify ending point of arc")
    End Sub

    ''' <summary>
    ''' This is the final arc click, and a click equal to the centre is again ignored. The end point
    ''' actually used comes from CalculateP2Arc applied to the start point, the clicked point and
    ''' the centre, not from the raw click.
    ''' </summary>
    Private Sub SpecifyPoint2_Arc(ByVal p As Point)
        If centerPoint.Equals(p) Then Exit Sub
        Point2.x = p.x
        Point2.y = p.y
        Point2Specified = True
        Dim PointP2 As Point = CalculateP2Arc(Point1, Point2, centerPoint)
        ' The arc direction comes from the bound CounterClockWise property. The type passed to the
        ' constructor is always Sector and is then overwritten just below from
        ' ArcTypeIsCircleSegment.
        If InputFormArcData.CounterClockWise Then
            PolygonBeingInserted = New ArcPolygon(centerPoint, Point1, PointP2, ArcPolygon.ArcPolygonType.Sector,
                                                  ArcPolygon.ArcDirection.CounterClockWise)
        Else
            PolygonBeingInserted = New ArcPolygon(centerPoint, Point1, PointP2, ArcPolygon.ArcPolygonType.Sector,
                                                  ArcPolygon.ArcDirection.ClockWise)
        End If
        If InputFormArcData.ArcTypeIsCircleSegment Then
            DirectCast(PolygonBeingInserted, ArcPolygon).Type = ArcPolygon.ArcPolygonType.Segment
        Else
            DirectCast(PolygonBeingInserted, ArcPolygon).Type = ArcPolygon.ArcPolygonType.Sector
        End If
        ' Point1Fixed is set to True and Point2Fixed to False for every newly inserted arc.
        DirectCast(PolygonBeingInserted, ArcPolygon).Point1Fixed = True
        DirectCast(PolygonBeingInserted, ArcPolygon).Point2Fixed = False
        If InputFormArcForm.CheckBoxHole.Checked Then
            PolygonBeingInserted.MaterialIndexProperty = -1
        Else
            PolygonBeingInserted.MaterialIndexProperty = Me.Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), DirectCast(InputFormArcForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
        End If
        ' A clone of the arc is stored and the figures are re-sorted before the insert flag is
        ' cleared and the shared state is reset.
        Me.Section.GeometricData.Figures.Add(PolygonBeingInserted.Clone())
        SortFigures(Section.GeometricData.Figures)
        ' Flags.InsertArc is cleared and all three Specified flags are reset before the form is
        ' closed. This makes the next arc insertion start again from the centre click.
        Flags.InsertArc = False
        Me.Refresh()
        centerPointSpecified = False
        Point1Specified = False
        Point2Specified = False
        PolygonBeingInserted = Nothing
        FillAdditionalSnapPointsAndMidPointsToSnap()
        InputFormArcForm.Close()
        IntersectionPoints = IntersectionCheckBetweenPolygons(Me.Section.GeometricData.Figures)
        RaiseEvent PossibleModelChange()
        ' The chosen material name is remembered after the form is closed, matching the circle
        ' insertion.
        lastMaterialused = (DirectCast(InputFormArcForm.ComboBox1.SelectedItem, MaterialBaseClass)).NameUI
    End Sub

    ''' <summary>
    ''' Each radio button pair is bound to two complementary properties of InputFormArcData, so each
    ''' button has its own boolean. The two check boxes are bound to the first and second point
    ''' fixed flags.
    ''' </summary>
    Private Sub AddInputFormArcFormDataBindings()
        InputFormArcForm.RadioButton1.DataBindings.Add(New Binding("Checked", InputFormArcData, "CounterClockWise", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormArcForm.RadioButton2.DataBindings.Add(New Binding("Checked", InputFormArcData, "NotCounterClockWise", True, DataSourceUpdateMode.OnPropertyChanged))

        InputFormArcForm.RadioButton3.DataBindings.Add(New Binding("Checked", InputFormArcData, "ArcTypeIsCircleSegment", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormArcForm.RadioButton4.DataBindings.Add(New Binding("Checked", InputFormArcData, "NotArcTypeIsCircleSegment", True, DataSourceUpdateMode.OnPropertyChanged))

        InputFormArcForm.CheckBox1.DataBindings.Add(New Binding("Checked", InputFormArcData, "FirstPointFixed", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormArcForm.CheckBox2.DataBindings.Add(New Binding("Checked", InputFormArcData, "SecondPointFixed", True, DataSourceUpdateMode.OnPropertyChanged))

        ' TextBox1 to TextBox6 edit the x and y of the centre, Point1 and Point2, in that order.
        ' They use the same Format and Parse handlers as the circle form.
        Dim bndg As New Binding("Text", centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormArcForm.TextBox1.DataBindings.Add(bndg)
        bndg = New Binding("Text", centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormArcForm.TextBox2.DataBindings.Add(bndg)

        bndg = New Binding("Text", Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormArcForm.TextBox3.DataBindings.Add(bndg)
        bndg = New Binding("Text", Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormArcForm.TextBox4.DataBindings.Add(bndg)

        bndg = New Binding("Text", Point2, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormArcForm.TextBox5.DataBindings.Add(bndg)
        bndg = New Binding("Text", Point2, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler bndg.Format, AddressOf FormatDoubleValue
        AddHandler bndg.Parse, AddressOf ForceRepaint
        InputFormArcForm.TextBox6.DataBindings.Add(bndg)
        ' The material combo box is filled the same way as the circle form's. It defaults to the
        ' first concrete material and needs at least one concrete material to exist.
        InputFormArcForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement
        InputFormArcForm.ComboBox1.DisplayMember = "NameUI"
        Dim concreteMaterialName As String = Section.ParametersData.Materials.ConcreteMaterials(0).NameUI
        Dim indexMat As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"),
                                                                                                                    concreteMaterialName)
        InputFormArcForm.ComboBox1.SelectedIndex = indexMat
    End Sub

#End Region ' Arcs

#End Region ' Methods

#Region " Fields "

#Region " Circle "

#End Region ' Circle

#Region " Inscribed Polygon "

#End Region ' Inscribed Polygon

#Region " Arcs "

#End Region ' Arcs

#End Region ' Fields

End Class
