''' <summary>
''' Holds the settings for one reinforced concrete code with no fields beyond those of
''' ReinforcedConcreteRegulation. The constructor sets the code to BS_8110_97 and gives the ULS and
''' SLS analysis parameters their own objects, each linked back to this instance.
''' </summary>
<Serializable>
Public Class RCC_BS_8110_97

    Inherits ReinforcedConcreteRegulation
    Implements GeneralTools.IDeepEquals(Of RCC_BS_8110_97)

    Sub New()
        Regulation = ReinforcedConcreteCode.BS_8110_97
        AnalysisParams_ULS = New ANP_BS_8110_97("ULS", Me)
        AnalysisParams_SLS = New ANP_BS_8110_97("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "BS 8110 1997"
    End Function

    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        ' Replaces the constructor's analysis parameter objects with clones of this instance's and
        ' copies both material lists into new lists, so list edits on the copy stay separate.
        Return New RCC_BS_8110_97 With {
            .Regulation = Regulation,
            .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
            .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
            .AnalysisParams_ULS = AnalysisParams_ULS.Clone(),
            .AnalysisParams_SLS = AnalysisParams_SLS.Clone(),
            .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
            .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
            .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio
        }
    End Function

    Public Overloads Function DeepEquals(v As RCC_BS_8110_97) As Boolean Implements GeneralTools.IDeepEquals(Of RCC_BS_8110_97).DeepEquals
        Return MyBase.DeepEquals(v)
    End Function

End Class
