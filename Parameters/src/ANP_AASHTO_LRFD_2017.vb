Imports GeneralTools

''' <summary>
''' Parameter set with the resistance factors for tension-controlled (0.9) and
''' compression-controlled (0.75) sections. Assigning code leaves them unchanged.
''' </summary>
<Serializable()>
Public Class ANP_AASHTO_LRFD_2017
    Inherits AnalysisParameters
    Implements IDeepEquals(Of ANP_AASHTO_LRFD_2017)

    ''' <summary>
    ''' The property is a typed view of RC_Code in the base class. The getter's CType throws if
    ''' RC_Code holds a different code type.
    ''' </summary>
    Public Property code As RCC_AASHTO_LRFD_2017
        Get
            Return CType(RC_Code, RCC_AASHTO_LRFD_2017)
        End Get
        Set(value As RCC_AASHTO_LRFD_2017)
            RC_Code = value
        End Set
    End Property

    ''' <summary>
    ''' The tension-controlled factor starts at 0.9 and the compression-controlled one at 0.75. Both
    ''' stay at these values until they are set.
    ''' </summary>
    Private _phi_TensionControlled As Double = 0.9
    Public Property phi_TensionControlled() As Double
        Get
            Return _phi_TensionControlled
        End Get
        Set(ByVal value As Double)
            _phi_TensionControlled = value
            ' The event is raised after the field is stored, so listeners read the new value.
            OnPropertyChanged("phi_TensionControlled")
        End Set
    End Property

    Private _phi_CompressionControlled As Double = 0.75
    Public Property phi_CompressionControlled() As Double
        Get
            Return _phi_CompressionControlled
        End Get
        Set(ByVal value As Double)
            _phi_CompressionControlled = value
            OnPropertyChanged("phi_CompressionControlled")
        End Set
    End Property

#Region "Constructors"

    Public Sub New(ByVal _name As String, ByVal _code As RCC_AASHTO_LRFD_2017)

        ' The code is assigned through the property, which stores it in the base class's RC_Code.
        code = _code
        Name = _name

    End Sub

#End Region

#Region "Functions"

    Public Overrides Function Clone() As AnalysisParameters

        ' The copy gets the same code reference and name through the constructor. Factors, notes
        ' and per-material parameter sets are copied after that.
        Dim v As New ANP_AASHTO_LRFD_2017(Name, code)
        With v
            .phi_TensionControlled = phi_TensionControlled
            .phi_CompressionControlled = phi_CompressionControlled
            .Notes = Notes
            .AnalysisParams_ConcreteData = Me.AnalysisParams_ConcreteData.Clone()
            .AnalysisParams_ReinforcementData = Me.AnalysisParams_ReinforcementData.Clone()
            ' Other-material entries are cloned one by one into the new instance's list, so the
            ' two instances do not share those entries.
            For Each _OtherMaterial As AnalysisParametersOtherMaterial In Me.AnalysisParams_OtherMaterial
                .AnalysisParams_OtherMaterial.Add(_OtherMaterial.Clone)
            Next
        End With
        Return v

    End Function

    ''' <summary>
    ''' Only the two factors are compared; the base DeepEquals compares the rest.
    ''' </summary>
    Public Overloads Function DeepEquals(v As ANP_AASHTO_LRFD_2017) As Boolean Implements IDeepEquals(Of ANP_AASHTO_LRFD_2017).DeepEquals
        With v
            ' The factors are compared exactly as doubles, with no tolerance.
            If .phi_TensionControlled <> Me.phi_TensionControlled Then Return False
            If .phi_CompressionControlled <> Me.phi_CompressionControlled Then Return False
        End With
        Return True
    End Function

#End Region

End Class
