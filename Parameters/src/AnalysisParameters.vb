Imports GeneralTools

''' <summary>
''' Base of every analysis parameter set (ANP_*): the set's name and notes, the code it belongs to,
''' and the concrete, reinforcement and other-material settings used by the analyses. Each code
''' adds its own safety or reduction factors in its subclass.
''' </summary>
<Serializable()>
Public MustInherit Class AnalysisParameters
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of AnalysisParameters)

    Private _Name As String = ""
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Private _Notes As String = ""
    Public Property Notes As String
        Get
            Return _Notes
        End Get
        Set(value As String)
            _Notes = value
            OnPropertyChanged("Notes")
        End Set
    End Property

    ''' <summary>
    ''' The code this set was made for. Each subclass exposes it typed as its own code class.
    ''' </summary>
    Public Property RC_Code As ReinforcedConcreteRegulation

    Public AnalysisParams_ConcreteData As New AnalysisParameters_ConcreteData
    Public AnalysisParams_ReinforcementData As New AnalysisParameters_ReinforcementData
    ''' <summary>
    ''' One entry per other material, matched by MaterialName.
    ''' </summary>
    Public AnalysisParams_OtherMaterial As New List(Of AnalysisParametersOtherMaterial)

    Protected Sub New()
    End Sub

    Public MustOverride Function Clone() As AnalysisParameters

    ''' <summary>
    ''' Compares the shared settings here and then the code's own factors through the subclass's
    ''' DeepEquals. Sets of different codes are never equal. v must not be Nothing.
    ''' </summary>
    Public Overloads Function DeepEquals(v As AnalysisParameters) As Boolean Implements IDeepEquals(Of AnalysisParameters).DeepEquals
        If v.GetType() IsNot Me.GetType() Then Return False
        With v
            If .Name <> Me.Name Then Return False
            If .Notes <> Me.Notes Then Return False
            If Not .AnalysisParams_ConcreteData.DeepEquals(Me.AnalysisParams_ConcreteData) Then Return False
            If Not .AnalysisParams_ReinforcementData.DeepEquals(Me.AnalysisParams_ReinforcementData) Then Return False
            If Not Tools.CompareLists(.AnalysisParams_OtherMaterial, Me.AnalysisParams_OtherMaterial) Then Return False
        End With

        ' The subclass implements IDeepEquals of its own type for its factors.
        Dim ownComparison As Type = GetType(IDeepEquals(Of )).MakeGenericType(Me.GetType())
        If Not ownComparison.IsInstanceOfType(Me) Then Return True
        Return CBool(ownComparison.GetMethod("DeepEquals").Invoke(Me, New Object() {v}))
    End Function

    ''' <summary>
    ''' Sets the code's default values: the safety or reduction factors (1.0 for a set named
    ''' "SLS"), the concrete strains and stress block for the lowest concrete strength minFc (given
    ''' in units.Stress), and the reinforcement modulus (in units.ElastisityModulus), ultimate
    ''' strain and hardening ratio. The curve types, the limits and the other materials are kept.
    ''' </summary>
    Public Sub ApplyDefaultValues(code As ReinforcedConcreteCode, minFc As Double, units As Units)
        Dim sls As Boolean = (Name = "SLS")
        Dim fc As Double = UnitsConverter.ConvertStress(minFc, units.Stress, UnitsEnums.getStress_MPa)

        ' Safety and strength reduction factors
        If TypeOf Me Is ANP_ACI_318_05 Then
            With DirectCast(Me, ANP_ACI_318_05)
                .phi_TensionControlled = If(sls, 1.0, 0.9)
                .phi_CompressionControlled = If(sls, 1.0, If(.code.StirrupType = RCC_ACI_318_05.Stirrup_Type.Spirally, 0.75, 0.65))
            End With
        ElseIf TypeOf Me Is ANP_AASHTO_LRFD_2017 Then
            With DirectCast(Me, ANP_AASHTO_LRFD_2017)
                .phi_TensionControlled = If(sls, 1.0, 0.9)
                .phi_CompressionControlled = If(sls, 1.0, 0.75)
            End With
        ElseIf TypeOf Me Is ANP_AS_3600_18 Then
            With DirectCast(Me, ANP_AS_3600_18)
                .phi_TensionControlled = If(sls, 1.0, 0.85)
                .phi_CompressionControlled = If(sls, 1.0, 0.65)
            End With
        ElseIf TypeOf Me Is ANP_UBC97 Then
            With DirectCast(Me, ANP_UBC97)
                .phi_Flexure = If(sls, 1.0, 0.9)
                .phi_AxialTension = If(sls, 1.0, 0.9)
                .phi_AxialTensionAndFlexure = If(sls, 1.0, 0.9)
                .phi_AxialCompression_Or_AxialCompressionAndFlexure = If(sls, 1.0, If(.code.StirrupType = RCC_UBC97.Stirrup_Type.Spirally, 0.75, 0.7))
            End With
        ElseIf TypeOf Me Is ANP_CSA_A233_19 Then
            With DirectCast(Me, ANP_CSA_A233_19)
                .phi_c = If(sls, 1.0, 0.65)
                .phi_s = If(sls, 1.0, 0.85)
                .phi_m = If(sls, 1.0, 0.75)
            End With
        ElseIf TypeOf Me Is ANP_NZS_3101_06 Then
            With DirectCast(Me, ANP_NZS_3101_06)
                .phi_Bending = If(sls, 1.0, 0.85)
                .phi_Compression = If(sls, 1.0, 0.85)
            End With
        ElseIf TypeOf Me Is ANP_EUROCODE_2_2004 Then
            With DirectCast(Me, ANP_EUROCODE_2_2004)
                ' The DesignSituation setter sets gama_c and gama_s for the situation and for SLS.
                .DesignSituation = .DesignSituation
                .acc = 1.0
                .act = 1.0
            End With
        ElseIf TypeOf Me Is ANP_BS_8110_97 Then
            With DirectCast(Me, ANP_BS_8110_97)
                .gama_c = If(sls, 1.0, 1.5)
                .gama_s = If(sls, 1.0, 1.15)
            End With
        ElseIf TypeOf Me Is ANP_CP_65_1999 Then
            With DirectCast(Me, ANP_CP_65_1999)
                .gama_c = If(sls, 1.0, 1.5)
                .gama_s = If(sls, 1.0, 1.15)
            End With
        ElseIf TypeOf Me Is ANP_IS_456_2000 Then
            With DirectCast(Me, ANP_IS_456_2000)
                .gama_c = If(sls, 1.0, 1.5)
                .gama_s = If(sls, 1.0, 1.15)
            End With
        End If

        ' Concrete: compression strains are negative. c and lamda give the rectangular block
        ' (stress c*fcd over the depth lamda*x).
        Dim ec2 As Double = -0.002
        Dim ecu As Double = -0.003
        Dim c As Double = 0.85
        Dim lamda As Double = 0.85
        Select Case code
            Case ReinforcedConcreteCode.EUROCODE_2_2004, ReinforcedConcreteCode.None
                ' EN 1992-1-1 Table 3.1 and 3.1.7(3); acc is applied through fcd.
                ec2 = If(fc <= 50, -0.002, -(2.0 + 0.085 * (fc - 50) ^ 0.53) / 1000)
                ecu = If(fc <= 50, -0.0035, -(2.6 + 35 * ((90 - fc) / 100) ^ 4) / 1000)
                lamda = If(fc <= 50, 0.8, 0.8 - (fc - 50) / 400)
                c = If(fc <= 50, 1.0, 1.0 - (fc - 50) / 200)
            Case ReinforcedConcreteCode.ACI_318_19, ReinforcedConcreteCode.AASHTO_LRFD_2017, ReinforcedConcreteCode.UBC97
                lamda = Math.Min(0.85, Math.Max(0.65, 0.85 - 0.05 * (fc - 28) / 7))
            Case ReinforcedConcreteCode.CSA_A233_19
                ecu = -0.0035
                c = Math.Max(0.67, 0.85 - 0.0015 * fc)
                lamda = Math.Max(0.67, 0.97 - 0.0025 * fc)
            Case ReinforcedConcreteCode.AS_3600_18
                c = Math.Min(0.85, Math.Max(0.67, 0.85 - 0.0015 * fc))
                lamda = Math.Min(0.85, Math.Max(0.67, 0.97 - 0.0025 * fc))
            Case ReinforcedConcreteCode.NZS_3101_2006
                c = If(fc <= 55, 0.85, Math.Max(0.75, 0.85 - 0.004 * (fc - 55)))
                lamda = If(fc <= 30, 0.85, Math.Max(0.65, 0.85 - 0.008 * (fc - 30)))
            Case ReinforcedConcreteCode.BS_8110_97, ReinforcedConcreteCode.CP_65_1999
                ecu = -0.0035
                c = 0.67
                lamda = 0.9
            Case ReinforcedConcreteCode.IS_456_2000
                ecu = -0.0035
                c = 0.67
                lamda = 0.8
        End Select

        With AnalysisParams_ConcreteData
            .ec2 = ec2
            .ecu = ecu
            ' Strain at peak stress of the EN 1992-1-1 Table 3.1 curve, with fcm = fck + 8 MPa.
            .ec1 = If(code = ReinforcedConcreteCode.EUROCODE_2_2004 OrElse code = ReinforcedConcreteCode.None, -Math.Min(2.8, 0.7 * Math.Max(fc + 8, 0) ^ 0.31) / 1000, ec2)
            .c = c
            .lamda = lamda
            .fc_confinedFactor = 1
            .ec1_confinedFactor = 1
            .ec2_confinedFactor = 1
            .ecu_confinedFactor = 1
        End With

        With AnalysisParams_ReinforcementData
            .E = UnitsConverter.ConvertStress(200000, UnitsEnums.getStress_MPa, units.ElastisityModulus)
            .esu = 0.01
            .hf = If(code = ReinforcedConcreteCode.EUROCODE_2_2004, 1.08, 1.0)
        End With
    End Sub

End Class
