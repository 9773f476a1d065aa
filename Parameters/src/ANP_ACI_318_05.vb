' Holds the analysis factors for one named ULS or SLS parameter set tied to an ACI 318-05 code
' object, which is stored in the base RC_Code slot and read back through a typed cast. Assigning
' the code derives the compression-controlled factor from Name and the code's stirrup type, so
' Name has to be in place first. Clone rebuilds through the constructor and then copies its own
' factors over the derived one.
Imports GeneralTools

<Serializable()>
Public Class ANP_ACI_318_05
    Inherits AnalysisParameters
    Implements IDeepEquals(Of ANP_ACI_318_05)

    Public Property code As RCC_ACI_318_05
        Get
            Return CType(RC_Code, RCC_ACI_318_05)
        End Get
        Set(value As RCC_ACI_318_05)
            RC_Code = value
            ' Worked values: Name "SLS" gives 1.0 whatever the stirrups; otherwise Spirally gives
            ' 0.75 and any other stirrup type 0.65. Assigning through the property raises the
            ' change notification.
            If Name = "SLS" Then
                phi_CompressionControlled = 1.0
            Else

                Select Case value.StirrupType
                    Case RCC_ACI_318_05.Stirrup_Type.Spirally
                        phi_CompressionControlled = 0.75
                    Case Else
                        phi_CompressionControlled = 0.65
                End Select
            End If
        End Set
    End Property


    ''' <summary>
    ''' This 0.75 initializer is replaced as soon as the constructor assigns the code.
    ''' </summary>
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


    ''' <summary>
    ''' The code setter does not touch this factor, so it stays 0.9 until assigned.
    ''' </summary>
    Private _phi_TensionControlled As Double = 0.9

    Public Property phi_TensionControlled() As Double
        Get
            Return _phi_TensionControlled
        End Get
        Set(ByVal value As Double)
            _phi_TensionControlled = value
            OnPropertyChanged("phi_TensionControlled")
        End Set
    End Property


#Region "Constructors"

    ''' <summary>
    ''' Name is set before the code, so the "SLS" test in the code setter sees _name and a new
    ''' "SLS" set starts with the factor 1.0.
    ''' </summary>
    Public Sub New(ByVal _name As String, ByVal _code As RCC_ACI_318_05)

        Name = _name
        code = _code

    End Sub

#End Region

#Region "Functions"

    Public Overrides Function Clone() As AnalysisParameters

        Dim v As New ANP_ACI_318_05(Name, code)
        With v
            ' Copied after New has already derived the factor from the code, so an edited value in
            ' the source survives in the copy.
            .phi_CompressionControlled = phi_CompressionControlled
            .phi_TensionControlled = phi_TensionControlled
            .Notes = Notes
            .AnalysisParams_ConcreteData = Me.AnalysisParams_ConcreteData.Clone()
            .AnalysisParams_ReinforcementData = Me.AnalysisParams_ReinforcementData.Clone()
            For Each _OtherMaterial As AnalysisParametersOtherMaterial In Me.AnalysisParams_OtherMaterial
                .AnalysisParams_OtherMaterial.Add(_OtherMaterial.Clone)
            Next
        End With
        Return v

    End Function

    Public Overloads Function DeepEquals(v As ANP_ACI_318_05) As Boolean Implements IDeepEquals(Of ANP_ACI_318_05).DeepEquals
        With v
            ' Only the two factors are compared; name, code, notes and material data do not affect
            ' the result.
            If .phi_CompressionControlled <> Me.phi_CompressionControlled Then Return False
            If .phi_TensionControlled <> Me.phi_TensionControlled Then Return False
        End With
        Return True
    End Function

#End Region

End Class
