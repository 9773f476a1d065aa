' Holds the concrete and steel partial factors for one named parameter set tied to a BS 8110-97
' code object, which is kept in the base RC_Code slot and returned through a typed cast. Clone
' builds a new set from the same name and code, then copies the factors and notes and clones the
' material data.
Imports GeneralTools

<Serializable()>
Public Class ANP_BS_8110_97
	Inherits AnalysisParameters
	Implements IDeepEquals(Of ANP_BS_8110_97)

	Public Property code As RCC_BS_8110_97
		Get
			Return CType(RC_Code, RCC_BS_8110_97)
		End Get
		Set(value As RCC_BS_8110_97)
			RC_Code = value
		End Set
	End Property

	''' <summary>
	''' The defaults are 1.5 for concrete and 1.15 for steel, and nothing here derives them from the
	''' code.
	''' </summary>
	Private _gama_c As Double = 1.5
	Public Property gama_c() As Double
		Get
			Return _gama_c
		End Get
		Set(ByVal value As Double)
			_gama_c = value
			OnPropertyChanged("gama_c")
		End Set
	End Property

	Private _gama_s As Double = 1.15
	Public Property gama_s() As Double
		Get
			Return _gama_s
		End Get
		Set(ByVal value As Double)
			_gama_s = value
			OnPropertyChanged("gama_s")
		End Set
	End Property

#Region "Constructors"

	Public Sub New(ByVal _name As String, ByVal _code As RCC_BS_8110_97)

		code = _code
		Name = _name

	End Sub

#End Region

#Region "Functions"

	Public Overrides Function Clone() As AnalysisParameters

		Dim v As New ANP_BS_8110_97(Name, code)
		With v
			.gama_c = gama_c
			.gama_s = gama_s
			.Notes = Notes
			.AnalysisParams_ConcreteData = Me.AnalysisParams_ConcreteData.Clone()
			.AnalysisParams_ReinforcementData = Me.AnalysisParams_ReinforcementData.Clone()
			For Each _OtherMaterial As AnalysisParametersOtherMaterial In Me.AnalysisParams_OtherMaterial
				.AnalysisParams_OtherMaterial.Add(_OtherMaterial.Clone)
			Next
		End With
		Return v

	End Function

	Public Overloads Function DeepEquals(v As ANP_BS_8110_97) As Boolean Implements IDeepEquals(Of ANP_BS_8110_97).DeepEquals
		With v
			' Equality rests on the two factors alone.
			If .gama_c <> Me.gama_c Then Return False
			If .gama_s <> Me.gama_s Then Return False
		End With
		Return True
	End Function

#End Region

End Class
