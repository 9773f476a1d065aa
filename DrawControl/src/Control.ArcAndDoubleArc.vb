' Handles the arc, donut-segment ("DoubleArc") and "Donought" figures of the drawing control, both
' when they are inserted and when they are edited. Insertion runs as a fixed sequence of Specify
' steps: the centre first, then Point1, then Point2, and for the donut segment Point3. Each step
' writes into the shared fields centerPoint, Point1, Point2 and Point3, and each relies on the
' earlier steps having set them. The last step builds a DoubleArcPolygon, adds a clone to
' Section.GeometricData.Figures, sorts the list, recomputes intersections and raises
' PossibleModelChange. When an existing figure is edited, the input forms are bound to the same
' shared point fields. Their FormClosing handlers then either write the edited values into
' FigureBeingModified or restore it from the FigureBeingModified_Initial snapshot.
Imports Geometry
Imports Geometry.Tools
Imports GeometricEntities
Imports Parameters
Imports Section
Imports System.Math
Imports System.ComponentModel


Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Private/Public Variables used to store the temporary values of the user-input fields in the properties data of the UserControl"

#End Region

#Region "Private/Public Properties used to bind the UserControl to the form inputs (textboxes etc) on the designer windows"

#End Region

#Region "Properties required for modification of the geometry of arc and DoubleArc"

#End Region


#Region "OTHER functions"
    ''' <summary>
    ''' Closing is refused while Flags.InsertArc is set, so the form stays open during insertion. In
    ''' modify mode, OK validates the values and applies them to the figure, and Cancel restores the
    ''' snapshot. Any other DialogResult leaves the figure as it is.
    ''' </summary>
    Private Sub InputFormarcForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormArcForm.FormClosing
        If Flags.InsertArc Then
            e.Cancel = True
        ElseIf ModifyingSpecificFigure Then 'Modify Arc properties

            ' On OK the figure is rebuilt from the shared centerPoint, Point1 and Point2 fields,
            ' which the form's text boxes edit.
            If InputFormArcForm.DialogResult = Windows.Forms.DialogResult.OK Then

                ' An arc with either point on the centre is rejected: the figure is restored from
                ' the snapshot and e.Cancel keeps the form open so the user can correct the values.
                If DistanceBetweenPoints(centerPoint, Point1) < GeometricParameters.ZeroDist OrElse DistanceBetweenPoints(centerPoint, Point2) < GeometricParameters.ZeroDist Then
                    MessageBox.Show("Circle radius should be greater than zero, please check!", "Arc definition", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    e.Cancel = True

                    ' The snapshot values are cloned rather than assigned, so the figure and
                    ' FigureBeingModified_Initial never share point objects and a later edit
                    ' cannot corrupt the restore source.
                    CType(FigureBeingModified, ArcPolygon).PointCenter = CType(FigureBeingModified_Initial, ArcPolygon).PointCenter.Clone
                    CType(FigureBeingModified, ArcPolygon).Point1 = CType(FigureBeingModified_Initial, ArcPolygon).Point1.Clone
                    CType(FigureBeingModified, ArcPolygon).Point2 = CType(FigureBeingModified_Initial, ArcPolygon).Point2.Clone
                    CType(FigureBeingModified, ArcPolygon).Type = CType(FigureBeingModified_Initial, ArcPolygon).Type
                    CType(FigureBeingModified, ArcPolygon).Direction = CType(FigureBeingModified_Initial, ArcPolygon).Direction

                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    ' ModifyingSpecificFigure stays True here. Because the form is kept open, the
                    ' next OK or Cancel is still handled as a modification.
                    Exit Sub
                End If

                ' The radio choice in InputFormArcData maps to Segment when it is true and to
                ' Sector otherwise; there is no third case.
                If InputFormArcData.ArcTypeIsCircleSegment Then
                    CType(FigureBeingModified, ArcPolygon).Type = ArcPolygon.ArcPolygonType.Segment
                Else
                    CType(FigureBeingModified, ArcPolygon).Type = ArcPolygon.ArcPolygonType.Sector
                End If

                ' This is cloned because centerPoint is the data-bound object that is zeroed
                ' further down. Storing it directly would make the figure's centre move to the
                ' origin.
                CType(FigureBeingModified, ArcPolygon).PointCenter = centerPoint.Clone
                CType(FigureBeingModified, ArcPolygon).Point1Fixed = InputFormArcData.FirstPointFixed
                CType(FigureBeingModified, ArcPolygon).Point2Fixed = InputFormArcData.SecondPointFixed

                ' The fixed point is copied exactly as typed, and the other point is recalculated
                ' by CalculateP2Arc. The arguments are swapped between the two branches so that
                ' the fixed point is always passed first.
                If InputFormArcData.FirstPointFixed Then
                    CType(FigureBeingModified, ArcPolygon).Point1 = Point1.Clone
                    CType(FigureBeingModified, ArcPolygon).Point2 = CalculateP2Arc(Point1, Point2, centerPoint)

                Else
                    CType(FigureBeingModified, ArcPolygon).Point2 = Point2.Clone
                    CType(FigureBeingModified, ArcPolygon).Point1 = CalculateP2Arc(Point2, Point1, centerPoint)
                End If

                If InputFormArcData.CounterClockWise Then
                    CType(FigureBeingModified, ArcPolygon).Direction = ArcPolygon.ArcDirection.CounterClockWise
                Else
                    CType(FigureBeingModified, ArcPolygon).Direction = ArcPolygon.ArcDirection.ClockWise
                End If


                ' A hole is stored as material index -1. Otherwise the index is looked up by
                ' NameUI in GetAllMaterials, not in the non-reinforcement list the combo box
                ' shows, so the stored index counts positions in the full material list.
                If InputFormArcForm.CheckBoxHole.Checked Then
                    FigureBeingModified.MaterialIndexProperty = -1
                Else
                    'Background material
                    FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormArcForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                End If

                'check intersection of figures
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

                ' Raised only after IntersectionPoints has been recomputed, so listeners see the
                ' updated intersections.
                RaiseEvent PossibleModelChange()

                ' The shared point fields are zeroed in place, not replaced, because the form
                ' bindings and the next insertion workflow keep referring to these same objects.
                Point1.x = 0
                Point1.y = 0
                Point2.x = 0
                Point2.y = 0
                centerPoint.x = 0
                centerPoint.y = 0
                ModifyingSpecificFigure = False

                ' Remembers the material name so that the next arc form can preselect it.
                lastMaterialused = CType(InputFormArcForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

                Refresh()

            ElseIf InputFormArcForm.DialogResult = Windows.Forms.DialogResult.Cancel Then

                ' Cancel restores every edited property, including the two fixed-point flags, from
                ' the snapshot taken before editing began.
                CType(FigureBeingModified, ArcPolygon).PointCenter = CType(FigureBeingModified_Initial, ArcPolygon).PointCenter.Clone
                CType(FigureBeingModified, ArcPolygon).Point1 = CType(FigureBeingModified_Initial, ArcPolygon).Point1.Clone
                CType(FigureBeingModified, ArcPolygon).Point2 = CType(FigureBeingModified_Initial, ArcPolygon).Point2.Clone
                CType(FigureBeingModified, ArcPolygon).Type = CType(FigureBeingModified_Initial, ArcPolygon).Type
                CType(FigureBeingModified, ArcPolygon).Direction = CType(FigureBeingModified_Initial, ArcPolygon).Direction
                CType(FigureBeingModified, ArcPolygon).Point1Fixed = CType(FigureBeingModified_Initial, ArcPolygon).Point1Fixed
                CType(FigureBeingModified, ArcPolygon).Point2Fixed = CType(FigureBeingModified_Initial, ArcPolygon).Point2Fixed
                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty

                ' The shared point fields are not zeroed on Cancel; only the modify mode is ended.
                ModifyingSpecificFigure = False

            End If

        End If

    End Sub
    ''' <summary>
    ''' Each change to a bound option, such as direction or a fixed-point flag, repaints the control
    ''' so the preview follows the form at once.
    ''' </summary>
    Private Sub InputFormArcData_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles InputFormArcData.PropertyChanged
        Refresh()
    End Sub
    ''' <summary>
    ''' A fresh ArcForm is created each time the flag event fires. It is shown modeless and owned by
    ''' this control, its bindings are added afterwards, and finally the last-used material is
    ''' preselected.
    ''' </summary>
    Private Sub Flags_ShowArcForm() Handles Flags.ShowArcForm

        '1. Instanciate the input form for polygon properties
        InputFormArcForm = New ArcForm

        'Assign the Locked Property of the InputForm based on the corresponding property value of the model
        InputFormArcForm.Locked = Section.modelIsLocked
        ' Units and axis convention are copied into the form before it is shown.
        InputFormArcForm.units = Section.Units
        InputFormArcForm.axesConvcention = Section.UserViewOptions.AxesConvention


        '3. Show the input form in comparison with the modeless type (Show / Hide the form). Modeless the is not a good choice as it shows options that may not have meaning (e.g. selection of cells)
        InputFormArcForm.Show(Me)


        '4. Set initial values & bindings for all controls
        AddInputFormArcFormDataBindings()

        'Index of last material used
        Dim indexLastUsedMaterial As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused)

        ' A negative index means the remembered name is not among the non-reinforcement materials,
        ' for example on first use when lastMaterialused has not been set. In that case the combo
        ' box keeps its current selection.
        If indexLastUsedMaterial > -1 Then
            InputFormArcForm.ComboBox1.SelectedIndex = indexLastUsedMaterial
        End If

    End Sub
    ''' <summary>
    ''' First step of a donut-segment insertion. It records the centre and offers it as an extra
    ''' snap target for the next pick.
    ''' </summary>
    Private Sub SpecifyCenter_DoubleArc(p As Point)

        ' The coordinates are copied into the existing centerPoint object instead of assigning p,
        ' because the form bindings hold a reference to that object.
        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True

        ' The snap list is rebuilt first and the centre is appended afterwards, so the centre is
        ' part of the list used for the following pick.
        FillAdditionalSnapPointsAndMidPointsToSnap()
        AdditionalSnapPoints.Add(p)

        'Show message to the user
        RaiseEvent ShowUserInfo("Inserting Donut Segment: Specify starting point of arc")


    End Sub
    ''' <summary>
    ''' Point1 is accepted only if it lies more than ZeroDist from the centre. Otherwise nothing is
    ''' set, Point1Specified stays False and the same step is asked for again. This guarantees a
    ''' non-zero first radius, which the later division by that radius relies on.
    ''' </summary>
    Private Sub SpecifyPoint1_DoubleArc(p As Point)

        If DistanceBetweenPoints(centerPoint, p) > GeometricParameters.ZeroDist Then
            Point1.x = p.x
            Point1.y = p.y
            Point1Specified = True

            FillAdditionalSnapPointsAndMidPointsToSnap()
            AdditionalSnapPoints.Add(centerPoint)
            AdditionalSnapPoints.Add(Point1)

            'Show message to the user
            RaiseEvent ShowUserInfo("Inserting Donut Segment: Specify ending point of arc")

        End If
    End Sub
    ''' <summary>
    ''' Only an exact match with the centre is rejected here; there is no tolerance check. The
    ''' picked point is passed through CalculateP2Arc together with Point1 and the centre, and the
    ''' result, not the raw pick, becomes Point2.
    ''' </summary>
    Private Sub SpecifyPoint2_DoubleArc(p As Point)

        If p.Equals(centerPoint) Then
            Exit Sub
        End If

        Dim newP2 = CalculateP2Arc(Point1, p, centerPoint)

        Point2.x = newP2.x
        Point2.y = newP2.y
        Point2Specified = True

        FillAdditionalSnapPointsAndMidPointsToSnap()
        AdditionalSnapPoints.Add(centerPoint)
        AdditionalSnapPoints.Add(Point1)
        AdditionalSnapPoints.Add(Point2)

        'Show message to the user
        RaiseEvent ShowUserInfo("Inserting Donut Segment: Specify third point")

    End Sub
    ''' <summary>
    ''' Final step of a donut-segment insertion: the distance of the pick from the centre becomes
    ''' the second radius. For example, with centre (0,0) and Point1 (10,0), a pick at distance 15
    ''' gives scaleFact 15/10 = 1.5. That factor is applied to both Point1 and Point2 through
    ''' FindNewP2AfterScale, which yields Point3 and pC.
    ''' </summary>
    Private Sub SpecifyPoint3_DoubleArc(p As Point)

        Dim dist = DistanceBetweenPoints(p, centerPoint)

        ' A second radius within ZeroDist of the first would give a ring of no width, so the pick
        ' is ignored and the step waits for another point.
        If Abs(dist - DistanceBetweenPoints(centerPoint, Point1)) <= GeometricParameters.ZeroDist Then
            Exit Sub
        End If

        ' The divisor cannot be zero, because SpecifyPoint1_DoubleArc only accepts Point1 farther
        ' than ZeroDist from the centre.
        Dim scaleFact As Double = dist / DistanceBetweenPoints(centerPoint, Point1)

        Dim newP2 = FindNewP2AfterScale(centerPoint, Point1, scaleFact)
        Point3.x = newP2.x
        Point3.y = newP2.y
        Point3Specified = True

        ' pC is Point2 scaled by the same factor, so the second arc uses the same factor on both
        ' of its end points.
        Dim pC = FindNewP2AfterScale(centerPoint, Point2, scaleFact)

        ' Constructor order is the centre, then the two points on the first radius, then the two
        ' on the second. The direction comes from the form's bound data.
        If InputFormDoubleArcData.CounterClockWise Then
            PolygonBeingInserted = New DoubleArcPolygon(centerPoint, Point1, Point2, Point3, pC, DoubleArcPolygon.ArcDirection.CounterClockWise)
        Else
            PolygonBeingInserted = New DoubleArcPolygon(centerPoint, Point1, Point2, Point3, pC, DoubleArcPolygon.ArcDirection.ClockWise)
        End If


        ' A newly inserted donut segment always marks Point1 as fixed and Point2 as free; the
        ' modify form later reads these flags.
        CType(PolygonBeingInserted, DoubleArcPolygon).Point1Fixed = True
        CType(PolygonBeingInserted, DoubleArcPolygon).Point2Fixed = False


        ' -1 marks a hole. Any other value is the material's position in GetAllMaterials, found by
        ' its NameUI.
        If InputFormDoubleArcForm.CheckBoxHole.Checked Then
            PolygonBeingInserted.MaterialIndexProperty = -1 'No defined polygon
        Else
            'Background material
            PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormDoubleArcForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
        End If

        'Clone the shape
        Section.GeometricData.Figures.Add(PolygonBeingInserted.Clone)
        ' The figures list is sorted after every addition, so a new figure does not simply stay at
        ' the end of the list.
        SortFigures(Section.GeometricData.Figures)

        ''turn off the flag to stop insertion of arcpolygons
        Flags.InsertDoubleArc = False

        ''check if any drawing activity is left
        Refresh()

        ''Reset parameters for the next insertion
        centerPointSpecified = False
        ' Clearing the step flags together with PolygonBeingInserted returns the sequence to the
        ' centre step for the next insertion.
        Point1Specified = False
        Point2Specified = False
        Point3Specified = False
        PolygonBeingInserted = Nothing

        'Update AdditionalSnapPoints
        FillAdditionalSnapPointsAndMidPointsToSnap()
        ' Close is called only after Flags.InsertDoubleArc has been cleared. Otherwise
        ' InputFormDoubleArcForm_FormClosing would cancel the close while insertion is still
        ' flagged.
        InputFormDoubleArcForm.Close()

        'check intersection of figures
        IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

        ' Raised after the new figure is in the list and the intersections are recomputed.
        RaiseEvent PossibleModelChange()

        lastMaterialused = CType(InputFormDoubleArcForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

    End Sub
    ''' <summary>
    ''' Links the donut-segment form to InputFormDoubleArcData and to the shared point fields.
    ''' OnPropertyChanged pushes each edit into the source immediately, and those changes lead to a
    ''' repaint.
    ''' </summary>
    Private Sub AddInputFormDoubleArcFormDataBindings()


        '1. Bind Checkboxe status to the boolean properties of the InputFormDoubleArcData object
        InputFormDoubleArcForm.RadioButton1.DataBindings.Add(New Binding("Checked", InputFormDoubleArcData, "CounterClockWise", True, DataSourceUpdateMode.OnPropertyChanged))
        ' Two radio buttons are bound to complementary properties, CounterClockWise and
        ' NotCounterClockWise, so each button has its own boolean to follow.
        InputFormDoubleArcForm.RadioButton2.DataBindings.Add(New Binding("Checked", InputFormDoubleArcData, "NotCounterClockWise", True, DataSourceUpdateMode.OnPropertyChanged))


        ' These flags decide, when the form closes in modify mode, which point is kept and which
        ' one is recalculated.
        InputFormDoubleArcForm.CheckBox1.DataBindings.Add(New Binding("Checked", InputFormDoubleArcData, "FirstPointFixed", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormDoubleArcForm.CheckBox2.DataBindings.Add(New Binding("Checked", InputFormDoubleArcData, "SecondPointFixed", True, DataSourceUpdateMode.OnPropertyChanged))


        ''2. Bind polygon's characteristic points (X,Y coordinates) to the Text property of textboxes. Perform an client update of the UserControl whenever a characteristic point changes
        Dim centerPointXBinding As New Binding("Text", centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        ' The Format handler controls how the double is shown. The Parse handler ignores its
        ' arguments and only forces a repaint, leaving the value to the binding's normal
        ' conversion, so every typed coordinate redraws the preview.
        AddHandler centerPointXBinding.Format, AddressOf FormatDoubleValue
        AddHandler centerPointXBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox1.DataBindings.Add(centerPointXBinding)

        Dim centerPointYBinding As New Binding("Text", centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler centerPointYBinding.Format, AddressOf FormatDoubleValue
        AddHandler centerPointYBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox2.DataBindings.Add(centerPointYBinding)

        Dim point1XBinding As New Binding("Text", Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler point1XBinding.Format, AddressOf FormatDoubleValue
        AddHandler point1XBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox3.DataBindings.Add(point1XBinding)

        Dim point1YBinding As New Binding("Text", Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler point1YBinding.Format, AddressOf FormatDoubleValue
        AddHandler point1YBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox4.DataBindings.Add(point1YBinding)


        Dim point2XBinding As New Binding("Text", Point2, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler point2XBinding.Format, AddressOf FormatDoubleValue
        AddHandler point2XBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox5.DataBindings.Add(point2XBinding)

        Dim point2YBinding As New Binding("Text", Point2, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler point2YBinding.Format, AddressOf FormatDoubleValue
        AddHandler point2YBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox6.DataBindings.Add(point2YBinding)


        Dim point3XBinding As New Binding("Text", Point3, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler point3XBinding.Format, AddressOf FormatDoubleValue
        AddHandler point3XBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox7.DataBindings.Add(point3XBinding)

        Dim point3YBinding As New Binding("Text", Point3, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler point3YBinding.Format, AddressOf FormatDoubleValue
        AddHandler point3YBinding.Parse, Sub() ForceRepaint()
        InputFormDoubleArcForm.TextBox8.DataBindings.Add(point3YBinding)


        ' The combo box lists only non-reinforcement materials and shows them by NameUI. This is
        ' why indices returned for this list differ from those stored in MaterialIndexProperty,
        ' which come from GetAllMaterials.
        InputFormDoubleArcForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement
        InputFormDoubleArcForm.ComboBox1.DisplayMember = "NameUI"

        Dim initialMaterial As String
        ' The default selection is the first concrete material, so ConcreteMaterials must contain
        ' at least one entry when the form is opened.
        initialMaterial = CType(Section.ParametersData.Materials.ConcreteMaterials(0), MaterialBaseClass).NameUI

        ' This default may be replaced afterwards by the last-used material in
        ' Flags_ShowDoubleArcForm.
        InputFormDoubleArcForm.ComboBox1.SelectedIndex = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), initialMaterial)


    End Sub
    ''' <summary>
    ''' Same pattern as the arc form: closing is refused during insertion, OK validates and applies
    ''' the edit, and Cancel restores the snapshot. Here the figure holds four points, A and B on
    ''' the first radius and C and D on the second.
    ''' </summary>
    Private Sub InputFormDoubleArcForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormDoubleArcForm.FormClosing

        If Flags.InsertDoubleArc Then
            e.Cancel = True
        ElseIf ModifyingSpecificFigure Then 'Modify DoubleArc properties 

            If InputFormDoubleArcForm.DialogResult = Windows.Forms.DialogResult.OK Then

                ' The radius is checked on whichever point is fixed, because that point is kept as
                ' typed, while the other one is recalculated.
                Dim rad As Double

                If InputFormDoubleArcData.FirstPointFixed Then
                    rad = DistanceBetweenPoints(centerPoint, Point1)
                Else
                    rad = DistanceBetweenPoints(centerPoint, Point2)
                End If

                ' A zero radius restores all four points, the centre, the direction and the
                ' material from the snapshot, and e.Cancel keeps the form open in modify mode.
                If rad < GeometricParameters.ZeroDist Then
                    MessageBox.Show("Circle radius should be greater than zero, please check!", "Donut Segment definition", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    e.Cancel = True

                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcCenter = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcCenter.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointA.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointB.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointC.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointD.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).Direction = CType(FigureBeingModified_Initial, DoubleArcPolygon).Direction

                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                    Exit Sub
                End If

                ' Cloned so the figure does not share the bound centerPoint object, which is
                ' zeroed at the end of this branch.
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcCenter = centerPoint.Clone
                CType(FigureBeingModified, DoubleArcPolygon).Point1Fixed = InputFormDoubleArcData.FirstPointFixed
                CType(FigureBeingModified, DoubleArcPolygon).Point2Fixed = InputFormDoubleArcData.SecondPointFixed

                Dim scaleFact As Double
                Dim c As Point

                ' Point1 is fixed: A is taken as typed and B is recalculated from it. The typed
                ' Point3 contributes only its distance from the centre. For example, with the
                ' centre at (0,0), A at distance 10 and Point3 at distance 5, scaleFact is 0.5,
                ' and that factor applied to A and B gives C and D.
                If InputFormDoubleArcData.FirstPointFixed Then

                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = Point1.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = CalculateP2Arc(Point1, Point2, centerPoint)

                    rad = DistanceBetweenPoints(centerPoint, Point3)
                    scaleFact = rad / DistanceBetweenPoints(centerPoint, Point1)
                    c = FindNewP2AfterScale(centerPoint, Point1, scaleFact)

                    ' Point3 is rewritten in place with the scaled result before being cloned into
                    ' C.
                    Point3.x = c.x
                    Point3.y = c.y

                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = Point3.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = FindNewP2AfterScale(centerPoint, CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB, scaleFact)
                Else

                    ' Point2 is fixed: B is taken as typed and A is recalculated. The scale factor
                    ' is therefore measured against the recalculated A, not against the typed
                    ' Point1.
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = Point2.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = CalculateP2Arc(Point2, Point1, centerPoint)

                    rad = DistanceBetweenPoints(centerPoint, Point3)
                    scaleFact = rad / DistanceBetweenPoints(centerPoint, CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA)
                    c = FindNewP2AfterScale(centerPoint, CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA, scaleFact)

                    Point3.x = c.x
                    Point3.y = c.y

                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = Point3.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = FindNewP2AfterScale(centerPoint, CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB, scaleFact)

                End If

                ' The direction comes from the bound CounterClockWise flag; when it is false the
                ' figure becomes clockwise.
                If InputFormDoubleArcData.CounterClockWise Then
                    CType(FigureBeingModified, DoubleArcPolygon).Direction = DoubleArcPolygon.ArcDirection.CounterClockWise
                Else
                    CType(FigureBeingModified, DoubleArcPolygon).Direction = DoubleArcPolygon.ArcDirection.ClockWise
                End If


                ' A hole is stored as -1; otherwise the index is taken from GetAllMaterials by
                ' NameUI, just as in the insertion path.
                If InputFormDoubleArcForm.CheckBoxHole.Checked Then
                    FigureBeingModified.MaterialIndexProperty = -1
                Else
                    'Background material
                    FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormDoubleArcForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                End If

                'check intersection of figures
                IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

                RaiseEvent PossibleModelChange()

                ' All four shared point fields are zeroed in place, so the bound objects are kept
                ' and the next workflow starts from the origin.
                Point1.x = 0
                Point1.y = 0
                Point2.x = 0
                Point2.y = 0
                Point3.x = 0
                Point3.y = 0
                centerPoint.x = 0
                centerPoint.y = 0
                ModifyingSpecificFigure = False

                ' Stored so that the next donut-segment form opens with this material selected.
                lastMaterialused = CType(InputFormDoubleArcForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

                Refresh()

            ElseIf InputFormDoubleArcForm.DialogResult = Windows.Forms.DialogResult.Cancel Then

                ' Cancel restores the four points, the centre, the direction and the material. The
                ' fixed-point flags are not written in this branch.
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcCenter = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcCenter.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointA.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointB.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointC.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointD.Clone
                CType(FigureBeingModified, DoubleArcPolygon).Direction = CType(FigureBeingModified_Initial, DoubleArcPolygon).Direction

                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty

                ModifyingSpecificFigure = False

            End If
        End If
    End Sub
    ''' <summary>
    ''' Repaints whenever a bound direction or fixed-point flag changes, keeping the preview in line
    ''' with the form.
    ''' </summary>
    Private Sub InputFormDoubleArcData_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles InputFormDoubleArcData.PropertyChanged
        Refresh()
    End Sub
    ''' <summary>
    ''' Creates a new DoubleArcForm, shows it modeless and owned by this control, and then binds it
    ''' to the shared fields.
    ''' </summary>
    Private Sub Flags_ShowDoubleArcForm() Handles Flags.ShowDoubleArcForm

        '1. Instanciate the input form for polygon properties
        InputFormDoubleArcForm = New DoubleArcForm

        'Assign the Locked Property of the InputForm based on the corresponding property value of the model
        InputFormDoubleArcForm.Locked = Section.modelIsLocked
        InputFormDoubleArcForm.units = Section.Units
        InputFormDoubleArcForm.axesConvcention = Section.UserViewOptions.AxesConvention


        '3. Show the input form in comparison with the modeless type (Show / Hide the form). Modeless the is not a good choice as it shows options that may not have meaning (e.g. selection of cells)
        InputFormDoubleArcForm.Show(Me)

        '4. Set initial values & bindings for all controls
        AddInputFormDoubleArcFormDataBindings()

        'Index of last material used
        Dim indexLastUsedMaterial As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), lastMaterialused)

        ' When the remembered material is found, it replaces the first-concrete default that
        ' AddInputFormDoubleArcFormDataBindings selected; otherwise that default stays.
        If indexLastUsedMaterial > -1 Then
            InputFormDoubleArcForm.ComboBox1.SelectedIndex = indexLastUsedMaterial
        End If

    End Sub

    ''' <summary>
    ''' First step of a "Donought" insertion. It stores the centre in the shared bound object and
    ''' adds it as a snap target.
    ''' </summary>
    Private Sub SpecifyCenter_Donought(p As Point)

        centerPoint.x = p.x
        centerPoint.y = p.y
        centerPointSpecified = True

        FillAdditionalSnapPointsAndMidPointsToSnap()
        AdditionalSnapPoints.Add(p)

        'Show message to the user
        RaiseEvent ShowUserInfo("Inserting Donought: Specify first point")

    End Sub

    ''' <summary>
    ''' As with the donut segment, a first point within ZeroDist of the centre is ignored. This
    ''' keeps the divisor in the next step above zero.
    ''' </summary>
    Private Sub SpecifyPoint1_Donought(p As Point)

        If DistanceBetweenPoints(centerPoint, p) > GeometricParameters.ZeroDist Then
            Point1.x = p.x
            Point1.y = p.y
            Point1Specified = True

            FillAdditionalSnapPointsAndMidPointsToSnap()
            AdditionalSnapPoints.Add(centerPoint)
            AdditionalSnapPoints.Add(Point1)

            'Show message to the user
            RaiseEvent ShowUserInfo("Inserting Donought: Specify other point")
        End If

    End Sub
    ''' <summary>
    ''' Second and final step: the distance of the pick sets the other radius, and a pick at nearly
    ''' the same radius as Point1 is ignored. Point2 is Point1 scaled by dist divided by the first
    ''' radius, for example by 4/8 = 0.5 when Point1 is 8 from the centre and the pick is 4 away.
    ''' </summary>
    Private Sub SpecifyPoint2_Donought(p As Point)

        Dim dist = DistanceBetweenPoints(p, centerPoint)

        If Abs(dist - DistanceBetweenPoints(centerPoint, Point1)) <= GeometricParameters.ZeroDist Then
            Exit Sub
        End If

        Dim scaleFact As Double = dist / DistanceBetweenPoints(centerPoint, Point1)

        Dim newP2 = FindNewP2AfterScale(centerPoint, Point1, scaleFact)
        Point2.x = newP2.x
        Point2.y = newP2.y
        Point2Specified = True

        ' Point1 is passed twice and Point2 twice, so each radius starts and ends at the same
        ' point. The direction is always CounterClockWise, and no fixed-point flags are set.
        PolygonBeingInserted = New DoubleArcPolygon(centerPoint, Point1, Point1, Point2, Point2, DoubleArcPolygon.ArcDirection.CounterClockWise)

        ' -1 marks a hole; otherwise the material index is looked up in GetAllMaterials by the
        ' name chosen in the combo box.
        If InputFormDonoughtForm.CheckBoxHole.Checked Then
            PolygonBeingInserted.MaterialIndexProperty = -1 'No defined polygon
        Else
            'Background material
            PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(InputFormDonoughtForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
        End If

        'Clone the shape
        Section.GeometricData.Figures.Add(PolygonBeingInserted.Clone)
        ' Sorted after adding, as in the donut-segment insertion.
        SortFigures(Section.GeometricData.Figures)

        ''turn off the flag to stop insertion of arcpolygons
        Flags.InsertDonought = False

        ''check if any drawing activity is left
        Refresh()

        ''Reset parameters for the next insertion
        centerPointSpecified = False
        Point1Specified = False
        Point2Specified = False

        PolygonBeingInserted = Nothing

        'Update AdditionalSnapPoints
        FillAdditionalSnapPointsAndMidPointsToSnap()
        ' Closed only after Flags.InsertDonought has been cleared and the step flags reset.
        InputFormDonoughtForm.Close()

        'check intersection of figures
        IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

        RaiseEvent PossibleModelChange()
        ' Remembered so that the next arc, donut-segment or Donought form can preselect this
        ' material.
        lastMaterialused = CType(InputFormDonoughtForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI


    End Sub



#End Region



End Class
