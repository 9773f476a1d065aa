' Holds three resistance factors for one named parameter set tied to a CSA A23.3-19 code object,
' which is stored in the base RC_Code slot. Every factor setter stores its value and raises a
' notification named after the property. Clone copies the factors and notes onto a freshly
' constructed set and clones the material data.
Imports GeneralTools

<Serializable()>
Public Class ANP_CSA_A233_19
	Inherits AnalysisParameters
	Implements IDeepEquals(Of ANP_CSA_A233_19)

	Public Property code As RCC_CSA_A233_19
		Get
			Return CType(RC_Code, RCC_CSA_A233_19)
		End Get
		Set(value As RCC_CSA_A233_19)
			RC_Code = value
		End Set
	End Property

	''' <summary>
	''' The defaults are 0.65, 0.85 and 0.75. The code setter leaves them alone, so all three keep
	''' these values until assigned.
	''' </summary>
	Private _phi_c As Double = 0.65
	Public Property phi_c() As Double
		Get
			Return _phi_c
		End Get
		Set(ByVal value As Double)
			_phi_c = value
			OnPropertyChanged("phi_c")
		End Set
	End Property

	Private _phi_s As Double = 0.85
	Public Property phi_s() As Double
		Get
			Return _phi_s
		End Get
		Set(ByVal value As Double)
			_phi_s = value
			OnPropertyChanged("phi_s")
		End Set
	End Property


	Private _phi_m As Double = 0.75
	Public Property phi_m() As Double
		Get
			Return _phi_m
		End Get
		Set(ByVal value As Double)
			_phi_m = value
			OnPropertyChanged("phi_m")
		End Set
	End Property

#Region "Constructors"

	Public Sub New(ByVal _name As String, ByVal _code As RCC_CSA_A233_19)

		code = _code
		Name = _name

	End Sub

#End Region

#Region "Functions"

	Public Overrides Function Clone() As AnalysisParameters

		Dim v As New ANP_CSA_A233_19(Name, code)
		With v
			.phi_c = phi_c
			.phi_s = phi_s
			.phi_m = phi_m
			.Notes = Notes
			.AnalysisParams_ConcreteData = Me.AnalysisParams_ConcreteData.Clone()
			.AnalysisParams_ReinforcementData = Me.AnalysisParams_ReinforcementData.Clone()
			For Each _OtherMaterial As AnalysisParametersOtherMaterial In Me.AnalysisParams_OtherMaterial
				.AnalysisParams_OtherMaterial.Add(_OtherMaterial.Clone)
			Next
		End With
		Return v

	End Function

	Public Overloads Function DeepEquals(v As ANP_CSA_A233_19) As Boolean Implements IDeepEquals(Of ANP_CSA_A233_19).DeepEquals
		With v
			' All three factors must match exactly; nothing else in the set is compared.
			If .phi_c <> Me.phi_c Then Return False
			If .phi_s <> Me.phi_s Then Return False
			If .phi_m <> Me.phi_m Then Return False
		End With
		Return True
	End Function

#End Region

End Class
