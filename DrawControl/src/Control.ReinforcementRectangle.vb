' Connects the reinforcement rectangle input form to its data object and to the shared corner
' points Point1 and Point2, then checks and applies the form's values when the form closes.
' Flags_ShowReinforcementRectangleForm creates and shows a new form, calls
' AddInputFormReinforcementRectangleFormDataBindings and preselects the last used reinforcement
' material. While the form is open, the bindings push edits into
' InputFormReinforcementRectangleData or the points and request repaints. On closing, the
' FormClosing handler does one of two things. It either updates FigureBeingModified in place,
' rolling back to FigureBeingModified_Initial on a failed check or on Cancel, or it adds
' PolygonBeingInserted to Section.GeometricData.Figures, optionally as separate circles. After a
' successful OK it re-sorts the figures, rebuilds the snap and intersection points and raises the
' model events.
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Linq
Imports GeneralTools
Imports GeometricEntities
Imports Section
Imports SectionAnalysis
Imports Geometry
Imports Parameters

Partial Public Class Control

    Inherits System.Windows.Forms.UserControl

#Region "Public Properties"

#End Region

#Region "Variables"
#End Region

#Region "Helping Variables Polygon"

#End Region

#Region "Helping Properties"

#End Region

#Region "Methods: Binding Data"
    ''' <summary>
    ''' Attaches every input control of the current InputFormReinforcementRectangleForm instance:
    ''' the two rebar lists, the counts, the option buttons, the two corner coordinates, the offset,
    ''' the grow factors and the material list. The form must already exist, because the bindings go
    ''' onto that instance. Flags_ShowReinforcementRectangleForm calls this once for each new form,
    ''' so bindings are never added twice to the same controls.
    ''' </summary>
    Private Sub AddInputFormReinforcementRectangleFormDataBindings()

        'first add the new data in the comboboxes
        'Everytime the data changes this list will be updated    
        InputFormReinforcementRectangleForm.ComboBox2.DataSource =
        Section.ParametersData.ReinforcementRebars
        ' ComboBox2 shows the shared rebar list itself, so the item selected there is one of the
        ' shared rebar instances.
        InputFormReinforcementRectangleForm.ComboBox2.DisplayMember =
        "Name"


        ' The corner combo box gets its own list of clones instead of the shared list. Two combo
        ' boxes that share a DataSource also share one currency manager in WinForms, so their
        ' selections would move together. Because its items are clones, the closing handler maps
        ' the chosen corner rebar back to the shared list by Name.
        Dim cornerRebars As New SortableBindingList(Of ReinforcementRebar)
        For Each rebarTemp In Me.Section.ParametersData.ReinforcementRebars
            cornerRebars.Add(rebarTemp.Clone)
        Next
        InputFormReinforcementRectangleForm.ComboBox3.DataSource =
        cornerRebars
        InputFormReinforcementRectangleForm.ComboBox3.DisplayMember =
        "Name"

        ' The horizontal count text reaches RebarNrHorizontal through ParseRebarCountAllowZero. A
        ' count of zero is not rejected here. The closing handler rejects zero in both directions
        ' only when corner rebars are off.
        Dim Reinforcementrebarcountbinding As New Binding("Text", _
        InputFormReinforcementRectangleData, "RebarNrHorizontal", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler Reinforcementrebarcountbinding.Parse, AddressOf ParseRebarCountAllowZero
        InputFormReinforcementRectangleForm.TextBox3.DataBindings.Add(Reinforcementrebarcountbinding)

        ' The vertical count uses the same parse handler as the horizontal one and is checked
        ' together with it on closing.
        Dim Reinforcementrebarcountbinding2 As New Binding("Text", _
        InputFormReinforcementRectangleData, "RebarNrVertical", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler Reinforcementrebarcountbinding2.Parse, AddressOf ParseRebarCountAllowZero
        InputFormReinforcementRectangleForm.TextBox1.DataBindings.Add(Reinforcementrebarcountbinding2)

        ' The two radio buttons are bound to two separate properties of the data object. Only
        ' InsertRebarLineOnTop is copied to the figure when the form closes.
        InputFormReinforcementRectangleForm.RadioButton1.DataBindings.Add(New Binding("Checked", _
        InputFormReinforcementRectangleData, "InsertRebarLineOnTop", True, _
        DataSourceUpdateMode.OnPropertyChanged))

        InputFormReinforcementRectangleForm.RadioButton2.DataBindings.Add(New Binding("Checked", _
        InputFormReinforcementRectangleData, "NotInsertRebarLineOnTop", True, _
        DataSourceUpdateMode.OnPropertyChanged))

        InputFormReinforcementRectangleForm.CheckBox1.DataBindings.Add(New Binding("Checked", _
        InputFormReinforcementRectangleData, "SplitToSingleCircles", True, _
        DataSourceUpdateMode.OnPropertyChanged))

        ' KeepConstantDuringDesign also decides whether the grow factors are checked on closing.
        ' They are only required to be positive when it is off.
        InputFormReinforcementRectangleForm.CheckBox2.DataBindings.Add(New Binding("Checked", _
        InputFormReinforcementRectangleData, "KeepConstantDuringDesign", True, _
        DataSourceUpdateMode.OnPropertyChanged))

        InputFormReinforcementRectangleForm.CheckBox3.DataBindings.Add(New Binding("Checked", _
        InputFormReinforcementRectangleData, "PlaceRebarsAtCorners", True, _
        DataSourceUpdateMode.OnPropertyChanged))

        ' The corner coordinates are bound directly to the shared Point1 and Point2, not to the
        ' data object. Typing into them therefore changes the very points that the closing handler
        ' checks and copies. FormatDoubleValue controls how the values are shown. The Parse
        ' handler only forces a repaint, and the binding's own formatting does the text-to-number
        ' conversion.
        Dim TextBox10Binding_Point1x As New Binding("Text", _
        Point1, "x", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler TextBox10Binding_Point1x.Format, AddressOf FormatDoubleValue
        AddHandler TextBox10Binding_Point1x.Parse, _
        Sub(a, b)
            ForceRepaint()
        End Sub
        InputFormReinforcementRectangleForm.TextBox10.DataBindings.Add(TextBox10Binding_Point1x)

        Dim TextBox9Binding_Point1y As New Binding("Text", _
        Point1, "y", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler TextBox9Binding_Point1y.Format, AddressOf FormatDoubleValue
        AddHandler TextBox9Binding_Point1y.Parse, _
        Sub(a, b)
            ForceRepaint()
        End Sub
        InputFormReinforcementRectangleForm.TextBox9.DataBindings.Add(TextBox9Binding_Point1y)

        ' The second corner is bound to Point2 in the same way as the first. Its X and Y boxes are
        ' TextBox7 and TextBox8.
        Dim TextBox7Binding_Point2x As New Binding("Text", _
        Point2, "x", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler TextBox7Binding_Point2x.Format, AddressOf FormatDoubleValue
        AddHandler TextBox7Binding_Point2x.Parse, _
        Sub(a, b)
            ForceRepaint()
        End Sub
        InputFormReinforcementRectangleForm.TextBox7.DataBindings.Add(TextBox7Binding_Point2x)

        Dim TextBox8Binding_Point2y As New Binding("Text", _
        Point2, "y", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler TextBox8Binding_Point2y.Format, AddressOf FormatDoubleValue
        AddHandler TextBox8Binding_Point2y.Parse, _
        Sub(a, b)
            ForceRepaint()
        End Sub
        InputFormReinforcementRectangleForm.TextBox8.DataBindings.Add(TextBox8Binding_Point2y)

        ' The offset and the two grow factors follow the same pattern, but on the data object.
        ' Each change also reaches InputFormReinforcementRectangleData_PropertyChanged, which
        ' refreshes the control.
        Dim TextBoxOffsetToRebarCenterBinding As New Binding("Text", _
        InputFormReinforcementRectangleData, "OffsetToRebarCenter", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler TextBoxOffsetToRebarCenterBinding.Format, AddressOf FormatDoubleValue
        AddHandler TextBoxOffsetToRebarCenterBinding.Parse, _
        Sub(a, b)
            ForceRepaint()
        End Sub
        InputFormReinforcementRectangleForm.TextBox5.DataBindings.Add(TextBoxOffsetToRebarCenterBinding)

        Dim TextBoxScaleFactorBinding As New Binding("Text", _
        InputFormReinforcementRectangleData, "GrowFactor", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler TextBoxScaleFactorBinding.Format, AddressOf FormatDoubleValue
        AddHandler TextBoxScaleFactorBinding.Parse, _
        Sub(a, b)
            ForceRepaint()
        End Sub
        InputFormReinforcementRectangleForm.TextBox6.DataBindings.Add(TextBoxScaleFactorBinding)

        Dim TextBoxcornerScaleFactorBinding As New Binding("Text", _
        InputFormReinforcementRectangleData, "cornerGrowFactor", True, _
        DataSourceUpdateMode.OnPropertyChanged)
        AddHandler TextBoxcornerScaleFactorBinding.Format, AddressOf FormatDoubleValue
        AddHandler TextBoxcornerScaleFactorBinding.Parse, _
        Sub(a, b)
            ForceRepaint()
        End Sub
        InputFormReinforcementRectangleForm.TextBox2.DataBindings.Add(TextBoxcornerScaleFactorBinding)

        ' The SelectedItem bindings write the chosen rebar object into the data object. For the
        ' corner rebar this object is a clone taken from cornerRebars, not a shared instance.
        InputFormReinforcementRectangleForm.ComboBox2.DataBindings.Add(New Binding("SelectedItem", _
        InputFormReinforcementRectangleData, "Rebar", True, _
        DataSourceUpdateMode.OnPropertyChanged))

        InputFormReinforcementRectangleForm.ComboBox3.DataBindings.Add(New Binding("SelectedItem", _
        InputFormReinforcementRectangleData, "cornerRebar", True, _
        DataSourceUpdateMode.OnPropertyChanged))

        'Materials
        'First add the data in the combo-box
        InputFormReinforcementRectangleForm.ComboBox1.DataSource =
        Section.ParametersData.Materials.ReinforcementMaterials
        'Specify the string property to use for the data of the combo-box
        InputFormReinforcementRectangleForm.ComboBox1.DisplayMember =
        "NameUI"

    End Sub
#End Region

#Region "eventmethods: Click"
    ''' <summary>
    ''' Handles both modifying an existing figure and inserting a new one. In modify mode,
    ''' FigureBeingModified is the figure stored at PolygonIndexProperties. A failed check puts a
    ''' fresh clone of the initial figure back into that slot and keeps the form open with e.Cancel.
    ''' In insert mode, a failed check only keeps the form open and clears DialogResult.
    ''' </summary>
    Private Sub InputFormReinforcementRectangleForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles InputFormReinforcementRectangleForm.FormClosing
        If Me.ModifyingSpecificFigure Then
            Select Case InputFormReinforcementRectangleForm.DialogResult
                Case Windows.Forms.DialogResult.OK
                    ' rect is the same object as FigureBeingModified, so the assignments below
                    ' change the figure already held in the figure list, not a copy.
                    Dim rect As ReinforcementRectangle = FigureBeingModified
                    rect.Units = Section.Units.Clone
                    ' The corners checked here are the edited Point1 and Point2, which are
                    ' assigned to the figure further down.
                    If DistanceBetweenPoints(Point1, Point2) < GeometricParameters.ZeroDist Then
                        MessageBox.Show("Opposite corners are coincident!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        ' Keeping the form open is combined with a rollback. The figure is
                        ' replaced by a new clone of FigureBeingModified_Initial, its material
                        ' index is copied over explicitly, and it is written back into its slot.
                        ' Any live edits shown while the form was open are undone.
                        e.Cancel = True
                        FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementRectangle).Clone
                        FigureBeingModified.MaterialindexProperty = FigureBeingModified_Initial.MaterialindexProperty
                        Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                        Exit Sub
                    End If

                    ' A negative count in either direction is rejected with the same rollback as
                    ' the checks above.
                    If InputFormReinforcementRectangleData.RebarNrHorizontal < 0 Or InputFormReinforcementRectangleData.RebarNrVertical < 0 Then
                        MessageBox.Show("Rebar count cannot be negative!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementRectangle).Clone
                        FigureBeingModified.MaterialindexProperty = FigureBeingModified_Initial.MaterialindexProperty
                        Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                        Exit Sub
                    End If

                    ' The grow factors only matter when the layout is not kept constant during
                    ' design. For example, KeepConstantDuringDesign True with GrowFactor 0 passes,
                    ' while False with cornerGrowFactor 0 is rejected.
                    If Not InputFormReinforcementRectangleData.KeepConstantDuringDesign AndAlso (InputFormReinforcementRectangleData.GrowFactor <= 0.0# Or InputFormReinforcementRectangleData.cornerGrowFactor <= 0.0#) Then
                        MessageBox.Show("Grow factor should be positive!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementRectangle).Clone
                        FigureBeingModified.MaterialindexProperty = FigureBeingModified_Initial.MaterialindexProperty
                        Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                        Exit Sub
                    End If

                    ' Zero bars in both directions is accepted only when rebars are placed at the
                    ' corners. For example, 0 and 0 with PlaceRebarsAtCorners False is rejected,
                    ' while the same counts with it True pass this check.
                    If InputFormReinforcementRectangleData.PlaceRebarsAtCorners = False AndAlso InputFormReinforcementRectangleData.RebarNrVertical = 0 AndAlso InputFormReinforcementRectangleData.RebarNrHorizontal = 0 Then
                        MessageBox.Show("Rebar count should not be zero!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementRectangle).Clone
                        FigureBeingModified.MaterialindexProperty = FigureBeingModified_Initial.MaterialindexProperty
                        Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                        Exit Sub
                    End If

                    ' Both rebars are looked up by Name in the shared ReinforcementRebars list
                    ' instead of taking the combo box items directly. This way the figure always
                    ' refers to shared instances, even though ComboBox3 holds clones.
                    rect.Rebar = Section.ParametersData.ReinforcementRebars(
                        Section.ParametersData.ReinforcementRebars.FindIndexByProperty( _
                        TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), _
                        CType(InputFormReinforcementRectangleForm.ComboBox2.SelectedItem, ReinforcementRebar).Name))
                    rect.cornerRebar = Section.ParametersData.ReinforcementRebars(
                        Section.ParametersData.ReinforcementRebars.FindIndexByProperty( _
                        TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), _
                        CType(InputFormReinforcementRectangleForm.ComboBox3.SelectedItem, ReinforcementRebar).Name))
                    ' The drawing settings come from the global Parameters. The unscaled diameter
                    ' converts a pixel size into world units at the current zoom, so it matches
                    ' the view at the moment OK is pressed.
                    rect.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                    rect.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)
                    rect.InsertRebarLineOnTop = InputFormReinforcementRectangleData.InsertRebarLineOnTop
                    rect.OffsetToRebarCenter = InputFormReinforcementRectangleData.OffsetToRebarCenter
                    rect.RebarNrHorizontal = InputFormReinforcementRectangleData.RebarNrHorizontal
                    rect.RebarNrVertical = InputFormReinforcementRectangleData.RebarNrVertical
                    rect.KeepConstantDuringDesign = InputFormReinforcementRectangleData.KeepConstantDuringDesign
                    rect.PlaceRebarsAtCorners = InputFormReinforcementRectangleData.PlaceRebarsAtCorners
                    rect.GrowFactor = InputFormReinforcementRectangleData.GrowFactor
                    rect.cornerGrowFactor = InputFormReinforcementRectangleData.cornerGrowFactor
                    ''Add Material 
                    Dim materialIndex As Integer = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty( _
                    TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), _
                    CType(InputFormReinforcementRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                    ' The material index is looked up by NameUI in GetAllMaterials, while
                    ' ComboBox1 lists only ReinforcementMaterials. The stored index therefore
                    ' refers to the full material list.
                    rect.MaterialindexProperty = materialIndex
                    ' The corners are copied as clones, so resetting Point1 and Point2 to zero
                    ' below does not move the figure.
                    CType(FigureBeingModified, ReinforcementRectangle).Point1 = Point1.Clone
                    CType(FigureBeingModified, ReinforcementRectangle).Point2 = Point2.Clone
                    ' Splitting removes the rectangle from the list and appends its individual
                    ' circles, each given the chosen material. SortFigures then reorders the whole
                    ' list.
                    If InputFormReinforcementRectangleData.SplitToSingleCircles Then
                        Section.GeometricData.Figures.RemoveAt(PolygonIndexProperties)
                        For Each barCircle In rect.Circles
                            barCircle.MaterialindexProperty = materialIndex
                            Section.GeometricData.Figures.Add(barCircle)
                        Next
                    End If
                    ' After the figures change, the list is sorted first, then the snap points and
                    ' intersection points are rebuilt from the sorted list, and only then is
                    ' PossibleModelChange raised.
                    SortFigures(Section.GeometricData.Figures)
                    FillAdditionalSnapPointsAndMidPointsToSnap()
                    IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                    RaiseEvent PossibleModelChange()
                    ' The shared corner points are reset to the origin for the next input.
                    ' ModifyingSpecificFigure is cleared, so the next close of a form is handled
                    ' as an insertion unless the flag is set again.
                    Point1.X = 0.0#
                    Point1.Y = 0.0#
                    Point2.X = 0.0#
                    Point2.Y = 0.0#
                    ModifyingSpecificFigure = False
                    ' The material name is remembered so that Flags_ShowReinforcementRectangleForm
                    ' can preselect it the next time a form opens.
                    lastMaterialused_reinf = _
                    CType(InputFormReinforcementRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI

                    Refresh()
                ' Cancel rolls back to the initial figure without running any checks. It also
                ' leaves the shared points as they are.
                Case Windows.Forms.DialogResult.Cancel
                    FigureBeingModified = CType(FigureBeingModified_Initial, ReinforcementRectangle).Clone
                    FigureBeingModified.MaterialindexProperty = FigureBeingModified_Initial.MaterialindexProperty
                    Section.GeometricData.Figures(PolygonIndexProperties) = FigureBeingModified
                    ModifyingSpecificFigure = False
            End Select
        Else
            ' In insert mode, each failed check sets DialogResult back to None as well as
            ' cancelling the close. The form then stays open and waits for another OK.
            Select Case InputFormReinforcementRectangleForm.DialogResult
                Case Windows.Forms.DialogResult.OK
                    ' Both corners must have been confirmed through the form's small buttons,
                    ' which set Point1Specified and Point2Specified. Typing the coordinates alone
                    ' does not count, as the message explains.
                    If Not (Point1Specified And Point2Specified) Then
                        InputFormReinforcementRectangleForm.DialogResult = Windows.Forms.DialogResult.None
                        MessageBox.Show("2 Points should be specified in order to define the reinforcement rectangle! Please make sure you have clicked on the corresponding small buttons on the right of the coordinates to use the provided values.",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        Exit Sub
                    End If

                    If DistanceBetweenPoints(Point1, Point2) < GeometricParameters.ZeroDist Then
                        InputFormReinforcementRectangleForm.DialogResult = Windows.Forms.DialogResult.None
                        MessageBox.Show("Opposite corners are coincident!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        Exit Sub
                    End If

                    If InputFormReinforcementRectangleData.RebarNrHorizontal < 0 Or InputFormReinforcementRectangleData.RebarNrVertical < 0 Then
                        InputFormReinforcementRectangleForm.DialogResult = Windows.Forms.DialogResult.None
                        MessageBox.Show("Rebar count cannot be negative!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        Exit Sub
                    End If

                    If Not InputFormReinforcementRectangleData.KeepConstantDuringDesign AndAlso (InputFormReinforcementRectangleData.GrowFactor <= 0.0# Or InputFormReinforcementRectangleData.cornerGrowFactor <= 0.0#) Then
                        InputFormReinforcementRectangleForm.DialogResult = Windows.Forms.DialogResult.None
                        MessageBox.Show("Grow factor should be positive!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        Exit Sub
                    End If

                    If InputFormReinforcementRectangleData.PlaceRebarsAtCorners = False AndAlso InputFormReinforcementRectangleData.RebarNrVertical = 0 AndAlso InputFormReinforcementRectangleData.RebarNrHorizontal = 0 Then
                        InputFormReinforcementRectangleForm.DialogResult = Windows.Forms.DialogResult.None
                        MessageBox.Show("Rebar count should not be zero!",
                        "Action needed",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information)
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' rect is the same object as PolygonBeingInserted, so the settings below are
                    ' written onto the preview object before it, or its circles, are added to the
                    ' list.
                    If Flags.InsertReinforcementRectangle And Point1Specified And Point2Specified Then

                        Dim rect As ReinforcementRectangle = PolygonBeingInserted
                        'Add unit to get the scale factors
                        rect.Units = Section.Units.Clone
                        rect.DrawReinforcementScaled = Parameters.ShowReinforcementsWithScale
                        rect.UnscaledReinforcementDiameter = PixelsToWorldHorizontal(Parameters.UnscaledReinforcementDiameterPixels)

                        rect.InsertRebarLineOnTop = InputFormReinforcementRectangleData.InsertRebarLineOnTop
                        rect.OffsetToRebarCenter = InputFormReinforcementRectangleData.OffsetToRebarCenter
                        rect.RebarNrHorizontal = InputFormReinforcementRectangleData.RebarNrHorizontal
                        rect.RebarNrVertical = InputFormReinforcementRectangleData.RebarNrVertical
                        rect.Rebar = Section.ParametersData.ReinforcementRebars(
                            Section.ParametersData.ReinforcementRebars.FindIndexByProperty( _
                            TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), _
                            CType(InputFormReinforcementRectangleForm.ComboBox2.SelectedItem, ReinforcementRebar).Name))
                        rect.cornerRebar = Section.ParametersData.ReinforcementRebars(
                            Section.ParametersData.ReinforcementRebars.FindIndexByProperty( _
                            TypeDescriptor.GetProperties(GetType(ReinforcementRebar))("Name"), _
                            CType(InputFormReinforcementRectangleForm.ComboBox3.SelectedItem, ReinforcementRebar).Name))
                        rect.KeepConstantDuringDesign = InputFormReinforcementRectangleData.KeepConstantDuringDesign
                        rect.PlaceRebarsAtCorners = InputFormReinforcementRectangleData.PlaceRebarsAtCorners
                        rect.GrowFactor = InputFormReinforcementRectangleData.GrowFactor
                        rect.cornerGrowFactor = InputFormReinforcementRectangleData.cornerGrowFactor
                        'Add Material 
                        Dim materialIndex As Integer = Section.ParametersData.Materials.GetAllMaterials.FindIndexByProperty( _
                            TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), _
                            CType(InputFormReinforcementRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI)
                        rect.MaterialindexProperty = materialIndex
                        ' Split mode adds only the circles, each with the chosen material.
                        ' Otherwise a clone of the rectangle is added, so setting
                        ' PolygonBeingInserted to Nothing below does not affect the stored figure.
                        If InputFormReinforcementRectangleData.SplitToSingleCircles Then
                            For Each barCircle In rect.Circles
                                barCircle.MaterialindexProperty = materialIndex
                                Section.GeometricData.Figures.Add(barCircle)
                            Next
                        Else
                            Section.GeometricData.Figures.Add(CType(PolygonBeingInserted, ReinforcementRectangle).Clone)
                        End If

                        ' Intersections are checked over the whole list after the addition. If any
                        ' are found, InvalidPolygonInserted is raised, but the new figures stay in
                        ' the list.
                        Dim isInvalid As Boolean = (IntersectionCheckBetweenPolygons(Section.GeometricData.Figures).Count > 0)

                        PolygonBeingInserted = Nothing
                        SortFigures(Section.GeometricData.Figures)
                        If isInvalid Then
                            RaiseEvent InvalidPolygonInserted()
                        End If
                    End If

                    If Flags.InsertReinforcementRectangle And Not Point2Specified Then
                        e.Cancel = True
                        Exit Sub
                    End If

                    ' On OK the list is re-sorted, and the snap points and the stored
                    ' IntersectionPoints are rebuilt, before the change is announced.
                    SortFigures(Section.GeometricData.Figures)
                    FillAdditionalSnapPointsAndMidPointsToSnap()
                    IntersectionPoints = IntersectionCheckBetweenPolygons(Section.GeometricData.Figures)
                    RaiseEvent PossibleModelChange()

                    lastMaterialused_reinf = _
                        CType(InputFormReinforcementRectangleForm.ComboBox1.SelectedItem, MaterialBaseClass).NameUI
            End Select

            ' These resets run after every close that a failed check did not hold open, including
            ' Cancel. Insert mode ends and both corner confirmations are cleared, so the next
            ' rectangle needs new clicks. reinforcementInserted is raised even when nothing was
            ' added.
            Flags.InsertReinforcementRectangle = False
            Point1Specified = False
            Point2Specified = False

            Refresh()

            RaiseEvent reinforcementInserted()
        End If
    End Sub

    ''' <summary>
    ''' Passes the form's cancelAction event on to the control's own CancelAction.
    ''' </summary>
    Private Sub InputFormReinforcementRectangleForm_cancelAction() Handles InputFormReinforcementRectangleForm.cancelAction
        Me.CancelAction()
    End Sub

#End Region

#Region "eventhandlers"
    ''' <summary>
    ''' Every property change in the data object repaints the control, so the preview follows the
    ''' form's edits right away.
    ''' </summary>
    Private Sub InputFormReinforcementRectangleData_PropertyChanged( _
        ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Handles InputFormReinforcementRectangleData.PropertyChanged
        Refresh()
    End Sub

    ''' <summary>
    ''' A new form is created each time it is shown. Because the handlers in this class use Handles
    ''' on this field, assigning the new instance moves the FormClosing and cancelAction handling
    ''' over to it. The lock state, units and axes convention are passed to the form before it is
    ''' shown.
    ''' </summary>
    Private Sub Flags_ShowReinforcementRectangleForm() Handles Flags.ShowReinforcementRectangleForm
        InputFormReinforcementRectangleForm = New ReinforcementRectangleForm
        'Group the settings for the model
        InputFormReinforcementRectangleForm.Locked = Section.modelIsLocked()

        InputFormReinforcementRectangleForm.units = Section.Units
        InputFormReinforcementRectangleForm.axesConvcention = Section.UserViewOptions.AxesConvention

        ' The bindings are attached after Show, to the instance that was just created.
        InputFormReinforcementRectangleForm.Show(Me)
        AddInputFormReinforcementRectangleFormDataBindings()
        ' The last used material is searched by NameUI in ReinforcementMaterials, the same list
        ' that ComboBox1 shows, so the index matches the combo box rows. A negative result leaves
        ' the combo box's default selection in place.
        Dim indexLastUsedMaterial As Integer = Section.ParametersData.Materials.ReinforcementMaterials.FindIndexByProperty( _
            TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), _
            lastMaterialused_reinf)
        If indexLastUsedMaterial > -1 Then
            InputFormReinforcementRectangleForm.ComboBox1.SelectedIndex = indexLastUsedMaterial
        End If

    End Sub
#End Region
End Class
