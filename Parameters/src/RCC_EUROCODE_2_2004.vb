''' <summary>
''' Holds the settings for one reinforced concrete code with nothing added to
''' ReinforcedConcreteRegulation. The constructor selects EUROCODE_2_2004 and builds a ULS and an
''' SLS analysis parameter object, each handed this instance.
''' </summary>
<Serializable>
Public Class RCC_EUROCODE_2_2004

    Inherits ReinforcedConcreteRegulation
    Implements GeneralTools.IDeepEquals(Of RCC_EUROCODE_2_2004)

    Sub New()
        Regulation = ReinforcedConcreteCode.EUROCODE_2_2004
        AnalysisParams_ULS = New ANP_EUROCODE_2_2004("ULS", Me)
        AnalysisParams_SLS = New ANP_EUROCODE_2_2004("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "EUROCODE 2 2004"
    End Function

    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        ' Fresh lists and cloned analysis parameters keep the copy's list contents and parameter
        ' objects apart from this instance's.
        Return New RCC_EUROCODE_2_2004 With {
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

    Public Overloads Function DeepEquals(v As RCC_EUROCODE_2_2004) As Boolean Implements GeneralTools.IDeepEquals(Of RCC_EUROCODE_2_2004).DeepEquals
        ' Only the base comparison applies, as this class has no state of its own.
        Return MyBase.DeepEquals(v)
    End Function

End Class
