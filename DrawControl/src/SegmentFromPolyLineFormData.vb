' Holds the options for building a segment from a polyline: one of Up, Center or Down, plus a
' thickness whose default follows the length unit. The three flag setters clear the other two
' flags when given True and raise PropertyChanged for each flag, so a bound form stays in step.
' Setting Units resets Thickness to a default for that unit.
Imports System.ComponentModel

Public Class SegmentFromPolylineFormData
    Implements INotifyPropertyChanged
    Private _Up As Boolean = False
    Private _Center As Boolean = True
    Private _Down As Boolean = False
    Private _Thickness As Double = 0.05

    Private _units As Global.Parameters.Units

    Public Property Up As Boolean
        Get
            Return _Up
        End Get
        Set(value As Boolean)
            ' Giving True clears Center and Down. Giving False leaves them as they are, so all
            ' three flags can end up false. Each flag's change event fires even when its value is
            ' unchanged.
            _Center = _Center AndAlso Not value
            OnPropertyChanged("Center")
            _Down = _Down AndAlso Not value
            OnPropertyChanged("Down")
            _Up = value
            OnPropertyChanged("Up")
        End Set
    End Property
    Public Property Center As Boolean
        Get
            Return _Center
        End Get
        Set(value As Boolean)
            _Up = _Up AndAlso Not value
            OnPropertyChanged("Up")
            _Down = _Down AndAlso Not value
            OnPropertyChanged("Down")
            _Center = value
            OnPropertyChanged("Center")
        End Set
    End Property
    Public Property Down As Boolean
        Get
            Return _Down
        End Get
        Set(value As Boolean)
            _Up = _Up AndAlso Not value
            OnPropertyChanged("Up")
            _Center = _Center AndAlso Not value
            OnPropertyChanged("Center")
            _Down = value
            OnPropertyChanged("Down")
        End Set
    End Property
    Public Property Thickness As Double
        Get
            Return _Thickness
        End Get
        Set(value As Double)
            _Thickness = value
            OnPropertyChanged("Thickness")
        End Set
    End Property
    Public Property Units As Global.Parameters.Units
        Get
            Return _units
        End Get
        Set(value As Global.Parameters.Units)
            _units = value
            ' The defaults describe about the same physical size: 0.05 m = 5 cm = 50 mm ≈ 2 in ≈
            ' 0.2 ft. Any other unit keeps the current Thickness. No Thickness change event is
            ' raised here.
            Select Case _units.Length
                Case Global.Parameters.UnitsEnums.Length.cm
                    _Thickness = 5.0
                Case Global.Parameters.UnitsEnums.Length.ft
                    _Thickness = 0.2
                Case Global.Parameters.UnitsEnums.Length.inches
                    _Thickness = 2.0
                Case Global.Parameters.UnitsEnums.Length.m
                    _Thickness = 0.05
                Case Global.Parameters.UnitsEnums.Length.mm
                    _Thickness = 50.0
            End Select

        End Set
    End Property
    Protected Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

    ''' <summary>
    ''' Goes through the Units property, so Thickness starts at the unit's default rather than the
    ''' field's 0.05.
    ''' </summary>
    Public Sub New(_units As Global.Parameters.Units)
        Me.Units = _units
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
