' Holds per-design-code settings for reinforced concrete. An abstract base stores the code
' identifier, the concrete and reinforcement material lists, the two analysis parameter objects
' and optional user-defined reinforcement ratio limits. Each subclass adds its own code-specific
' options. Every subclass constructor sets Regulation, and all but RCC_None also create two
' analysis parameter objects labelled "ULS" and "SLS" bound to the new instance. Clone builds a
' new subclass instance and overwrites its members with this instance's values, and each subclass
' DeepEquals adds its own options to the base comparison.
Imports GeneralTools
<Serializable()>
Public MustInherit Class ReinforcedConcreteRegulation
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of ReinforcedConcreteRegulation)

    ' Code
    Public Regulation As ReinforcedConcreteCode
    ''' <summary>
    ''' Public fields rather than notifying properties, so replacing or editing these lists raises
    ''' no change notification.
    ''' </summary>
    Public ConcreteList As New List(Of ConcreteMaterial)
    Public ReinforcementList As New List(Of ReinforcementMaterial)
    ''' <summary>
    ''' Left as Nothing by the base and by RCC_None. The other subclasses assign both in their
    ''' constructors.
    ''' </summary>
    Public AnalysisParams_ULS As AnalysisParameters
    Public AnalysisParams_SLS As AnalysisParameters

#Region "Reinforcement Ratio Limits"
    ' Reinforcement Ratio Limits
    Public Enum ReinforcementRatioLimits_Type
        ''' <summary>
        ''' Members get implicit values 0 and 1, so reordering them would change what stored values
        ''' mean.
        ''' </summary>
        DefaultByCode
        UserDefined
    End Enum

    Private _ReinforcementRatioLimitsType As ReinforcementRatioLimits_Type = ReinforcementRatioLimits_Type.DefaultByCode
    Public Property ReinforcementRatioLimitsType As ReinforcementRatioLimits_Type
        Set(ByVal value As ReinforcementRatioLimits_Type)
            _ReinforcementRatioLimitsType = value
            OnPropertyChanged("ReinforcementRatioLimitsType")
        End Set
        Get
            Return _ReinforcementRatioLimitsType
        End Get
    End Property

    ''' <summary>
    ''' Defaults to 0.008 against a default maximum of 0.04. Nothing in these setters keeps the
    ''' minimum below the maximum.
    ''' </summary>
    Private _UserDefined_MinReinfRatio As Double = 0.008
    Public Property UserDefined_MinReinfRatio As Double
        Set(ByVal value As Double)
            _UserDefined_MinReinfRatio = value
            OnPropertyChanged("UserDefined_MinReinfRatio")
        End Set
        Get
            Return _UserDefined_MinReinfRatio
        End Get
    End Property

    Private _UserDefined_MaxReinfRatio As Double = 0.04
    Public Property UserDefined_MaxReinfRatio As Double
        Set(ByVal value As Double)
            _UserDefined_MaxReinfRatio = value
            OnPropertyChanged("UserDefined_MaxReinfRatio")
        End Set
        Get
            Return _UserDefined_MaxReinfRatio
        End Get
    End Property
#End Region

    Public MustOverride Function name() As String
    Public MustOverride Function Clone() As ReinforcedConcreteRegulation
    ''' <summary>
    ''' Protected, so only subclasses construct instances; each subclass constructor is what sets
    ''' Regulation.
    ''' </summary>
    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Compares the code, both material lists via Tools.CompareLists, and the ratio-limit settings.
    ''' The analysis parameter objects are not compared, so instances differing only there count as
    ''' equal. A Nothing argument throws on the first member read.
    ''' </summary>
    Overloads Function DeepEquals(ByVal v As ReinforcedConcreteRegulation) As Boolean Implements IDeepEquals(Of ReinforcedConcreteRegulation).DeepEquals
        With v

            Return .Regulation = Regulation _
                        AndAlso Tools.CompareLists(.ConcreteList, ConcreteList) _
                        AndAlso Tools.CompareLists(.ReinforcementList, ReinforcementList) _
                        AndAlso .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType _
                        AndAlso .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio _
                        AndAlso .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio

        End With
    End Function
End Class

<Serializable()>
Public Class RCC_None
    Inherits ReinforcedConcreteRegulation
    Implements IDeepEquals(Of RCC_None)

    ''' <summary>
    ''' Creates no analysis parameter objects, so both stay Nothing for this subclass and its
    ''' clones.
    ''' </summary>
    Public Sub New()
        Regulation = ReinforcedConcreteCode.None
    End Sub

    Public Overrides Function name() As String
        Return "None"
    End Function

    ''' <summary>
    ''' The new lists hold references to the same material objects. A clone can add or remove
    ''' entries without affecting this instance, but it shares the materials themselves.
    ''' </summary>
    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        Return New RCC_None With {.Regulation = Regulation,
                                .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
                                .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
                                .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
                                .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
                                .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio}
    End Function

    Overloads Function DeepEquals(ByVal v As RCC_None) As Boolean Implements IDeepEquals(Of RCC_None).DeepEquals
        With v

            Return MyBase.DeepEquals(v)

        End With
    End Function
End Class


<Serializable()>
Public Class RCC_AASHTO_LRFD_2017
    Inherits ReinforcedConcreteRegulation
    Implements IDeepEquals(Of RCC_AASHTO_LRFD_2017)

    ' Design Situation
    Public Enum Design_Situation
        SeismicZone_1_or_NonSeismicLoad
        SesmicZone_2
        SesmicZone_3_4
    End Enum

    ''' <summary>
    ''' Defaults to the first enum member.
    ''' </summary>
    Private _DesignSituation As Design_Situation = Design_Situation.SeismicZone_1_or_NonSeismicLoad
    Public Property DesignSituation As Design_Situation
        Get
            Return _DesignSituation
        End Get
        Set(ByVal value As Design_Situation)
            _DesignSituation = value
            OnPropertyChanged("DesignSituation")
        End Set
    End Property

    ' Stirrup type
    Public Enum Stirrup_Type
        Spirally
        Tied
    End Enum

    Private _StirrupType As Stirrup_Type = Stirrup_Type.Spirally
    Public Property StirrupType As Stirrup_Type
        Get
            Return _StirrupType
        End Get
        Set(ByVal value As Stirrup_Type)
            _StirrupType = value
            OnPropertyChanged("StirrupType")
        End Set
    End Property

    ''' <summary>
    ''' Passing Me gives each analysis parameter object a reference to the regulation being built;
    ''' the string labels tell the two sets apart.
    ''' </summary>
    Public Sub New()
        Regulation = ReinforcedConcreteCode.AASHTO_LRFD_2017

        AnalysisParams_ULS = New ANP_AASHTO_LRFD_2017("ULS", Me)
        AnalysisParams_SLS = New ANP_AASHTO_LRFD_2017("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "AASHTO LRFD 2017"
    End Function

    ''' <summary>
    ''' The constructor first builds fresh analysis parameter objects for the new instance, and the
    ''' initializer then replaces them with clones of this instance's objects.
    ''' </summary>
    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        Return New RCC_AASHTO_LRFD_2017 With {.Regulation = Regulation,
                                            .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
                                            .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
                                            .AnalysisParams_ULS = AnalysisParams_ULS.Clone,
                                            .AnalysisParams_SLS = AnalysisParams_SLS.Clone,
                                            .DesignSituation = DesignSituation,
                                            .StirrupType = StirrupType,
                                            .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
                                            .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
                                            .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio}
    End Function

    ''' <summary>
    ''' Base comparison first, then the two subclass options; AndAlso stops at the first mismatch.
    ''' </summary>
    Overloads Function DeepEquals(ByVal v As RCC_AASHTO_LRFD_2017) As Boolean Implements IDeepEquals(Of RCC_AASHTO_LRFD_2017).DeepEquals
        With v

            Return MyBase.DeepEquals(v) _
                AndAlso .DesignSituation = DesignSituation _
                AndAlso .StirrupType = StirrupType

        End With
    End Function
End Class

<Serializable()>
Public Class RCC_UBC97
    Inherits ReinforcedConcreteRegulation
    Implements IDeepEquals(Of RCC_UBC97)


    ' Stirrup type
    Public Enum Stirrup_Type
        Spirally
        Tied
    End Enum

    ''' <summary>
    ''' Defaults to Spirally.
    ''' </summary>
    Private _StirrupType As Stirrup_Type = Stirrup_Type.Spirally
    Public Property StirrupType As Stirrup_Type
        Get
            Return _StirrupType
        End Get
        Set(ByVal value As Stirrup_Type)
            _StirrupType = value
            OnPropertyChanged("StirrupType")
        End Set
    End Property

    ' Frame type
    Public Enum Frame_Type
        Ordinary_Intermediate
        Special
    End Enum

    Private _FrameType As Frame_Type = Frame_Type.Ordinary_Intermediate
    Public Property FrameType As Frame_Type
        Get
            Return _FrameType
        End Get
        Set(ByVal value As Frame_Type)
            _FrameType = value
            OnPropertyChanged("FrameType")
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as the other code-specific constructors: identifier first, then the two
    ''' labelled parameter objects bound to this instance.
    ''' </summary>
    Public Sub New()
        Regulation = ReinforcedConcreteCode.UBC97
        AnalysisParams_ULS = New ANP_UBC97("ULS", Me)
        AnalysisParams_SLS = New ANP_UBC97("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "UBC 1997"
    End Function

    ''' <summary>
    ''' Lists are copied shallowly as in the other clones, while the analysis parameter objects are
    ''' cloned.
    ''' </summary>
    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        Return New RCC_UBC97 With {
            .Regulation = Regulation,
            .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
            .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
            .AnalysisParams_ULS = AnalysisParams_ULS.Clone,
            .AnalysisParams_SLS = AnalysisParams_SLS.Clone,
            .StirrupType = StirrupType,
            .FrameType = FrameType,
            .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
            .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
            .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio}
    End Function

    ''' <summary>
    ''' Adds stirrup and frame type to the base comparison.
    ''' </summary>
    Overloads Function DeepEquals(ByVal v As RCC_UBC97) As Boolean Implements IDeepEquals(Of RCC_UBC97).DeepEquals
        With v

            Return MyBase.DeepEquals(v) _
                AndAlso .StirrupType = StirrupType _
                AndAlso .FrameType = FrameType

        End With
    End Function
End Class

<Serializable()>
Public Class RCC_AS_3600_18
    Inherits ReinforcedConcreteRegulation
    Implements IDeepEquals(Of RCC_AS_3600_18)

    ' Frame type
    Public Enum Frame_Type
        Ordinary_Intermediate
        Special
    End Enum

    ' Class definition
    Public Enum Reinforcement_Ductility_Class
        Class_N
        Class_L
    End Enum

    ''' <summary>
    ''' Defaults to Class_N.
    ''' </summary>
    Private _ReinforcementDuctilityClass As Reinforcement_Ductility_Class = Reinforcement_Ductility_Class.Class_N
    Public Property ReinforcementDuctilityClass As Reinforcement_Ductility_Class
        Get
            Return _ReinforcementDuctilityClass
        End Get
        Set(ByVal value As Reinforcement_Ductility_Class)
            _ReinforcementDuctilityClass = value
            OnPropertyChanged("ReinforcementDuctilityClass")
        End Set
    End Property

    Public Sub New()
        Regulation = ReinforcedConcreteCode.AS_3600_18
        AnalysisParams_ULS = New ANP_AS_3600_18("ULS", Me)
        AnalysisParams_SLS = New ANP_AS_3600_18("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "AS 3600 2018"
    End Function

    ''' <summary>
    ''' Copies the ductility class and the shared base members; the lists hold the same material
    ''' objects as this instance.
    ''' </summary>
    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        Return New RCC_AS_3600_18 With {
            .Regulation = Regulation,
            .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
            .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
            .AnalysisParams_ULS = AnalysisParams_ULS.Clone,
            .AnalysisParams_SLS = AnalysisParams_SLS.Clone,
            .ReinforcementDuctilityClass = ReinforcementDuctilityClass,
            .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
            .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
            .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio}
    End Function

    Overloads Function DeepEquals(ByVal v As RCC_AS_3600_18) As Boolean Implements IDeepEquals(Of RCC_AS_3600_18).DeepEquals
        With v

            Return MyBase.DeepEquals(v) _
                AndAlso .ReinforcementDuctilityClass = ReinforcementDuctilityClass

        End With
    End Function
End Class


<Serializable()>
Public Class RCC_IS_456_2000
    Inherits ReinforcedConcreteRegulation
    Implements IDeepEquals(Of RCC_IS_456_2000)

    ' Stirrup type (There is no data on flexural reinforcement ductility)
    Public Enum Stirrup_Type
        Spirally
        Tied
    End Enum

    ''' <summary>
    ''' Defaults to Spirally; this is the only option the subclass adds to the base settings.
    ''' </summary>
    Private _StirrupType As Stirrup_Type = Stirrup_Type.Spirally
    Public Property StirrupType As Stirrup_Type
        Get
            Return _StirrupType
        End Get
        Set(ByVal value As Stirrup_Type)
            _StirrupType = value
            OnPropertyChanged("StirrupType")
        End Set
    End Property

    Public Sub New()
        Regulation = ReinforcedConcreteCode.IS_456_2000
        AnalysisParams_ULS = New ANP_IS_456_2000("ULS", Me)
        AnalysisParams_SLS = New ANP_IS_456_2000("SLS", Me)
    End Sub

    Public Overrides Function name() As String
        Return "IS 456 2000"
    End Function

    ''' <summary>
    ''' Replaces the constructor's analysis parameter objects with clones of this instance's, and
    ''' copies the lists shallowly.
    ''' </summary>
    Public Overrides Function Clone() As ReinforcedConcreteRegulation
        Return New RCC_IS_456_2000 With {
            .Regulation = Regulation,
            .ConcreteList = New List(Of ConcreteMaterial)(ConcreteList),
            .ReinforcementList = New List(Of ReinforcementMaterial)(ReinforcementList),
            .AnalysisParams_ULS = AnalysisParams_ULS.Clone,
            .AnalysisParams_SLS = AnalysisParams_SLS.Clone,
            .StirrupType = StirrupType,
            .ReinforcementRatioLimitsType = ReinforcementRatioLimitsType,
            .UserDefined_MaxReinfRatio = UserDefined_MaxReinfRatio,
            .UserDefined_MinReinfRatio = UserDefined_MinReinfRatio}
    End Function

    ''' <summary>
    ''' Adds only the stirrup type to the base comparison.
    ''' </summary>
    Overloads Function DeepEquals(ByVal v As RCC_IS_456_2000) As Boolean Implements IDeepEquals(Of RCC_IS_456_2000).DeepEquals
        With v

            Return MyBase.DeepEquals(v) _
                AndAlso .StirrupType = StirrupType

        End With
    End Function
End Class
