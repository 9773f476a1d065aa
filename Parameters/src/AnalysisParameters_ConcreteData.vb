' Stores the settings that shape the concrete stress-strain curve: the chosen compression and
' tension curve types, strain and shape parameters, and four multipliers for the confined case.
' Every setter stores its value and raises a change notification carrying the property's name, so
' bound views update. Clone and DeepEquals each cover the same eleven properties, so a property
' added here has to be added to both or copies and comparisons will leave it out.
Imports Campari.Software.Reflection
Imports GeneralTools

<Serializable()>
Public Class AnalysisParameters_ConcreteData
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of AnalysisParameters_ConcreteData)

    ''' <summary>
    ''' Each member carries a display text read through EnumDescriptionAttribute; the class is
    ''' serializable, so the stored integers 0 to 7 carry the meaning, and renumbering would change
    ''' how saved sets read.
    ''' </summary>
    Public Enum ConcreteCurve_CompressionPart As Integer

        <EnumDescriptionAttribute("Default rectangular by code for ULS")>
        Type1_Rectangular = 0
        <EnumDescriptionAttribute("Linear")>
        Type2_Triangular = 1
        <EnumDescriptionAttribute("Bilinear")>
        Type3_Bilinear = 2
        <EnumDescriptionAttribute("Parabolic-Constant")>
        Type4_ParabolicConstant = 3
        <EnumDescriptionAttribute("Parabolic-Linear")>
        Type5_ParabolicLinear = 4
        <EnumDescriptionAttribute("Eurocode 2-ULS")>
        Type6_Eurocode2 = 5
        <EnumDescriptionAttribute("Eurocode 2-SLS")>
        Type7_Eurocode2SLS = 6
        <EnumDescriptionAttribute("BS 81110-97")>
        Type8_BS81110_97 = 7

    End Enum

    ''' <summary>
    ''' There are two tension shapes, and value 0, the default, is no tension.
    ''' </summary>
    Public Enum ConcreteCurve_TensionPart As Integer

        <EnumDescriptionAttribute("No Tension")>
        Type1_NoTension = 0
        <EnumDescriptionAttribute("Linear and Drop to Zero")>
        Type2_TriangularZero = 1

    End Enum
#Region "Concrete Properties"

    ''' <summary>
    ''' With no initializer, the compression type starts at Type1_Rectangular (0) and the tension
    ''' type at Type1_NoTension.
    ''' </summary>
    Private _CurveType_Compression As ConcreteCurve_CompressionPart
    Public Property CurveType_Compression As ConcreteCurve_CompressionPart
        Get
            Return _CurveType_Compression
        End Get
        Set(value As ConcreteCurve_CompressionPart)
            _CurveType_Compression = value
            OnPropertyChanged("CurveType_Compression")
        End Set
    End Property

    Private _CurveType_Tension As ConcreteCurve_TensionPart
    Public Property CurveType_Tension As ConcreteCurve_TensionPart
        Get
            Return _CurveType_Tension
        End Get
        Set(value As ConcreteCurve_TensionPart)
            _CurveType_Tension = value
            OnPropertyChanged("CurveType_Tension")
        End Set
    End Property

    ''' <summary>
    ''' ec1, ec2, c, lamda and ecu have no initializer and start at 0.0 until the caller fills them.
    ''' </summary>
    Private _ec1 As Double
    Public Property ec1 As Double
        Get
            Return _ec1
        End Get
        Set(value As Double)
            _ec1 = value
            OnPropertyChanged("ec1")
        End Set
    End Property

    Private _ec2 As Double
    Public Property ec2 As Double
        Get
            Return _ec2
        End Get
        Set(value As Double)
            _ec2 = value
            OnPropertyChanged("ec2")
        End Set
    End Property

    Private _c As Double
    Public Property c As Double
        Get
            Return _c
        End Get
        Set(value As Double)
            _c = value
            OnPropertyChanged("c")
        End Set
    End Property

    Private _lamda As Double
    Public Property lamda As Double
        Get
            Return _lamda
        End Get
        Set(value As Double)
            _lamda = value
            OnPropertyChanged("lamda")
        End Set
    End Property

    Private _ecu As Double
    Public Property ecu As Double
        Get
            Return _ecu
        End Get
        Set(value As Double)
            _ecu = value
            OnPropertyChanged("ecu")
        End Set
    End Property

    '############################################################################################3
#End Region

#Region "Confined Properties"

    ''' <summary>
    ''' Unlike the base parameters, these four multipliers start at 1 rather than 0.
    ''' </summary>
    Private _fc_confinedFactor As Double = 1
    Public Property fc_confinedFactor As Double
        Get
            Return _fc_confinedFactor
        End Get
        Set(value As Double)
            _fc_confinedFactor = value
            OnPropertyChanged("fc_confinedFactor")
        End Set
    End Property

    Private _ec1_confinedFactor As Double = 1
    Public Property ec1_confinedFactor As Double
        Get
            Return _ec1_confinedFactor
        End Get
        Set(value As Double)
            _ec1_confinedFactor = value
            OnPropertyChanged("ec1_confinedFactor")
        End Set
    End Property

    Private _ec2_confinedFactor As Double = 1
    Public Property ec2_confinedFactor As Double
        Get
            Return _ec2_confinedFactor
        End Get
        Set(value As Double)
            _ec2_confinedFactor = value
            OnPropertyChanged("ec2_confinedFactor")
        End Set
    End Property

    Private _ecu_confinedFactor As Double = 1
    Public Property ecu_confinedFactor As Double
        Get
            Return _ecu_confinedFactor
        End Get
        Set(value As Double)
            _ecu_confinedFactor = value
            OnPropertyChanged("ecu_confinedFactor")
        End Set
    End Property


    '############################################################################################3

#End Region

    Public Function Clone() As AnalysisParameters_ConcreteData

        ' The object initializer runs each setter on the new instance, so each copied value also
        ' raises its notification there. Only enum and double values are copied, so no references
        ' are shared with the source.
        Return New AnalysisParameters_ConcreteData() With {
            .CurveType_Compression = Me.CurveType_Compression, .CurveType_Tension = Me.CurveType_Tension,
            .ec1 = Me.ec1, .ec2 = Me.ec2, .ecu = Me.ecu, .c = Me.c, .lamda = Me.lamda,
            .fc_confinedFactor = Me.fc_confinedFactor, .ec1_confinedFactor = Me.ec1_confinedFactor,
            .ec2_confinedFactor = Me.ec2_confinedFactor, .ecu_confinedFactor = Me.ecu_confinedFactor}

    End Function

    ''' <summary>
    ''' v must not be Nothing, since the With block reads its members directly. Doubles are compared
    ''' with exact &lt;&gt;, so a value of 0.1 + 0.2 against 0.3 counts as different.
    ''' </summary>
    Public Function DeepEquals(v As AnalysisParameters_ConcreteData) As Boolean Implements IDeepEquals(Of AnalysisParameters_ConcreteData).DeepEquals

        With v

            ' The first mismatch returns False; the method returns True only when all eleven
            ' properties match.
            If .CurveType_Compression <> Me.CurveType_Compression Then Return False
            If .CurveType_Tension <> Me.CurveType_Tension Then Return False
            If .ec1 <> Me.ec1 Then Return False
            If .ec2 <> Me.ec2 Then Return False
            If .ecu <> Me.ecu Then Return False
            If .c <> Me.c Then Return False
            If .lamda <> Me.lamda Then Return False
            If .fc_confinedFactor <> Me.fc_confinedFactor Then Return False
            If .ec1_confinedFactor <> Me.ec1_confinedFactor Then Return False
            If .ec2_confinedFactor <> Me.ec2_confinedFactor Then Return False
            If .ecu_confinedFactor <> Me.ecu_confinedFactor Then Return False

        End With

        Return True

    End Function
End Class
