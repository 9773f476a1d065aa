' Ties the drawing control to one Section, to the parameter and mode-flag objects that drive
' drawing, and to the modal input forms used to enter shapes and reinforcement as typed values.
' Assigning a section rebuilds the snap points and converts entities from the old section's units
' to the new ones. It then resyncs the view and gives each reinforcement figure a Clone of the new
' units. The point-specified flags mark which picked points are valid: each change refreshes the
' input-form buttons, and clearing a flag zeroes its point. ActionStarted reports whether any
' interactive drawing, editing or view mode is active.
Imports System.ComponentModel
Imports Geometry
Imports GeometricEntities
Imports Section
Imports Section.Section

Partial Public Class Control
    Inherits UserControl

    ''' <summary>
    ''' Declared WithEvents so this control can handle events raised by whichever section is
    ''' currently assigned.
    ''' </summary>
    Private WithEvents _Section As Section.Section

    ''' <summary>
    ''' Hidden from the property grid, IntelliSense and designer serialization, so the section is
    ''' set only from code at run time. The setter reads the current section's units before
    ''' replacing it, so a section must already be assigned before the first set.
    ''' </summary>
    <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Section As Section.Section
        Get
            Return _Section
        End Get
        Set(ByVal value As Section.Section)

            'Get the units of the section to convert all entities to the same as the section
            Dim oldsectionunits = _Section.Units.Clone

            'Assign section
            Me._Section = value

            'Fill additional snap points
            FillAdditionalSnapPointsAndMidPointsToSnap()

            'Update user units
            _Section_UnitsChanged(oldsectionunits, _Section.Units)

            'Sync with section
            SyncWithSectionUserVO()

            'Give section info to all the figures in this control
            For Each f In _Section.GeometricData.Figures
                ' Each branch calls Clone for each figure instead of sharing one units instance
                ' across figures.
                If TypeOf f Is ReinforcementLine Then
                    CType(f, ReinforcementLine).Units = _Section.Units.Clone
                ElseIf TypeOf f Is ReinforcementCircle Then
                    CType(f, ReinforcementCircle).Units = _Section.Units.Clone
                ElseIf TypeOf f Is ReinforcementRectangle Then
                    CType(f, ReinforcementRectangle).Units = _Section.Units.Clone
                ElseIf TypeOf f Is GeometricEntities.Circle Then
                    Dim circleFigure = DirectCast(f, GeometricEntities.Circle)
                    ' Plain circles take the section units only when flagged as reinforcement;
                    ' other figure types are left unchanged.
                    If circleFigure.IsReinforcement Then circleFigure.Units = _Section.Units.Clone
                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' Hidden from the designer in the same way as Section; WithEvents lets this control handle
    ''' events from the assigned Parameters and Flags.
    ''' </summary>
    <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public WithEvents Parameters As Parameters
    <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public WithEvents Flags As Flags

    Private Property centerPointSpecified As Boolean
        Get
            Return _centerPointSpecified
        End Get
        Set(value As Boolean)
            ' Button visibility is refreshed from the new value first, and then a false value
            ' resets centerPoint to (0, 0).
            _centerPointSpecified = value
            SetButtonVisibility_InputForms()
            If _centerPointSpecified = False Then centerPoint.x = 0 : centerPoint.y = 0
        End Set
    End Property

    Private Property Point1Specified As Boolean
        Get
            Return _Point1Specified
        End Get
        Set(value As Boolean)
            ' Same pattern as centerPointSpecified, applied to Point1; Point2 and Point3 below
            ' follow it too.
            _Point1Specified = value
            SetButtonVisibility_InputForms()
            If Not _Point1Specified Then Point1.x = 0 : Point1.y = 0
        End Set
    End Property

    Private Property Point2Specified As Boolean
        Get
            Return _Point2Specified
        End Get
        Set(value As Boolean)
            _Point2Specified = value
            SetButtonVisibility_InputForms()
            If _Point2Specified = False Then Point2.x = 0 : Point2.y = 0
        End Set
    End Property

    Private Property Point3Specified As Boolean
        Get
            Return _Point3Specified
        End Get
        Set(value As Boolean)
            _Point3Specified = value
            SetButtonVisibility_InputForms()
            If _Point3Specified = False Then Point3.x = 0 : Point3.y = 0
        End Set
    End Property

    Public ReadOnly Property ActionStarted As Boolean
        Get
            With Flags
                ' Or is not short-circuited, so all 26 flags are read; setting any one of them,
                ' for example only PanView, gives True. A flag outside this list does not affect
                ' the result.
                Return (.InsertArc _
              Or .InsertDonought _
              Or .InsertDoubleArc _
              Or .InsertCircle _
              Or .InsertInvertedArc _
              Or .InsertPolygon _
              Or .InsertRectangle _
              Or .InsertRectangle2 _
              Or .InsertInscribedPolygon _
              Or .InsertSegmentFromPolyline _
              Or .MoveSelectedPols _
              Or .CopySelectedPols _
              Or .RotateSelectedPols _
              Or .MirrorSelectedPols _
              Or .InsertCircle2 _
              Or .InsertSingleReinforcementBar _
              Or .InsertReinforcementLine _
              Or .InsertReinforcementCircle _
              Or .InsertReinforcementRectangle _
              Or .ModifyDimLine _
              Or .PanView _
              Or .ZoomWindow _
              Or .InsertCustomDimensionLine_Linear _
              Or .InsertCustomDimensionLine_Radial _
              Or .DrawBoxedSelection _
              Or .InsertLabel)
            End With
        End Get
    End Property

    ''' <summary>
    ''' The point-polygon, rectangle and circle forms have no companion data field; the other forms
    ''' are paired with a WithEvents data object whose events this control can handle.
    ''' </summary>
    Private WithEvents InputFormPointPolygonForm As PointPolygonForm

    Private WithEvents InputFormSegmentFromPolylineForm As SegmentFromPolylineForm
    Private WithEvents InputFormSegmentFromPolylineData As SegmentFromPolylineFormData

    Private WithEvents InputFormRectangleForm As RectangleForm
    Private WithEvents InputFormRectangle2Form As Rectangle2Form
    Private WithEvents InputFormRectangle2Data As Rectangle2FormData

    Private WithEvents InputFormReinforcementLineForm As ReinforcementLineForm
    Private WithEvents InputFormReinforcementLineData As ReinforcementLineFormData

    Private WithEvents InputFormReinforcementCircleForm As ReinforcementCircleForm
    Private WithEvents InputFormReinforcementCircleData As ReinforcementCircleFormData

    Private WithEvents InputFormReinforcementRectangleForm As ReinforcementRectangleForm
    Private WithEvents InputFormReinforcementRectangleData As ReinforcementRectangleFormData

    Private WithEvents InputFormCircle2Form As Circle2Form
    Private WithEvents InputFormCircle2Data As Circle2FormData

    Private WithEvents InputFormSingleReinforcementBarForm As SingleReinforcementBarForm
    Private WithEvents InputFormSingleReinforcementBarData As SingleReinforcementBarFormData

    ''' <summary>
    ''' Held WithEvents like the forms above, so its events can be handled by this control.
    ''' </summary>
    Private WithEvents InputFormCircleForm As CircleForm

End Class
