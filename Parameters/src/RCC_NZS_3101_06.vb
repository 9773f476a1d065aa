''' <summary>
''' Holds the settings for one reinforced concrete code, adding a ductility class to what
''' ReinforcedConcreteRegulation provides. The constructor tags the instance with
''' ReinforcedConcreteCode.NZS_3101_2006 and creates ULS and SLS analysis parameter objects linked
''' to this instance. Clone and DeepEquals each carry the ductility class along with the inherited
''' data.
''' </summary>
<Serializable>
Public Class RCC_NZS_3101_06

    Inherits ReinforcedConcreteRegulation
    Implements GeneralTools.IDeepEquals(Of RCC_NZS_3101_06)

    Public Enum Ductility_Class
        OrdinaryElastic
        DuctileLimited
    End Enum

    ''' <summary>
    ''' Starts at DuctileLimited, the second enum member rather than the zero-valued first, so a
    ''' fresh instance is not OrdinaryElastic.
    ''' </summary>
    Private _DuctilityClass As Ductility_Class = Ductility_Class.DuctileLimited

    Public Property DuctilityClass As Ductility_Class
        Get
            Return _DuctilityClass
        End Get
        Set(value As Ductility_Class)
            _DuctilityClass = value
            OnPropertyChanged("DuctilityClass")
        End Set
    End Property

    Sub New()
        Regulation = ReinforcedConcreteCode.NZS_3101_2006
        AnalysisParams_ULS = New ANP_NZS_3101_06("ULS", Me)
        AnalysisParams_SLS = New ANP_NZS_3101_06("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "NZS 3101 2006"
    End Function

    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        ' The copy gets clones of this instance's ULS and SLS objects and new material lists, so
        ' edits to either list on the copy leave this instance unchanged.
        Return New RCC_NZS_3101_06 With {
            .Regulation = Regulation,
            .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
            .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
            .AnalysisParams_ULS = AnalysisParams_ULS.Clone(),
            .AnalysisParams_SLS = AnalysisParams_SLS.Clone(),
            .DuctilityClass = DuctilityClass,
            .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
            .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
            .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio
        }
    End Function

    Public Overloads Function DeepEquals(v As RCC_NZS_3101_06) As Boolean Implements GeneralTools.IDeepEquals(Of RCC_NZS_3101_06).DeepEquals
        Return MyBase.DeepEquals(v) AndAlso
            v.DuctilityClass = DuctilityClass
    End Function

End Class
