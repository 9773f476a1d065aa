' Stores the settings that shape the reinforcement stress-strain curve: the curve type, a switch
' for ignoring the compressive branch, optional stress and strain limits in tension and
' compression, and the values esu, E, hE and hf. Each limit is a pair of a Boolean switch and a
' numeric value. Setters store the value and raise a notification named after the property. Clone
' and DeepEquals both cover all fourteen properties in the same order, so a new property must be
' added to both.
Imports Campari.Software.Reflection
Imports GeneralTools

<Serializable()>
Public Class AnalysisParameters_ReinforcementData
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of AnalysisParameters_ReinforcementData)

    ''' <summary>
    ''' The enum is stored as the integers 0 and 1 in this serializable class, so reordering the
    ''' members would change what saved sets mean.
    ''' </summary>
    Public Enum ReinforcementCurve As Integer

        <EnumDescriptionAttribute("Linear-Constant")>
        Type1_LinearConstant = 0
        <EnumDescriptionAttribute("Bilinear")>
        Type2_LinearLinear = 1

    End Enum

#Region "Reinforecement Properties"

    ''' <summary>
    ''' With no initializer, the curve starts as Type1_LinearConstant (0).
    ''' </summary>
    Private _CurveType As ReinforcementCurve
    Public Property CurveType As ReinforcementCurve
        Get
            Return _CurveType
        End Get
        Set(value As ReinforcementCurve)
            _CurveType = value
            OnPropertyChanged("CurveType")
        End Set
    End Property

    ''' <summary>
    ''' Every Boolean here starts False, so a new instance has all five switches off.
    ''' </summary>
    Private _IgnoreCompressivePart As Boolean
    Public Property IgnoreCompressivePart As Boolean
        Get
            Return _IgnoreCompressivePart
        End Get
        Set(value As Boolean)
            _IgnoreCompressivePart = value
            OnPropertyChanged("IgnoreCompressivePart")
        End Set
    End Property

    ''' <summary>
    ''' A switch and its limit are independent fields: turning the switch off leaves the limit value
    ''' in place, and that value is still copied and compared.
    ''' </summary>
    Private _Apply_Limit_stress_tension As Boolean
    Public Property Apply_Limit_stress_tension As Boolean
        Get
            Return _Apply_Limit_stress_tension
        End Get
        Set(value As Boolean)
            _Apply_Limit_stress_tension = value
            OnPropertyChanged("Apply_Limit_stress_tension")
        End Set
    End Property

    ''' <summary>
    ''' The limit values and the material values below start at 0.0 until assigned.
    ''' </summary>
    Private _Limit_stress_tension As Double
    Public Property Limit_stress_tension As Double
        Get
            Return _Limit_stress_tension
        End Get
        Set(value As Double)
            _Limit_stress_tension = value
            OnPropertyChanged("Limit_stress_tension")
        End Set
    End Property

    Private _Apply_Limit_strain_tension As Boolean
    Public Property Apply_Limit_strain_tension As Boolean
        Get
            Return _Apply_Limit_strain_tension
        End Get
        Set(value As Boolean)
            _Apply_Limit_strain_tension = value
            OnPropertyChanged("Apply_Limit_strain_tension")
        End Set
    End Property

    Private _Limit_strain_tension As Double
    Public Property Limit_strain_tension As Double
        Get
            Return _Limit_strain_tension
        End Get
        Set(value As Double)
            _Limit_strain_tension = value
            OnPropertyChanged("Limit_strain_tension")
        End Set
    End Property

    ''' <summary>
    ''' The compression pair follows the same switch-and-value pattern as the tension pair, with its
    ''' own separate fields.
    ''' </summary>
    Private _Apply_Limit_stress_compression As Boolean
    Public Property Apply_Limit_stress_compression As Boolean
        Get
            Return _Apply_Limit_stress_compression
        End Get
        Set(value As Boolean)
            _Apply_Limit_stress_compression = value
            OnPropertyChanged("Apply_Limit_stress_compression")
        End Set
    End Property

    Private _Limit_stress_compression As Double
    Public Property Limit_stress_compression As Double
        Get
            Return _Limit_stress_compression
        End Get
        Set(value As Double)
            _Limit_stress_compression = value
            OnPropertyChanged("Limit_stress_compression")
        End Set
    End Property

    Private _Apply_Limit_strain_compression As Boolean
    Public Property Apply_Limit_strain_compression As Boolean
        Get
            Return _Apply_Limit_strain_compression
        End Get
        Set(value As Boolean)
            _Apply_Limit_strain_compression = value
            OnPropertyChanged("Apply_Limit_strain_compression")
        End Set
    End Property

    Private _Limit_strain_compression As Double
    Public Property Limit_strain_compression As Double
        Get
            Return _Limit_strain_compression
        End Get
        Set(value As Double)
            _Limit_strain_compression = value
            OnPropertyChanged("Limit_strain_compression")
        End Set
    End Property

    ''' <summary>
    ''' esu, E, hE and hf have no initializer and start at 0.0 until the caller fills them.
    ''' </summary>
    Private _esu As Double
    Public Property esu As Double
        Get
            Return _esu
        End Get
        Set(value As Double)
            _esu = value
            OnPropertyChanged("esu")
        End Set
    End Property

    Private _E As Double
    Public Property E As Double
        Get
            Return _E
        End Get
        Set(value As Double)
            _E = value
            OnPropertyChanged("E")
        End Set
    End Property

    Private _hE As Double
    Public Property hE As Double
        Get
            Return _hE
        End Get
        Set(value As Double)
            _hE = value
            OnPropertyChanged("hE")
        End Set
    End Property

    Private _hf As Double
    Public Property hf As Double
        Get
            Return _hf
        End Get
        Set(value As Double)
            _hf = value
            OnPropertyChanged("hf")
        End Set
    End Property
#End Region

    Public Function Clone() As AnalysisParameters_ReinforcementData

        ' The copy is built with an object initializer, which runs every setter on the new
        ' instance and raises its notifications there. All fields are Booleans, doubles or an
        ' enum, so the copy shares no state with the source.
        Return New AnalysisParameters_ReinforcementData() With {
            .CurveType = Me.CurveType, .IgnoreCompressivePart = Me.IgnoreCompressivePart,
            .Apply_Limit_stress_tension = Me.Apply_Limit_stress_tension, .Limit_stress_tension = Me.Limit_stress_tension,
            .Apply_Limit_strain_tension = Me.Apply_Limit_strain_tension, .Limit_strain_tension = Me.Limit_strain_tension,
            .Apply_Limit_stress_compression = Me.Apply_Limit_stress_compression, .Limit_stress_compression = Me.Limit_stress_compression,
            .Apply_Limit_strain_compression = Me.Apply_Limit_strain_compression, .Limit_strain_compression = Me.Limit_strain_compression,
            .esu = Me.esu, .E = Me.E, .hE = Me.hE, .hf = Me.hf}

    End Function

    ''' <summary>
    ''' v must not be Nothing. Comparison stops at the first difference, and doubles must match
    ''' exactly under &lt;&gt;.
    ''' </summary>
    Public Function DeepEquals(v As AnalysisParameters_ReinforcementData) As Boolean Implements IDeepEquals(Of AnalysisParameters_ReinforcementData).DeepEquals

        With v

            If .CurveType <> Me.CurveType Then Return False
            If .IgnoreCompressivePart <> Me.IgnoreCompressivePart Then Return False
            If .Apply_Limit_stress_tension <> Me.Apply_Limit_stress_tension Then Return False
            ' A limit is compared even when its switch is False, so two sets that both have the
            ' tension stress switch off but limits of 400 and 500 are unequal.
            If .Limit_stress_tension <> Me.Limit_stress_tension Then Return False
            If .Apply_Limit_strain_tension <> Me.Apply_Limit_strain_tension Then Return False
            If .Limit_strain_tension <> Me.Limit_strain_tension Then Return False
            If .Apply_Limit_stress_compression <> Me.Apply_Limit_stress_compression Then Return False
            If .Limit_stress_compression <> Me.Limit_stress_compression Then Return False
            If .Apply_Limit_strain_compression <> Me.Apply_Limit_strain_compression Then Return False
            If .Limit_strain_compression <> Me.Limit_strain_compression Then Return False
            ' The four material values end the check; reaching Return True means all fourteen
            ' fields matched.
            If .esu <> Me.esu Then Return False
            If .E <> Me.E Then Return False
            If .hE <> Me.hE Then Return False
            If .hf <> Me.hf Then Return False

        End With

        Return True

    End Function

End Class
