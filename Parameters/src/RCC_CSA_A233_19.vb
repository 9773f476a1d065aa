''' <summary>
''' Holds the settings for one reinforced concrete code, extending ReinforcedConcreteRegulation with
''' a stirrup type and a frame type whose choices are Conventional_ModeratelyDuctile and Ductile.
''' The constructor tags the instance with ReinforcedConcreteCode.CSA_A233_19 and creates separate
''' ULS and SLS analysis parameter objects tied to this instance. Clone and DeepEquals each handle
''' the two added settings beside the inherited data.
''' </summary>
<Serializable>
Public Class RCC_CSA_A233_19

    Inherits ReinforcedConcreteRegulation
    Implements GeneralTools.IDeepEquals(Of RCC_CSA_A233_19)

    Public Enum Stirrup_Type
        Spirally
        Tied
    End Enum

    Public Enum Frame_Type
        Conventional_ModeratelyDuctile
        Ductile
    End Enum

    ''' <summary>
    ''' A new instance starts as Spirally and Conventional_ModeratelyDuctile; Clone replaces both
    ''' through the notifying setters.
    ''' </summary>
    Private _StirrupType As Stirrup_Type = Stirrup_Type.Spirally
    Private _FrameType As Frame_Type = Frame_Type.Conventional_ModeratelyDuctile

    Public Property StirrupType As Stirrup_Type
        Get
            Return _StirrupType
        End Get
        Set(value As Stirrup_Type)
            _StirrupType = value
            OnPropertyChanged("StirrupType")
        End Set
    End Property

    Public Property FrameType As Frame_Type
        Get
            Return _FrameType
        End Get
        Set(value As Frame_Type)
            _FrameType = value
            OnPropertyChanged("FrameType")
        End Set
    End Property

    Sub New()
        Regulation = ReinforcedConcreteCode.CSA_A233_19
        AnalysisParams_ULS = New ANP_CSA_A233_19("ULS", Me)
        AnalysisParams_SLS = New ANP_CSA_A233_19("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "CSA A23.3 2019"
    End Function

    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        ' The constructor's own ULS and SLS objects are discarded in favour of clones of this
        ' instance's, and the lists are copied into new lists, so adding or removing materials on
        ' the copy does not touch this instance.
        Return New RCC_CSA_A233_19 With {
            .Regulation = Regulation,
            .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
            .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
            .AnalysisParams_ULS = AnalysisParams_ULS.Clone(),
            .AnalysisParams_SLS = AnalysisParams_SLS.Clone(),
            .StirrupType = StirrupType,
            .FrameType = FrameType,
            .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
            .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
            .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio
        }
    End Function

    Public Overloads Function DeepEquals(v As RCC_CSA_A233_19) As Boolean Implements GeneralTools.IDeepEquals(Of RCC_CSA_A233_19).DeepEquals
        Return MyBase.DeepEquals(v) AndAlso
            v.StirrupType = StirrupType AndAlso
            v.FrameType = FrameType
    End Function

End Class
