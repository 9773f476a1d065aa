' Holds the bending and compression strength factors for one named parameter set tied to an NZS
' 3101 2006 code object, which is kept in the base RC_Code slot and returned through a typed cast.
' Each factor setter stores its value and raises a change notification named after the property.
' Clone makes a new set from the same name and code, then copies the factors and notes and clones
' the material data into it.
Imports GeneralTools

<Serializable()>
Public Class ANP_NZS_3101_06
    Inherits AnalysisParameters
    Implements IDeepEquals(Of ANP_NZS_3101_06)


    Public Property code As RCC_NZS_3101_06
        Get
            Return CType(RC_Code, RCC_NZS_3101_06)
        End Get
        Set(value As RCC_NZS_3101_06)
            RC_Code = value
        End Set
    End Property

    ''' <summary>
    ''' Both factors default to 0.85 and are independent of each other; the code setter does not
    ''' touch either.
    ''' </summary>
    Private _phi_Bending As Double = 0.85
    Public Property phi_Bending() As Double
        Get
            Return _phi_Bending
        End Get
        Set(ByVal value As Double)
            _phi_Bending = value
            OnPropertyChanged("phi_Bending")
        End Set
    End Property

    Private _phi_Compression As Double = 0.85
    Public Property phi_Compression() As Double
        Get
            Return _phi_Compression
        End Get
        Set(ByVal value As Double)
            _phi_Compression = value
            OnPropertyChanged("phi_Compression")
        End Set
    End Property

#Region "Constructors"

    Public Sub New(ByVal _name As String, ByVal _code As RCC_NZS_3101_06)

        code = _code
        Name = _name

    End Sub

#End Region

#Region "Functions"

    Public Overrides Function Clone() As AnalysisParameters

        Dim v As New ANP_NZS_3101_06(Name, code)
        With v
            ' The constructor derives nothing from the code here, so copying the factors
            ' afterwards simply carries the source values over.
            .phi_Bending = phi_Bending
            .phi_Compression = phi_Compression
            .Notes = Notes
            .AnalysisParams_ConcreteData = Me.AnalysisParams_ConcreteData.Clone()
            .AnalysisParams_ReinforcementData = Me.AnalysisParams_ReinforcementData.Clone()
            For Each _OtherMaterial As AnalysisParametersOtherMaterial In Me.AnalysisParams_OtherMaterial
                .AnalysisParams_OtherMaterial.Add(_OtherMaterial.Clone)
            Next
        End With
        Return v

    End Function

    Public Overloads Function DeepEquals(v As ANP_NZS_3101_06) As Boolean Implements IDeepEquals(Of ANP_NZS_3101_06).DeepEquals
        With v
            ' Only the two factors are compared; name, code and material data play no part.
            If .phi_Bending <> Me.phi_Bending Then Return False
            If .phi_Compression <> Me.phi_Compression Then Return False
        End With
        Return True
    End Function

#End Region

End Class
