' Holds the input settings for laying out rebars in a rectangular section: the bar types for the
' sides and the corners, the bar counts per side, an offset, growth factors and several on/off
' options. Each property setter stores the new value and then calls OnPropertyChanged, which
' raises PropertyChanged with a property name. Listeners bound to this object therefore learn
' about every assignment, even when the value has not changed. There are no checks on ranges or
' call order, so any Integer or Double is accepted as given.
Imports System.ComponentModel
Imports Parameters

Public Class ReinforcementRectangleFormData
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Each form-data object starts with its own bar instance. Changing members inside that object
    ''' raises nothing here; only replacing it through the setter does.
    ''' </summary>
    Private _Rebar As New ReinforcementRebar
    Public Property Rebar() As ReinforcementRebar
        Get
            Return _Rebar
        End Get
        Set(value As ReinforcementRebar)
            _Rebar = value
            Me.OnPropertyChanged("Rebar")
        End Set
    End Property

    Private _cornerRebar As New ReinforcementRebar
    Public Property cornerRebar() As ReinforcementRebar
        Get
            Return _cornerRebar
        End Get
        Set(value As ReinforcementRebar)
            _cornerRebar = value
            Me.OnPropertyChanged("cornerRebar")
        End Set
    End Property

    ''' <summary>
    ''' Defaults to two bars along each side, which matches the corner-placement default of True.
    ''' </summary>
    Private _RebarNrHorizontal As Integer = 2
    Public Property RebarNrHorizontal() As Integer
        Get
            Return _RebarNrHorizontal
        End Get
        Set(value As Integer)
            _RebarNrHorizontal = value
            Me.OnPropertyChanged("RebarNrHorizontal")
        End Set
    End Property

    ''' <summary>
    ''' The notification name strings in each setter must match the property names exactly, or bound
    ''' controls will not refresh.
    ''' </summary>
    Private _RebarNrVertical As Integer = 2
    Public Property RebarNrVertical() As Integer
        Get
            Return _RebarNrVertical
        End Get
        Set(value As Integer)
            _RebarNrVertical = value
            Me.OnPropertyChanged("RebarNrVertical")
        End Set
    End Property

    Private _OffsetToRebarCenter As Double = 0.0
    Public Property OffsetToRebarCenter() As Double
        Get
            Return _OffsetToRebarCenter
        End Get
        Set(value As Double)
            _OffsetToRebarCenter = value
            Me.OnPropertyChanged("OffsetToRebarCenter")
        End Set
    End Property

    Private _InsertRebarLineOnTop As Boolean = False

    Public Property InsertRebarLineOnTop() As Boolean
        Get
            Return _InsertRebarLineOnTop
        End Get
        Set(value As Boolean)
            _InsertRebarLineOnTop = value
            Me.OnPropertyChanged("InsertRebarLineOnTop")
        End Set
    End Property
    ''' <summary>
    ''' Inverse view over the same backing field, so a bound control can show the opposite choice.
    ''' Setting this to True stores False, so InsertRebarLineOnTop then reads False. The setter
    ''' raises the notification under InsertRebarLineOnTop's name.
    ''' </summary>
    Public Property NotInsertRebarLineOnTop() As Boolean
        Get
            Return Not _InsertRebarLineOnTop
        End Get
        Set(value As Boolean)
            _InsertRebarLineOnTop = Not value
            Me.OnPropertyChanged("InsertRebarLineOnTop")
        End Set
    End Property
    Private _SplitToSingleCircles As Boolean = False

    Public Property SplitToSingleCircles() As Boolean
        Get
            Return _SplitToSingleCircles
        End Get
        Set(value As Boolean)
            _SplitToSingleCircles = value
            Me.OnPropertyChanged("SplitToSingleCircles")
        End Set
    End Property

    Private _KeepConstantDuringDesign As Boolean = False

    Public Property KeepConstantDuringDesign() As Boolean
        Get
            Return _KeepConstantDuringDesign
        End Get
        Set(value As Boolean)
            _KeepConstantDuringDesign = value
            Me.OnPropertyChanged("KeepConstantDuringDesign")
        End Set
    End Property

    Private _PlaceRebarsAtCorners As Boolean = True
    Public Property PlaceRebarsAtCorners() As Boolean
        Get
            Return _PlaceRebarsAtCorners
        End Get
        Set(value As Boolean)
            _PlaceRebarsAtCorners = value
            Me.OnPropertyChanged("PlaceRebarsAtCorners")
        End Set
    End Property

    ''' <summary>
    ''' Starts at 1.0, so the value stays as given until it is changed.
    ''' </summary>
    Private _GrowFactor As Double = 1.0

    Public Property GrowFactor() As Double
        Get
            Return _GrowFactor
        End Get
        Set(value As Double)
            _GrowFactor = value
            Me.OnPropertyChanged("GrowFactor")
        End Set
    End Property

    Private _cornerGrowFactor As Double = 1.0
    Public Property cornerGrowFactor() As Double
        Get
            Return _cornerGrowFactor
        End Get
        Set(value As Double)
            _cornerGrowFactor = value
            Me.OnPropertyChanged("cornerGrowFactor")
        End Set
    End Property

    ''' <summary>
    ''' In Visual Basic, RaiseEvent does nothing when no handler is attached, so this is safe to
    ''' call before any binding exists.
    ''' </summary>
    Protected Sub OnPropertyChanged(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class
