' Holds the Eurocode 2 partial factors and the acc and act coefficients for one named parameter
' set tied to an RCC_EUROCODE_2_2004 code object. The design situation drives the two partial
' factors: assigning it overwrites gama_c and gama_s, so a hand-set factor must be assigned after
' it. The constructor does not assign the situation, so a new set starts at 1.5 and 1.15 even when
' it is named "SLS".
Imports GeneralTools

<Serializable()>
Public Class ANP_EUROCODE_2_2004
	Inherits AnalysisParameters
	Implements IDeepEquals(Of ANP_EUROCODE_2_2004)


#Region "Properties"


	Public Enum Design_Situation As Integer
		Accidental = 0
		PersistentTransient = 1
	End Enum


	Public Property code As RCC_EUROCODE_2_2004
		Get
			Return CType(RC_Code, RCC_EUROCODE_2_2004)
		End Get
		Set(value As RCC_EUROCODE_2_2004)
			RC_Code = value
		End Set
	End Property

	Private _DesignSituation As Design_Situation = Design_Situation.PersistentTransient
	Public Property DesignSituation() As Design_Situation
		Get
			Return _DesignSituation
		End Get
		Set(ByVal value As Design_Situation)
			_DesignSituation = value

			' Worked values: Name "SLS" gives 1.0 and 1.0 in either situation; otherwise
			' PersistentTransient gives 1.5 and 1.15, and Accidental gives 1.2 and 1.0. The factor
			' notifications fire before the DesignSituation one.
			If Name = "SLS" Then
				gama_c = 1.0
				gama_s = 1.0
			Else
				If value = Design_Situation.PersistentTransient Then
					gama_c = 1.5
					gama_s = 1.15
				Else
					gama_c = 1.2
					gama_s = 1.0
				End If
			End If

			OnPropertyChanged("DesignSituation")

		End Set
	End Property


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

	''' <summary>
	''' acc and act default to 1.0, and the design-situation rule does not change them.
	''' </summary>
	Private _acc As Double = 1.0
	Public Property acc() As Double
		Get
			Return _acc
		End Get
		Set(ByVal value As Double)
			_acc = value
			OnPropertyChanged("acc")
		End Set
	End Property

	Private _act As Double = 1.0
	Public Property act() As Double
		Get
			Return _act
		End Get
		Set(ByVal value As Double)
			_act = value
			OnPropertyChanged("act")
		End Set
	End Property


#End Region

#Region "Constructors"

	Public Sub New(ByVal _name As String, ByVal _code As RCC_EUROCODE_2_2004)

		code = _code
		Name = _name

	End Sub

#End Region

#Region "Functions"

	Public Overrides Function Clone() As AnalysisParameters

		Dim v As New ANP_EUROCODE_2_2004(Name, code)
		With v
			' The situation is copied first because its setter resets both gammas; the next two
			' lines then restore the source's actual values.
			.DesignSituation = DesignSituation
			.gama_c = gama_c
			.gama_s = gama_s
			.acc = acc
			.act = act
			.Notes = Notes
			.AnalysisParams_ConcreteData = Me.AnalysisParams_ConcreteData.Clone()
			.AnalysisParams_ReinforcementData = Me.AnalysisParams_ReinforcementData.Clone()
			For Each _OtherMaterial As AnalysisParametersOtherMaterial In Me.AnalysisParams_OtherMaterial
				.AnalysisParams_OtherMaterial.Add(_OtherMaterial.Clone)
			Next
		End With
		Return v

	End Function

	Public Overloads Function DeepEquals(v As ANP_EUROCODE_2_2004) As Boolean Implements IDeepEquals(Of ANP_EUROCODE_2_2004).DeepEquals
		With v
			If .gama_c <> Me.gama_c Then Return False
			If .gama_s <> Me.gama_s Then Return False
			If .acc <> Me.acc Then Return False
			If .act <> Me.act Then Return False
			' Because the situation is also compared, two sets with equal factors but different
			' situations are unequal.
			If .DesignSituation <> Me.DesignSituation Then Return False
		End With
		Return True
	End Function

#End Region

End Class
