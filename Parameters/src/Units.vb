' Holds the unit chosen for each structural quantity (force, length, area, section properties,
' rebar, moment, stress) and raises a change notification from every setter. A new instance runs
' Set_Metric_Units, so it starts from that preset rather than from the field initializers. The
' presets and CreateConsistentMetricUnits assign every quantity together, and the *_string
' properties turn the current choices into display symbols. Clone and DeepEquals handle the two
' mutable Stress members separately, copying them with Stress.clone and comparing them with
' SameTo. UnitsEnums supplies the unit enums and factories that build a fresh Stress for each
' named unit.
Imports GeneralTools

<Serializable>
Public Class Units : Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of Units)
    Public Enum UnitsType
        Metric
        US
        Custom
    End Enum
#Region "Private Implementations"
    ''' <summary>
    ''' The constructor overwrites these initial values through Set_Metric_Units, which differs
    ''' here: rebar area becomes cm2 and rebar diameter becomes mm.
    ''' </summary>
    Private _Type As UnitsType = UnitsType.Metric
    Private _Force As Parameters.UnitsEnums.Force = UnitsEnums.Force.kN
    Private _Length As Parameters.UnitsEnums.Length = UnitsEnums.Length.m
    Private _Area As Parameters.UnitsEnums.Length2 = UnitsEnums.Length2.m2
    Private _FirstInertiaMoment As UnitsEnums.Length3 = UnitsEnums.Length3.m3
    Private _SecondInertiaMoment As Parameters.UnitsEnums.Length4 = UnitsEnums.Length4.m4
    Private _SectionModuli As UnitsEnums.Length3 = UnitsEnums.Length3.m3
    Private _RebarDiameter As UnitsEnums.Length = UnitsEnums.Length.m
    Private _RebarArea As UnitsEnums.Length2 = UnitsEnums.Length2.m2
    Private _Moment_Force As Parameters.UnitsEnums.Force = UnitsEnums.Force.kN
    Private _Moment_Length As UnitsEnums.Length = UnitsEnums.Length.m
    ''' <summary>
    ''' Each factory call returns a new Stress, so instances never share a mutable stress object at
    ''' construction.
    ''' </summary>
    Private _Stress As Parameters.Stress = UnitsEnums.getStress_MPa()
    Private _ElastisityModulus As Parameters.Stress = UnitsEnums.getStress_GPa()
#End Region

#Region "Public values"
    ''' <summary>
    ''' Setting any single unit does not change Type; only the two preset methods set it, so Type
    ''' stays as it was after individual edits.
    ''' </summary>
    Public Property Type As UnitsType
        Get
            Return _Type
        End Get
        Set(ByVal value As UnitsType)
            _Type = value
            OnPropertyChanged("Type")
        End Set
    End Property
    ''' <summary>
    ''' Every setter raises the notification, even when the value is unchanged.
    ''' </summary>
    Public Property Force() As UnitsEnums.Force
        Get
            Return Me._Force
        End Get
        Set(ByVal value As UnitsEnums.Force)
            Me._Force = value
            OnPropertyChanged("Force")
        End Set
    End Property

    Public Property Length() As UnitsEnums.Length
        Get
            Return Me._Length
        End Get
        Set(ByVal value As UnitsEnums.Length)
            Me._Length = value
            OnPropertyChanged("Length")
        End Set
    End Property
    Public Property Area() As UnitsEnums.Length2
        Get
            Return Me._Area
        End Get
        Set(ByVal value As UnitsEnums.Length2)
            Me._Area = value
            OnPropertyChanged("Area")
        End Set
    End Property
    Public Property FirstInertiaMoment() As UnitsEnums.Length3
        Get
            Return Me._FirstInertiaMoment
        End Get
        Set(ByVal value As UnitsEnums.Length3)
            Me._FirstInertiaMoment = value
            OnPropertyChanged("FirstInertiaMoment")
        End Set
    End Property
    Public Property SecondInertiaMoment() As UnitsEnums.Length4
        Get
            Return Me._SecondInertiaMoment
        End Get
        Set(ByVal value As UnitsEnums.Length4)
            Me._SecondInertiaMoment = value
            OnPropertyChanged("SecondInertiaMoment")
        End Set
    End Property
    Public Property SectionModuli() As UnitsEnums.Length3
        Get
            Return Me._SectionModuli
        End Get
        Set(ByVal value As UnitsEnums.Length3)
            Me._SectionModuli = value
            OnPropertyChanged("SectionModuli")
        End Set
    End Property
    Public Property RebarDiameter() As UnitsEnums.Length
        Get
            Return Me._RebarDiameter
        End Get
        Set(ByVal value As UnitsEnums.Length)
            Me._RebarDiameter = value
            OnPropertyChanged("RebarDiameter")
        End Set
    End Property
    Public Property RebarArea() As UnitsEnums.Length2
        Get
            Return Me._RebarArea
        End Get
        Set(ByVal value As UnitsEnums.Length2)
            Me._RebarArea = value
            OnPropertyChanged("RebarArea")
        End Set
    End Property
    Public Property Moment_Force() As UnitsEnums.Force
        Get
            Return Me._Moment_Force
        End Get
        Set(ByVal value As UnitsEnums.Force)
            Me._Moment_Force = value
            OnPropertyChanged("Moment_Force")
        End Set
    End Property
    Public Property Moment_Length() As UnitsEnums.Length
        Get
            Return Me._Moment_Length
        End Get
        Set(ByVal value As UnitsEnums.Length)
            Me._Moment_Length = value
            OnPropertyChanged("Moment_Length")
        End Set
    End Property
    ''' <summary>
    ''' Stores the reference as given; later calls such as setCustom on that object change this
    ''' Units without raising a notification.
    ''' </summary>
    Public Property Stress() As Stress
        Get
            Return Me._Stress
        End Get
        Set(ByVal value As Stress)
            Me._Stress = value
            OnPropertyChanged("Stress")
        End Set
    End Property
    Public Property ElastisityModulus() As Stress
        Get
            Return Me._ElastisityModulus
        End Get
        Set(ByVal value As Stress)
            Me._ElastisityModulus = value
            OnPropertyChanged("ElastisityModulus")
        End Set
    End Property

    ''' <summary>
    ''' Every member of the enum has a case, so the empty string comes back only for integer values
    ''' cast outside the enum.
    ''' </summary>
    Private Function LengthUnits_string(u As UnitsEnums.Length) As String
        Select Case (u)
            Case UnitsEnums.Length.cm

                Return "cm"
            Case UnitsEnums.Length.ft

                Return "ft"
            Case UnitsEnums.Length.inches

                Return "in"
            Case UnitsEnums.Length.m

                Return "m"
            Case UnitsEnums.Length.mm

                Return "mm"
        End Select

        Return ""
    End Function

    Private Function Length2Units_string(u As UnitsEnums.Length2) As String
        Select Case (u)
            Case UnitsEnums.Length2.cm2

                Return "cm2"
            Case UnitsEnums.Length2.ft2

                Return "ft2"
            Case UnitsEnums.Length2.inches2

                Return "in2"
            Case UnitsEnums.Length2.m2

                Return "m2"
            Case UnitsEnums.Length2.mm2

                Return "mm2"
        End Select

        Return ""
    End Function

    Private Function Length3Units_string(u As UnitsEnums.Length3) As String
        Select Case (u)
            Case UnitsEnums.Length3.cm3

                Return "cm3"
            Case UnitsEnums.Length3.ft3

                Return "ft3"
            Case UnitsEnums.Length3.inches3

                Return "in3"
            Case UnitsEnums.Length3.m3

                Return "m3"
            Case UnitsEnums.Length3.mm3

                Return "mm3"
        End Select

        Return ""
    End Function

    Private Function Length4Units_string(u As UnitsEnums.Length4) As String
        Select Case (u)

            Case UnitsEnums.Length4.cm4

                Return "cm4"
            Case UnitsEnums.Length4.ft4

                Return "ft4"
            Case UnitsEnums.Length4.inches4

                Return "in4"
            Case UnitsEnums.Length4.m4

                Return "m4"
            Case UnitsEnums.Length4.mm4

                Return "mm4"
        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Covers the gravitational units kgf and Tonf as well as the SI and US ones.
    ''' </summary>
    Private Function ForceUnits_string(u As UnitsEnums.Force) As String
        Select Case (u)
            Case UnitsEnums.Force.kgf

                Return "kgf"
            Case UnitsEnums.Force.kip

                Return "kip"
            Case UnitsEnums.Force.kN

                Return "kN"
            Case UnitsEnums.Force.lb

                Return "lb"
            Case UnitsEnums.Force.N

                Return "N"
            Case UnitsEnums.Force.Tonf

                Return "Tonf"
        End Select

        Return ""
    End Function

    ''' <summary>
    ''' Custom mode builds the symbol from its parts: kN with mm2 gives "kN/mm2". Named mode uses
    ''' the fixed symbol, so a named GPa prints "GPa", not "kN/mm2".
    ''' </summary>
    Private Function StressUnits_string(u As Stress) As String
        If u.isCustom Then
            Return ForceUnits_string(u.getForceUnit) + "/" + Length2Units_string(u.getAreaUnit)
        End If

        Select Case (u.nonCustomStress)
            Case Parameters.Stress.nonCustomStressUnit.GPa

                Return "GPa"
            Case Parameters.Stress.nonCustomStressUnit.kPa

                Return "kPa"
            Case Parameters.Stress.nonCustomStressUnit.ksi

                Return "ksi"
            Case Parameters.Stress.nonCustomStressUnit.MPa

                Return "MPa"
            Case Parameters.Stress.nonCustomStressUnit.Pa

                Return "Pa"
            Case Parameters.Stress.nonCustomStressUnit.psi

                Return "psi"
        End Select

        Return ""
    End Function

    Public ReadOnly Property Force_string() As String
        Get
            Return ForceUnits_string(Force)
        End Get
    End Property

    Public ReadOnly Property Length_string() As String
        Get
            Return LengthUnits_string(Length)
        End Get
    End Property

    Public ReadOnly Property Area_string() As String
        Get
            Return Length2Units_string(Area)
        End Get
    End Property

    Public ReadOnly Property FirstInertiaMoment_string() As String
        Get
            Return Length3Units_string(FirstInertiaMoment)
        End Get
    End Property

    Public ReadOnly Property SecondInertiaMoment_string() As String
        Get
            Return Length4Units_string(SecondInertiaMoment)
        End Get
    End Property

    Public ReadOnly Property SectionModuli_string() As String
        Get
            Return Length3Units_string(SectionModuli)
        End Get
    End Property

    Public ReadOnly Property RebarDiameter_string() As String
        Get
            Return LengthUnits_string(RebarDiameter)
        End Get
    End Property

    Public ReadOnly Property RebarArea_string() As String
        Get
            Return Length2Units_string(RebarArea)
        End Get
    End Property

    ''' <summary>
    ''' Joins the two symbols with no separator: kN and m give "kNm", and kip and ft give "kipft".
    ''' </summary>
    Public ReadOnly Property Moment_string() As String
        Get
            Return ForceUnits_string(Moment_Force) + LengthUnits_string(Moment_Length)
        End Get
    End Property

    ''' <summary>
    ''' Built from Moment_Length, not Length; under the US preset this gives "1/ft" even though
    ''' lengths are in inches.
    ''' </summary>
    Public ReadOnly Property Curvature_string() As String
        Get
            Return "1/" + LengthUnits_string(Moment_Length)
        End Get
    End Property

    Public ReadOnly Property Stress_string() As String
        Get
            Return StressUnits_string(Stress)
        End Get
    End Property

    Public ReadOnly Property ElastisityModulus_string() As String
        Get
            Return StressUnits_string(ElastisityModulus)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Returns a new instance and leaves this one unchanged. Type stays Metric from the
    ''' constructor. Every unit is based on kN and m, and both stress members are kPa (kN/m2), so
    ''' values in these units combine without scale factors. This differs from the metric preset,
    ''' which uses MPa, GPa, cm2 and mm.
    ''' </summary>
    Public Function CreateConsistentMetricUnits() As Units
        Return New Units With {
            .Force = UnitsEnums.Force.kN,
            .Length = UnitsEnums.Length.m,
            .Stress = UnitsEnums.getStress_kPa(),
            .ElastisityModulus = UnitsEnums.getStress_kPa(),
            .Area = UnitsEnums.Length2.m2,
            .FirstInertiaMoment = UnitsEnums.Length3.m3,
            .Moment_Length = UnitsEnums.Length.m,
            .RebarArea = UnitsEnums.Length2.m2,
            .RebarDiameter = UnitsEnums.Length.m,
            .SecondInertiaMoment = UnitsEnums.Length4.m4,
            .SectionModuli = UnitsEnums.Length3.m3,
            .Moment_Force = UnitsEnums.Force.kN
        }
    End Function

    ''' <summary>
    ''' Each assignment goes through its setter, so one call raises thirteen notifications. Moments
    ''' use kip with ft while lengths and section properties use inches, and stress and elasticity
    ''' modulus are both ksi.
    ''' </summary>
    Public Sub Set_US_Units()
        Me.Type = UnitsType.US
        Me.Area = UnitsEnums.Length2.inches2
        Me.ElastisityModulus = UnitsEnums.getStress_ksi()
        Me.FirstInertiaMoment = UnitsEnums.Length3.inches3
        Me.Force = UnitsEnums.Force.kip
        Me.Length = UnitsEnums.Length.inches
        Me.Moment_Force = UnitsEnums.Force.kip
        Me.Moment_Length = UnitsEnums.Length.ft
        Me.RebarArea = UnitsEnums.Length2.inches2
        Me.RebarDiameter = UnitsEnums.Length.inches
        Me.SecondInertiaMoment = UnitsEnums.Length4.inches4
        Me.SectionModuli = UnitsEnums.Length3.inches3
        Me.Stress = UnitsEnums.getStress_ksi()
    End Sub

    ''' <summary>
    ''' Mixes scales: section properties are in m, but rebar area is in cm2 and rebar diameter in
    ''' mm; stress is MPa while elasticity modulus is GPa.
    ''' </summary>
    Public Sub Set_Metric_Units()
        Me.Type = UnitsType.Metric
        Me.Area = UnitsEnums.Length2.m2
        Me.ElastisityModulus = UnitsEnums.getStress_GPa()
        Me.FirstInertiaMoment = UnitsEnums.Length3.m3
        Me.Force = UnitsEnums.Force.kN
        Me.Length = UnitsEnums.Length.m
        Me.Moment_Force = UnitsEnums.Force.kN
        Me.Moment_Length = UnitsEnums.Length.m
        Me.RebarArea = UnitsEnums.Length2.cm2
        Me.RebarDiameter = UnitsEnums.Length.mm
        Me.SecondInertiaMoment = UnitsEnums.Length4.m4
        Me.SectionModuli = UnitsEnums.Length3.m3
        Me.Stress = UnitsEnums.getStress_MPa()
    End Sub

    ''' <summary>
    ''' Enum members copy by value. Each Stress member ends up as its own clone, so changing the
    ''' copy's stress units does not affect this instance.
    ''' </summary>
    Public Function Clone() As Units
        Dim clon As New Units()
        clon.Type = Type
        clon.Length = Length
        clon.Force = Force
        clon.Area = Area
        clon.ElastisityModulus = ElastisityModulus
        clon.ElastisityModulus = ElastisityModulus.clone()
        clon.FirstInertiaMoment = FirstInertiaMoment
        clon.Moment_Force = Moment_Force
        clon.Moment_Length = Moment_Length
        clon.RebarArea = RebarArea
        clon.RebarDiameter = RebarDiameter
        clon.SecondInertiaMoment = SecondInertiaMoment
        clon.SectionModuli = SectionModuli
        clon.Stress = Stress
        clon.Stress = Stress.clone()
        Return clon
    End Function

    ''' <summary>
    ''' Stress members are compared with SameTo rather than by reference, so two separately built
    ''' MPa objects match. A Nothing argument throws NullReferenceException when v.Type is read.
    ''' </summary>
    Public Function DeepEquals(v As Units) As Boolean Implements IDeepEquals(Of Units).DeepEquals
        Return (v.Type = Me.Type) AndAlso
                (v.Length = Me.Length) AndAlso
                (v.Force = Me.Force) AndAlso
                (v.Area = Me.Area) AndAlso
                (v.ElastisityModulus.SameTo(Me.ElastisityModulus)) AndAlso
                (v.FirstInertiaMoment = Me.FirstInertiaMoment) AndAlso
                (v.Moment_Force = Me.Moment_Force) AndAlso
                (v.Moment_Length = Me.Moment_Length) AndAlso
                (v.RebarArea = Me.RebarArea) AndAlso
                (v.RebarDiameter = Me.RebarDiameter) AndAlso
                (v.SecondInertiaMoment = Me.SecondInertiaMoment) AndAlso
                (v.SectionModuli = Me.SectionModuli) AndAlso
                (v.Stress.SameTo(Me.Stress))

    End Function

    ''' <summary>
    ''' Applies the metric preset over the field initializers.
    ''' </summary>
    Public Sub New()
        Me.Set_Metric_Units()
    End Sub

End Class

''' <summary>
''' Nested enums are reached as UnitsEnums.Force, UnitsEnums.Length and so on; Length2, Length3 and
''' Length4 are the area, first-moment and second-moment units.
''' </summary>
Public Class UnitsEnums
Public Enum Force
    N
    kN
    kip
    lb
    kgf
    Tonf
End Enum

Public Enum Length
    inches
    ft
    mm
    m
    cm
End Enum

Public Enum Length2
    inches2
    ft2
    mm2
    m2
    cm2
End Enum

Public Enum Length3
    inches3
    ft3
    mm3
    m3
    cm3
End Enum

Public Enum Length4
    inches4
    ft4
    mm4
    m4
    cm4
End Enum

Public Enum Angle
    rad
    degrees
End Enum

''' <summary>
''' Each factory builds a new Stress in named mode. Callers can change the result without affecting
''' other holders.
''' </summary>
Public Shared Function getStress_GPa() As Stress
    Dim s As New Stress()
    s.setNonCustom(Stress.nonCustomStressUnit.GPa)
    Return s
End Function

Public Shared Function getStress_MPa() As Stress
    Dim s As New Stress()
    s.setNonCustom(Stress.nonCustomStressUnit.MPa)
    Return s
End Function

Public Shared Function getStress_kPa() As Stress
    Dim s As New Stress()
    s.setNonCustom(Stress.nonCustomStressUnit.kPa)
    Return s
End Function

Public Shared Function getStress_Pa() As Stress
    Dim s As New Stress()
    s.setNonCustom(Stress.nonCustomStressUnit.Pa)
    Return s
End Function

Public Shared Function getStress_psi() As Stress
    Dim s As New Stress()
    s.setNonCustom(Stress.nonCustomStressUnit.psi)
    Return s
End Function

Public Shared Function getStress_ksi() As Stress
    Dim s As New Stress()
    s.setNonCustom(Stress.nonCustomStressUnit.ksi)
    Return s
End Function

End Class
