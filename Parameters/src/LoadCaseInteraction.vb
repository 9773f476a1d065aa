' Holds the settings of an interaction-domain load case on top of the shared name and analysis
' parameters: which interaction is computed, which value is varied, and the lists of axial force
' and reinforcement ratio values. Type and Variation are coupled, because choosing NMy or NMz
' clears an AxialForce variation. Clone and DeepEquals both extend the base members with these
' fields.
Imports GeneralTools
<Serializable>
Public Class LoadCaseInteraction
  Inherits Loadcase
  Implements IDeepEquals(Of LoadCaseInteraction)

#Region "Enums"

  ''' <summary>
  ''' Interaction types
  ''' </summary>
  Enum InteractionType
    MyMz
    NMy
    NMz
  End Enum

  ''' <summary>
  ''' Value that is varied to obtain the interaction domain
  ''' </summary>
  Enum ValueToVary
    ReinforcementRatio
    AxialForce
    NoVariation
  End Enum

#End Region ' ENUMS

#Region "Fields"

  Private _Type As InteractionType = InteractionType.NMy

  Private _Variation As ValueToVary = ValueToVary.NoVariation

#End Region ' FIELDS

#Region "Properties"

  Property Type() As InteractionType
    Set(ByVal newval As InteractionType)

      _Type = newval

      ' When the new type is NMy or NMz, an AxialForce variation is reset to NoVariation through
      ' the field, so no Variation change notification is raised; MyMz keeps the variation.
      If (newval = InteractionType.NMy Or newval = InteractionType.NMz) _
        AndAlso Variation = ValueToVary.AxialForce _
          Then _Variation = ValueToVary.NoVariation

    End Set
    Get
      Return _Type
    End Get
  End Property

  Property Variation() As ValueToVary
    Set(ByVal newval As ValueToVary)

      _Variation = newval

      OnPropertyChanged("Variation")

    End Set
    Get
      Return _Variation
    End Get
  End Property

#End Region ' PROPERTIES

#Region "Methods"

  Public AxialForceValues As New List(Of Double)
  Public ReinforcementRatioValues As New List(Of Double)

  ''' <summary>
  ''' The value lists are copied into new lists so the clone can be edited on its own. Type is
  ''' assigned before Variation, so Type's reset runs against the clone's default NoVariation and
  ''' the copied Variation survives.
  ''' </summary>
  Public Overrides Function Clone() As Loadcase
    Return New LoadCaseInteraction With
      {
      .Name = Name,
      .AnalysisParamsName = AnalysisParamsName,
      .AxialForceValues = New List(Of Double)(AxialForceValues),
      .ReinforcementRatioValues = New List(Of Double)(ReinforcementRatioValues),
      .Type = Type,
      .Variation = Variation
      }
  End Function

  ''' <summary>
  ''' Equal only when the base name fields, both enums and both value lists match; evaluation stops
  ''' at the first difference.
  ''' </summary>
  Public Overloads Function DeepEquals(v As LoadCaseInteraction) As Boolean _
    Implements IDeepEquals(Of LoadCaseInteraction).DeepEquals
    With v
      Return MyBase.DeepEquals(v) _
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
