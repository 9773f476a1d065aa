' Holds the settings for a circular rebar layout as bindable state: each setter stores the value
' in its backing field and then raises PropertyChanged with a property name, so data-bound views
' can refresh. NotInsertRebarLineOnTop is an inverted view over the same field as
' InsertRebarLineOnTop, so either binding changes one shared flag.
Imports System.ComponentModel
Imports Parameters

Public Class ReinforcementCircleFormData
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Each instance starts with its own new rebar object, so Rebar is not Nothing unless a caller
    ''' assigns Nothing.
    ''' </summary>
    Private _Rebar As ReinforcementRebar = New ReinforcementRebar()
    Private _RebarNr As Integer = 4
    Private _OffsetToRebarCenter As Double = 0.0
    Private _InsertRebarLineOnTop As Boolean = False
    Private _SplitToSingleCircles As Boolean = False
    Private _KeepConstantDuringDesign As Boolean = False
    Private _GrowFactor As Double = 1.0

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every setter calls this, even when the new value equals the old one, so listeners may get
    ''' repeated notices; the sender is always this object.
    ''' </summary>
    Protected Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    Public Property Rebar As ReinforcementRebar
        Get
            Return _Rebar
        End Get
        Set(value As ReinforcementRebar)
            ' No checks are made here; any value, Nothing included, is stored and announced.
            _Rebar = value
            OnPropertyChanged("Rebar")
        End Set
    End Property

    Public Property RebarNr As Integer
        Get
            Return _RebarNr
        End Get
        Set(value As Integer)
            ' Any integer is accepted here, including zero or negative counts.
            _RebarNr = value
            OnPropertyChanged("RebarNr")
        End Set
    End Property

    Public Property OffsetToRebarCenter As Double
        Get
            Return _OffsetToRebarCenter
        End Get
        Set(value As Double)
            _OffsetToRebarCenter = value
            OnPropertyChanged("OffsetToRebarCenter")
        End Set
    End Property

    Public Property InsertRebarLineOnTop As Boolean
        Get
            Return _InsertRebarLineOnTop
        End Get
        Set(value As Boolean)
            _InsertRebarLineOnTop = value
            OnPropertyChanged("InsertRebarLineOnTop")
        End Set
    End Property

    Public Property NotInsertRebarLineOnTop As Boolean
        Get
            Return Not _InsertRebarLineOnTop
        End Get
        Set(value As Boolean)
            ' Reads and writes the InsertRebarLineOnTop field inverted: assigning True stores
            ' False, and the notice below uses the name InsertRebarLineOnTop.
            _InsertRebarLineOnTop = Not value
            OnPropertyChanged("InsertRebarLineOnTop")
        End Set
    End Property

    Public Property SplitToSingleCircles As Boolean
        Get
            Return _SplitToSingleCircles
        End Get
        Set(value As Boolean)
            _SplitToSingleCircles = value
            OnPropertyChanged("SplitToSingleCircles")
        End Set
    End Property

    Public Property KeepConstantDuringDesign As Boolean
        Get
            Return _KeepConstantDuringDesign
        End Get
        Set(value As Boolean)
            _KeepConstantDuringDesign = value
            OnPropertyChanged("KeepConstantDuringDesign")
        End Set
    End Property

    Public Property GrowFactor As Double
        Get
            Return _GrowFactor
        End Get
        Set(value As Double)
            ' Stored as given, with no range check on the factor.
            _GrowFactor = value
            OnPropertyChanged("GrowFactor")
        End Set
    End Property


End Class
