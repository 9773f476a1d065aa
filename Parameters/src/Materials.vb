' Defines solver settings and material models for a section calculation. CalculationParameters
' holds iteration limits, tolerances, interaction step counts and the load application point, and
' can be copied and compared field by field. MaterialBaseClass carries the identity data every
' material shares. OtherMaterial adds a list of stress–strain segments, and LinearMaterial and
' BilinearMaterial rebuild that list through CreateStressStrainCurve whenever one of their
' parameters is set. Every property setter stores the value and then raises OnPropertyChanged with
' the property name. The curve classes need units assigned before any parameter setter runs,
' because rebuilding the curve reads the unit settings.
Imports System.ComponentModel
Imports System.Drawing
Imports GeneralTools

''' <summary>
''' Solver and design settings whose field initializers are the defaults a new instance starts with,
''' such as 500 iterations and a relative target error of 0.001. Clone and DeepEquals each list
''' every property by hand, so a new property has to be added to both. If it is left out, copies
''' drop it and comparisons ignore it.
''' </summary>
<Serializable()> Public Class CalculationParameters
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of CalculationParameters)

    Public Enum Loads_Application_Point
        AxesOrigin
        Centroid
        PlasticCenter
    End Enum

#Region "Variables and Properties"

    Private _RelativeTargetError As Double = 0.001
    ''' <summary>
    ''' The getters in this file assign to the property name, which is VB's implicit return
    ''' variable, instead of using Return; the result is the same.
    ''' </summary>
    Public Property RelativeTargetError As Double
        Get
            RelativeTargetError = _RelativeTargetError

        End Get
        Set(value As Double)
            _RelativeTargetError = value
            ' The string is the only link between this notification and the property, so it has to
            ' be kept in step with the property name when renaming.
            OnPropertyChanged("RelativeTargetError")
        End Set
    End Property

    Private _MaxIterations As Integer = 500
    Public Property MaxIterations As Integer
        Get
            MaxIterations = _MaxIterations
        End Get
        Set(value As Integer)
            _MaxIterations = value
            OnPropertyChanged("MaxIterations")
        End Set
    End Property

    Private _dphi As Double = 0.0001
    Public Property dphi As Double
        Get
            dphi = _dphi
        End Get
        Set(value As Double)
            _dphi = value
            OnPropertyChanged("dphi")
        End Set
    End Property

    Private _de As Double = 0.0001
    Public Property de As Double
        Get
            de = _de
        End Get
        Set(value As Double)
            _de = value
            OnPropertyChanged("de")
        End Set
    End Property

    Private _HandleReinforcementsAsPoints As Boolean = False
    Public Property HandleReinforcementsAsPoints As Boolean
        Get
            HandleReinforcementsAsPoints = _HandleReinforcementsAsPoints
        End Get
        Set(value As Boolean)
            _HandleReinforcementsAsPoints = value
            OnPropertyChanged("HandleReinforcementsAsPoints")
        End Set
    End Property

#Region "Reinforced Concrete Design"
    Private _UtilizationLimit_RCDesign As Double = 0.95
    Public Property UtilizationLimit_RCDesign As Double
        Get
            UtilizationLimit_RCDesign = _UtilizationLimit_RCDesign
        End Get
        Set(value As Double)
            _UtilizationLimit_RCDesign = value
            OnPropertyChanged("UtilizationLimit_RCDesign")
        End Set
    End Property

    ''' <summary>
    ''' Step counts default to 5 for the first region and 60 for the other four. Like every setter
    ''' in this class, none of them checks its range, so zero or negative counts are stored as
    ''' given.
    ''' </summary>
    Private _InteractionSteps_Region1_RCDesign As Integer = 5
    Public Property InteractionSteps_Region1_RCDesign As Integer
        Get
            InteractionSteps_Region1_RCDesign = _InteractionSteps_Region1_RCDesign
        End Get
        Set(value As Integer)
            _InteractionSteps_Region1_RCDesign = value
            OnPropertyChanged("InteractionSteps_Region1_RCDesign")
        End Set
    End Property

    Private _InteractionSteps_Region2_RCDesign As Integer = 60
    Public Property InteractionSteps_Region2_RCDesign As Integer
        Get
            InteractionSteps_Region2_RCDesign = _InteractionSteps_Region2_RCDesign
        End Get
        Set(value As Integer)
            _InteractionSteps_Region2_RCDesign = value
            OnPropertyChanged("InteractionSteps_Region2_RCDesign")
        End Set
    End Property

    Private _InteractionSteps_Region3_RCDesign As Integer = 60
    Public Property InteractionSteps_Region3_RCDesign As Integer
        Get
            InteractionSteps_Region3_RCDesign = _InteractionSteps_Region3_RCDesign
        End Get
        Set(value As Integer)
            _InteractionSteps_Region3_RCDesign = value
            OnPropertyChanged("InteractionSteps_Region3_RCDesign")
        End Set
    End Property

    Private _InteractionSteps_Region4_RCDesign As Integer = 60
    Public Property InteractionSteps_Region4_RCDesign As Integer
        Get
            InteractionSteps_Region4_RCDesign = _InteractionSteps_Region4_RCDesign
        End Get
        Set(value As Integer)
            _InteractionSteps_Region4_RCDesign = value
            OnPropertyChanged("InteractionSteps_Region4_RCDesign")
        End Set
    End Property

    Private _InteractionSteps_Region5_RCDesign As Integer = 60
    Public Property InteractionSteps_Region5_RCDesign As Integer
        Get
            InteractionSteps_Region5_RCDesign = _InteractionSteps_Region5_RCDesign
        End Get
        Set(value As Integer)
            _InteractionSteps_Region5_RCDesign = value
            OnPropertyChanged("InteractionSteps_Region5_RCDesign")
        End Set
    End Property

    ''' <summary>
    ''' Theta iteration counts default to 24 for the RC code interaction and 12 for the general one.
    ''' </summary>
    Private _Interaction_RC_code_thetaIterations As Integer = 24
    Public Property Interaction_RC_code_thetaIterations As Integer
        Get
            Interaction_RC_code_thetaIterations = _Interaction_RC_code_thetaIterations
        End Get
        Set(value As Integer)
            _Interaction_RC_code_thetaIterations = value
            OnPropertyChanged("Interaction_RC_code_thetaIterations")
        End Set
    End Property

    Private _Interaction_general_thetaIterations As Integer = 12
    Public Property Interaction_general_thetaIterations As Integer
        Get
            Interaction_general_thetaIterations = _Interaction_general_thetaIterations
        End Get
        Set(value As Integer)
            _Interaction_general_thetaIterations = value
            OnPropertyChanged("Interaction_general_thetaIterations")
        End Set
    End Property

    Private _Interaction_general_iterations_tension As Integer = 5
    Public Property Interaction_general_iterations_tension As Integer
        Get
            Interaction_general_iterations_tension = _Interaction_general_iterations_tension
        End Get
        Set(value As Integer)
            _Interaction_general_iterations_tension = value
            OnPropertyChanged("Interaction_general_iterations_tension")
        End Set
    End Property

    Private _Interaction_general_iterations_compression As Integer = 5
    Public Property Interaction_general_iterations_compression As Integer
        Get
            Interaction_general_iterations_compression = _Interaction_general_iterations_compression
        End Get
        Set(value As Integer)
            _Interaction_general_iterations_compression = value
            OnPropertyChanged("Interaction_general_iterations_compression")
        End Set
    End Property

#End Region

    Private _UseGeometricPropertiesForInetriaCalc As Boolean = True
    Public Property UseGeometricPropertiesForInetriaCalc As Boolean
        Get
            UseGeometricPropertiesForInetriaCalc = _UseGeometricPropertiesForInetriaCalc
        End Get
        Set(value As Boolean)
            _UseGeometricPropertiesForInetriaCalc = value
            OnPropertyChanged("UseGeometricPropertiesForInetriaCalc")
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class assigns this property, so it stays Nothing until a caller sets it.
    ''' </summary>
    Private _BaseMaterialForInertiaCalc As MaterialBaseClass
    Public Property BaseMaterialForInertiaCalc As MaterialBaseClass
        Get
            BaseMaterialForInertiaCalc = _BaseMaterialForInertiaCalc
        End Get
        Set(value As MaterialBaseClass)
            _BaseMaterialForInertiaCalc = value
            OnPropertyChanged("BaseMaterialForInertiaCalc")
        End Set
    End Property

    ''' <summary>
    ''' Loads are applied at the centroid unless a caller picks another point.
    ''' </summary>
    Private _LoadsApplicationPoint As Loads_Application_Point = Loads_Application_Point.Centroid
    Public Property LoadsApplicationPoint As Loads_Application_Point
        Get
            LoadsApplicationPoint = _LoadsApplicationPoint
        End Get
        Set(value As Loads_Application_Point)
            _LoadsApplicationPoint = value
            OnPropertyChanged("LoadsApplicationPoint")
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Builds the copy through an object initializer, so each property setter runs and raises its
    ''' notification on the new instance. Numbers, flags and the enum are copied by value.
    ''' BaseMaterialForInertiaCalc is assigned, not cloned, so the original and the copy refer to
    ''' the same material object, and edits to it show in both.
    ''' </summary>
    Function Clone() As CalculationParameters

        Return New CalculationParameters With {
            .de = Me.de,
            .dphi = Me.dphi,
            .MaxIterations = Me.MaxIterations,
            .RelativeTargetError = Me.RelativeTargetError,
            .HandleReinforcementsAsPoints = Me.HandleReinforcementsAsPoints,
            .UtilizationLimit_RCDesign = Me.UtilizationLimit_RCDesign,
            .InteractionSteps_Region1_RCDesign = Me.InteractionSteps_Region1_RCDesign,
            .InteractionSteps_Region2_RCDesign = Me.InteractionSteps_Region2_RCDesign,
            .InteractionSteps_Region3_RCDesign = Me.InteractionSteps_Region3_RCDesign,
            .InteractionSteps_Region4_RCDesign = Me.InteractionSteps_Region4_RCDesign,
            .InteractionSteps_Region5_RCDesign = Me.InteractionSteps_Region5_RCDesign,
            .Interaction_RC_code_thetaIterations = Me.Interaction_RC_code_thetaIterations,
            .Interaction_general_thetaIterations = Me.Interaction_general_thetaIterations,
            .Interaction_general_iterations_tension = Me.Interaction_general_iterations_tension,
            .Interaction_general_iterations_compression = Me.Interaction_general_iterations_compression,
            .UseGeometricPropertiesForInetriaCalc = Me.UseGeometricPropertiesForInetriaCalc,
            .BaseMaterialForInertiaCalc = Me.BaseMaterialForInertiaCalc,
            .LoadsApplicationPoint = Me.LoadsApplicationPoint}

    End Function

    ''' <summary>
    ''' Compares every setting of v with this instance. v must not be Nothing, because its members
    ''' are read without a check. Doubles are compared with exact equality, so values that differ
    ''' only by rounding count as different.
    ''' </summary>
    Public Overloads Function DeepEquals(v As CalculationParameters) As Boolean Implements IDeepEquals(Of CalculationParameters).DeepEquals
        Dim equalBaseMaterial As Boolean
        ' Two missing materials count as equal and one missing material as unequal. The material's
        ' own DeepEquals is used only when both are present. It is called late-bound, so the
        ' overload of the material's own class (segments and fields) is chosen, not the base one.
        If v.BaseMaterialForInertiaCalc Is Nothing And BaseMaterialForInertiaCalc Is Nothing Then
            equalBaseMaterial = True
        ElseIf v.BaseMaterialForInertiaCalc Is Nothing Or BaseMaterialForInertiaCalc Is Nothing Then
            equalBaseMaterial = False
        Else
            equalBaseMaterial = CObj(v.BaseMaterialForInertiaCalc).DeepEquals(BaseMaterialForInertiaCalc)
        End If
        ' The material result is settled before this chain, so the chain only combines plain
        ' comparisons and stops at the first setting that differs.
        Return v.de = de AndAlso
            v.dphi = dphi AndAlso
            v.MaxIterations = MaxIterations AndAlso
            v.RelativeTargetError = RelativeTargetError AndAlso
            v.HandleReinforcementsAsPoints = HandleReinforcementsAsPoints AndAlso
            v.UtilizationLimit_RCDesign = UtilizationLimit_RCDesign AndAlso
            v.InteractionSteps_Region1_RCDesign = InteractionSteps_Region1_RCDesign AndAlso
            v.InteractionSteps_Region2_RCDesign = InteractionSteps_Region2_RCDesign AndAlso
            v.InteractionSteps_Region3_RCDesign = InteractionSteps_Region3_RCDesign AndAlso
            v.InteractionSteps_Region4_RCDesign = InteractionSteps_Region4_RCDesign AndAlso
            v.InteractionSteps_Region5_RCDesign = InteractionSteps_Region5_RCDesign AndAlso
            v.Interaction_RC_code_thetaIterations = Interaction_RC_code_thetaIterations AndAlso
            v.Interaction_general_thetaIterations = Interaction_general_thetaIterations AndAlso
            v.Interaction_general_iterations_tension = Interaction_general_iterations_tension AndAlso
            v.Interaction_general_iterations_compression = Interaction_general_iterations_compression AndAlso
            v.UseGeometricPropertiesForInetriaCalc = UseGeometricPropertiesForInetriaCalc AndAlso
            equalBaseMaterial AndAlso
            v.LoadsApplicationPoint = LoadsApplicationPoint
    End Function

End Class

''' <summary>
''' Abstract base for all materials, holding the identity, display and flag data shared by every
''' kind. Equality is split in two: Equals matches on NameUI alone, while DeepEquals compares every
''' stored field.
''' </summary>
<Serializable()> Public MustInherit Class MaterialBaseClass
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of MaterialBaseClass)

    ''' <summary>
    ''' OtherMaterial's constructor stores Other here, and the curve classes inherit that value.
    ''' </summary>
    Public Enum MaterialType
        Concrete
        Reinforcement
        Other
    End Enum

#Region "Variables and Properties"

    ''' <summary>
    ''' This is a public field, not a property, so assigning it raises no change notification.
    ''' DeepEquals calls units.DeepEquals on the other material, and the curve classes read its
    ''' modulus and stress units. It must therefore be assigned before either is used.
    ''' </summary>
    Public units As Units

    Private _NameUI As String
    Public Property NameUI As String
        Get
            NameUI = _NameUI
        End Get
        Set(value As String)
            _NameUI = value
            OnPropertyChanged("NameUI")
        End Set
    End Property

    Private _Type As MaterialType
    Public Property Type As MaterialType
        Get
            Type = _Type
        End Get
        Set(value As MaterialType)
            _Type = value
            OnPropertyChanged("Type")
        End Set
    End Property

    Private _Notes As String
    Public Property Notes As String
        Get
            Notes = _Notes
        End Get
        Set(value As String)
            _Notes = value
            OnPropertyChanged("Notes")
        End Set
    End Property

    Private _IsDefault As Boolean = False
    Public Property IsDefault As Boolean
        Get
            IsDefault = _IsDefault
        End Get
        Set(value As Boolean)
            _IsDefault = value
            OnPropertyChanged("IsDefault")
        End Set
    End Property

    Private _AllowStrainsOutsideCurve As Boolean = True
    Public Property AllowStrainsOutsideCurve As Boolean
        Get
            AllowStrainsOutsideCurve = _AllowStrainsOutsideCurve
        End Get
        Set(value As Boolean)
            _AllowStrainsOutsideCurve = value
            OnPropertyChanged("AllowStrainsOutsideCurve")
        End Set
    End Property

    ''' <summary>
    ''' New materials start gray.
    ''' </summary>
    Private _Color As Color = Color.Gray
    Public Property Color As Color
        Get
            Color = _Color
        End Get
        Set(value As Color)
            _Color = value
            OnPropertyChanged("Color")
        End Set
    End Property

    Private _AssignedToEntity As Boolean
    Public Property AssignedToEntity As Boolean
        Get
            AssignedToEntity = _AssignedToEntity
        End Get
        Set(value As Boolean)
            _AssignedToEntity = value
            OnPropertyChanged("AssignedToEntity")
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Two materials are Equals when their NameUI strings match, whatever their kind or curve. An
    ''' argument that is not a material, including Nothing, gives False. List lookups such as
    ''' Contains and IndexOf use Equals, so they match materials by name.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim otherMaterial = TryCast(obj, MaterialBaseClass)
        Return otherMaterial IsNot Nothing AndAlso otherMaterial.NameUI = NameUI
    End Function

    ''' <summary>
    ''' Compares the shared fields, starting with units, so v and v.units must not be Nothing.
    ''' Subclass overloads call this through MyBase and add their own checks.
    ''' </summary>
    Public Overridable Overloads Function DeepEquals(v As MaterialBaseClass) As Boolean Implements IDeepEquals(Of MaterialBaseClass).DeepEquals
        Return v.units.DeepEquals(units) AndAlso
                   v.NameUI = NameUI AndAlso
                   v.Type = Type AndAlso
                   v.Notes = Notes AndAlso
                   v.AssignedToEntity = AssignedToEntity AndAlso
                   v.Color = Color AndAlso
                   v.AllowStrainsOutsideCurve = AllowStrainsOutsideCurve AndAlso
                   v.IsDefault = IsDefault
    End Function

End Class

''' <summary>
''' Material whose stress–strain behaviour is a list of segments. Used directly, its Segments hold
''' whatever a caller puts there. The subclasses below regenerate Segments from their own
''' parameters.
''' </summary>
<Serializable()> Public Class OtherMaterial
    Inherits MaterialBaseClass
    Implements IDeepEquals(Of OtherMaterial)

    ''' <summary>
    ''' A BindingList, so additions and removals can be observed by bound views. The generating
    ''' subclasses add segments in order of increasing strain.
    ''' </summary>
    Public Segments As New BindingList(Of Material_Segment)

    ''' <summary>
    ''' Copies the base fields and clones units and each segment instead of sharing them. Only
    ''' OtherMaterial's fields are copied, which is why each subclass below has its own Clone.
    ''' </summary>
    Function Clone() As OtherMaterial
        Dim newOtherMaterial = New OtherMaterial
        newOtherMaterial.units = units.Clone
        newOtherMaterial.NameUI = NameUI
        newOtherMaterial.Notes = Notes
        newOtherMaterial.AssignedToEntity = AssignedToEntity
        newOtherMaterial.Color = Color
        newOtherMaterial.Type = Type
        newOtherMaterial.AllowStrainsOutsideCurve = AllowStrainsOutsideCurve
        newOtherMaterial.IsDefault = IsDefault
        For Each seg In Segments
            newOtherMaterial.Segments.Add(seg.Clone)
        Next

        Return newOtherMaterial
    End Function

    ''' <summary>
    ''' Empty here, so a plain OtherMaterial keeps Segments exactly as given. Subclasses override it
    ''' to clear and rebuild Segments from their parameters.
    ''' </summary>
    Public Overridable Sub CreateStressStrainCurve()

    End Sub

    ''' <summary>
    ''' Type is set through the property, so a change notification is raised during construction.
    ''' Subclasses run this constructor too, so their Type starts as Other.
    ''' </summary>
    Public Sub New()

        Me.Type = MaterialType.Other

    End Sub

    ''' <summary>
    ''' Adds the segment lists to the base comparison, using Tools.CompareLists. The base check runs
    ''' first and short-circuits, so segments are compared only when the shared fields match.
    ''' </summary>
    Public Overloads Function DeepEquals(v As OtherMaterial) As Boolean Implements IDeepEquals(Of OtherMaterial).DeepEquals
        Return MyBase.DeepEquals(v) AndAlso
            Tools.CompareLists(v.Segments, Segments)
    End Function

    ''' <summary>
    ''' Picks a label from the runtime type of the instance. The checks run in order and the first
    ''' match wins; a plain OtherMaterial, or any type not listed, gets General.
    ''' </summary>
    Public ReadOnly Property Type_string As String
        Get
            If TypeOf Me Is LinearMaterial Then Return "Linear"
            If TypeOf Me Is BilinearMaterial Then Return "Bilinear"
            If TypeOf Me Is TrilinearMaterial Then Return "Trilinear"
            If TypeOf Me Is ParabolicMaterial Then Return "Parabolic"
            Return "General"
        End Get
    End Property

End Class

''' <summary>
''' One piece of a piecewise stress–strain curve running from (eStart, sStart) to (eEnd, sEnd), with
''' two extra points (e3, s3) and (e4, s4) that default to zero. The curve classes in this file
''' create only Linear segments and leave the extra points at zero.
''' </summary>
<Serializable()> Public Class Material_Segment
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of Material_Segment)

    Public Enum SegmentType
        Constant
        Linear
        Quadratic
        Cubic
    End Enum

    Private _e3 As Double
    Public Property e3 As Double
        Get
            e3 = _e3
        End Get
        Set(value As Double)
            _e3 = value
            OnPropertyChanged("e3")
        End Set
    End Property

    Private _e4 As Double
    Public Property e4 As Double
        Get
            e4 = _e4
        End Get
        Set(value As Double)
            _e4 = value
            OnPropertyChanged("e4")
        End Set
    End Property

    Private _eEnd As Double
    Public Property eEnd As Double
        Get
            eEnd = _eEnd
        End Get
        Set(value As Double)
            _eEnd = value
            OnPropertyChanged("eEnd")
        End Set
    End Property

    Private _eStart As Double
    Public Property eStart As Double
        Get
            eStart = _eStart
        End Get
        Set(value As Double)
            _eStart = value
            OnPropertyChanged("eStart")
        End Set
    End Property

    Private _s3 As Double
    Public Property s3 As Double
        Get
            s3 = _s3
        End Get
        Set(value As Double)
            _s3 = value
            OnPropertyChanged("s3")
        End Set
    End Property

    Private _s4 As Double
    Public Property s4 As Double
        Get
            s4 = _s4
        End Get
        Set(value As Double)
            _s4 = value
            OnPropertyChanged("s4")
        End Set
    End Property

    Private _sEnd As Double
    Public Property sEnd As Double
        Get
            sEnd = _sEnd
        End Get
        Set(value As Double)
            _sEnd = value
            OnPropertyChanged("sEnd")
        End Set
    End Property

    Private _sStart As Double
    Public Property sStart As Double
        Get
            sStart = _sStart
        End Get
        Set(value As Double)
            _sStart = value
            OnPropertyChanged("sStart")
        End Set
    End Property

    Private _Type As SegmentType
    Public Property Type As SegmentType
        Get
            Type = _Type
        End Get
        Set(value As SegmentType)
            _Type = value
            OnPropertyChanged("Type")
        End Set
    End Property

    ''' <summary>
    ''' Assigns through the properties, so each of the nine values raises its own change
    ''' notification.
    ''' </summary>
    Public Sub New(__Type As SegmentType, __eStart As Double, __sStart As Double, __eEnd As Double, __sEnd As Double,
                   Optional ByVal __e3 As Double = 0, Optional ByVal __s3 As Double = 0, Optional ByVal __e4 As Double = 0, Optional ByVal __s4 As Double = 0)

        Type = __Type
        eStart = __eStart
        sStart = __sStart

        eEnd = __eEnd
        sEnd = __sEnd

        e3 = __e3
        s3 = __s3
        e4 = __e4
        s4 = __s4

    End Sub

    ''' <summary>
    ''' Leaves every value at 0 and Type at Constant, the first enum member.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Rebuilds the segment through the full constructor, passing all nine values so the copy
    ''' matches field for field.
    ''' </summary>
    Function Clone() As Material_Segment
        Return New Material_Segment(Type, eStart, sStart, eEnd, sEnd, e3, s3, e4, s4)
    End Function

    ''' <summary>
    ''' Compares all nine values exactly; v must not be Nothing.
    ''' </summary>
    Public Overloads Function DeepEquals(v As Material_Segment) As Boolean Implements IDeepEquals(Of Material_Segment).DeepEquals
        Return v.e3 = e3 AndAlso
            v.e4 = e4 AndAlso
            v.s3 = s3 AndAlso
            v.s4 = s4 AndAlso
            v.eEnd = eEnd AndAlso
            v.eStart = eStart AndAlso
            v.sStart = sStart AndAlso
            v.sEnd = sEnd AndAlso
            v.Type = Type
    End Function

End Class

''' <summary>
''' Linear elastic material: stress is strain times modulus, with a separate modulus and strain
''' limit for tension (E_pos, emax) and compression (E_neg, emin). Each parameter setter rebuilds
''' Segments, so the curve follows the current values.
''' </summary>
<Serializable()> Public Class LinearMaterial
    Inherits OtherMaterial
    Implements IDeepEquals(Of LinearMaterial)

    Private _isSymmetric As Boolean = True
    Public Property isSymmetric As Boolean
        Get
            isSymmetric = _isSymmetric
        End Get
        Set(value As Boolean)
            _isSymmetric = value
            ' Turning symmetry on switches both sides on and copies the tension values to the
            ' compression side, with emin becoming -emax. Each of these assignments goes through a
            ' setter that rebuilds the curve, so one change rebuilds Segments several times; the
            ' last rebuild below sees the settled state. Turning symmetry off keeps the current
            ' compression values.
            If value Then
                Me.canTakeTension = True
                Me.canTakeCompression = True
                Me.E_neg = Me.E_pos
                Me.emin = -Me.emax
            End If
            OnPropertyChanged("isSymmetric")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _canTakeTension As Boolean = True
    Public Property canTakeTension As Boolean
        Get
            canTakeTension = _canTakeTension
        End Get
        Set(value As Boolean)
            ' Rebuilding right after storing the flag makes the tensile segment appear or
            ' disappear at once.
            _canTakeTension = value
            OnPropertyChanged("canTakeTension")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _canTakeCompression As Boolean = True
    Public Property canTakeCompression As Boolean
        Get
            canTakeCompression = _canTakeCompression
        End Get
        Set(value As Boolean)
            _canTakeCompression = value
            OnPropertyChanged("canTakeCompression")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E_pos As Double
    Public Property E_pos As Double
        Get
            E_pos = _E_pos
        End Get
        Set(value As Double)
            _E_pos = value
            OnPropertyChanged("E_pos")
            ' While symmetric, the compression modulus follows the tension one. Its setter also
            ' rebuilds, so one assignment here rebuilds the curve twice.
            If Me.isSymmetric Then Me.E_neg = Me.E_pos
            CreateStressStrainCurve()
        End Set
    End Property

    Private _emax As Double
    Public Property emax As Double
        Get
            emax = _emax
        End Get
        Set(value As Double)
            _emax = value
            OnPropertyChanged("emax")
            ' While symmetric, emin mirrors emax; for example, emax 0.01 gives emin -0.01.
            If Me.isSymmetric Then Me.emin = -Me.emax
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E_neg As Double
    Public Property E_neg As Double
        Get
            E_neg = _E_neg
        End Get
        Set(value As Double)
            _E_neg = value
            OnPropertyChanged("E_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _emin As Double
    Public Property emin As Double
        Get
            emin = _emin
        End Get
        Set(value As Double)
            _emin = value
            OnPropertyChanged("emin")
            CreateStressStrainCurve()
        End Set
    End Property

    ''' <summary>
    ''' Setting units first matters because every parameter setter rebuilds the curve and reads
    ''' units. That rebuild also clears the segments copied just before, so the final Segments come
    ''' from the copied parameters. isSymmetric is assigned before the moduli and limits so that,
    ''' for a non-symmetric source, the clone stops mirroring before E_pos is set. Otherwise E_pos
    ''' would overwrite the E_neg copied a line earlier.
    ''' </summary>
    Function Clone() As LinearMaterial
        Dim newlinearMaterial = New LinearMaterial
        With newlinearMaterial
            .units = units.Clone
            .NameUI = NameUI
            .Notes = Notes
            .AssignedToEntity = AssignedToEntity
            .Color = Color
            .Type = Type
            .AllowStrainsOutsideCurve = AllowStrainsOutsideCurve
            For Each seg In Segments
                newlinearMaterial.Segments.Add(seg.Clone)
            Next
            .isSymmetric = isSymmetric
            .canTakeCompression = canTakeCompression
            .canTakeTension = canTakeTension
            .E_neg = E_neg
            .E_pos = E_pos
            .emax = emax
            .emin = emin
            .IsDefault = IsDefault
        End With

        Return newlinearMaterial
    End Function

    ''' <summary>
    ''' Emits a compressive line from (emin, emin × E_neg) to the origin, then a tensile line from
    ''' the origin to (emax, emax × E_pos), so strain increases along the list when emin is
    ''' negative. For example, E_pos 200000 and emax 0.01 give 2000 before unit conversion, and emin
    ''' -0.002 with E_neg 30000 gives -60. With both sides switched off, the list ends up empty.
    ''' </summary>
    Public Overrides Sub CreateStressStrainCurve()

        ' Clearing first means each call replaces the curve instead of appending to it; this runs
        ' on every parameter change.
        Me.Segments.Clear()
        With Me.Segments
            ''compressive segment
            If Me.canTakeCompression Then
                ' Strain times modulus is a value in the modulus unit, so ConvertStress turns it
                ' into the stress unit used for segment stresses.
                Dim sy_neg = UnitsConverter.ConvertStress(Me.emin * Me.E_neg, Me.units.ElastisityModulus, Me.units.Stress)
                Dim newseg = New Material_Segment(Material_Segment.SegmentType.Linear, Me.emin, sy_neg, 0, 0)
                .Add(newseg)
            End If
            ''tensile segment
            If Me.canTakeTension Then
                Dim sy_pos = UnitsConverter.ConvertStress(Me.emax * Me.E_pos, Me.units.ElastisityModulus, Me.units.Stress)
                Dim newseg = New Material_Segment(Material_Segment.SegmentType.Linear, 0, 0, Me.emax, sy_pos)
                .Add(newseg)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Calls the OtherMaterial overload, so base fields and segments are compared. The linear
    ''' parameters and flags are not compared directly and count only through the segments they
    ''' generate.
    ''' </summary>
    Public Overloads Function DeepEquals(v As LinearMaterial) As Boolean Implements IDeepEquals(Of LinearMaterial).DeepEquals
        Return MyBase.DeepEquals(v)
    End Function
End Class

''' <summary>
''' Bilinear material: on each side a first slope E1 runs up to the break strain ey, then a second
''' slope E2 runs on to the limit strain, which is emax in tension and emin in compression. As in
''' LinearMaterial, each parameter setter rebuilds Segments, and symmetry copies the tension side
''' onto the compression side.
''' </summary>
<Serializable()> Public Class BilinearMaterial
    Inherits OtherMaterial
    Implements IDeepEquals(Of BilinearMaterial)

    Private _isSymmetric As Boolean = True
    Public Property isSymmetric As Boolean
        Get
            isSymmetric = _isSymmetric
        End Get
        Set(value As Boolean)
            _isSymmetric = value
            ' Symmetry copies the moduli unchanged and the strains with the sign flipped, so
            ' ey_neg = -ey_pos and emin = -emax. Each of these assignments rebuilds the curve on
            ' its own.
            If value Then
                Me.canTakeTension = True
                Me.canTakeCompression = True
                Me.E1_neg = Me.E1_pos
                Me.E2_neg = Me.E2_pos
                Me.ey_neg = -Me.ey_pos
                Me.emin = -Me.emax
            End If
            OnPropertyChanged("isSymmetric")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _canTakeTension As Boolean = True
    Public Property canTakeTension As Boolean
        Get
            canTakeTension = _canTakeTension
        End Get
        Set(value As Boolean)
            _canTakeTension = value
            OnPropertyChanged("canTakeTension")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _canTakeCompression As Boolean = True
    Public Property canTakeCompression As Boolean
        Get
            canTakeCompression = _canTakeCompression
        End Get
        Set(value As Boolean)
            _canTakeCompression = value
            OnPropertyChanged("canTakeCompression")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E1_pos As Double
    Public Property E1_pos As Double
        Get
            E1_pos = _E1_pos
        End Get
        Set(value As Double)
            _E1_pos = value
            OnPropertyChanged("E1_pos")
            If Me.isSymmetric Then Me.E1_neg = Me.E1_pos
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E2_pos As Double
    Public Property E2_pos As Double
        Get
            E2_pos = _E2_pos
        End Get
        Set(value As Double)
            _E2_pos = value
            OnPropertyChanged("E2_pos")
            If Me.isSymmetric Then Me.E2_neg = Me.E2_pos
            CreateStressStrainCurve()
        End Set
    End Property

    Private _ey_pos As Double
    Public Property ey_pos As Double
        Get
            ey_pos = _ey_pos
        End Get
        Set(value As Double)
            _ey_pos = value
            OnPropertyChanged("ey_pos")
            ' While symmetric, ey_neg mirrors ey_pos with the opposite sign; for example, ey_pos
            ' 0.002 gives ey_neg -0.002.
            If Me.isSymmetric Then Me.ey_neg = -Me.ey_pos
            CreateStressStrainCurve()
        End Set
    End Property

    Private _emax As Double
    Public Property emax As Double
        Get
            emax = _emax
        End Get
        Set(value As Double)
            _emax = value
            OnPropertyChanged("emax")
            If Me.isSymmetric Then Me.emin = -Me.emax
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E1_neg As Double
    Public Property E1_neg As Double
        Get
            E1_neg = _E1_neg
        End Get
        Set(value As Double)
            _E1_neg = value
            OnPropertyChanged("E1_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E2_neg As Double
    Public Property E2_neg As Double
        Get
            E2_neg = _E2_neg
        End Get
        Set(value As Double)
            _E2_neg = value
            OnPropertyChanged("E2_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _ey_neg As Double
    Public Property ey_neg As Double
        Get
            ey_neg = _ey_neg
        End Get
        Set(value As Double)
            _ey_neg = value
            OnPropertyChanged("ey_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _emin As Double
    Public Property emin As Double
        Get
            emin = _emin
        End Get
        Set(value As Double)
            _emin = value
            OnPropertyChanged("emin")
            CreateStressStrainCurve()
        End Set
    End Property

    ''' <summary>
    ''' Follows the same order rules as LinearMaterial.Clone: units first, so the rebuilding setters
    ''' can read them, and isSymmetric before the parameters. The tension values are set before the
    ''' compression ones. A symmetric source therefore has the mirrored compression values
    ''' overwritten with its own, so the clone ends with the source's compression values either way.
    ''' </summary>
    Function Clone() As BilinearMaterial
        Dim newbilinearMaterial = New BilinearMaterial
        With newbilinearMaterial
            .units = units.Clone
            .NameUI = NameUI
            .Notes = Notes
            .AssignedToEntity = AssignedToEntity
            .Color = Color
            .Type = Type
            .AllowStrainsOutsideCurve = AllowStrainsOutsideCurve
            For Each seg In Segments
                newbilinearMaterial.Segments.Add(seg.Clone)
            Next
            .isSymmetric = isSymmetric
            .IsDefault = IsDefault
            .canTakeTension = canTakeTension
            .canTakeCompression = canTakeCompression
            .E1_pos = E1_pos
            .E2_pos = E2_pos
            .ey_pos = ey_pos
            .emax = emax
            .E1_neg = E1_neg
            .E2_neg = E2_neg
            .ey_neg = ey_neg
            .emin = emin
        End With

        Return newbilinearMaterial
    End Function

    ''' <summary>
    ''' Builds up to four segments in order of increasing strain. They are the compression outer
    ''' part (emin to ey_neg, slope E2_neg), the compression inner part (ey_neg to 0, slope E1_neg),
    ''' the tension inner part (0 to ey_pos, slope E1_pos) and the tension outer part (ey_pos to
    ''' emax, slope E2_pos). Either side is skipped when its flag is off.
    ''' </summary>
    Public Overrides Sub CreateStressStrainCurve()

        Me.Segments.Clear()
        With Me.Segments
            ''compressive segment
            If Me.canTakeCompression Then
                ' The stress at emin is the first slope up to ey_neg plus the second slope beyond
                ' it. Before conversion, ey_neg -0.002, E1_neg 200000, emin -0.01 and E2_neg 2000
                ' give -400 + (-0.008 × 2000) = -416.
                Dim sy_neg = UnitsConverter.ConvertStress(Me.ey_neg * Me.E1_neg + (Me.emin - Me.ey_neg) * Me.E2_neg, Me.units.ElastisityModulus, Me.units.Stress)
                ' syNeg_tmp and sfail hold the same value, the stress at ey_neg (-400 in the
                ' example above), so the outer and inner compressive segments meet at one point.
                Dim syNeg_tmp = UnitsConverter.ConvertStress(Me.ey_neg * Me.E1_neg, Me.units.ElastisityModulus, Me.units.Stress)
                Dim sfail = UnitsConverter.ConvertStress(Me.ey_neg * Me.E1_neg, Me.units.ElastisityModulus, Me.units.Stress)

                Dim newsegcomp = New Material_Segment(Material_Segment.SegmentType.Linear, Me.emin, sy_neg, Me.ey_neg, syNeg_tmp)
                .Add(newsegcomp)
                Dim newsegcompend = New Material_Segment(Material_Segment.SegmentType.Linear, Me.ey_neg, sfail, 0, 0)
                .Add(newsegcompend)
            End If
            ''tensile segment
            If Me.canTakeTension Then
                ' sy_pos and sfail are both ey_pos × E1_pos, so the two tensile segments join at
                ' ey_pos. With ey_pos 0.002, E1_pos 200000, emax 0.01 and E2_pos 2000, the break
                ' stress is 400 and su_pos is 400 + 0.008 × 2000 = 416 before conversion.
                Dim sy_pos = UnitsConverter.ConvertStress(Me.ey_pos * Me.E1_pos, Me.units.ElastisityModulus, Me.units.Stress)
                Dim sfail = UnitsConverter.ConvertStress(Me.ey_pos * Me.E1_pos, Me.units.ElastisityModulus, Me.units.Stress)
                Dim su_pos = UnitsConverter.ConvertStress(Me.ey_pos * Me.E1_pos + (Me.emax - Me.ey_pos) * Me.E2_pos, Me.units.ElastisityModulus, Me.units.Stress)

                Dim newsegtens As New Material_Segment(Material_Segment.SegmentType.Linear, 0, 0, Me.ey_pos, sy_pos)
                .Add(newsegtens)

                Dim newsegtensend = New Material_Segment(Material_Segment.SegmentType.Linear, Me.ey_pos, sfail, Me.emax, su_pos)
                .Add(newsegtensend)
            End If
        End With

    End Sub

    ''' <summary>
    ''' As in LinearMaterial, this calls the OtherMaterial overload, so only the base fields and the
    ''' generated segments take part in the comparison.
    ''' </summary>
    Public Overloads Function DeepEquals(v As BilinearMaterial) As Boolean Implements IDeepEquals(Of BilinearMaterial).DeepEquals
        Return MyBase.DeepEquals(v)
    End Function
End Class
