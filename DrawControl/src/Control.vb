' Declares the state of a Windows Forms drawing control as one part of a partial,
' designer-generated UserControl class; this part holds fields only and no logic. Most multi-click
' inputs (dimension lines, texts, move, copy, rotate, mirror) are stored as a Boolean flag paired
' with a Point, so each step of a click sequence can be tested before the next is taken. Figure
' lists, pens, colors, fonts, snap lists and ruler settings are declared but not created here, so
' they start as Nothing or default values until assigned. The WithEvents menu and dialog fields at
' the end can be wired to handlers through Handles clauses.
Imports System.ComponentModel
Imports Section
Imports GeneralTools
Imports Parameters
Imports GeometricEntities
Imports Section.Material
Imports Geometry


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Control
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"
    ' <summary> Variables to facilitate when the same material is used
    ' consecutively the dialog window won't shown and aske for a new one.
    ' </summary>
    Dim lastMaterialused As String
    ''' <summary>
    ''' Kept apart from lastMaterialused so the reinforcement choice and the section material choice
    ''' are remembered independently; both are Nothing until first assigned.
    ''' </summary>
    Dim lastMaterialused_reinf As String
    ' <summary> Declares the section to work with </summary>

    ' <summary> Declares the user options to work with </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never), _
     DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public VO As ViewOptions
#End Region


#Region "Properties"
#End Region

#Region "Variables"
    ''Variables Dim Line
    Private NA_OutsideOfSection As Boolean

    ''' <summary>
    ''' Each flag records whether the matching Point below has been given, because a Point is a
    ''' structure whose default value is (0,0), a legitimate location that could not otherwise be
    ''' told apart from an unset one.
    ''' </summary>
    Private FirstPointSpecified_dimLine As Boolean
    Private SecondPointSpecified_dimLine As Boolean
    Private ThirdPointSpecified_dimLine As Boolean

    ''' <summary>
    ''' These are integer Point values, unlike the PointF fields used for CurrentPoint and
    ''' StartPointRubber, so any floating-point location is rounded or truncated when stored here.
    ''' </summary>
    Private FirstPoint_dimLine As Point
    Private SecondPoint_dimLine As Point
    Private ThirdPoint_dimLine As Point


    'Texts
    Private _centerPointSpecified As Boolean
    ''' <summary>
    ''' No flag of its own on this line; _centerPointSpecified above carries the set-or-not state
    ''' for this point.
    ''' </summary>
    Private centerPoint As Point

    ''' <summary>
    ''' Same flag-and-point pattern as the dimension-line fields, for up to three clicked points.
    ''' </summary>
    Private _Point1Specified As Boolean
    Private Point1 As Point
    Private _Point2Specified As Boolean
    Private Point2 As Point
    Private _Point3Specified As Boolean
    Private Point3 As Point
    ''' <summary>
    ''' Has no matching flag, so before it is first assigned it reads as (0,0).
    ''' </summary>
    Private LastGoodPoint As Point

    ' user input with initial polygon
    Private PolygonBeingInserted As IFigure
    ' list of polygons that are moved
    Private MovedPolygons_initialState As List(Of IFigure)
    ''' <summary>
    ''' None of these lists is created here; each is Nothing until assigned, so any code that adds
    ''' to or reads one must create it first or it throws a NullReferenceException.
    ''' </summary>
    Private MovedPolygons As List(Of IFigure)
    Private CopiedPolygons As List(Of IFigure)
    Private MirroredPolygons As List(Of IFigure)
    Private RotatedPolygons As List(Of IFigure)

    'dimension lines
    Private ModifyingDimensionLine As Boolean
    ' dimension line being modified
    Private DimensionLineBeingModified As DimensionLine
    'previous Extend Distance
    Private previousExtendDistance As Double
    ''' <summary>
    ''' Stored as two Doubles rather than a PointF, so the X and Y values keep double precision.
    ''' </summary>
    Private previousP2ForRadialDistanceX As Double
    Private previousP2ForRadialDistanceY As Double
    ' variable to hold the label when the user is changing the label location, 
    ' it will hold the 'good' location in case the new location (the mouse point)
    ' lies not inside the section. 
    Private LabelBeingModified As GeometricEntities.Label

    'text help variables
    Private ModifyingLabelLocation_Label As Boolean
    ''' <summary>
    ''' The initial locations sit next to the two modifying flags, so a location change can be
    ''' compared with or restored to where the label and its arrow started.
    ''' </summary>
    Private InitialLabelLocation_Label As Point
    Private InitialArrowLocation_Label As Point
    Private ModifyingArrowLocation_Label As Boolean
    Private FirstPoint_label As Point
    ''' <summary>
    ''' Flag for FirstPoint_label, again needed because an unset Point equals (0,0).
    ''' </summary>
    Private FirstPointSpecified_label As Boolean

    ''' <summary>
    ''' Public and not created here, so it is Nothing until some code assigns a list.
    ''' </summary>
    Public coincidentFigures As List(Of IFigure)
    ''' <summary>
    ''' Written with its full namespace so the type is System.Drawing.Rectangle whatever the
    ''' imported namespaces declare.
    ''' </summary>
    Private rectCameraImage As System.Drawing.Rectangle

    'dimensioning pens
    Public PenZoomWindow As Pen
    ''' <summary>
    ''' Pens wrap GDI resources; as public fields they can be replaced from outside the control, and
    ''' they are Nothing until assigned.
    ''' </summary>
    Public PenSelection As Pen
    Public PenCurrentPoint As Pen
    Public PenMidPoint As Pen
    Public PenAxes As Pen
    ''' <summary>
    ''' Declared among the pens but held as a Color, not a Pen.
    ''' </summary>
    Public HelpPointsColor As Color
    Public PenGrid As Pen
    Public PenPolygonEdge As Pen
    Public PenCLPolygonEdge As Pen
    Public PenLinePerpendicularToSnapedLine As Pen


    'Drawing colors
    Public ResultantsColor As Color
    Public ReinforcementHelpLinesColor As Color
    Public ArcDotsColor As Color
    ''' <summary>
    ''' The two background colors are private, unlike the other drawing colors, so they are not
    ''' reachable from outside the class.
    ''' </summary>
    Private BackgroundColor1 As Color
    Private BackgroundColor2 As Color
    ''' <summary>
    ''' Defaults to False until set.
    ''' </summary>
    Public Transparent As Boolean
    Public CentroidAxesColor As Color
    Public PrincipalAxesColor As Color
    Public InertiaEllipseColor As Color
    Public PrincipalSystemAngleColor As Color
    Public CrossColor As Color
    Public IntersectionColor As Color
    Public RulerColor As Color
    Public RulerUnitsColor As Color
    Public CentroidTextColor As Color
    Public ReinforcementNumberColor As Color
    Public NAColor As Color
    Public StrainDiagramColor1 As Color
    Public StrainDiagramColor2 As Color
    Public SelectionColor As Color
    Public CurrentStressStrainColor As Color
    Public InputGeometryPointsColor As Color
    Public LabelLineColor As Color
    Public LabelSelectedLineColor As Color
    Public LabelTextColor As Color
    Public LabelSelectedTextColor As Color
    Public ResultsDims1LineColor As Color
    Public ResultsDims1TextColor As Color
    Public ResultsDims2LineColor As Color
    Public ResultsDims2TextColor As Color
    Public ResultsDims3LineColor As Color
    Public ResultsDims3TextColor As Color
    Public DimLineColor As Color
    Public DimLineTextColor As Color
    Public SelectedDimLineColor As Color
    Public SelectedDimLineTextColor As Color


    'Points ToSnap
    Private CurrentSnapPointDevice As Point
    ''' <summary>
    ''' Radius is in pixels and defaults to 0 until assigned.
    ''' </summary>
    Private SnapCircle_Radius_pixels As Integer
    ''' <summary>
    ''' Snap candidates are kept in separate lists by source; each list is Nothing until created.
    ''' </summary>
    Private MidPointsToSnap As List(Of Point)
    Private AdditionalSnapPoints As List(Of Point)
    Private SnapPointsReinforcementHelpLines As List(Of Point)

    ''Zoom
    Private ZoomStep_pixels As Integer
    ''' <summary>
    ''' Pan state: the flag says whether StartPointPanView currently holds a valid start point.
    ''' </summary>
    Private PanViewStarted As Boolean
    Private StartPointPanView As PointF


    ' Input design variables: per currentFigure
    Public BasePointSpecified As Boolean
    'Move
    Private MovePolygonStarted As Boolean
    ''' <summary>
    ''' Paired with MovePolygonStarted above, which tells whether this starting point is set.
    ''' </summary>
    Private MovePolygonStartingPoint As Point
    'Rotate
    Private RotationCenterSpecified As Boolean
    ''' <summary>
    ''' Rotation input is kept as a center and one further point, each with its own flag.
    ''' </summary>
    Private RotationCenter As Point
    Private RotationPoint1Specified As Boolean
    Private RotationPoint1 As Point

    'Mirror
    Private MirrorAxisP1Specified As Boolean
    ''' <summary>
    ''' The first mirror-axis point is held as a Point; the second step is tracked here only by its
    ''' flag.
    ''' </summary>
    Private MirrorAxisP1 As Point
    Private MirrorAxisP2Specified As Boolean

    ''Copy
    Private CopyPolygonStarted As Boolean
    ''' <summary>
    ''' Paired with CopyPolygonStarted, as with the move fields.
    ''' </summary>
    Private CopyPolygonStartingPoint As Point

    'snap
    Private LinePerpendicularToSnapedLine As Segment
    ''' <summary>
    ''' Boolean that goes with LinePerpendicularToSnapedLine; it starts False.
    ''' </summary>
    Private bFoundLineToSnapTo As Boolean

    ' Rubber-band line anchor point:
    Private StartPointRubber As PointF

    'current point:
    Public CurrentPoint As PointF
    ''' <summary>
    ''' PointF, so it keeps fractional coordinates, and is public next to CurrentPoint.
    ''' </summary>
    Public CurrentPointNoSnap As PointF


    ' User input strain axis
    Private StrainAxis As Segment

    ''Variables to plot the NA
    Private sx As Double
    ''' <summary>
    ''' These Doubles all start at 0 until assigned, so any ratio built from them needs them set
    ''' first to avoid division by zero.
    ''' </summary>
    Private sy As Double
    Private min_xNA As Double
    Private min_yNA As Double
    Private max_xNA As Double
    Private max_yNA As Double
    Private TextExtend_NA As Double
    Private yna As Double
    Private scaleNA As Double

    ''Bending values to plot the AxisLines and labels for the strain profile
    Private LengthResultandsArrow As Double
    Private x_end_StrainDiagram As Double
    Private topStrain As Double
    Private BotStrain As Double
    ''' <summary>
    ''' SizeF values, typically from a text measurement, default to zero width and height.
    ''' </summary>
    Private stringSizeTop As SizeF
    Private stringSizeBot As SizeF


    '' To plot values
    ' Ruler/scale:
    Private RulerSubDivisions As Integer
    ''' <summary>
    ''' Ruler layout values are integer pixel counts and default to 0.
    ''' </summary>
    Private RulerOffsetPixels As Integer
    Private RulerMajorLinePixels As Integer
    Private RulerMinorLinePixels As Integer

    'Texts
    Private ReinforcementNumberFont As Font
    ''' <summary>
    ''' Fonts hold GDI resources like pens and are Nothing until created.
    ''' </summary>
    Private RulerUnitsFont As Font
    Private DimensionLineTextFont As Font
    Private LabelTextFont As Font
    Private InertiaTextFont As Font


    ''additional variables
    Private bControlkeyIsPressed As Boolean
    ''' <summary>
    ''' These integer indexes default to 0, which is also a valid first index, so 0 alone does not
    ''' mean that nothing is selected.
    ''' </summary>
    Private PolygonIndexProperties As Integer
    Private DimLineIndexProperties As Integer
    Private LabelIndexProperties As Integer

    ''' <summary>
    ''' Maximum sizes kept as Doubles, starting at 0 until measured.
    ''' </summary>
    Private MaximumWidthVerticalRulerValues As Double
    Private MaximumHeightHorizontalRulerValues As Double
    Private maximumContourScaleValueWidth As Double

    ''' <summary>
    ''' Neither array is allocated here; cmap is declared two-dimensional, so both of its sizes must
    ''' be set when it is created.
    ''' </summary>
    Private colors() As Color
    Private cmap(,) As Integer
#End Region
#Region "Variables_backup"
    ''' <summary>
    ''' Backup state for editing one figure; FigureBeingModified and FigureBeingModified_Initial
    ''' both start as Nothing.
    ''' </summary>
    Private backupFigures As List(Of IFigure)
    Private _ModifyingSpecificFigure As Boolean
    Private FigureBeingModified As IFigure
    Private FigureBeingModified_Initial As IFigure
#End Region 'Varaibles to make editing of figures work

    ''' <summary>
    ''' Form reference declared with Dim, which makes it private at class level.
    ''' </summary>
    Dim replForm As ReplicatePolygonsForm
    ''' <summary>
    ''' Container field of the designer pattern, typically used to hold components created with the
    ''' control.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets handlers in the class attach to these menu items through Handles clauses;
    ''' Friend opens them to the whole assembly.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem23 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem25 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem26 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem24 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem27 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem28 As Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Context menus are declared between their items; which items belong to which strip is not set
    ''' in these declarations.
    ''' </summary>
    Friend WithEvents ContextMenuStrip2 As Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem29 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem30 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem31 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem32 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem33 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem34 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem37 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem35 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem36 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip3 As Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem38 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem40 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip4 As Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem39 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem43 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem42 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem41 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem44 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem45 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator15 As Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Declared the same way as the other context menu strips.
    ''' </summary>
    Friend WithEvents ShortActionContextMenuStrip As Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem54 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem55 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem56 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem57 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator20 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem58 As Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator21 As Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem59 As Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Save dialog declared WithEvents, so its events can also be handled through Handles clauses.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
End Class
