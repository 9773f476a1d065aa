' Holds the editable values for one reinforcement bar (centre offset, rebar, keep-constant flag,
' grow factor); each setter stores its value and then raises PropertyChanged with that property's
' name, so bound views can refresh.
Imports System.ComponentModel

Public Class SingleReinforcementBarFormData : Implements INotifyPropertyChanged
  Public Sub New()

  End Sub

  Private _CenterPointOffsetDx As Double = 0.0
  Public Property CenterPointOffsetDx() As Double
    Get
      Return _CenterPointOffsetDx
    End Get
    Set(value As Double)
      _CenterPointOffsetDx = value
      ' Notification fires on every assignment, even when the value is unchanged.
      OnPropertyChanged("CenterPointOffsetDx")
    End Set
  End Property

  Private _CenterPointOffsetDy As Double = 0.0
  Public Property CenterPointOffsetDy() As Double
    Get
      Return _CenterPointOffsetDy
    End Get
    Set(value As Double)
      _CenterPointOffsetDy = value
      OnPropertyChanged("CenterPointOffsetDy")
    End Set
  End Property

  ''' <summary>
  ''' Starts as a new instance, so Rebar is non-null until assigned Nothing; edits inside the
  ''' instance raise no event here.
  ''' </summary>
  Private _Rebar As New Global.Parameters.ReinforcementRebar
  Public Property Rebar() As Global.Parameters.ReinforcementRebar
    Get
      Return _Rebar
    End Get
    Set(value As Global.Parameters.ReinforcementRebar)
      _Rebar = value
      OnPropertyChanged("Rebar")
    End Set
  End Property

  Private _KeepConstantDuringDesign As Boolean = False
  Public Property KeepConstantDuringDesign() As Boolean
    Get
      Return _KeepConstantDuringDesign
    End Get
    Set(value As Boolean)
      _KeepConstantDuringDesign = value
      OnPropertyChanged("KeepConstantDuringDesign")
    End Set
  End Property

  Private _GrowFactor As Double = 1.0
  Public Property GrowFactor() As Double
    Get
      Return _GrowFactor
    End Get
    Set(value As Double)
      _GrowFactor = value
      OnPropertyChanged("GrowFactor")
    End Set
  End Property

  ''' <summary>
  ''' The string must match the property name exactly for listeners to react; RaiseEvent is a no-op
  ''' when nothing is subscribed.
  ''' </summary>
  Protected Sub OnPropertyChanged(name As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
  End Sub

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

End Class
