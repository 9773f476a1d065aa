' Stores the parameters of a moment-curvature load case: the curve type, a custom moment angle in
' degrees, the bilinearized slope of the cracking branch, the value to vary, and its lists of
' axial force and reinforcement ratio values. Every setter except Type raises a property change
' through the inherited notifier. Type and Variation are coupled, since the Axial type clears an
' AxialForce variation. Clone and DeepEquals extend the base Name and AnalysisParamsName handling
' with all these fields.
Imports GeneralTools

<Serializable>
Public Class LoadCaseMomentCurvature
  Inherits Loadcase
  Implements IDeepEquals(Of LoadCaseMomentCurvature)

#Region "Enums"

  ''' <summary>
  ''' Moment-Curvature types
  ''' </summary>
  Enum MomentCurvatureType
    Axial
    AboutY
    AboutZ
  End Enum

  ''' <summary>
  ''' Value that is varied to obtain the moment curvature curve
  ''' </summary>
  Enum ValueToVary
    ReinforcementRatio
    AxialForce
    NoVariation
  End Enum

#End Region ' ENUMS

#Region "Fields"

  Private _CustomAngle As Double

  ''' <summary>
  ''' Bilinearized slope of the cracking branch
  ''' </summary>
  Private _SecondBranch_BilinearizedSlope As Double = 0.0

  Private _Variation As ValueToVary = ValueToVary.NoVariation

#End Region ' FIELDS

#Region "Properties"

  ''' <summary>
  ''' Direction of the moment in degrees
  ''' </summary>
  Property CustomAngle() As Double
    Set(ByVal newval As Double)

      _CustomAngle = newval

      OnPropertyChanged("CustomAngle")
    End Set
    Get
      Return _CustomAngle
    End Get
  End Property

  ''' <summary>
  ''' Bilinearized slope of the cracking branch
  ''' </summary>
  Property SecondBranch_BilinearizedSlope() As Double
    Set(ByVal newval As Double)

      _SecondBranch_BilinearizedSlope = newval

      OnPropertyChanged("SecondBranch_BilinearizedSlope")
    End Set
    Get
      Return _SecondBranch_BilinearizedSlope
    End Get
  End Property

  ''' <summary>
  ''' Value of N or My to be varied in order to obtain the moment curvature curve
  ''' </summary>
  Property Variation() As ValueToVary
    Set(ByVal newval As ValueToVary)

      _Variation = newval

      OnPropertyChanged("Variation")

    End Set
    Get
      Return _Variation
    End Get
  End Property

  ''' <summary>
  ''' Defaults to AboutY while Variation defaults to NoVariation, so a new instance starts in a
  ''' combination the Type setter leaves alone.
  ''' </summary>
  Private _Type As MomentCurvatureType = MomentCurvatureType.AboutY

  Property Type() As MomentCurvatureType
    Set(ByVal newval As MomentCurvatureType)

      _Type = newval

      ' Only the Axial type resets an AxialForce variation to NoVariation. It writes the field
      ' directly, so no Variation change is raised; AboutY and AboutZ leave the variation
      ' unchanged.
      If newval = MomentCurvatureType.Axial AndAlso Variation = ValueToVary.AxialForce _
        Then _Variation = ValueToVary.NoVariation

    End Set
    Get
      Return _Type
    End Get
  End Property

#End Region ' PROPERTIES

  Public AxialForceValues As New List(Of Double)
  Public ReinforcementRatioValues As New List(Of Double)

#Region "Methods"

  ''' <summary>
  ''' The lists are copied into new List instances. Assigning Type before Variation keeps the copied
  ''' Variation even when Type is Axial, since the clone's Variation is still NoVariation when
  ''' Type's setter runs.
  ''' </summary>
  Public Overrides Function Clone() As Loadcase

    Return New LoadCaseMomentCurvature With
      {
      .Name = Name,
      .AnalysisParamsName = AnalysisParamsName,
      .CustomAngle = CustomAngle,
      .SecondBranch_BilinearizedSlope = SecondBranch_BilinearizedSlope,
      .AxialForceValues = New List(Of Double)(AxialForceValues),
      .ReinforcementRatioValues = New List(Of Double)(ReinforcementRatioValues),
      .Type = Type,
      .Variation = Variation
      }
  End Function

  ''' <summary>
  ''' Base fields are compared first and the chain stops at the first mismatch. The Doubles use
  ''' exact equality, so an angle computed as 0.1+0.2 does not equal one entered as 0.3.
  ''' </summary>
  Public Overloads Function DeepEquals(v As LoadCaseMomentCurvature) As Boolean Implements IDeepEquals(Of LoadCaseMomentCurvature).DeepEquals
    With v
      Return MyBase.DeepEquals(v) _
        AndAlso
        .CustomAngle = CustomAngle _
        AndAlso
        .SecondBranch_BilinearizedSlope = SecondBranch_BilinearizedSlope _
        AndAlso
        .Type = Type _
        AndAlso
        .Variation = Variation _
        AndAlso
        Tools.CompareLists_ofDouble(.AxialForceValues, AxialForceValues) _
        AndAlso
        Tools.CompareLists_ofDouble(.ReinforcementRatioValues, ReinforcementRatioValues)
    End With

  End Function

#End Region ' METHODS

End Class
