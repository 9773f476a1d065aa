' Opens an edit dialog for the figure at PolygonIndexProperties when either of two menu items is
' clicked. The click handler checks the runtime type of that element of
' Section.GeometricData.Figures and picks a form for each handled kind and subtype. It then
' creates a fresh form and copies the figure's geometry and options into the control's shared
' point fields and per-form data objects. Next it adds that form's data bindings, selects the
' figure's material in the form's combo box and shows the form modelessly with the control as
' owner. Every branch that opens a form first sets ModifyingSpecificFigure and keeps a clone of
' the figure as FigureBeingModified_Initial. Figure types not tested here are passed on through
' the ShowSectionForm event instead.
Imports System.Security.Cryptography
Imports DrawControl.Drawing
Imports DrawControl.Drawing.DrawingFigures
Imports DrawControl.IO
Imports GeneralTools
Imports GeneralTools.Strings
Imports GeometricEntities
Imports NumberFormatter
Imports Parameters
Imports Parameters.Units
Imports Section
Imports SectionAnalysis.SectionAnalysis


Partial Public Class Control
    Inherits UserControl

    ''' <summary>
    ''' Handles both ToolStripMenuItem19 and ToolStripMenuItem29, so the two menu entries behave
    ''' identically. PolygonIndexProperties must be a valid index into Figures when the handler
    ''' runs. Each TypeOf test reads the element again rather than caching it, and the first test
    ''' that matches decides the branch.
    ''' </summary>
    Private Sub ToolStripMenuItem19_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem19.Click, ToolStripMenuItem29.Click
        ' PointPolygon covers three sub-kinds, chosen by its Type: free polygon, rectangle and
        ' inscribed polygon. Each sub-kind gets its own form.
        If TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is PointPolygon Then
            ' Set before the figure's Type is inspected and left True after the handler returns,
            ' because the form below is shown modelessly.
            ModifyingSpecificFigure = True
            Dim editedFigure As PointPolygon = CType(Section.GeometricData.Figures(PolygonIndexProperties), PointPolygon)
            ' The clone is taken before any shared field or form is touched, so it holds the
            ' figure's values as they were at the click. FigureBeingModified, set later, refers to
            ' the element read from Figures itself.
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            If editedFigure.Type = PointPolygon.PointPolygonType.Polygon Then
                ' Only this branch and the SegmentFromPolyline branch assign PolygonBeingInserted.
                ' The other kinds pass their geometry through centerPoint, Point1, Point2, Point3
                ' and their data objects instead.
                PolygonBeingInserted = editedFigure
                ' A new form instance is created on every click, replacing whatever
                ' InputFormPointPolygonForm referred to before.
                InputFormPointPolygonForm = New PointPolygonForm
                InputFormPointPolygonForm.Modifying = True
                ' Each branch fills its shared fields and data object and sets Modifying before
                ' calling its Add...DataBindings method. New assignments belong above that call to
                ' keep the same order.
                AddInputFormPointPolygonFormDataBindings()
                ' A MaterialIndexProperty of -1 marks a hole, so the box is checked exactly in
                ' that case. An index of 0 or more leaves it unchecked and selects a material
                ' below. Any other negative value leaves the box unchecked and selects nothing.
                InputFormPointPolygonForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                If editedFigure.MaterialIndexProperty >= 0 Then
                    ' Finds the figure's material in the combo box by comparing display names. i
                    ' counts the items that did not match, so when a match is found i equals its
                    ' position. Example: with items A, B, C and the figure's material named B, i
                    ' goes 0 then 1, and SelectedIndex becomes 1. With duplicate names the first
                    ' one wins. With no match SelectedIndex keeps whatever the form set.
                    Dim i As Integer = 0
                    For Each item As MaterialBaseClass In InputFormPointPolygonForm.ComboBox1.Items
                        ' GetAllMaterials is indexed with MaterialIndexProperty on every
                        ' iteration, so the index must lie within that material list.
                        If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                            InputFormPointPolygonForm.ComboBox1.SelectedIndex = i
                            ' Exit For stops at the first match, so i is not advanced past the
                            ' selected item.
                            Exit For
                        Else
                            i += 1
                        End If
                    Next
                End If
                ' Refers to the same object read from Figures, not to the clone kept in
                ' FigureBeingModified_Initial.
                FigureBeingModified = editedFigure
                ' Lock state, units and axes convention are copied from Section when the form
                ' opens. This handler does not update a form that is already open.
                InputFormPointPolygonForm.Locked = Section.modelIsLocked
                InputFormPointPolygonForm.units = Section.Units
                InputFormPointPolygonForm.axesConvcention = Section.UserViewOptions.AxesConvention
                ' Show is modeless with this control as owner, so the handler returns at once. The
                ' fields set above stay as the shared state while the form is open.
                InputFormPointPolygonForm.Show(Me)
            ElseIf editedFigure.Type = PointPolygon.PointPolygonType.Rectangle Then
                ' Rectangles stored by two corner points open RectangleForm, fed with FirstPoint
                ' and SecondPoint through Point1 and Point2. All other rectangles open
                ' Rectangle2Form, fed with center, length and width.
                If editedFigure.RectangleSpecifiedUsing2Point Then
                    InputFormRectangleForm = New RectangleForm
                    InputFormRectangleForm.Modifying = True
                    Point1 = editedFigure.FirstPoint
                    Point2 = editedFigure.SecondPoint
                    AddInputFormRectangleFormDataBindings()
                    InputFormRectangleForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                    If editedFigure.MaterialIndexProperty >= 0 Then
                        Dim i As Integer = 0
                        ' Same name-matching search as in the polygon branch, run against this
                        ' form's own combo box items.
                        For Each item As MaterialBaseClass In InputFormRectangleForm.ComboBox1.Items
                            If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                                InputFormRectangleForm.ComboBox1.SelectedIndex = i
                                Exit For
                            Else
                                i += 1
                            End If
                        Next
                    End If
                    FigureBeingModified = editedFigure
                    InputFormRectangleForm.Locked = Section.modelIsLocked
                    InputFormRectangleForm.units = Section.Units
                    InputFormRectangleForm.axesConvcention = Section.UserViewOptions.AxesConvention
                    InputFormRectangleForm.Show(Me)
                Else
                    ' The two-point and center-size rectangle forms are separate classes, each
                    ' with its own field and binding method.
                    InputFormRectangle2Form = New Rectangle2Form
                    InputFormRectangle2Form.Modifying = True

                    ' The center is copied coordinate by coordinate into centerPoint. The
                    ' inscribed and two-point circle branches assign the whole point instead.
                    centerPoint.x = editedFigure.CenterPoint.x
                    centerPoint.y = editedFigure.CenterPoint.y
                    ' Length and width are written into the data object before the bindings are
                    ' added, so both reflect the figure's current size.
                    InputFormRectangle2Data.length = editedFigure.length
                    InputFormRectangle2Data.width = editedFigure.width


                    AddInputFormRectangle2FormDataBindings()
                    InputFormRectangle2Form.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                    If editedFigure.MaterialIndexProperty >= 0 Then
                        Dim i As Integer = 0
                        ' Same name-matching search, here against the Rectangle2Form combo box.
                        For Each item As MaterialBaseClass In InputFormRectangle2Form.ComboBox1.Items
                            If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                                InputFormRectangle2Form.ComboBox1.SelectedIndex = i
                                Exit For
                            Else
                                i += 1
                            End If
                        Next
                    End If
                    FigureBeingModified = editedFigure
                    InputFormRectangle2Form.Locked = Section.modelIsLocked
                    InputFormRectangle2Form.units = Section.Units
                    InputFormRectangle2Form.axesConvcention = Section.UserViewOptions.AxesConvention
                    InputFormRectangle2Form.Show(Me)
                End If

            ElseIf editedFigure.Type = PointPolygon.PointPolygonType.Inscribed Then
                ' An inscribed polygon is described by its center, one further point and its
                ' number of sides. These are copied into centerPoint, Point1 and sidesNr.
                InputFormInscribedPolygonForm = New InscribedPolygonForm
                InputFormInscribedPolygonForm.Modifying = True
                centerPoint = editedFigure.CenterPoint
                Point1 = editedFigure.OtherPoint
                ' NumberOfSides is copied as stored, with no range check here.
                InputFormInscribedPolygonData.sidesNr = editedFigure.NumberOfSides
                AddInputFormInscribedPolygonFormDataBindings()
                InputFormInscribedPolygonForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                If editedFigure.MaterialIndexProperty >= 0 Then
                    Dim i As Integer = 0
                    ' Same name-matching search, here against the inscribed polygon form's combo
                    ' box.
                    For Each item As MaterialBaseClass In InputFormInscribedPolygonForm.ComboBox1.Items
                        If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                            InputFormInscribedPolygonForm.ComboBox1.SelectedIndex = i
                            Exit For
                        Else
                            i += 1
                        End If
                    Next
                End If
                FigureBeingModified = editedFigure
                InputFormInscribedPolygonForm.Locked = Section.modelIsLocked
                InputFormInscribedPolygonForm.units = Section.Units
                InputFormInscribedPolygonForm.axesConvcention = Section.UserViewOptions.AxesConvention
                InputFormInscribedPolygonForm.Show(Me)
            End If

        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is Circle Then
            ModifyingSpecificFigure = True
            Dim editedFigure As Circle = CType(Section.GeometricData.Figures(PolygonIndexProperties), Circle)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            ' IsReinforcement is tested before specifiedUsing2Points, so a reinforcement bar
            ' always opens the bar form, however it was specified.
            If editedFigure.IsReinforcement Then
                InputFormSingleReinforcementBarForm = New SingleReinforcementBarForm()
                InputFormSingleReinforcementBarForm.Modifying = True
                centerPoint.x = editedFigure.Center.x
                centerPoint.y = editedFigure.Center.y
                ' Both offsets are reset to 0 on every opening, because the data object is a field
                ' that keeps values from any earlier use.
                InputFormSingleReinforcementBarData.CenterPointOffsetDx = 0
                InputFormSingleReinforcementBarData.CenterPointOffsetDy = 0
                ' Rebar, the keep-constant option and the grow factor are copied as stored, so the
                ' form starts from the bar's current design settings.
                InputFormSingleReinforcementBarData.Rebar = editedFigure.Rebar
                InputFormSingleReinforcementBarData.KeepConstantDuringDesign = editedFigure.KeepConstantDuringDesign
                InputFormSingleReinforcementBarData.GrowFactor = editedFigure.GrowFactor
                AddInputFormSingleReinforcementBarFormDataBindings()
                ' The bar form gets no hole checkbox; only the material combo box is set here. A
                ' negative MaterialIndexProperty leaves it unselected.
                If editedFigure.MaterialIndexProperty >= 0 Then
                    Dim i As Integer = 0
                    For Each item As MaterialBaseClass In InputFormSingleReinforcementBarForm.ComboBox1.Items
                        If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                            InputFormSingleReinforcementBarForm.ComboBox1.SelectedIndex = i
                            Exit For
                        Else
                            i += 1
                        End If
                    Next
                End If
                FigureBeingModified = editedFigure
                InputFormSingleReinforcementBarForm.Locked = Section.modelIsLocked
                InputFormSingleReinforcementBarForm.units = Section.Units
                InputFormSingleReinforcementBarForm.axesConvcention = Section.UserViewOptions.AxesConvention
                InputFormSingleReinforcementBarForm.Show(Me)
            Else
                ' Two-point circles are described by their center and OtherPoint, copied into
                ' centerPoint and Point1. The alternative form works from center and diameter.
                If editedFigure.specifiedUsing2Points Then
                    InputFormCircleForm = New CircleForm()
                    InputFormCircleForm.Modifying = True
                    centerPoint = editedFigure.Center
                    Point1 = editedFigure.OtherPoint
                    AddInputFormCircleFormDataBindings()
                    InputFormCircleForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                    If editedFigure.MaterialIndexProperty >= 0 Then
                        Dim i As Integer = 0
                        ' Same name-matching search, here against CircleForm's combo box.
                        For Each item As MaterialBaseClass In InputFormCircleForm.ComboBox1.Items
                            If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                                InputFormCircleForm.ComboBox1.SelectedIndex = i
                                Exit For
                            Else
                                i += 1
                            End If
                        Next
                    End If
                    FigureBeingModified = editedFigure
                    InputFormCircleForm.Locked = Section.modelIsLocked
                    InputFormCircleForm.units = Section.Units
                    InputFormCircleForm.axesConvcention = Section.UserViewOptions.AxesConvention
                    InputFormCircleForm.Show(Me)
                Else
                    InputFormCircle2Form = New Circle2Form()
                    InputFormCircle2Form.Modifying = True
                    ' As in the bar branch, the center goes in coordinate by coordinate and the
                    ' offsets are cleared. This keeps earlier values in InputFormCircle2Data from
                    ' carrying over.
                    centerPoint.x = editedFigure.Center.x
                    centerPoint.y = editedFigure.Center.y
                    InputFormCircle2Data.CenterPointOffsetDx = 0
                    InputFormCircle2Data.CenterPointOffsetDy = 0
                    ' Diameter comes straight from the figure; no second point is passed for this
                    ' form.
                    InputFormCircle2Data.Diameter = editedFigure.Diameter
                    AddInputFormCircle2FormDataBindings()
                    InputFormCircle2Form.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                    If editedFigure.MaterialIndexProperty >= 0 Then
                        Dim i As Integer = 0
                        ' Same name-matching search, here against Circle2Form's combo box.
                        For Each item As MaterialBaseClass In InputFormCircle2Form.ComboBox1.Items
                            If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                                InputFormCircle2Form.ComboBox1.SelectedIndex = i
                                Exit For
                            Else
                                i += 1
                            End If
                        Next
                    End If
                    FigureBeingModified = editedFigure
                    InputFormCircle2Form.Locked = Section.modelIsLocked
                    InputFormCircle2Form.units = Section.Units
                    InputFormCircle2Form.axesConvcention = Section.UserViewOptions.AxesConvention
                    InputFormCircle2Form.Show(Me)
                End If
            End If

        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is ArcPolygon Then
            ' Arc polygons always share ArcForm, whatever their type. Only the segment flag and
            ' the direction are reduced to booleans in InputFormArcData.
            ModifyingSpecificFigure = True
            Dim editedFigure As ArcPolygon = CType(Section.GeometricData.Figures(PolygonIndexProperties), ArcPolygon)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            InputFormArcForm = New ArcForm
            InputFormArcForm.Modifying = True
            ' Center and both end points are copied into the shared fields the other branches also
            ' use.
            centerPoint = editedFigure.PointCenter
            Point1 = editedFigure.Point1
            Point2 = editedFigure.Point2
            ' Any Type other than Segment leaves ArcTypeIsCircleSegment False. Both values are
            ' written explicitly, so a value from an earlier opening cannot remain.
            If editedFigure.Type = ArcPolygon.ArcPolygonType.Segment Then
                InputFormArcData.ArcTypeIsCircleSegment = True
            Else
                InputFormArcData.ArcTypeIsCircleSegment = False
            End If
            ' The direction enum becomes a boolean: CounterClockWise gives True, and every other
            ' direction value gives False.
            InputFormArcData.CounterClockWise = (editedFigure.Direction = ArcPolygon.ArcDirection.CounterClockWise)
            ' Point1Fixed and Point2Fixed are copied into the data object unchanged.
            InputFormArcData.FirstPointFixed = editedFigure.Point1Fixed
            InputFormArcData.SecondPointFixed = editedFigure.Point2Fixed
            AddInputFormArcFormDataBindings()
            InputFormArcForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
            If editedFigure.MaterialIndexProperty >= 0 Then
                Dim i As Integer = 0
                ' Same name-matching search, here against ArcForm's combo box.
                For Each item As MaterialBaseClass In InputFormArcForm.ComboBox1.Items
                    If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                        InputFormArcForm.ComboBox1.SelectedIndex = i
                        Exit For
                    Else
                        i += 1
                    End If
                Next
            End If
            FigureBeingModified = editedFigure
            InputFormArcForm.Locked = Section.modelIsLocked
            InputFormArcForm.units = Section.Units
            InputFormArcForm.axesConvcention = Section.UserViewOptions.AxesConvention
            InputFormArcForm.Show(Me)

        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is DoubleArcPolygon Then
            ModifyingSpecificFigure = True
            Dim editedFigure As DoubleArcPolygon = CType(Section.GeometricData.Figures(PolygonIndexProperties), DoubleArcPolygon)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            ' A double arc whose points A and B are equal under Equals is edited in DonoughtForm,
            ' using the center and points A and C. Otherwise DoubleArcForm receives all three
            ' points. Example: A = (0, 5) and B = (0, 5) opens DonoughtForm.
            If (editedFigure.DoubleArcPointA.Equals(editedFigure.DoubleArcPointB)) Then
                InputFormDonoughtForm = New DonoughtForm
                InputFormDonoughtForm.Modifying = True
                centerPoint = editedFigure.DoubleArcCenter
                Point1 = editedFigure.DoubleArcPointA
                ' Point B is not passed in this branch because it equals A.
                Point2 = editedFigure.DoubleArcPointC
                AddInputFormDonoughtFormDataBindings()
                InputFormDonoughtForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                If editedFigure.MaterialIndexProperty >= 0 Then
                    Dim i As Integer = 0
                    ' Same name-matching search, here against DonoughtForm's combo box.
                    For Each item As MaterialBaseClass In InputFormDonoughtForm.ComboBox1.Items
                        If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                            InputFormDonoughtForm.ComboBox1.SelectedIndex = i
                            Exit For
                        Else
                            i += 1
                        End If
                    Next
                End If
                FigureBeingModified = editedFigure
                InputFormDonoughtForm.Locked = Section.modelIsLocked
                InputFormDonoughtForm.units = Section.Units
                InputFormDonoughtForm.axesConvcention = Section.UserViewOptions.AxesConvention
                InputFormDonoughtForm.Show(Me)
            Else
                InputFormDoubleArcForm = New DoubleArcForm
                InputFormDoubleArcForm.Modifying = True
                ' All three arc points go into Point1, Point2 and Point3; Point3 is used only in
                ' this branch.
                centerPoint = editedFigure.DoubleArcCenter
                Point1 = editedFigure.DoubleArcPointA
                Point2 = editedFigure.DoubleArcPointB
                Point3 = editedFigure.DoubleArcPointC
                ' Direction becomes a boolean as in the arc branch: only CounterClockWise maps to
                ' True.
                InputFormDoubleArcData.CounterClockWise = (editedFigure.Direction = DoubleArcPolygon.ArcDirection.CounterClockWise)
                InputFormDoubleArcData.FirstPointFixed = editedFigure.Point1Fixed
                InputFormDoubleArcData.SecondPointFixed = editedFigure.Point2Fixed
                AddInputFormDoubleArcFormDataBindings()
                InputFormDoubleArcForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
                If editedFigure.MaterialIndexProperty >= 0 Then
                    Dim i As Integer = 0
                    ' Same name-matching search, here against DoubleArcForm's combo box.
                    For Each item As MaterialBaseClass In InputFormDoubleArcForm.ComboBox1.Items
                        If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                            InputFormDoubleArcForm.ComboBox1.SelectedIndex = i
                            Exit For
                        Else
                            i += 1
                        End If
                    Next
                End If
                FigureBeingModified = editedFigure
                InputFormDoubleArcForm.Locked = Section.modelIsLocked
                InputFormDoubleArcForm.units = Section.Units
                InputFormDoubleArcForm.axesConvcention = Section.UserViewOptions.AxesConvention
                InputFormDoubleArcForm.Show(Me)
            End If

        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is InvertedArcPolygon Then
            ' Inverted arcs pass only their center, point A and direction to the form.
            ModifyingSpecificFigure = True
            Dim editedFigure As InvertedArcPolygon = CType(Section.GeometricData.Figures(PolygonIndexProperties), InvertedArcPolygon)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            InputFormInvertedArcForm = New InvertedArcForm
            InputFormInvertedArcForm.Modifying = True
            centerPoint = editedFigure.InvertedArcCenter
            Point1 = editedFigure.InvertedArcPointA
            ' Only the CounterClockWise enum value yields True; any other value yields False.
            InputFormInvertedArcData.CounterClockWise = (editedFigure.Direction = InvertedArcPolygon.InvertedArcDirection.CounterClockWise)
            AddInputFormInvertedArcFormDataBindings()
            InputFormInvertedArcForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
            If editedFigure.MaterialIndexProperty >= 0 Then
                Dim i As Integer = 0
                ' Same name-matching search, here against InvertedArcForm's combo box.
                For Each item As MaterialBaseClass In InputFormInvertedArcForm.ComboBox1.Items
                    If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                        InputFormInvertedArcForm.ComboBox1.SelectedIndex = i
                        Exit For
                    Else
                        i += 1
                    End If
                Next
            End If
            FigureBeingModified = editedFigure
            InputFormInvertedArcForm.Locked = Section.modelIsLocked
            InputFormInvertedArcForm.units = Section.Units
            InputFormInvertedArcForm.axesConvcention = Section.UserViewOptions.AxesConvention
            InputFormInvertedArcForm.Show(Me)

        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is SegmentFromPolyline Then
            ModifyingSpecificFigure = True
            Dim editedFigure As SegmentFromPolyline = CType(Section.GeometricData.Figures(PolygonIndexProperties), SegmentFromPolyline)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            ' As with the free polygon, the edited figure is also placed in PolygonBeingInserted.
            PolygonBeingInserted = editedFigure
            InputFormSegmentFromPolylineForm = New SegmentFromPolylineForm
            InputFormSegmentFromPolylineForm.Modifying = True
            ' Thickness is copied as stored; no range check is done here.
            InputFormSegmentFromPolylineData.Thickness = editedFigure.Thickness
            ' For each of the three known directions, exactly one of Up, Center and Down is set
            ' True and the other two False. For any other Direction value, the three flags keep
            ' what they held before, because the data object is not recreated.
            If editedFigure.Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Up Then
                InputFormSegmentFromPolylineData.Center = False
                InputFormSegmentFromPolylineData.Down = False
                InputFormSegmentFromPolylineData.Up = True
            ElseIf editedFigure.Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Center Then
                InputFormSegmentFromPolylineData.Up = False
                InputFormSegmentFromPolylineData.Down = False
                InputFormSegmentFromPolylineData.Center = True
            ElseIf editedFigure.Direction = SegmentFromPolyline.SegmentFromPolylineDirection.Down Then
                InputFormSegmentFromPolylineData.Up = False
                InputFormSegmentFromPolylineData.Center = False
                InputFormSegmentFromPolylineData.Down = True
            End If

            ' Bindings are added only after the direction flags are settled, following the same
            ' fill-then-bind order as the other branches.
            AddInputFormSegmentFromPolylineFormDataBindings()
            InputFormSegmentFromPolylineForm.CheckBoxHole.Checked = editedFigure.MaterialIndexProperty = -1
            If editedFigure.MaterialIndexProperty >= 0 Then
                Dim i As Integer = 0
                ' Same name-matching search, here against SegmentFromPolylineForm's combo box.
                For Each item As MaterialBaseClass In InputFormSegmentFromPolylineForm.ComboBox1.Items
                    If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                        InputFormSegmentFromPolylineForm.ComboBox1.SelectedIndex = i
                        Exit For
                    Else
                        i += 1
                    End If
                Next
            End If
            FigureBeingModified = editedFigure
            InputFormSegmentFromPolylineForm.Locked = Section.modelIsLocked
            InputFormSegmentFromPolylineForm.units = Section.Units
            InputFormSegmentFromPolylineForm.axesConvcention = Section.UserViewOptions.AxesConvention
            InputFormSegmentFromPolylineForm.Show(Me)
        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is ReinforcementLine Then
            ' Reinforcement lines carry their end points, rebar layout (count or spacing, end
            ' distances, offset, top placement) and design options into
            ' InputFormReinforcementLineData.
            ModifyingSpecificFigure = True
            Dim editedFigure As ReinforcementLine = CType(Section.GeometricData.Figures(PolygonIndexProperties), ReinforcementLine)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            InputFormReinforcementLineForm = New ReinforcementLineForm
            InputFormReinforcementLineForm.Modifying = True
            Point1 = editedFigure.Point1
            Point2 = editedFigure.Point2
            InputFormReinforcementLineData.InsertRebarLineOnTop = editedFigure.InsertRebarLineOnTop
            InputFormReinforcementLineData.OffsetToRebarCenter = editedFigure.OffsetToRebarCenter
            InputFormReinforcementLineData.RebarDistance = editedFigure.RebarDistance
            InputFormReinforcementLineData.RebarNr = editedFigure.RebarNr
            ' RebarNrIsGiven is copied along with both RebarNr and RebarDistance. The form
            ' therefore gets both values and the flag saying which one the figure uses.
            InputFormReinforcementLineData.RebarNrIsGiven = editedFigure.RebarNrIsGiven
            InputFormReinforcementLineData.s1Distance = editedFigure.s1Distance
            InputFormReinforcementLineData.s2Distance = editedFigure.s2Distance
            ' SplitToSingleCircles is forced False whenever an existing line is edited, whatever
            ' it held before. The circle and rectangle reinforcement branches do the same.
            InputFormReinforcementLineData.SplitToSingleCircles = False
            InputFormReinforcementLineData.Rebar = editedFigure.Rebar
            InputFormReinforcementLineData.KeepConstantDuringDesign = editedFigure.KeepConstantDuringDesign
            InputFormReinforcementLineData.GrowFactor = editedFigure.GrowFactor
            AddInputFormReinforcementLineFormDataBindings()
            ' Like the single bar, reinforcement lines get no hole checkbox; only the material is
            ' selected.
            If editedFigure.MaterialIndexProperty >= 0 Then
                Dim i As Integer = 0
                ' Same name-matching search, here against ReinforcementLineForm's combo box.
                For Each item As MaterialBaseClass In InputFormReinforcementLineForm.ComboBox1.Items
                    If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                        InputFormReinforcementLineForm.ComboBox1.SelectedIndex = i
                        Exit For
                    Else
                        i += 1
                    End If
                Next
            End If
            FigureBeingModified = editedFigure
            InputFormReinforcementLineForm.Locked = Section.modelIsLocked
            InputFormReinforcementLineForm.units = Section.Units
            InputFormReinforcementLineForm.axesConvcention = Section.UserViewOptions.AxesConvention
            InputFormReinforcementLineForm.Show(Me)
        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is ReinforcementCircle Then
            ' Reinforcement circles put their center and other point into Point1 and Point2, not
            ' into centerPoint as the plain circle branches do.
            ModifyingSpecificFigure = True
            Dim editedFigure As ReinforcementCircle = CType(Section.GeometricData.Figures(PolygonIndexProperties), ReinforcementCircle)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            InputFormReinforcementCircleForm = New ReinforcementCircleForm
            InputFormReinforcementCircleForm.Modifying = True
            Point1 = editedFigure.PointCenter
            Point2 = editedFigure.PointOther
            InputFormReinforcementCircleData.InsertRebarLineOnTop = editedFigure.InsertRebarLineOnTop
            InputFormReinforcementCircleData.OffsetToRebarCenter = editedFigure.OffsetToRebarCenter
            ' Only RebarNr is copied here. Unlike the line branch, no spacing or end distances are
            ' passed.
            InputFormReinforcementCircleData.RebarNr = editedFigure.RebarNr
            InputFormReinforcementCircleData.SplitToSingleCircles = False
            InputFormReinforcementCircleData.Rebar = editedFigure.Rebar
            InputFormReinforcementCircleData.KeepConstantDuringDesign = editedFigure.KeepConstantDuringDesign
            InputFormReinforcementCircleData.GrowFactor = editedFigure.GrowFactor
            AddInputFormReinforcementCircleFormDataBindings()
            If editedFigure.MaterialIndexProperty >= 0 Then
                Dim i As Integer = 0
                ' Same name-matching search, here against ReinforcementCircleForm's combo box.
                For Each item As MaterialBaseClass In InputFormReinforcementCircleForm.ComboBox1.Items
                    If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                        InputFormReinforcementCircleForm.ComboBox1.SelectedIndex = i
                        Exit For
                    Else
                        i += 1
                    End If
                Next
            End If
            FigureBeingModified = editedFigure
            InputFormReinforcementCircleForm.Locked = Section.modelIsLocked
            InputFormReinforcementCircleForm.units = Section.Units
            InputFormReinforcementCircleForm.axesConvcention = Section.UserViewOptions.AxesConvention
            InputFormReinforcementCircleForm.Show(Me)
        ElseIf TypeOf Section.GeometricData.Figures(PolygonIndexProperties) Is ReinforcementRectangle Then
            ' Reinforcement rectangles are defined by two points, copied into Point1 and Point2.
            ' Their rebar counts are given separately for the horizontal and vertical sides.
            ModifyingSpecificFigure = True
            Dim editedFigure As ReinforcementRectangle = CType(Section.GeometricData.Figures(PolygonIndexProperties), ReinforcementRectangle)
            FigureBeingModified_Initial = CType(editedFigure.Clone, IFigure)
            InputFormReinforcementRectangleForm = New ReinforcementRectangleForm
            InputFormReinforcementRectangleForm.Modifying = True
            Point1 = editedFigure.Point1
            Point2 = editedFigure.Point2
            InputFormReinforcementRectangleData.InsertRebarLineOnTop = editedFigure.InsertRebarLineOnTop
            InputFormReinforcementRectangleData.OffsetToRebarCenter = editedFigure.OffsetToRebarCenter
            InputFormReinforcementRectangleData.RebarNrHorizontal = editedFigure.RebarNrHorizontal
            InputFormReinforcementRectangleData.RebarNrVertical = editedFigure.RebarNrVertical
            InputFormReinforcementRectangleData.SplitToSingleCircles = False
            InputFormReinforcementRectangleData.Rebar = editedFigure.Rebar
            ' The corner rebar and its grow factor are copied separately from the side rebar.
            ' PlaceRebarsAtCorners is copied as well, so all corner settings stay as stored.
            InputFormReinforcementRectangleData.cornerRebar = editedFigure.cornerRebar
            InputFormReinforcementRectangleData.KeepConstantDuringDesign = editedFigure.KeepConstantDuringDesign
            InputFormReinforcementRectangleData.PlaceRebarsAtCorners = editedFigure.PlaceRebarsAtCorners
            InputFormReinforcementRectangleData.GrowFactor = editedFigure.GrowFactor
            InputFormReinforcementRectangleData.cornerGrowFactor = editedFigure.cornerGrowFactor
            AddInputFormReinforcementRectangleFormDataBindings()
            If editedFigure.MaterialIndexProperty >= 0 Then
                Dim i As Integer = 0
                ' Same name-matching search, here against ReinforcementRectangleForm's combo box.
                For Each item As MaterialBaseClass In InputFormReinforcementRectangleForm.ComboBox1.Items
                    If item.NameUI = Section.ParametersData.Materials.GetAllMaterials(editedFigure.MaterialIndexProperty).NameUI Then
                        InputFormReinforcementRectangleForm.ComboBox1.SelectedIndex = i
                        Exit For
                    Else
                        i += 1
                    End If
                Next
            End If
            ' As in every branch, the live figure is recorded only after the form is fully
            ' configured and just before it is shown.
            FigureBeingModified = editedFigure
            InputFormReinforcementRectangleForm.Locked = Section.modelIsLocked
            InputFormReinforcementRectangleForm.units = Section.Units
            InputFormReinforcementRectangleForm.axesConvcention = Section.UserViewOptions.AxesConvention
            InputFormReinforcementRectangleForm.Show(Me)
        Else
            ' Any figure whose type matches none of the tests above is reported through
            ' ShowSectionForm with the same index. This path sets no flag, clone or form.
            RaiseEvent ShowSectionForm(Me.PolygonIndexProperties)
        End If
    End Sub

End Class
