Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports GeometricEntities
Imports Parameters

''' <summary>
''' The section document: geometry, units, model data, view options and results. A saved file is
''' the binary serialization of this object graph; event handlers are not part of it.
''' </summary>
<Serializable()>
Public Class Section

    Public Delegate Sub UnitsChangedEventHandler(oldUnits As Units, newUnits As Units)
    Public Delegate Sub UserViewOptionsChangedEventHandler()

    <NonSerialized()> Private _UnitsChangedHandlers As UnitsChangedEventHandler
    <NonSerialized()> Private _UserViewOptionsChangedHandlers As UserViewOptionsChangedEventHandler

    ''' <summary>
    ''' Raised by the Units setter with the units before and after the change.
    ''' </summary>
    Public Custom Event UnitsChanged As UnitsChangedEventHandler
        AddHandler(value As UnitsChangedEventHandler)
            _UnitsChangedHandlers = CType([Delegate].Combine(_UnitsChangedHandlers, value), UnitsChangedEventHandler)
        End AddHandler
        RemoveHandler(value As UnitsChangedEventHandler)
            _UnitsChangedHandlers = CType([Delegate].Remove(_UnitsChangedHandlers, value), UnitsChangedEventHandler)
        End RemoveHandler
        RaiseEvent(oldUnits As Units, newUnits As Units)
            If _UnitsChangedHandlers IsNot Nothing Then _UnitsChangedHandlers.Invoke(oldUnits, newUnits)
        End RaiseEvent
    End Event

    ''' <summary>
    ''' Raised when UserViewOptions is replaced and whenever one of its properties changes.
    ''' </summary>
    Public Custom Event UserViewOptionsChanged As UserViewOptionsChangedEventHandler
        AddHandler(value As UserViewOptionsChangedEventHandler)
            _UserViewOptionsChangedHandlers = CType([Delegate].Combine(_UserViewOptionsChangedHandlers, value), UserViewOptionsChangedEventHandler)
        End AddHandler
        RemoveHandler(value As UserViewOptionsChangedEventHandler)
            _UserViewOptionsChangedHandlers = CType([Delegate].Remove(_UserViewOptionsChangedHandlers, value), UserViewOptionsChangedEventHandler)
        End RemoveHandler
        RaiseEvent()
            If _UserViewOptionsChangedHandlers IsNot Nothing Then _UserViewOptionsChangedHandlers.Invoke()
        End RaiseEvent
    End Event

    Public GeometricData As New GeometricData
    Public ParametersData As New ModelData
    Public Results As New Global.Results.ResultsCollection
    Public HelpPoints As New List(Of Geometry.Point)
    ''' <summary>
    ''' Polygons of the last division of the section, drawn by the control for results.
    ''' </summary>
    Public DividedPolgygons As New List(Of Geometry.Polygon)
    Public CLPolgygons As New List(Of Geometry.CurviLinearPolygon)

    Private _Units As New Units
    Public Property Units As Units
        Get
            Return _Units
        End Get
        Set(value As Units)
            Dim oldUnits As Units = _Units
            _Units = value
            ' The figures, labels and dimension lines keep their size in the new length unit, and
            ' so do the view options' lengths. These are converted after the event, since the
            ' host copies them into the control's view, which the event's handler has converted.
            Dim factor As Double = If(value Is Nothing, 1, UnitsConverter.ConvertLength(1, oldUnits.Length, value.Length))
            If factor <> 1 Then
                For Each f In GeometricData.Figures : f.Scale(factor, value.Length) : Next
                For Each l In GeometricData.Labels : l.Scale(factor) : Next
                For Each d In GeometricData.DimensionLines : d.Scale(factor) : Next
            End If
            RaiseEvent UnitsChanged(oldUnits, value)
            If factor <> 1 Then
                UserViewOptions.GridDistance *= factor
                UserViewOptions.ReinfLinesCover *= factor
            End If
        End Set
    End Property

    ''' <summary>
    ''' Units the analysis works in (kN, m, kPa), so values combine without scale factors.
    ''' </summary>
    Public ReadOnly Property consistentUnits As Units
        Get
            Return _Units.CreateConsistentMetricUnits()
        End Get
    End Property

    Private _UserViewOptions As UserViewOptions
    Public Property UserViewOptions As UserViewOptions
        Get
            Return _UserViewOptions
        End Get
        Set(value As UserViewOptions)
            If _UserViewOptions IsNot Nothing Then RemoveHandler _UserViewOptions.PropertyChanged, AddressOf UserViewOptions_PropertyChanged
            _UserViewOptions = value
            If _UserViewOptions IsNot Nothing Then AddHandler _UserViewOptions.PropertyChanged, AddressOf UserViewOptions_PropertyChanged
            RaiseEvent UserViewOptionsChanged()
        End Set
    End Property

    Private Sub UserViewOptions_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        RaiseEvent UserViewOptionsChanged()
    End Sub

    ''' <summary>
    ''' The handlers of UserViewOptions are not saved, so the link is made again after loading.
    ''' </summary>
    <OnDeserialized()>
    Private Sub OnDeserialized(context As StreamingContext)
        If _UserViewOptions IsNot Nothing Then AddHandler _UserViewOptions.PropertyChanged, AddressOf UserViewOptions_PropertyChanged
    End Sub

    ''' <summary>
    ''' A new section: metric units, one concrete and one reinforcement material, rebar sizes Φ8 to Φ32 (in mm), Eurocode 2 with
    ''' the parameter sets SLS (also used for the inertia calculations) and ULS, no load cases, no
    ''' figures and no results.
    ''' </summary>
    Public Sub New()
        UserViewOptions = New UserViewOptions

        Dim concrete As New ConcreteMaterial With {.units = _Units.Clone, .NameUI = "Concrete 1", .fc = 30, .Regulation = "None", .IsDefault = True}
        Dim reinforcement As New ReinforcementMaterial With {.units = _Units.Clone, .NameUI = "Reinforcement 1", .fy = 500, .Regulation = "None", .IsDefault = True}
        With ParametersData
            .Materials.ConcreteMaterials.Add(concrete)
            .Materials.ReinforcementMaterials.Add(reinforcement)
            For Each d In {8, 10, 12, 14, 16, 20, 25, 32}
                .ReinforcementRebars.Add(New ReinforcementRebar("Φ" & d, d))
            Next
            Dim code As New RCC_EUROCODE_2_2004
            .RCRegulation = code
            ' New load cases name the set "ULS", or "SLS" for a deformed state.
            For Each name In {"SLS", "ULS"}
                Dim params As New ANP_EUROCODE_2_2004(name, code)
                params.ApplyDefaultValues(code.Regulation, concrete.fc, _Units)
                .AnalysisParams.Add(params)
            Next
            .AnalysisParamsForInertiaCalculations = .AnalysisParams(0)
        End With
    End Sub

    ''' <summary>
    ''' An independent copy: every part is cloned, and the copy has no event handlers.
    ''' </summary>
    Public Function Clone() As Section
        Dim s As New Section
        s._Units = _Units.Clone
        s.UserViewOptions = _UserViewOptions.Clone
        s.GeometricData = CType(GeometricData.Clone, GeometricData)
        s.ParametersData = ParametersData.Clone
        s.Results = Results.Clone
        s.HelpPoints = HelpPoints.ConvertAll(Function(p) p.Clone)
        s.DividedPolgygons = DividedPolgygons.ConvertAll(Function(p) p.Clone)
        s.CLPolgygons = CLPolgygons.ConvertAll(Function(p) p.Clone)
        Return s
    End Function

    ''' <summary>
    ''' True while any result exists; the model may then not be edited.
    ''' </summary>
    Public Function modelIsLocked() As Boolean
        With Results
            Return .InertiaResults IsNot Nothing OrElse
                .ReinforcementDesignResults IsNot Nothing OrElse
                .ReinforcementCheckResults IsNot Nothing OrElse
                .ResultsMomentCurvature.Count > 0 OrElse
                .DeformedResults.Count > 0 OrElse
                .StrainPlaneResults.Count > 0 OrElse
                .ResultsInteractionRCcodeBased.Count > 0 OrElse
                .ResultsInteractionGeneral.Count > 0
        End With
    End Function

    ''' <summary>
    ''' Extents of all figure polygons in axes turned by thetaRad (as Point.RotateSystem). Arcs
    ''' count with their extreme points. With no polygons the arguments are left as they are.
    ''' </summary>
    Public Sub FindViewLimits(thetaRad As Double, ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double)
        Dim pts As New List(Of Geometry.Point)
        For Each pol In GeometricData.Polygons
            For Each seg In pol.RotateSystem(thetaRad).Segments
                pts.Add(seg.P1)
                pts.Add(seg.P2)
                If seg.Type = Geometry.SegmentType.CircleArc Then
                    Dim r As Double = seg.Radius
                    For Each p In {New Geometry.Point(seg.ArcCenter.x + r, seg.ArcCenter.y), New Geometry.Point(seg.ArcCenter.x - r, seg.ArcCenter.y),
                                   New Geometry.Point(seg.ArcCenter.x, seg.ArcCenter.y + r), New Geometry.Point(seg.ArcCenter.x, seg.ArcCenter.y - r)}
                        If seg.PointInSegmentCoordinateLimits(p) Then pts.Add(p)
                    Next
                End If
            Next
        Next
        If pts.Count = 0 Then Return
        xmin = pts.Min(Function(p) p.x)
        xmax = pts.Max(Function(p) p.x)
        ymin = pts.Min(Function(p) p.y)
        ymax = pts.Max(Function(p) p.y)
    End Sub

    Public Sub Save(path As String)
        Using fs As New FileStream(path, FileMode.Create)
            Dim bf As New BinaryFormatter
            bf.Serialize(fs, Me)
        End Using
    End Sub

    Public Shared Function Load(path As String) As Section
        Using fs As New FileStream(path, FileMode.Open, FileAccess.Read)
            Dim bf As New BinaryFormatter
            Return CType(bf.Deserialize(fs), Section)
        End Using
    End Function

End Class
