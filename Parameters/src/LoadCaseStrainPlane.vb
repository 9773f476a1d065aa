' Stores a strain-plane load case as three Doubles, e0, phi and theta, alongside the base name and
' analysis parameters. Each setter raises a change notification under its property's own name.
' Clone copies all five values, and DeepEquals compares them with exact equality.
Imports GeneralTools
<Serializable>
Public Class LoadCaseStrainPlane
  Inherits Loadcase
  Implements IDeepEquals(Of LoadCaseStrainPlane)

#Region "Fields"

  Private _e0 As Double
  Private _phi As Double
  Private _theta As Double

#End Region ' FIELDS

#Region "Properties"

  Property e0() As Double
    Set(ByVal newval As Double)

      _e0 = newval

      OnPropertyChanged("e0")

    End Set
    Get
      Return _e0
    End Get
  End Property

  Property phi() As Double
    Set(ByVal newval As Double)

      _phi = newval

      OnPropertyChanged("phi")

    End Set
    Get
      Return _phi
    End Get
  End Property

  Property theta() As Double
    Set(ByVal newval As Double)

      _theta = newval

      OnPropertyChanged("theta")

    End Set
    Get
      Return _theta
    End Get
  End Property

#End Region ' PROPERTIES

#Region "Methods"

  ''' <summary>
  ''' The result is typed as Loadcase, so callers such as the collection's Clone cast it back to
  ''' LoadCaseStrainPlane.
  ''' </summary>
  Public Overrides Function Clone() As Loadcase
    Return New LoadCaseStrainPlane With
      {
      .Name = Name,
      .AnalysisParamsName = AnalysisParamsName,
      .e0 = e0,
      .phi = phi,
      .theta = theta
      }
  End Function

  Public Overloads Function DeepEquals(v As LoadCaseStrainPlane) As Boolean Implements IDeepEquals(Of LoadCaseStrainPlane).DeepEquals
    With v
      Return MyBase.DeepEquals(v) _
        AndAlso
        .e0 = e0 _
        AndAlso
        .phi = phi _
        AndAlso
        .theta = theta
    End With
  End Function

#End Region ' METHODS

End Class
