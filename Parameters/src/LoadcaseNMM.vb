' Holds a load case given by the three Doubles N, _My and Mz on top of the base name fields, each
' setter raising a change notification named after its property. Clone copies all five values into
' a new LoadCaseNMM, and DeepEquals compares them exactly after the base fields.
Imports GeneralTools

<Serializable>
Public Class LoadCaseNMM
  Inherits Loadcase
  Implements IDeepEquals(Of LoadCaseNMM)

#Region "Fields"

  Private _N As Double
  Private __My As Double
  Private _Mz As Double

#End Region ' FIELDS

#Region "Properties"

  Property N() As Double
    Set(ByVal newval As Double)

      _N = newval

      OnPropertyChanged("N")

    End Set
    Get
      Return _N
    End Get
  End Property

  ''' <summary>
  ''' The property is named _My with backing field __My, and its notification uses the string "_My",
  ''' so bindings must refer to that exact name.
  ''' </summary>
  Property _My() As Double
    Set(ByVal newval As Double)

      __My = newval

      OnPropertyChanged("_My")

    End Set
    Get
      Return __My
    End Get
  End Property

  Property Mz() As Double
    Set(ByVal newval As Double)

      _Mz = newval

      OnPropertyChanged("Mz")

    End Set
    Get
      Return _Mz
    End Get
  End Property

#End Region ' PROPERTIES

#Region "Methods"

  Public Overrides Function Clone() As Loadcase
    Return New LoadCaseNMM With
      {
      .Name = Name,
      .AnalysisParamsName = AnalysisParamsName,
      .N = N,
      ._My = _My,
      .Mz = Mz
      }
  End Function

  Public Overloads Function DeepEquals(v As LoadCaseNMM) As Boolean Implements IDeepEquals(Of LoadCaseNMM).DeepEquals
    With v
      Return MyBase.DeepEquals(v) _
        AndAlso
        .N = N _
        AndAlso
        ._My = _My _
        AndAlso
        .Mz = Mz
    End With
  End Function

#End Region ' METHODS

End Class
