''' <summary>
''' Data of the rectangle dialog that takes a center point, a length along the horizontal axis
''' and a width along the vertical axis.
''' </summary>
Public Class Rectangle2FormData
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' The constructor replaces this value through the Units setter for every length unit.
    ''' </summary>
    Private _length As Double = 0.3
    Property length As Double
        Get
            Return _length
        End Get
        Set(value As Double)
            _length = value
            OnPropertyChanged("length")
        End Set
    End Property

    Private _width As Double = 0.6
    Property width As Double
        Get
            Return _width
        End Get
        Set(value As Double)
            _width = value
            OnPropertyChanged("width")
        End Set
    End Property

    ''' <summary>
    ''' Setting Units resets length and width to 0.3 m by 0.6 m (1 ft by 2 ft) in the new length
    ''' unit, writing the fields directly without raising PropertyChanged.
    ''' </summary>
    Public Property Units As Global.Parameters.Units
        Get
            Return _units
        End Get
        Set(value As Global.Parameters.Units)
            _units = value
            Select Case _units.Length
                Case Global.Parameters.UnitsEnums.Length.m
                    _length = 0.3
                    _width = 0.6
                Case Global.Parameters.UnitsEnums.Length.cm
                    _length = 30
                    _width = 60
                Case Global.Parameters.UnitsEnums.Length.mm
                    _length = 300
                    _width = 600
                Case Global.Parameters.UnitsEnums.Length.ft
                    _length = 1
                    _width = 2
                Case Global.Parameters.UnitsEnums.Length.inches
                    _length = 12
                    _width = 24
            End Select
        End Set
    End Property

    Private _units As Global.Parameters.Units
    Protected Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(name))
    End Sub
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Field initialisers run before this line, so the unit defaults overwrite them.
    ''' </summary>
    Public Sub New(_units As Global.Parameters.Units)
        Me.Units = _units
    End Sub
End Class
