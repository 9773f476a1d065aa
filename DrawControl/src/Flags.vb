''' <summary>
''' Keeps the drawing control's interaction modes as independent Boolean flags, one per command such
''' as boxed selection, panning, moving, copying, rotating, mirroring, inserting shapes,
''' reinforcement or labels, and dimension lines. Every property setter stores its value and then
''' raises Action, so one handler can react to any mode change. Setters for commands that need
''' parameters also raise a matching Show...Form event when set to True, and point-picking commands
''' raise ShowUserInfo with a prompt. No setter clears any other flag, so several modes can be True
''' at once unless callers reset them. SingleSelection reports whether none of the command modes is
''' active, and Clear resets only the view and rubber-band flags.
''' </summary>
Public Class Flags
    ''' <summary>
    ''' Resets only ZoomWindow, DrawBoxedSelection, PanView and RubberStarted. Command flags such as
    ''' MoveSelectedPols or InsertPolygon keep their values, so ending a command needs a separate
    ''' assignment of False. The three property assignments each raise Action, so listeners get
    ''' three notifications. The ZoomWindow reset raises none.
    ''' </summary>
    Public Sub Clear()
        ZoomWindow = False
        DrawBoxedSelection = False
        PanView = False
        RubberStarted = False
    End Sub
    ''' <summary>
    ''' Carries a prompt for the user. It is raised only when a point-picking or dimension-line flag
    ''' is set to True, and never when one is set to False.
    ''' </summary>
    Public Event ShowUserInfo(info As String)
    ''' <summary>
    ''' Raised at the end of every property setter, after the backing field is written. It fires
    ''' even when the value is False or unchanged, so handlers can read the flags and see the new
    ''' state.
    ''' </summary>
    Public Event Action()
    ''' <summary>
    ''' Public field rather than a property, so writing it raises neither Action nor any other
    ''' event. Code that tracks modes through Action does not see zoom-window changes.
    ''' </summary>
    Public ZoomWindow As Boolean = False
    Private _DrawBoxedSelection As Boolean = False
    Private _PanView As Boolean = False
    Private _MoveSelectedPols As Boolean = False
    Private _CopySelectedPols As Boolean = False
    Private _RotateSelectedPols As Boolean = False
    Private _MirrorSelectedPols As Boolean = False
    Private _InsertLabel As Boolean = False
    Private _ReplicatePolygons As Boolean = False
    Private _InsertPolygon As Boolean = False
    Private _InsertRectangle As Boolean = False
    Private _InsertRectangle2 As Boolean = False
    Private _InsertDonought As Boolean = False
    Private _InsertInvertedArc As Boolean = False
    Private _InsertSegmentFromPolyline As Boolean = False
    Private _InsertCircle As Boolean = False
    Private _InsertArc As Boolean = False
    Private _InsertDoubleArc As Boolean = False
    Private _InsertInscribedPolygon As Boolean = False
    Private _InsertCircle2 As Boolean = False
    Private _InsertSingleReinforcementBar As Boolean = False
    Private _InsertReinforcementLine As Boolean = False
    Private _InsertReinforcementCircle As Boolean = False
    Private _InsertReinforcementRectangle As Boolean = False
    Private _InsertCustomDimensionLine_Linear As Boolean = False
    Private _InsertCustomDimensionLine_Radial As Boolean = False
    ''' <summary>
    ''' Not part of the SingleSelection condition, so a started rubber band alone leaves
    ''' SingleSelection True.
    ''' </summary>
    Private _RubberStarted As Boolean = False
    Private _ModifyDimLine As Boolean = False
    ''' <summary>
    ''' Returns True only when every flag in the condition is False. Example: with InsertLabel True
    ''' and the rest False, the condition holds and the result is False; once InsertLabel is set
    ''' back to False, the result is True. Several flags appear twice, which does not change the
    ''' result. Or evaluates every operand, which is harmless because the getters only return
    ''' fields. A new mode flag must be added here, or this property will report True while that
    ''' mode runs.
    ''' </summary>
    Public ReadOnly Property SingleSelection As Boolean
        Get
            If ZoomWindow Or DrawBoxedSelection Or PanView Or MoveSelectedPols Or CopySelectedPols Or RotateSelectedPols Or
                    MirrorSelectedPols Or ReplicatePolygons Or InsertArc Or InsertDonought Or InsertDoubleArc Or
                    InsertCircle Or InsertInvertedArc Or InsertPolygon Or InsertRectangle Or InsertRectangle2 Or
                    InsertInscribedPolygon Or InsertSegmentFromPolyline Or MoveSelectedPols Or CopySelectedPols Or
                    RotateSelectedPols Or MirrorSelectedPols Or InsertCircle2 Or InsertSingleReinforcementBar Or
                    InsertReinforcementLine Or InsertReinforcementCircle Or InsertReinforcementRectangle Or
                    ModifyDimLine Or PanView Or ZoomWindow Or InsertCustomDimensionLine_Linear Or
                     InsertCustomDimensionLine_Radial Or InsertLabel Or ModifyDimLine Then
                Return False
            End If
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Raises only Action, with no prompt or form, when the boxed-selection mode changes.
    ''' </summary>
    Public Property DrawBoxedSelection As Boolean
        Set(value As Boolean)
            _DrawBoxedSelection = value
            RaiseEvent Action()
        End Set
        Get
            Return _DrawBoxedSelection
        End Get
    End Property

    ''' <summary>
    ''' Like DrawBoxedSelection, this only stores the value and raises Action. It is one of the
    ''' flags Clear resets.
    ''' </summary>
    Public Property PanView As Boolean
        Set(value As Boolean)
            _PanView = value
            RaiseEvent Action()
        End Set
        Get
            Return _PanView
        End Get
    End Property
    ''' <summary>
    ''' When set to True, the prompt is raised before Action. Because RaiseEvent runs handlers
    ''' synchronously, the user info is shown before Action handlers run. Setting it to False raises
    ''' only Action.
    ''' </summary>
    Public Property MoveSelectedPols As Boolean
        Set(value As Boolean)
            _MoveSelectedPols = value
            If value Then RaiseEvent ShowUserInfo("Moving: Specify base point")
            RaiseEvent Action()
        End Set
        Get
            Return _MoveSelectedPols
        End Get
    End Property
    Public Property CopySelectedPols As Boolean
        Set(value As Boolean)
            _CopySelectedPols = value
            If value Then RaiseEvent ShowUserInfo("Copying: Specify base point")
            RaiseEvent Action()
        End Set
        Get
            Return _CopySelectedPols
        End Get
    End Property
    ''' <summary>
    ''' Same order as MoveSelectedPols: the rotation-center prompt first, then Action.
    ''' </summary>
    Public Property RotateSelectedPols As Boolean
        Set(value As Boolean)
            _RotateSelectedPols = value
            If value Then RaiseEvent ShowUserInfo("Rotating: Specify center of rotation")
            RaiseEvent Action()
        End Set
        Get
            Return _RotateSelectedPols
        End Get
    End Property
    ''' <summary>
    ''' The prompt asks only for the first axis point. Any later steps are left to whoever handles
    ''' the events.
    ''' </summary>
    Public Property MirrorSelectedPols As Boolean
        Set(value As Boolean)
            _MirrorSelectedPols = value
            If value Then RaiseEvent ShowUserInfo("Mirroring: Specify first point of the axis of symmetry")
            RaiseEvent Action()
        End Set
        Get
            Return _MirrorSelectedPols
        End Get
    End Property
    ''' <summary>
    ''' The label command uses a prompt rather than a form, like the move, copy, rotate and mirror
    ''' commands.
    ''' </summary>
    Public Property InsertLabel As Boolean
        Set(value As Boolean)
            _InsertLabel = value
            If value Then RaiseEvent ShowUserInfo("Label: Specify arrow point")
            RaiseEvent Action()
        End Set
        Get
            Return _InsertLabel
        End Get
    End Property
    ''' <summary>
    ''' Each form event is raised only by its matching setter when that flag becomes True. The form
    ''' handler therefore finishes before Action fires for the same assignment.
    ''' </summary>
    Public Event ShowPolygonForm()
    Public Event ShowRectangleForm()
    Public Event ShowRectangle2Form()
    Public Event ShowArcForm()
    Public Event ShowCircleForm()
    Public Event ShowDoubleArcForm()
    Public Event ShowCircle2Form()
    Public Event ShowSingleReinforcementBarForm()
    Public Event ShowInscribedPolygonForm()
    Public Event ShowInvertedArcForm()
    Public Event ShowSegmentFromPolylineForm()
    Public Event ShowDonoughtForm()
    Public Event ShowReinforcementLineForm()
    Public Event ShowReinforcementCircleForm()
    Public Event ShowReinforcementRectangleForm()
    Public Event ShowReplicatePolygonsForm()

    ''' <summary>
    ''' Tests the backing field rather than value, which gives the same result because the field was
    ''' just assigned. The replicate form opens before Action is raised.
    ''' </summary>
    Public Property ReplicatePolygons As Boolean
        Set(value As Boolean)
            _ReplicatePolygons = value
            If _ReplicatePolygons Then RaiseEvent ShowReplicatePolygonsForm()
            RaiseEvent Action()
        End Set
        Get
            Return _ReplicatePolygons
        End Get
    End Property
    ''' <summary>
    ''' This and the following Insert... setters follow one pattern: store the value, raise the
    ''' matching form event only when True, then raise Action. Setting one to False closes no form.
    ''' </summary>
    Public Property InsertPolygon As Boolean
        Set(value As Boolean)
            _InsertPolygon = value
            If _InsertPolygon Then RaiseEvent ShowPolygonForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertPolygon
        End Get
    End Property
    Public Property InsertRectangle As Boolean
        Set(value As Boolean)
            _InsertRectangle = value
            If _InsertRectangle Then RaiseEvent ShowRectangleForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertRectangle
        End Get
    End Property
    Public Property InsertRectangle2 As Boolean
        Set(value As Boolean)
            _InsertRectangle2 = value
            If _InsertRectangle2 Then RaiseEvent ShowRectangle2Form()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertRectangle2
        End Get
    End Property
    ''' <summary>
    ''' Pairs with ShowDonoughtForm, keeping the same spelling as the event.
    ''' </summary>
    Public Property InsertDonought As Boolean
        Set(value As Boolean)
            _InsertDonought = value
            If _InsertDonought Then RaiseEvent ShowDonoughtForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertDonought
        End Get
    End Property
    Public Property InsertInvertedArc As Boolean
        Set(value As Boolean)
            _InsertInvertedArc = value
            If _InsertInvertedArc Then RaiseEvent ShowInvertedArcForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertInvertedArc
        End Get
    End Property
    Public Property InsertSegmentFromPolyline As Boolean
        Set(value As Boolean)
            _InsertSegmentFromPolyline = value
            If _InsertSegmentFromPolyline Then RaiseEvent ShowSegmentFromPolylineForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertSegmentFromPolyline
        End Get
    End Property
    Public Property InsertCircle As Boolean
        Set(value As Boolean)
            _InsertCircle = value
            If _InsertCircle Then RaiseEvent ShowCircleForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertCircle
        End Get
    End Property
    Public Property InsertArc As Boolean
        Set(value As Boolean)
            _InsertArc = value
            If _InsertArc Then RaiseEvent ShowArcForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertArc
        End Get
    End Property
    Public Property InsertDoubleArc As Boolean
        Set(value As Boolean)
            _InsertDoubleArc = value
            If _InsertDoubleArc Then RaiseEvent ShowDoubleArcForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertDoubleArc
        End Get
    End Property
    Public Property InsertInscribedPolygon As Boolean
        Set(value As Boolean)
            _InsertInscribedPolygon = value
            If _InsertInscribedPolygon Then RaiseEvent ShowInscribedPolygonForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertInscribedPolygon
        End Get
    End Property
    ''' <summary>
    ''' InsertCircle2 opens ShowCircle2Form, which is separate from the ShowCircleForm used by
    ''' InsertCircle.
    ''' </summary>
    Public Property InsertCircle2 As Boolean
        Set(value As Boolean)
            _InsertCircle2 = value
            If _InsertCircle2 Then RaiseEvent ShowCircle2Form()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertCircle2
        End Get
    End Property
    ''' <summary>
    ''' The reinforcement setters use the same store, form, Action sequence as the shape insert
    ''' setters.
    ''' </summary>
    Public Property InsertSingleReinforcementBar As Boolean
        Set(value As Boolean)
            _InsertSingleReinforcementBar = value
            If _InsertSingleReinforcementBar Then RaiseEvent ShowSingleReinforcementBarForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertSingleReinforcementBar
        End Get
    End Property
    Public Property InsertReinforcementLine As Boolean
        Set(value As Boolean)
            _InsertReinforcementLine = value
            If _InsertReinforcementLine Then RaiseEvent ShowReinforcementLineForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertReinforcementLine
        End Get
    End Property
    Public Property InsertReinforcementCircle As Boolean
        Set(value As Boolean)
            _InsertReinforcementCircle = value
            If _InsertReinforcementCircle Then RaiseEvent ShowReinforcementCircleForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertReinforcementCircle
        End Get
    End Property
    Public Property InsertReinforcementRectangle As Boolean
        Set(value As Boolean)
            _InsertReinforcementRectangle = value
            If _InsertReinforcementRectangle Then RaiseEvent ShowReinforcementRectangleForm()
            RaiseEvent Action()
        End Set
        Get
            Return _InsertReinforcementRectangle
        End Get
    End Property
    ''' <summary>
    ''' Dimension-line commands prompt for points instead of opening a form. The linear one asks for
    ''' a first point.
    ''' </summary>
    Public Property InsertCustomDimensionLine_Linear As Boolean
        Set(value As Boolean)
            _InsertCustomDimensionLine_Linear = value
            If value Then RaiseEvent ShowUserInfo("Linear Dimension Line: Specify first point")
            RaiseEvent Action()
        End Set
        Get
            Return _InsertCustomDimensionLine_Linear
        End Get
    End Property
    ''' <summary>
    ''' The radial dimension prompt asks for a center point first.
    ''' </summary>
    Public Property InsertCustomDimensionLine_Radial As Boolean
        Set(value As Boolean)
            _InsertCustomDimensionLine_Radial = value
            If value Then RaiseEvent ShowUserInfo("Radial Dimension Line: Specify center point")
            RaiseEvent Action()
        End Set
        Get
            Return _InsertCustomDimensionLine_Radial
        End Get
    End Property
    ''' <summary>
    ''' Cleared by Clear but ignored by SingleSelection. It raises only Action, with no prompt.
    ''' </summary>
    Public Property RubberStarted As Boolean
        Set(value As Boolean)
            _RubberStarted = value
            RaiseEvent Action()
        End Set
        Get
            Return _RubberStarted
        End Get
    End Property
    ''' <summary>
    ''' Prompts the user to pick an existing dimension line. This flag appears in SingleSelection,
    ''' so that property reports False while it is set.
    ''' </summary>
    Public Property ModifyDimLine As Boolean
        Set(value As Boolean)
            _ModifyDimLine = value
            If value Then RaiseEvent ShowUserInfo("Select dimension line to modify")
            RaiseEvent Action()
        End Set
        Get
            Return _ModifyDimLine
        End Get
    End Property
End Class
