Imports System.ComponentModel

''' <summary>
''' Base class for the serializable data classes that notify bound controls of changes. The handlers
''' attached to PropertyChanged are not serialized, so saving an object does not drag the forms
''' bound to it into the file.
''' </summary>
<Serializable()> Public Class NotifyPropertyChangedClass
    Implements INotifyPropertyChanged

    <NonSerialized()> Private _propertyChangedHandlers As PropertyChangedEventHandler

    Public Custom Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        AddHandler(value As PropertyChangedEventHandler)
            _propertyChangedHandlers = CType([Delegate].Combine(_propertyChangedHandlers, value), PropertyChangedEventHandler)
        End AddHandler
        RemoveHandler(value As PropertyChangedEventHandler)
            _propertyChangedHandlers = CType([Delegate].Remove(_propertyChangedHandlers, value), PropertyChangedEventHandler)
        End RemoveHandler
        RaiseEvent(sender As Object, e As PropertyChangedEventArgs)
            If _propertyChangedHandlers IsNot Nothing Then _propertyChangedHandlers.Invoke(sender, e)
        End RaiseEvent
    End Event

    Protected Sub OnPropertyChanged(name As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
    End Sub

End Class
