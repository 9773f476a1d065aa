''' <summary>
''' Holds the options of an arc-drawing form and raises PropertyChanged on every set so bound
''' controls refresh. One boolean backs both CounterClockWise and its inverse NotCounterClockWise,
''' and the two fixed-point setters keep their flags opposite.
''' </summary>
Public Class DoubleArcFormData
    Implements ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Defaults to counter-clockwise, so NotCounterClockWise starts False.
    ''' </summary>
    Private _CounterClockWise As Boolean = True
    ''' <summary> Clockwise orientation of the arc (False) or Counter-clockwise (True) </summary>
    Public Property CounterClockWise() As Boolean
        Get
            Return _CounterClockWise
        End Get
        Set(ByVal value As Boolean)
            _CounterClockWise = value
            OnPropertyChanged("CounterClockWise")
        End Set
    End Property
    ''' <summary>
    ''' Hard syncronized inverse of the CounterClockWise property
    ''' </summary>
    Public Property NotCounterClockWise() As Boolean
        Get
            Return Not _CounterClockWise
        End Get
        Set(ByVal value As Boolean)
            ' Stores the inverse, e.g. setting True leaves _CounterClockWise False; only the
            ' "CounterClockWise" name is raised.
            _CounterClockWise = Not value
            OnPropertyChanged("CounterClockWise")
        End Set
    End Property

    ''' <summary>
    ''' Both start False, so neither point is fixed until a setter runs; after any setter exactly
    ''' one flag is True.
    ''' </summary>
    Private _FirstPointFixed As Boolean = False
    Private _SecondPointFixed As Boolean = False

    ''' <summary> First point of theline is fixed </summary>
    Public Property FirstPointFixed() As Boolean
        Get
            Return _FirstPointFixed
        End Get
        Set(ByVal value As Boolean)
            _FirstPointFixed = value
            ' Setting True here forces SecondPointFixed False, and the reverse; both names are
            ' raised so both bindings refresh.
            _SecondPointFixed = Not value
            OnPropertyChanged("FirstPointFixed")
            OnPropertyChanged("SecondPointFixed")
        End Set
    End Property

    Public Property SecondPointFixed() As Boolean
        Get
            Return _SecondPointFixed
        End Get
        Set(ByVal value As Boolean)
            _SecondPointFixed = value
            _FirstPointFixed = Not value
            OnPropertyChanged("SecondPointFixed")
            OnPropertyChanged("FirstPointFixed")
        End Set
    End Property

    Protected Sub OnPropertyChanged(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(name))
    End Sub
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
End Class
