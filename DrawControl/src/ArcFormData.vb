' Holds the option state of an arc form as bindable booleans, each option exposed as a pair of
' opposite properties so two controls can bind to either side. Every setter writes the stored
' value and raises PropertyChanged for both names of its pair, so a bound view refreshes both
' controls at once.
Imports System.ComponentModel

Public Class ArcFormData : Implements INotifyPropertyChanged
#Region "Fields & Properties"
    ''' <summary>
    ''' Defaults to counterclockwise, so NotCounterClockWise starts out False.
    ''' </summary>
    Private _CounterClockWise As Boolean = True
    Public Property CounterClockWise() As Boolean
        Get
            Return _CounterClockWise
        End Get
        Set(value As Boolean)
            _CounterClockWise = value
            OnPropertyChanged("CounterClockWise")
            OnPropertyChanged("NotCounterClockWise")
        End Set
    End Property
    Public Property NotCounterClockWise() As Boolean
        Get
            Return Not _CounterClockWise
        End Get
        Set(value As Boolean)
            _CounterClockWise = Not value
            ' Both names are raised because both share one field.
            OnPropertyChanged("CounterClockWise")
            OnPropertyChanged("NotCounterClockWise")
        End Set
    End Property
    Private _ArcTypeIsCircleSegment As Boolean = False
    Public Property ArcTypeIsCircleSegment() As Boolean
        Get
            Return _ArcTypeIsCircleSegment
        End Get
        Set(value As Boolean)
            _ArcTypeIsCircleSegment = value
            OnPropertyChanged("ArcTypeIsCircleSegment")
            OnPropertyChanged("NotArcTypeIsCircleSegment")
        End Set
    End Property
    ''' <summary>
    ''' Setting this to True stores False in _ArcTypeIsCircleSegment, so ArcTypeIsCircleSegment then
    ''' reads False.
    ''' </summary>
    Public Property NotArcTypeIsCircleSegment() As Boolean
        Get
            Return Not _ArcTypeIsCircleSegment
        End Get
        Set(value As Boolean)
            _ArcTypeIsCircleSegment = Not value
            OnPropertyChanged("ArcTypeIsCircleSegment")
            OnPropertyChanged("NotArcTypeIsCircleSegment")
        End Set
    End Property
    ''' <summary>
    ''' Both start False, the only state where they agree; after either setter runs they always hold
    ''' opposite values.
    ''' </summary>
    Private _FirstPointFixed As Boolean = False
    Private _SecondPointFixed As Boolean = False
    Public Property FirstPointFixed() As Boolean
        Get
            Return _FirstPointFixed
        End Get
        Set(value As Boolean)
            _FirstPointFixed = value
            ' Setting FirstPointFixed to False makes SecondPointFixed True, so clearing one point
            ' selects the other.
            _SecondPointFixed = Not value
            OnPropertyChanged("FirstPointFixed")
            OnPropertyChanged("SecondPointFixed")
        End Set
    End Property
    Public Property SecondPointFixed() As Boolean
        Get
            Return _SecondPointFixed
        End Get
        Set(value As Boolean)
            _SecondPointFixed = value
            _FirstPointFixed = Not value
            OnPropertyChanged("SecondPointFixed")
            OnPropertyChanged("FirstPointFixed")
        End Set
    End Property

#End Region  ' Fields & Properties

#Region "NotifyChanged"

    ''' <summary>
    ''' Callers pass literal property names, which must match the property names exactly for bound
    ''' controls to refresh.
    ''' </summary>
    Protected Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region  ' NotifyChanged
End Class
