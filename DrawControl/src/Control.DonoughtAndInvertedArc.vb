' Drives three interactive figure inputs on the drawing control: a donut built from two concentric
' radii, an inverted arc (fillet), and a polygon offset from a clicked polyline. The shared fields
' centerPoint, Point1 and Point2 are bound both ways to form text boxes, so clicked and typed
' coordinates stay in step and each parsed edit triggers a repaint. Flags events create and show
' each input form, add its bindings and then preselect the last material used. Closing handlers
' either write validated points into FigureBeingModified or restore it from
' FigureBeingModified_Initial. Inserted figures are added to Section.GeometricData.Figures, which
' is then sorted and checked for intersections before PossibleModelChange is raised.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Math
Imports Geometry.GeometricOperations
Imports Geometry.Tools
Imports GeneralTools
Imports GeometricEntities

Partial Public Class Control
    Inherits UserControl

#Region "Fields"

    'In which the points of the figure are stored

#End Region

#Region "EventHandler Definition"



#End Region

#Region "Double Arc Form"

    ''' <summary>
    ''' Needs InputFormDonoughtForm to exist already, so Flags_ShowDonoughtForm calls it right after
    ''' showing the form. Six text boxes are bound to the x and y of the same centerPoint, Point1
    ''' and Point2 instances that the close handler reads. Because each binding holds the instance,
    ''' the rest of the file changes coordinates in place rather than assigning new points.
    ''' </summary>
    Private Sub AddInputFormDonoughtFormDataBindings()

        'Adds the data bindings to show data on the first form (Double Arc Form)
        Dim DataBindingItem As Binding = Nothing

        ' Formatting is enabled so that FormatDoubleValue shapes the displayed text and
        ' ForceRepaint runs on every parse. OnPropertyChanged pushes each text change straight
        ' into the point.
        DataBindingItem = New Binding("Text", centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormDonoughtForm.TextBox1.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormDonoughtForm.TextBox2.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormDonoughtForm.TextBox3.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormDonoughtForm.TextBox4.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", Point2, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormDonoughtForm.TextBox5.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", Point2, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormDonoughtForm.TextBox6.DataBindings.Add(DataBindingItem)

        ' The combo lists only non-reinforcement materials, shown by NameUI. Its default selection
        ' is the position of the first concrete material's name within that list, matched through
        ' the NameUI property descriptor. ConcreteMaterials must hold at least one entry, or the
        ' index (0) throws.
        InputFormDonoughtForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement
        InputFormDonoughtForm.ComboBox1.DisplayMember = "NameUI"
        Dim FirstMaterialName As String = Section.ParametersData.Materials.ConcreteMaterials(0).NameUI
        InputFormDonoughtForm.ComboBox1.SelectedIndex = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), FirstMaterialName)

    End Sub

    ''' <summary>
    ''' The form's cancel action is forwarded to the control's shared CancelAction.
    ''' </summary>
    Private Sub InputFormDonoughtForm_cancelAction() Handles InputFormDonoughtForm.cancelAction

        CancelAction()

    End Sub

    ''' <summary>
    ''' While Flags.InsertDonought is set, every close attempt is vetoed. In modify mode, OK
    ''' validates the two radii, measured from centerPoint to Point1 and to Point2. Example: center
    ''' (0,0), Point1 (3,0), Point2 (0,5) gives radii 3 and 5. The larger radius is 5, which is at
    ''' least ZeroDist, and the difference is 2, which exceeds ZeroDist, so the edit is accepted.
    ''' Point2 at (0,3) would give equal radii and be rejected.
    ''' </summary>
    Private Sub InputFormDonoughtForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormDonoughtForm.FormClosing

        'Checks whether the form will be closed or canceled
        If Flags.InsertDonought Then
            e.Cancel = True
            Return
        End If

        If Me.ModifyingSpecificFigure Then


            If InputFormDonoughtForm.DialogResult = System.Windows.Forms.DialogResult.OK Then

                ' The larger of the two radii is tested, so the check fails only when both points
                ' lie within ZeroDist of the center. One zero radius on its own still passes.
                If Max(Geometry.Tools.DistanceBetweenPoints(centerPoint, Point1), Geometry.Tools.DistanceBetweenPoints(centerPoint, Point2)) >= Geometry.GeometricParameters.ZeroDist Then

                    ' Radii that differ by no more than ZeroDist are rejected. e.Cancel keeps the
                    ' form open and ModifyingSpecificFigure stays True, so the user can correct
                    ' the values and press OK again.
                    If Abs(Geometry.Tools.DistanceBetweenPoints(centerPoint, Point1) - Geometry.Tools.DistanceBetweenPoints(centerPoint, Point2)) <= Geometry.GeometricParameters.ZeroDist Then
                        Dim MSG As String = "Internal and external radii cannot be the same, please check!"
                        MessageBox.Show(MSG, "Donut definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        e.Cancel = True

                        ' Before returning, the figure is put back to its snapshot in
                        ' FigureBeingModified_Initial: all four arc points, the direction and the
                        ' material index.
                        CType(FigureBeingModified, DoubleArcPolygon).DoubleArcCenter = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcCenter.Clone
                        CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointA.Clone
                        CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointB.Clone
                        CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointC.Clone
                        CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointD.Clone
                        CType(FigureBeingModified, DoubleArcPolygon).Direction = CType(FigureBeingModified_Initial, DoubleArcPolygon).Direction

                        FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty
                        Return

                    End If

                    ' A and B both take Point1, and C and D both take Point2, so each pair
                    ' coincides. Direction is not changed on this path.
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcCenter = centerPoint.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = Point1.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = Point1.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = Point2.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = Point2.Clone

                    ' A checked hole box stores -1 as the material index in place of a material
                    ' position.
                    If InputFormDonoughtForm.CheckBoxHole.Checked Then
                        FigureBeingModified.MaterialIndexProperty = -1
                    Else
                        ' The index is looked up by NameUI in GetAllMaterials, not in the
                        ' non-reinforcement list the combo shows. The stored value is therefore a
                        ' position in the full material list.
                        FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormDonoughtForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
                    End If

                    ' Intersections are recomputed because the edited geometry can now overlap
                    ' other figures.
                    Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

                    RaiseEvent PossibleModelChange()

                    ' The shared points are reset to the origin and the modify flag is cleared.
                    ' e.Cancel is left False, so the form closes.
                    Point1.x = 0.0
                    Point1.y = 0.0
                    Point2.x = 0.0
                    Point2.y = 0.0
                    centerPoint.x = 0.0
                    centerPoint.y = 0.0
                    Me.ModifyingSpecificFigure = False

                    ' The material is kept by name, and Flags_ShowDonoughtForm uses it to
                    ' preselect the combo the next time the form opens.
                    lastMaterialused = CType(InputFormDonoughtForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI

                    Me.Refresh()
                    Return

                Else

                    ' This is reached only when both points sit on the center. The form stays open
                    ' and the figure is restored from its snapshot, as in the equal-radii case.
                    Dim MSG As String = "Circle radius should be greater than zero, please check!"
                    MessageBox.Show(MSG, "Donut definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True


                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcCenter = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcCenter.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointA.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointB.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointC.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointD.Clone
                    CType(FigureBeingModified, DoubleArcPolygon).Direction = CType(FigureBeingModified_Initial, DoubleArcPolygon).Direction

                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty

                    Return


                End If

            ElseIf InputFormDonoughtForm.DialogResult = System.Windows.Forms.DialogResult.Cancel Then

                ' On Cancel the figure is restored from its snapshot and modify mode ends. Any
                ' other DialogResult leaves both the figure and the flag as they are.
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcCenter = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcCenter.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointA = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointA.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointB = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointB.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointC = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointC.Clone
                CType(FigureBeingModified, DoubleArcPolygon).DoubleArcPointD = CType(FigureBeingModified_Initial, DoubleArcPolygon).DoubleArcPointD.Clone
                CType(FigureBeingModified, DoubleArcPolygon).Direction = CType(FigureBeingModified_Initial, DoubleArcPolygon).Direction

                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty

                Me.ModifyingSpecificFigure = False

            End If

        End If


    End Sub

    ''' <summary>
    ''' A new modeless form is created on each request and owned by this control. It takes the lock
    ''' state, units and axes convention from Section. Bindings are added after Show, and then the
    ''' saved material replaces the default selection when it can be found.
    ''' </summary>
    Private Sub Flags_ShowDonoughtForm() Handles Flags.ShowDonoughtForm

        InputFormDonoughtForm = New DonoughtForm
        InputFormDonoughtForm.Locked = Section.modelIsLocked()
        InputFormDonoughtForm.units = Section.Units
        InputFormDonoughtForm.axesConvcention = Section.UserViewOptions.AxesConvention
        InputFormDonoughtForm.Show(Me)

        'Adds data bindings to the donought input form
        AddInputFormDonoughtFormDataBindings()

        ' The last material is searched for by name in the same non-reinforcement list the combo
        ' shows. A negative index leaves the first-concrete default set during binding.
        Dim idx As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), lastMaterialused)

        If idx > -1 Then
            InputFormDonoughtForm.ComboBox1.SelectedIndex = idx
        End If


    End Sub

    ''' <summary>
    ''' This is the first click of a fillet. The coordinates are copied into the existing
    ''' centerPoint so the text-box bindings keep showing it. The snap lists are rebuilt and the
    ''' click point is then added, so the second click can snap back to the center.
    ''' </summary>
    Private Sub SpecifyCenter_InvertedArc(ByVal p As Geometry.Point)

        centerPoint.x = p.x
        centerPoint.y = p.y

        centerPointSpecified = True

        FillAdditionalSnapPointsAndMidPointsToSnap()
        AdditionalSnapPoints.Add(p)

        RaiseEvent ShowUserInfo("Inserting Fillet: Specify other point")

    End Sub

    ''' <summary>
    ''' A click equal to the center is ignored, because it would give a zero radius. Otherwise it
    ''' sets Point1 and builds the arc in the direction chosen by the radio-bound data. The arc is
    ''' then committed at once, and the session ends.
    ''' </summary>
    Private Sub SpecifyPoint1_InvertedArc(ByVal p As Geometry.Point)

        If centerPoint.Equals(p) Then
            Exit Sub
        End If

        'Draws a temporary polygon
        Point1.x = p.x
        Point1.y = p.y

        Point1Specified = True

        If (InputFormInvertedArcData.CounterClockWise) Then
            ' The centerPoint and Point1 instances are passed to the constructor directly.
            PolygonBeingInserted = New InvertedArcPolygon(centerPoint, Point1, InvertedArcPolygon.InvertedArcDirection.CounterClockWise)
        Else
            PolygonBeingInserted = New InvertedArcPolygon(centerPoint, Point1, InvertedArcPolygon.InvertedArcDirection.Clockwise)
        End If

        'Sets the material
        If InputFormInvertedArcForm.CheckBoxHole.Checked Then
            ' A checked hole box gives material index -1. Otherwise the index is the selected
            ' material's position in GetAllMaterials, found by NameUI.
            PolygonBeingInserted.MaterialIndexProperty = -1
        Else
            PolygonBeingInserted.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials().FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormInvertedArcForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
        End If

        ' A clone of the working polygon is stored, and the figure list is re-sorted after each
        ' insertion.
        Section.GeometricData.Figures.Add(PolygonBeingInserted.Clone)
        SortFigures(Section.GeometricData.Figures)

        ' The insert flag must be cleared before the form is closed below, because
        ' InputFormInvertedArcForm_FormClosing cancels every close while InsertInvertedArc is
        ' True.
        Flags.InsertInvertedArc = False

        Refresh()

        ' Both point flags are reset, so the next fillet starts again from a center click.
        centerPointSpecified = False
        Point1Specified = False

        PolygonBeingInserted = Nothing

        FillAdditionalSnapPointsAndMidPointsToSnap()

        InputFormInvertedArcForm.Close()

        ' Intersections are recomputed against the list that now includes the new arc, and then
        ' PossibleModelChange is raised.
        Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

        RaiseEvent PossibleModelChange()

        ' The material name is saved so Flags_ShowInvertedArcForm can preselect it next time.
        lastMaterialused = CType(InputFormInvertedArcForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI

    End Sub

#End Region

#Region "InputFormInvertedArc"

    ''' <summary>
    ''' The direction radio buttons are bound to the CounterClockWise and NotCounterClockWise
    ''' properties of InputFormInvertedArcData. Both SpecifyPoint1_InvertedArc and the close handler
    ''' read CounterClockWise from there. The four coordinate boxes, TextBox2 to TextBox5, are bound
    ''' to centerPoint and Point1 in the same way as the donut form.
    ''' </summary>
    Private Sub AddInputFormInvertedArcFormDataBindings()

        'Adds the data bindings to show data on the first form (Inverted Arc Form)
        Dim DataBindingItem As Binding = Nothing

        InputFormInvertedArcForm.RadioButton1.DataBindings.Add(New Binding("Checked", InputFormInvertedArcData, "CounterClockWise", True, DataSourceUpdateMode.OnPropertyChanged))
        InputFormInvertedArcForm.RadioButton2.DataBindings.Add(New Binding("Checked", InputFormInvertedArcData, "NotCounterClockWise", True, DataSourceUpdateMode.OnPropertyChanged))

        DataBindingItem = New Binding("Text", centerPoint, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormInvertedArcForm.TextBox2.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", centerPoint, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormInvertedArcForm.TextBox3.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", Point1, "x", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormInvertedArcForm.TextBox4.DataBindings.Add(DataBindingItem)

        DataBindingItem = New Binding("Text", Point1, "y", True, DataSourceUpdateMode.OnPropertyChanged)
        AddHandler DataBindingItem.Format, AddressOf FormatDoubleValue
        AddHandler DataBindingItem.Parse, AddressOf ForceRepaint
        InputFormInvertedArcForm.TextBox5.DataBindings.Add(DataBindingItem)

        InputFormInvertedArcForm.ComboBox1.DataSource = Section.ParametersData.Materials.GetMaterialsNonReinforcement
        InputFormInvertedArcForm.ComboBox1.DisplayMember = "NameUI"

        ' The default selection again relies on ConcreteMaterials having a first entry.
        Dim FirstMaterialName As String = Section.ParametersData.Materials.ConcreteMaterials(0).NameUI
        InputFormInvertedArcForm.ComboBox1.SelectedIndex = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), FirstMaterialName)

    End Sub

    ''' <summary>
    ''' The form's cancel action is forwarded to CancelAction.
    ''' </summary>
    Private Sub InputFormInvertedArcForm_cancelAction() Handles InputFormInvertedArcForm.cancelAction

        CancelAction()

    End Sub

    ''' <summary>
    ''' This mirrors the donut close handler but checks a single radius. Example: center (1,1) and
    ''' Point1 (4,5) are 5 apart, which is at least ZeroDist, so the edit is accepted. Point1 equal
    ''' to the center is refused, and the form stays open.
    ''' </summary>
    Private Sub InputFormInvertedArcForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles InputFormInvertedArcForm.FormClosing

        'Checks whether the form will be closed or canceled
        If Flags.InsertInvertedArc Then
            e.Cancel = True
            Return
        End If

        If Me.ModifyingSpecificFigure Then

            If InputFormInvertedArcForm.DialogResult = System.Windows.Forms.DialogResult.OK Then

                If (Geometry.Tools.DistanceBetweenPoints(centerPoint, Point1) >= Geometry.GeometricParameters.ZeroDist) Then

                    ' Only the center, point A, direction and material are written. Nothing else
                    ' on the figure is touched.
                    CType(FigureBeingModified, InvertedArcPolygon).InvertedArcCenter = centerPoint.Clone
                    CType(FigureBeingModified, InvertedArcPolygon).InvertedArcPointA = Point1.Clone

                    ' The direction comes from the radio-bound data object, not from the radio
                    ' buttons directly.
                    If InputFormInvertedArcData.CounterClockWise Then
                        CType(FigureBeingModified, InvertedArcPolygon).Direction = InvertedArcPolygon.InvertedArcDirection.CounterClockWise
                    Else
                        CType(FigureBeingModified, InvertedArcPolygon).Direction = InvertedArcPolygon.InvertedArcDirection.Clockwise
                    End If

                    If InputFormInvertedArcForm.CheckBoxHole.Checked Then
                        FigureBeingModified.MaterialIndexProperty = -1
                    Else
                        FigureBeingModified.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormInvertedArcForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
                    End If

                    Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)

                    RaiseEvent PossibleModelChange()

                    ' The shared points are cleared and modify mode ends, so the form can close
                    ' and later sessions start from zero.
                    Point1.x = 0.0
                    Point1.y = 0.0
                    centerPoint.x = 0.0
                    centerPoint.y = 0.0
                    Me.ModifyingSpecificFigure = False

                    lastMaterialused = CType(InputFormInvertedArcForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI

                    Me.Refresh()
                    Return

                Else

                    ' On rejection, e.Cancel keeps the form open and the figure goes back to its
                    ' snapshot values for center, point A, direction and material.
                    Dim MSG As String = "Arc radius should be greater than zero, please check!"
                    MessageBox.Show(MSG, "Fillet definition", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    e.Cancel = True


                    CType(FigureBeingModified, InvertedArcPolygon).InvertedArcCenter = CType(FigureBeingModified_Initial, InvertedArcPolygon).InvertedArcCenter.Clone
                    CType(FigureBeingModified, InvertedArcPolygon).InvertedArcPointA = CType(FigureBeingModified_Initial, InvertedArcPolygon).InvertedArcPointA.Clone
                    CType(FigureBeingModified, InvertedArcPolygon).Direction = CType(FigureBeingModified_Initial, InvertedArcPolygon).Direction


                    FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty

                    Return


                End If

            ElseIf InputFormInvertedArcForm.DialogResult = System.Windows.Forms.DialogResult.Cancel Then

                ' Cancel restores the snapshot and leaves modify mode. Other dialog results change
                ' nothing.
                CType(FigureBeingModified, InvertedArcPolygon).InvertedArcCenter = CType(FigureBeingModified_Initial, InvertedArcPolygon).InvertedArcCenter.Clone
                CType(FigureBeingModified, InvertedArcPolygon).InvertedArcPointA = CType(FigureBeingModified_Initial, InvertedArcPolygon).InvertedArcPointA.Clone
                CType(FigureBeingModified, InvertedArcPolygon).Direction = CType(FigureBeingModified_Initial, InvertedArcPolygon).Direction

                FigureBeingModified.MaterialIndexProperty = FigureBeingModified_Initial.MaterialIndexProperty

                Me.ModifyingSpecificFigure = False

            End If


        End If

    End Sub

    ''' <summary>
    ''' The fillet form is built fresh each time with the model's lock state, units and axes
    ''' convention. It is shown modeless, then bound, and then its combo is set to the last material
    ''' if that name is still listed.
    ''' </summary>
    Private Sub Flags_ShowInvertedArcForm() Handles Flags.ShowInvertedArcForm

        InputFormInvertedArcForm = New InvertedArcForm
        InputFormInvertedArcForm.Locked = Section.modelIsLocked()
        InputFormInvertedArcForm.units = Section.Units
        InputFormInvertedArcForm.axesConvcention = Section.UserViewOptions.AxesConvention

        InputFormInvertedArcForm.Show(Me)

        'Adds data bindings to the inverted arc input form
        AddInputFormInvertedArcFormDataBindings()

        Dim idx As Integer = Section.ParametersData.Materials.GetMaterialsNonReinforcement.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), lastMaterialused)

        If idx > -1 Then
            InputFormInvertedArcForm.ComboBox1.SelectedIndex = idx
        End If


    End Sub

#End Region

#Region "Line following polygon"

    ''' <summary>
    ''' The point is appended first, and the shape is rebuilt with ApplyChanges. The shape is then
    ''' validated, and the point is taken back off the end if it breaks the rules. More than one
    ''' segment intersection always rejects it. Otherwise, when there are at least two points, a
    ''' point equal to the first is accepted as a closing point. Any other point is rejected if it
    ''' now appears twice. Example: with points A, B, C, clicking B gives a count of 2 and is
    ''' rejected, while clicking A is accepted.
    ''' </summary>
    Private Sub AddPoint_SegmentFromPolylinePolygon(ByVal SegPol As SegmentFromPolyline, ByVal point As Geometry.Point)

        'Adds the point to the input form
        SegPol.Pts.Add(point)

        SegPol.ApplyChanges()

        ' ResetBindings refreshes the grid bound to the list, so the new row appears before
        ' validation runs.
        SegPol.Pts.ResetBindings()

        ''Checks whether the line intersect itself; if yes, any added point invalidates
        ''the polygon, and needs to be removed
        Dim PointAdded As Boolean = True

        If SegPol.GetIntersectionsBetweenSegments().Count > 1 Then
            PointAdded = False
        ElseIf SegPol.Pts.Count > 1 Then
            If point.Equals(SegPol.Pts(0)) Then
                PointAdded = True
            Else
                PointAdded = (SegPol.GetNumberOfPointsEqualTo(point) < 2)
            End If
        End If

        If Not PointAdded Then
            ' The rejected point is always the last entry, and the shape is rebuilt without it.
            SegPol.Pts.RemoveAt(SegPol.Pts.Count - 1)
            SegPol.ApplyChanges()

        Else
            'Select the last point of the table
            InputFormSegmentFromPolylineForm.DataGridView2.FirstDisplayedScrollingRowIndex = InputFormSegmentFromPolylineForm.DataGridView2.RowCount - 1
            ' For an accepted point, the grid scrolls to the final row and only that row's first
            ' cell is left selected.
            InputFormSegmentFromPolylineForm.DataGridView2.ClearSelection()
            InputFormSegmentFromPolylineForm.DataGridView2(0, InputFormSegmentFromPolylineForm.DataGridView2.RowCount - 1).Selected = True

        End If


    End Sub

    ''' <summary>
    ''' PolygonBeingInserted must already be a SegmentFromPolyline here, because its point list is
    ''' read before a new polygon replaces it. The offset side is Up or Center from the form data,
    ''' and anything else becomes Down. The first point and the thickness are then set, and the
    ''' shape is rebuilt.
    ''' </summary>
    Private Sub SpecifyFirstPoint_SegmentFromPolylinePolygon(ByVal p As Geometry.Point)

        'Sets the first point of the polygon
        Dim Pts As ComponentModel.BindingList(Of Geometry.Point) = CType(PolygonBeingInserted, SegmentFromPolyline).Pts

        If InputFormSegmentFromPolylineData.Up Then

            PolygonBeingInserted = New SegmentFromPolyline(Pts, SegmentFromPolyline.SegmentFromPolylineDirection.Up)

        ElseIf InputFormSegmentFromPolylineData.Center Then

            PolygonBeingInserted = New SegmentFromPolyline(Pts, SegmentFromPolyline.SegmentFromPolylineDirection.Center)

        Else

            PolygonBeingInserted = New SegmentFromPolyline(Pts, SegmentFromPolyline.SegmentFromPolylineDirection.Down)

        End If

        CType(PolygonBeingInserted, SegmentFromPolyline).Pts.Add(p)

        CType(PolygonBeingInserted, SegmentFromPolyline).Thickness = InputFormSegmentFromPolylineData.Thickness

        CType(PolygonBeingInserted, SegmentFromPolyline).ApplyChanges()
        ' The bindings are reset so the grid shows the first point, and the snap lists are
        ' refreshed so later clicks can snap to it.
        CType(PolygonBeingInserted, SegmentFromPolyline).Pts.ResetBindings()

        FillAdditionalSnapPointsAndMidPointsToSnap()

    End Sub

    ''' <summary>
    ''' A click equal to the first point closes the polyline. It is added through the usual
    ''' validation, and then the polygon is committed. Any other click is only added, followed by a
    ''' repaint and the prompt for the next point.
    ''' </summary>
    Private Sub SpecifyNextPoint_SegmentFromPolylinePolygon(ByVal p As Geometry.Point)

        'Defines the act of selecting the mouse click on the next point
        Dim SegPol As SegmentFromPolyline = CType(PolygonBeingInserted, SegmentFromPolyline)

        If SegPol.Pts(0).Equals(p) Then

            AddPoint_SegmentFromPolylinePolygon(SegPol, p)

            AddSegmentFromPolylinePolygon(SegPol)
            RaiseEvent ShowUserInfo("")

        Else

            AddPoint_SegmentFromPolylinePolygon(SegPol, p)

            Me.Refresh()
            RaiseEvent ShowUserInfo("Inserting Polygon from line offset: Specify next point")

        End If

        ' Snap points are refilled after every click in both branches, so they include the latest
        ' vertex.
        FillAdditionalSnapPointsAndMidPointsToSnap()


    End Sub

    ''' <summary>
    ''' The hole box or the selected material sets the material index, with the index looked up in
    ''' GetAllMaterials. A clone of the polygon is stored, the figures are re-sorted and the insert
    ''' flag is cleared.
    ''' </summary>
    Private Sub AddSegmentFromPolylinePolygon(ByVal SegPol As SegmentFromPolyline)

        'Sets the material
        If InputFormSegmentFromPolylineForm.CheckBoxHole.Checked Then
            SegPol.MaterialIndexProperty = -1
        Else
            SegPol.MaterialIndexProperty = Section.ParametersData.Materials.GetAllMaterials().FindIndexByProperty(TypeDescriptor.GetProperties(GetType(Global.Parameters.MaterialBaseClass))("NameUI"), CType(InputFormSegmentFromPolylineForm.ComboBox1.SelectedItem, Global.Parameters.MaterialBaseClass).NameUI)
        End If

        Section.GeometricData.Figures.Add(SegPol.Clone)
        SortFigures(Section.GeometricData.Figures)

        Flags.InsertSegmentFromPolyline = False

        Me.Refresh()

        ' The form is closed here only when its DialogResult is not OK.
        If InputFormSegmentFromPolylineForm.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            InputFormSegmentFromPolylineForm.Close()
        End If

        ' The working polygon is dropped. Intersections are then recomputed over the updated
        ' figure list and listeners are told the model may have changed.
        PolygonBeingInserted = Nothing

        Me.IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
        RaiseEvent PossibleModelChange()


    End Sub

#End Region

End Class
