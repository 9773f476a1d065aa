' Holds the side count of an inscribed-polygon form and notifies bound controls through
' PropertyChanged whenever it is set.
Imports System.ComponentModel

Public Class InscribedPolygonFormData
    Implements INotifyPropertyChanged

    ''' <summary> Number of sides of the inscribed polygon </summary>
    Private _sidesNr As Integer = 12

    Public Property sidesNr() As Integer
        Get
            Return _sidesNr
        End Get
        Set(ByVal value As Integer)
            ' Any integer is stored as given, and the event fires even when the value is
            ' unchanged.
            _sidesNr = value
            OnPropertyChanged("sidesNr")
        End Set
    End Property

    Protected Sub OnPropertyChanged(ByVal name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
End Class
