' Defines the delegate signatures behind the drawing control's events, a Parameters class that
' holds the switches for drawing, snapping and interaction together with the points to highlight
' and the deformed results to draw, and two form-data classes that notify bound controls of every
' property change. Parameters.Clone builds an independent copy and deep-copies the points and
' results. Assigning DeformedResultsToDraw normalizes the neutral axis angle before raising
' DeformedResultsToShowChanged. Each form-data constructor assigns Units first, which replaces the
' default spacing or diameter with one suited to the length unit.
Imports GeneralTools
Imports Geometry
Imports Results
Imports Parameters

Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Signatures for the events the Control raises; the ones without parameters only signal that
    ''' something happened, and the listeners read the state they need from the control.
    ''' </summary>
    Public Delegate Sub ActionEventHandler()
    Public Delegate Sub ActionCancelledEventHandler()
    Public Delegate Sub ActionResultsInIntersectionEventHandler()
    Public Delegate Sub CurrentPointStressStrainEventHandler(stress As Double, strain As Double)
    Public Delegate Sub HighlightPointIndexClickedEventHandler(index As Integer)
    Public Delegate Sub InvalidPolygonInsertedEventHandler()
    Public Delegate Sub ModifyingFigureStartedorEndedEventHandler()
    Public Delegate Sub MouseCoordinatesEventHandler(x As Double, y As Double)
    Public Delegate Sub MouseMove_NoSnapEventHandler(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Delegate Sub MouseOnDimLineEventHandler()
    Public Delegate Sub MouseOnLabelEventHandler()
    Public Delegate Sub MouseOnNothingEventHandler()
    Public Delegate Sub MouseOnPolygonEventHandler(isreinf As Boolean)
    Public Delegate Sub PossibleModelChangeEventHandler()
    Public Delegate Sub SelectionChangedEventHandler()
    Public Delegate Sub ShowSectionFormEventHandler(sectionIndex As Integer)
    Public Delegate Sub ShowUserInfoEventHandler(info As String)
    Public Delegate Sub VOunitsChangedEventHandler()
    Public Delegate Sub reinforcementInsertedEventHandler()
End Class

' ''' <summary>
' ''' represents what I assume when I draw information 
' ''' </summary>
Public Class Parameters
    ''' <summary>
    ''' Public fields with working defaults; the control reads them while drawing and handling
    ''' input, so changing one takes effect from the next time it is read.
    ''' </summary>
    Public SnapToGrid As Boolean = True
    Public SnapToNodes As Boolean = True
    Public MarkArcCenters As Boolean = True
    Public SnapToMidPoints As Boolean = True
    Public DrawGrid As Boolean = True
    Public DrawCircleOnCurrentPoint As Boolean = True
    Public DrawAxes As Boolean = True
    Public DrawNeutralAxis As Boolean = True
    Public DrawStrainDiagram As Boolean = True
    Public ShowCurrentStrainStress As Boolean = False
    Public ShowStressStrainContour As Boolean = False
    Public DrawRuler As Boolean = True
    Public DrawCrossOnCurrentPoint As Boolean = True
    Public SnapToSpecifiedLines As Boolean = True
    Public DrawLinePerpendicularToSnapedLine As Boolean = True
    Public CanDelete As Boolean = True
    Public showHelpPoints As Boolean = True
    Public showDimensionLines As Boolean = True
    Public showLabels As Boolean = True
    Public zoomOnScroll As Boolean = True
    Public panMiddleButton As Boolean = True
    Public canRightMouseClick As Boolean = True
    Public canSelect As Boolean = True

    Public ShowShortActionContextMenuStrip As Boolean = False

    Public ShowReinforcementsWithScale As Boolean = False
    Public UnscaledReinforcementDiameterPixels As Integer = 10

    Public canModify As Boolean = True
    Public highliteSelected As Boolean = False
    Public DrawInertiaResults As Boolean = False
    Public showReinforcementNumber As Boolean = False
    Public ReinforcementHelpLinesLengthPixels As Integer = 10
    Public UseSpecificColorForAllPolygons As Boolean = False
    ''' <summary>
    ''' Has no initializer, so it holds Color.Empty until assigned; it is paired with
    ''' UseSpecificColorForAllPolygons.
    ''' </summary>
    Public ColorForAllPolygons As System.Drawing.Color
    Public PointsToHighlight As New List(Of Geometry.Point)
    Public CircleDiameterAboutHighlightedPoints As Integer = 6
    ''' <summary>
    ''' Nothing by default, meaning no point is filled; Clone checks for Nothing before copying it.
    ''' </summary>
    Public PointToHighLightFillBrush As Geometry.Point = Nothing
    ''' <summary>
    ''' Created non-null, and Clone calls its Clone without a Nothing check, so it has to stay
    ''' assigned.
    ''' </summary>
    Public PointToWriteCentroid As New Geometry.Point()
    Public Event DeformedResultsToShowChanged()
    ''' <summary>
    ''' Setting a value normalizes its neutral axis in place, on the instance passed in, and then
    ''' raises DeformedResultsToShowChanged. The event is raised even when the value is Nothing.
    ''' </summary>
    Public Property DeformedResultsToDraw As Results.DeformedResults
        Get
            Return _DeformedResultsToDraw
        End Get
        Set(value As Results.DeformedResults)
            _DeformedResultsToDraw = value
            If _DeformedResultsToDraw IsNot Nothing Then
                With _DeformedResultsToDraw.NeutralAxisInfo
                    ' VB Mod keeps the sign of the dividend, so 2π is added first. For example
                    ' theta = -0.5 becomes 5.78, and 5.78 Mod 2π stays 5.78.
                    .theta += Math.PI * 2.0
                    .theta = .theta Mod (2.0 * Math.PI)
                    ' A single addition of 2π does not lift angles below -2π. For example -7
                    ' becomes -0.717, stays -0.717 after Mod, and is then raised to 5.566 here.
                    If .theta < 0.0 Then
                        .theta += Math.PI * 2
                    End If
                    ' An axis that points into the left half-plane is turned by π to describe the
                    ' same line in the opposite direction. For example theta = 2.0 becomes -1.14.
                    ' The resulting angle lies in (-π/2, π/2] or in [3π/2, 2π). Because the
                    ' direction is reversed, z_T and z_C are passed through a half-turn rotation
                    ' of the system and phi changes sign.
                    If .theta > Math.PI / 2 And .theta < 3 * Math.PI / 2 Then
                        .theta -= Math.PI
                        .z_T = New Geometry.Point(0, .z_T).RotateSystem(-Math.PI).y
                        .z_C = New Geometry.Point(0, .z_C).RotateSystem(-Math.PI).y
                        .phi *= -1

                    End If

                End With
            End If
            RaiseEvent DeformedResultsToShowChanged()
        End Set
    End Property

    ''' <summary>
    ''' Public backing field; writing to it directly skips the normalization and the change event.
    ''' </summary>
    Public _DeformedResultsToDraw As Results.DeformedResults

    Public DeletedSourceObjectsAfterMirrorReplicate As Boolean = False

    Public showCameraImage As Boolean = False

    ''' <summary>
    ''' Copies every setting into a new Parameters. Reference members are cloned rather than shared,
    ''' so edits to the copy's highlight points or results do not reach this instance.
    ''' </summary>
    Public Function Clone() As Parameters
        Dim p As New Parameters
        With p
            .SnapToGrid = SnapToGrid
            .SnapToNodes = SnapToNodes
            .MarkArcCenters = MarkArcCenters
            .SnapToMidPoints = SnapToMidPoints
            .DrawGrid = DrawGrid
            .DrawCircleOnCurrentPoint = DrawCircleOnCurrentPoint

            .DrawAxes = DrawAxes
            .DrawNeutralAxis = DrawNeutralAxis
            .DrawStrainDiagram = DrawStrainDiagram
            .ShowCurrentStrainStress = ShowCurrentStrainStress
            .ShowStressStrainContour = ShowStressStrainContour
            .DrawRuler = DrawRuler
            .DrawCrossOnCurrentPoint = DrawCrossOnCurrentPoint

            .SnapToSpecifiedLines = SnapToSpecifiedLines
            .DrawLinePerpendicularToSnapedLine = DrawLinePerpendicularToSnapedLine
            .CanDelete = CanDelete
            .canSelect = canSelect
            .showHelpPoints = showHelpPoints

            .showDimensionLines = showDimensionLines
            .showLabels = showLabels
            .zoomOnScroll = zoomOnScroll
            .panMiddleButton = panMiddleButton
            .canRightMouseClick = canRightMouseClick

            .ShowShortActionContextMenuStrip = ShowShortActionContextMenuStrip

            .ShowReinforcementsWithScale = ShowReinforcementsWithScale
            .UnscaledReinforcementDiameterPixels = UnscaledReinforcementDiameterPixels

            .canModify = canModify
            .highliteSelected = highliteSelected
            .DrawInertiaResults = DrawInertiaResults
            .showReinforcementNumber = showReinforcementNumber
            .ReinforcementHelpLinesLengthPixels = ReinforcementHelpLinesLengthPixels

            .UseSpecificColorForAllPolygons = UseSpecificColorForAllPolygons
            .ColorForAllPolygons = ColorForAllPolygons
            ' A fresh list is filled with cloned points so that both instances can add, remove or
            ' move points independently.
            .PointsToHighlight = New List(Of Point)
            For Each p1 In PointsToHighlight
                .PointsToHighlight.Add(p1.Clone)
            Next
            .CircleDiameterAboutHighlightedPoints = CircleDiameterAboutHighlightedPoints
            If PointToHighLightFillBrush IsNot Nothing Then
                .PointToHighLightFillBrush = PointToHighLightFillBrush.Clone
            End If
            .PointToWriteCentroid = PointToWriteCentroid.Clone
            ' Assigning through the property runs the normalization and the event on the copy as
            ' well. The flip no longer fires for an angle that is already normalized, but a
            ' negative angle such as -1.14 comes back as 5.14, the same direction.
            If DeformedResultsToDraw IsNot Nothing Then
                .DeformedResultsToDraw = DeformedResultsToDraw.Clone
            End If
            .DeletedSourceObjectsAfterMirrorReplicate = DeletedSourceObjectsAfterMirrorReplicate
            .showCameraImage = showCameraImage
        End With
        Return p
    End Function
End Class

''' <summary>
''' Backing data for the form that inserts a line of rebars. Every setter raises PropertyChanged
''' under its property's name so that bound controls refresh.
''' </summary>
Public Class ReinforcementLineFormData
    Implements System.ComponentModel.INotifyPropertyChanged

    Private _s1Distance As Double = 0.0
    'To distance of first rebar
    Property s1Distance As Double
        Get
            Return _s1Distance
        End Get
        Set(value As Double)
            _s1Distance = value
            OnPropertyChanged("s1Distance")
        End Set
    End Property

    Private _s2Distance As Double = 0.0
    'To distance of last rebar
    Property s2Distance As Double
        Get
            Return _s2Distance
        End Get
        Set(value As Double)
            _s2Distance = value
            OnPropertyChanged("s2Distance")
        End Set
    End Property

    Private _Rebar As New ReinforcementRebar()
    Property Rebar As ReinforcementRebar
        Get
            Return _Rebar
        End Get
        Set(value As ReinforcementRebar)
            _Rebar = value
            OnPropertyChanged("Rebar")
        End Set
    End Property

    Private _RebarNr As Integer = 4
    Property RebarNr As Integer
        Get
            Return _RebarNr
        End Get
        Set(value As Integer)
            _RebarNr = value
            OnPropertyChanged("RebarNr")
        End Set
    End Property

    ''' <summary>
    ''' Initial spacing of 0.1. The Units setter, which the constructor calls, overwrites it for
    ''' every length unit it lists.
    ''' </summary>
    Private _RebarDistance As Double = 100 * 0.001
    Property RebarDistance As Double
        Get
            Return _RebarDistance
        End Get
        Set(value As Double)
            _RebarDistance = value
            OnPropertyChanged("RebarDistance")
        End Set
    End Property

    Private _OffsetToRebarCenter As Double = 0
    Property OffsetToRebarCenter As Double
        Get
            Return _OffsetToRebarCenter
        End Get
        Set(value As Double)
            _OffsetToRebarCenter = value
            OnPropertyChanged("OffsetToRebarCenter")
        End Set
    End Property

    Private _RebarNrIsGiven As Boolean = True
    Property RebarNrIsGiven As Boolean
        Get
            Return _RebarNrIsGiven
        End Get
        Set(value As Boolean)
            _RebarNrIsGiven = value
            OnPropertyChanged("RebarNrIsGiven")
        End Set
    End Property
    ''' <summary>
    ''' Inverted view of RebarNrIsGiven for binding to the opposite option, such as a second radio
    ''' button. Both setters raise the notification under the name RebarNrIsGiven.
    ''' </summary>
    Property NotRebarNrIsGiven As Boolean
        Get
            Return Not _RebarNrIsGiven
        End Get
        Set(value As Boolean)
            _RebarNrIsGiven = Not value
            OnPropertyChanged("RebarNrIsGiven")
        End Set
    End Property

    Private _InsertRebarLineOnTop As Boolean = False
    Property InsertRebarLineOnTop As Boolean
        Get
            Return _InsertRebarLineOnTop
        End Get
        Set(value As Boolean)
            _InsertRebarLineOnTop = value
            OnPropertyChanged("InsertRebarLineOnTop")
        End Set
    End Property
    ''' <summary>
    ''' Inverted view of InsertRebarLineOnTop; it shares the backing field and the notification name
    ''' with that property.
    ''' </summary>
    Property NotInsertRebarLineOnTop As Boolean
        Get
            Return Not _InsertRebarLineOnTop
        End Get
        Set(value As Boolean)
            _InsertRebarLineOnTop = Not value
            OnPropertyChanged("InsertRebarLineOnTop")
        End Set
    End Property

    Private _SplitToSingleCircles As Boolean = False
    Property SplitToSingleCircles As Boolean
        Get
            Return _SplitToSingleCircles
        End Get
        Set(value As Boolean)
            _SplitToSingleCircles = value
            OnPropertyChanged("SplitToSingleCircles")
        End Set
    End Property

    Private _KeepConstantDuringDesign As Boolean = False
    Property KeepConstantDuringDesign As Boolean
        Get
            Return _KeepConstantDuringDesign
        End Get
        Set(value As Boolean)
            _KeepConstantDuringDesign = value
            OnPropertyChanged("KeepConstantDuringDesign")
        End Set
    End Property

    Private _GrowFactor As Double = 1.0
    Property GrowFactor As Double
        Get
            Return _GrowFactor
        End Get
        Set(value As Double)
            _GrowFactor = value
            OnPropertyChanged("GrowFactor")
        End Set
    End Property

    Public Property Units As Units
        Get
            Return _units
        End Get
        Set(value As Units)
            _units = value
            ' Sets a default spacing of about 100 mm in the chosen unit: mm 100, cm 10, m 0.1,
            ' inches 8, ft 0.8. A length unit not listed leaves the spacing unchanged. The field
            ' is written directly, so no PropertyChanged is raised for RebarDistance.
            Select Case _units.Length
                Case UnitsEnums.Length.cm
                    _RebarDistance = 10
                Case UnitsEnums.Length.ft
                    _RebarDistance = 0.8
                Case UnitsEnums.Length.inches
                    _RebarDistance = 8
                Case UnitsEnums.Length.m
                    _RebarDistance = 0.1
                Case UnitsEnums.Length.mm
                    _RebarDistance = 100
            End Select
        End Set
    End Property


    ''' <summary>
    ''' The parameter name shadows the _units field, so the argument is stored through the Units
    ''' property, which also applies the unit's default spacing.
    ''' </summary>
    Public Sub New(_units As Units)
        Me.Units = _units
    End Sub

    Private _units As Units
    ''' <summary>
    ''' Called by every setter with its property name; it also raises for the inverted properties
    ''' under their base names.
    ''' </summary>
    Protected Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(name))
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class

''' <summary>
''' Backing data for the circle form, which holds an offset of the centre point and a diameter, with
''' change notification on each property.
''' </summary>
Public Class Circle2FormData
    Implements System.ComponentModel.INotifyPropertyChanged


    Private _CenterPointOffsetDx As Double = 0.0
    Property CenterPointOffsetDx As Double
        Get
            Return _CenterPointOffsetDx
        End Get
        Set(value As Double)
            _CenterPointOffsetDx = value
            OnPropertyChanged("CenterPointOffsetDx")
        End Set
    End Property

    Private _CenterPointOffsetDy As Double = 0.0
    Property CenterPointOffsetDy As Double
        Get
            Return _CenterPointOffsetDy
        End Get
        Set(value As Double)
            _CenterPointOffsetDy = value
            OnPropertyChanged("CenterPointOffsetDy")
        End Set
    End Property

    ''' <summary>
    ''' Initial value of 0.02. The constructor replaces it through Units for every length unit
    ''' listed there; for metres the result is 0.2.
    ''' </summary>
    Private _Diameter As Double = 20 * 0.001
    Property Diameter As Double
        Get
            Return _Diameter
        End Get
        Set(value As Double)
            _Diameter = value
            OnPropertyChanged("Diameter")
        End Set
    End Property


    Public Property Units As Units
        Get
            Return _units
        End Get
        Set(value As Units)
            _units = value
            ' Default diameter per unit: mm 200, cm 20, m 0.2 (all 200 mm), inches 8, ft 0.8. The
            ' field is written directly, so no PropertyChanged is raised, and an unlisted unit
            ' keeps the previous diameter.
            Select Case _units.Length
                Case UnitsEnums.Length.cm
                    _Diameter = 20
                Case UnitsEnums.Length.ft
                    _Diameter = 0.8
                Case UnitsEnums.Length.inches
                    _Diameter = 8
                Case UnitsEnums.Length.m
                    _Diameter = 0.2
                Case UnitsEnums.Length.mm
                    _Diameter = 200
            End Select
        End Set
    End Property

    Private _units As Units
    Protected Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(name))
    End Sub
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' As in ReinforcementLineFormData, the parameter shadows the field, and assigning Units
    ''' applies the unit's default diameter.
    ''' </summary>
    Public Sub New(_units As Units)
        Me.Units = _units
    End Sub
End Class
