Imports GeneralTools

''' <summary>
''' Parameter set with the strength reduction factors for flexure, axial tension, axial tension
''' with flexure (0.9 each) and axial compression with or without flexure (0.75, as for the
''' default spiral stirrups). Assigning code leaves them unchanged.
''' </summary>
<Serializable()>
Public Class ANP_UBC97
    Inherits AnalysisParameters
    Implements IDeepEquals(Of ANP_UBC97)

    ''' <summary>
    ''' Typed view of the base RC_Code; reads and writes both go to that one base property. CType
    ''' throws if RC_Code holds another code class, and setting it raises no change notification.
    ''' </summary>
    Public Property code As RCC_UBC97
        Get
            Return CType(RC_Code, RCC_UBC97)
        End Get
        Set(value As RCC_UBC97)
            RC_Code = value
        End Set
    End Property

    Private _phi_Flexure As Double = 0.9
    Public Property phi_Flexure() As Double
        Get
            Return _phi_Flexure
        End Get
        Set(ByVal value As Double)
            ' A notification is raised even when the value is unchanged. The name string must
            ' equal the property name, since the form binds TextBox29 to phi_Flexure by that name.
            _phi_Flexure = value
            OnPropertyChanged("phi_Flexure")
        End Set
    End Property

    Private _phi_AxialTension As Double = 0.9
    Public Property phi_AxialTension() As Double
        Get
            Return _phi_AxialTension
        End Get
        Set(ByVal value As Double)
            _phi_AxialTension = value
            OnPropertyChanged("phi_AxialTension")
        End Set
    End Property

    Private _phi_AxialTensionAndFlexure As Double = 0.9
    Public Property phi_AxialTensionAndFlexure() As Double
        Get
            Return _phi_AxialTensionAndFlexure
        End Get
        Set(ByVal value As Double)
            _phi_AxialTensionAndFlexure = value
            OnPropertyChanged("phi_AxialTensionAndFlexure")
        End Set
    End Property

    ''' <summary>
    ''' ApplyDefaultValues overwrites this factor: 0.75 when the code's StirrupType is Spirally, 0.7
    ''' for any other stirrup type, and 1.0 for a set named SLS. For example, a ULS set with tied
    ''' stirrups ends at 0.7 instead of this 0.75.
    ''' </summary>
    Private _phi_AxialCompression_Or_AxialCompressionAndFlexure As Double = 0.75
    Public Property phi_AxialCompression_Or_AxialCompressionAndFlexure() As Double
        Get
            Return _phi_AxialCompression_Or_AxialCompressionAndFlexure
        End Get
        Set(ByVal value As Double)
            _phi_AxialCompression_Or_AxialCompressionAndFlexure = value
            OnPropertyChanged("phi_AxialCompression_Or_AxialCompressionAndFlexure")
        End Set
    End Property

#Region "Constructors"

    ''' <summary>
    ''' None of the four factors is set here, so they keep their field defaults until
    ''' ApplyDefaultValues runs or a caller assigns them.
    ''' </summary>
    Public Sub New(ByVal _name As String, ByVal _code As RCC_UBC97)

        code = _code
        Name = _name

    End Sub

#End Region

#Region "Functions"

    Public Overrides Function Clone() As AnalysisParameters

        ' Each factor is copied through its setter, so the copy raises four change notifications
        ' before it is returned.
        Dim v As New ANP_UBC97(Name, code)
        With v
            .phi_Flexure = phi_Flexure
            .phi_AxialTension = phi_AxialTension
            .phi_AxialTensionAndFlexure = phi_AxialTensionAndFlexure
            .phi_AxialCompression_Or_AxialCompressionAndFlexure = phi_AxialCompression_Or_AxialCompressionAndFlexure
            .Notes = Notes
            .AnalysisParams_ConcreteData = Me.AnalysisParams_ConcreteData.Clone()
            .AnalysisParams_ReinforcementData = Me.AnalysisParams_ReinforcementData.Clone()
            ' The copy's list starts empty, so an empty source list leaves it empty, and every
            ' entry is a separate clone rather than the same object.
            For Each _OtherMaterial As AnalysisParametersOtherMaterial In Me.AnalysisParams_OtherMaterial
                .AnalysisParams_OtherMaterial.Add(_OtherMaterial.Clone)
            Next
        End With
        Return v

    End Function

    ''' <summary>
    ''' Only the four factors are compared; the base DeepEquals compares the rest.
    ''' </summary>
    Public Overloads Function DeepEquals(v As ANP_UBC97) As Boolean Implements IDeepEquals(Of ANP_UBC97).DeepEquals
        ' v must not be Nothing. The first factor that differs returns False, and the comparison
        ' is exact, so 0.9 and 0.9000001 do not match.
        With v
            If .phi_Flexure <> Me.phi_Flexure Then Return False
            If .phi_AxialTension <> Me.phi_AxialTension Then Return False
            If .phi_AxialTensionAndFlexure <> Me.phi_AxialTensionAndFlexure Then Return False
            If .phi_AxialCompression_Or_AxialCompressionAndFlexure <> Me.phi_AxialCompression_Or_AxialCompressionAndFlexure Then Return False
        End With
        Return True
    End Function

#End Region

End Class
