' Defines editable stress–strain materials and a project information record. TrilinearMaterial and
' ParabolicMaterial keep their curve parameters in properties whose setters raise a change
' notification and then call CreateStressStrainCurve. That call clears and rebuilds the inherited
' Segments list, so the curve always comes from the current parameters and is never edited
' directly. While isSymmetric is True, setting a tension-side parameter also sets the matching
' compression-side value: strains and stresses are negated, and moduli are copied.
' ProjectInformation is a notifying record whose Clone and DeepEquals cover the same twelve
' properties.
Imports System.ComponentModel
Imports GeneralTools

#Region "Other Materials"

''' <summary>
''' Each side of this curve is three straight segments with their own moduli, running from the
''' origin through two break strains to a limit strain. Under symmetry the compression strains are
''' the negatives of the tension strains.
''' </summary>
<Serializable()>
Public Class TrilinearMaterial
    Inherits OtherMaterial
    Implements IDeepEquals(Of TrilinearMaterial)

    ''' <summary>
    ''' Defaults to True, so a new instance starts with both sides enabled and mirrored. Switching
    ''' it on copies tension values onto compression at once. Switching it off leaves the current
    ''' compression values in place for independent editing.
    ''' </summary>
    Private _isSymmetric As Boolean = True
    Property isSymmetric() As Boolean
        Get
            Return _isSymmetric
        End Get
        Set(ByVal Value As Boolean)
            _isSymmetric = Value
            ' Every assignment below runs a property setter that rebuilds the curve, so one change
            ' here triggers several rebuilds. The rebuild at the end of this setter is the one
            ' that sees all mirrored values.
            If Value = True Then
                canTakeTension = True
                canTakeCompression = True
                E1_neg = E1_pos
                E2_neg = E2_pos
                E3_neg = E3_pos
                ' Strains are mirrored with a sign change but moduli are copied unchanged, so with
                ' positive moduli the compression stresses come out negative.
                ey1_neg = -ey1_pos
                ey2_neg = -ey2_pos
                emin = -emax
            End If
            OnPropertyChanged("isSymmetric")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _canTakeTension As Boolean = True
    ''' <summary>
    ''' When False, the next rebuild adds no tension segments. Setting isSymmetric to True forces it
    ''' back on.
    ''' </summary>
    Property canTakeTension() As Boolean
        Get
            Return _canTakeTension
        End Get
        Set(ByVal Value As Boolean)
            _canTakeTension = Value
            OnPropertyChanged("canTakeTension")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _canTakeCompression As Boolean = True
    ''' <summary>
    ''' When False, the next rebuild adds no compression segments. Setting isSymmetric to True
    ''' forces it back on.
    ''' </summary>
    Property canTakeCompression() As Boolean
        Get
            Return _canTakeCompression
        End Get
        Set(ByVal Value As Boolean)
            _canTakeCompression = Value
            OnPropertyChanged("canTakeCompression")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E1_pos As Double
    ''' <summary>
    ''' The six tension-side setters all follow one pattern: store, notify, mirror onto the matching
    ''' compression value when symmetric, then rebuild. The mirror assignment runs its own setter,
    ''' so each symmetric change rebuilds Segments twice.
    ''' </summary>
    Property E1_pos() As Double
        Get
            Return _E1_pos
        End Get
        Set(ByVal Value As Double)
            _E1_pos = Value
            OnPropertyChanged("E1_pos")
            If isSymmetric Then
                E1_neg = E1_pos
            End If
            CreateStressStrainCurve()
        End Set
    End Property

    Private _ey1_pos As Double
    Property ey1_pos() As Double
        Get
            Return _ey1_pos
        End Get
        Set(ByVal Value As Double)
            _ey1_pos = Value
            OnPropertyChanged("ey1_pos")
            If isSymmetric Then
                ey1_neg = -ey1_pos
            End If
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E2_pos As Double
    Property E2_pos() As Double
        Get
            Return _E2_pos
        End Get
        Set(ByVal Value As Double)
            _E2_pos = Value
            OnPropertyChanged("E2_pos")
            If isSymmetric Then
                E2_neg = E2_pos
            End If
            CreateStressStrainCurve()
        End Set
    End Property

    Private _ey2_pos As Double
    Property ey2_pos() As Double
        Get
            Return _ey2_pos
        End Get
        Set(ByVal Value As Double)
            _ey2_pos = Value
            OnPropertyChanged("ey2_pos")
            If isSymmetric Then
                ey2_neg = -ey2_pos
            End If
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E3_pos As Double
    Property E3_pos() As Double
        Get
            Return _E3_pos
        End Get
        Set(ByVal Value As Double)
            _E3_pos = Value
            OnPropertyChanged("E3_pos")
            If isSymmetric Then
                E3_neg = E3_pos
            End If
            CreateStressStrainCurve()
        End Set
    End Property

    Private _emax As Double
    ''' <summary>
    ''' Upper strain limit where the last tension segment ends. While symmetric it also moves emin
    ''' to -emax.
    ''' </summary>
    Property emax() As Double
        Get
            Return _emax
        End Get
        Set(ByVal Value As Double)
            _emax = Value
            OnPropertyChanged("emax")
            If isSymmetric Then
                emin = -emax
            End If
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E1_neg As Double
    ''' <summary>
    ''' Compression-side setters do not look at isSymmetric. A value set here stays until the
    ''' matching tension property is set while symmetric, or until isSymmetric is switched on.
    ''' </summary>
    Property E1_neg() As Double
        Get
            Return _E1_neg
        End Get
        Set(ByVal Value As Double)
            _E1_neg = Value
            OnPropertyChanged("E1_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _ey1_neg As Double
    Property ey1_neg() As Double
        Get
            Return _ey1_neg
        End Get
        Set(ByVal Value As Double)
            _ey1_neg = Value
            OnPropertyChanged("ey1_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E2_neg As Double
    Property E2_neg() As Double
        Get
            Return _E2_neg
        End Get
        Set(ByVal Value As Double)
            _E2_neg = Value
            OnPropertyChanged("E2_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _ey2_neg As Double
    Property ey2_neg() As Double
        Get
            Return _ey2_neg
        End Get
        Set(ByVal Value As Double)
            _ey2_neg = Value
            OnPropertyChanged("ey2_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _E3_neg As Double
    Property E3_neg() As Double
        Get
            Return _E3_neg
        End Get
        Set(ByVal Value As Double)
            _E3_neg = Value
            OnPropertyChanged("E3_neg")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _emin As Double
    ''' <summary>
    ''' Lower strain limit where the first compression segment starts; mirrored as -emax while
    ''' symmetric.
    ''' </summary>
    Property emin() As Double
        Get
            Return _emin
        End Get
        Set(ByVal Value As Double)
            _emin = Value
            OnPropertyChanged("emin")
            CreateStressStrainCurve()
        End Set
    End Property

    ''' <summary>
    ''' Builds an independent copy. units is cloned first because every later property assignment
    ''' rebuilds the curve, and those rebuilds convert stresses with the copy's units.
    ''' </summary>
    Public Function Clone() As TrilinearMaterial
        Dim c As New TrilinearMaterial
        With c
            .units = units.Clone
            .NameUI = NameUI
            .Notes = Notes
            .AssignedToEntity = AssignedToEntity
            .Color = Color
            .Type = Type
            .AllowStrainsOutsideCurve = AllowStrainsOutsideCurve
            ' The first setter call below clears these copied segments again, because each setter
            ' regenerates the list. The copy's final Segments therefore come from the copied
            ' parameters.
            For Each sg As Material_Segment In Segments
                .Segments.Add(sg.Clone)
            Next
            ' isSymmetric is set before the individual values; setting it last as True would
            ' overwrite the copied compression values. While symmetric, each _pos assignment comes
            ' after its _neg partner and re-mirrors onto it.
            .isSymmetric = isSymmetric
            .canTakeCompression = canTakeCompression
            .canTakeTension = canTakeTension
            .E1_neg = E1_neg
            .E1_pos = E1_pos
            .E2_neg = E2_neg
            .E2_pos = E2_pos
            .E3_neg = E3_neg
            .E3_pos = E3_pos
            .emax = emax
            .emin = emin
            .ey1_neg = ey1_neg
            .ey1_pos = ey1_pos
            .ey2_neg = ey2_neg
            .ey2_pos = ey2_pos
            .IsDefault = IsDefault
        End With
        Return c
    End Function

    ''' <summary>
    ''' Stress at each break point is the running sum of modulus times strain increment, converted
    ''' from modulus units to stress units. Example for tension: E1_pos 200, E2_pos 20, E3_pos 2,
    ''' ey1_pos 0.002, ey2_pos 0.01, emax 0.05. That gives 0.4 at ey1_pos, 0.4 + 0.008×20 = 0.56 at
    ''' ey2_pos and 0.56 + 0.04×2 = 0.64 at emax, before conversion.
    ''' </summary>
    Public Overrides Sub CreateStressStrainCurve()
        Segments.Clear()
        With Segments
            ' Compression segments are added before tension segments, running from emin toward the
            ' origin. They are in increasing strain order when emin < ey2_neg < ey1_neg < 0.
            If canTakeCompression Then
                ' Stress at emin: all three slopes accumulated from the origin outward over each
                ' strain interval.
                Dim s_C1 As Double = UnitsConverter.ConvertStress(ey1_neg * E1_neg + (ey2_neg - ey1_neg) * E2_neg + (emin - ey2_neg) * E3_neg, units.ElastisityModulus, units.Stress)
                ' s_C2 and s_C3 are the same expression, so segments one and two meet at a single
                ' stress at ey2_neg and the curve stays continuous.
                Dim s_C2 As Double = UnitsConverter.ConvertStress(ey1_neg * E1_neg + (ey2_neg - ey1_neg) * E2_neg, units.ElastisityModulus, units.Stress)
                Dim s_C3 As Double = UnitsConverter.ConvertStress(ey1_neg * E1_neg + (ey2_neg - ey1_neg) * E2_neg, units.ElastisityModulus, units.Stress)
                Dim s_C4 As Double = UnitsConverter.ConvertStress(ey1_neg * E1_neg, units.ElastisityModulus, units.Stress)
                ' The four trailing arguments are passed as zero for every linear segment built
                ' here.
                Dim segment1 As New Material_Segment(Material_Segment.SegmentType.Linear, emin, s_C1, ey2_neg, s_C2, 0, 0, 0, 0)
                Dim segment2 As New Material_Segment(Material_Segment.SegmentType.Linear, ey2_neg, s_C3, ey1_neg, s_C4, 0, 0, 0, 0)
                ' Ends at (0, 0), the same point where the first tension segment starts, so the
                ' two sides join at the origin.
                Dim segment3 As New Material_Segment(Material_Segment.SegmentType.Linear, ey1_neg, s_C4, 0, 0, 0, 0, 0, 0)

                .Add(segment1)
                .Add(segment2)
                .Add(segment3)
            End If

            ' If both flags are False the cleared list stays empty.
            If canTakeTension Then
                Dim s_T1 As Double = UnitsConverter.ConvertStress(ey1_pos * E1_pos, units.ElastisityModulus, units.Stress)
                ' Same expression as s_T3, so segments two and three share the stress at ey2_pos.
                Dim s_T2 As Double = UnitsConverter.ConvertStress(ey1_pos * E1_pos + (ey2_pos - ey1_pos) * E2_pos, units.ElastisityModulus, units.Stress)
                Dim s_T3 As Double = UnitsConverter.ConvertStress(ey1_pos * E1_pos + (ey2_pos - ey1_pos) * E2_pos, units.ElastisityModulus, units.Stress)
                Dim s_T4 As Double = UnitsConverter.ConvertStress(ey1_pos * E1_pos + (ey2_pos - ey1_pos) * E2_pos + (emax - ey2_pos) * E3_pos, units.ElastisityModulus, units.Stress)
                Dim segment1 As New Material_Segment(Material_Segment.SegmentType.Linear, 0, 0, ey1_pos, s_T1, 0, 0, 0, 0)
                Dim segment2 As New Material_Segment(Material_Segment.SegmentType.Linear, ey1_pos, s_T1, ey2_pos, s_T2, 0, 0, 0, 0)
                Dim segment3 As New Material_Segment(Material_Segment.SegmentType.Linear, ey2_pos, s_T3, emax, s_T4, 0, 0, 0, 0)

                .Add(segment1)
                .Add(segment2)
                .Add(segment3)
            End If

        End With

    End Sub
    ''' <summary>
    ''' The result comes only from the base OtherMaterial comparison. The trilinear parameters are
    ''' not compared here.
    ''' </summary>
    Overloads Function DeepEquals(ByVal v As TrilinearMaterial) As Boolean Implements IDeepEquals(Of TrilinearMaterial).DeepEquals
        With v

            Return MyBase.DeepEquals(v)

        End With

    End Function

End Class

''' <summary>
''' Each side of this curve is a single quadratic segment through the origin. It starts with slope
''' Einit and reaches a given stress at the limit strain. Symmetry negates the stress and strain
''' limits and copies the initial modulus.
''' </summary>
<Serializable()>
Public Class ParabolicMaterial
    Inherits OtherMaterial
    Implements IDeepEquals(Of ParabolicMaterial)

    Private _isSymmetric As Boolean = True
    Property isSymmetric() As Boolean
        Get
            Return _isSymmetric
        End Get
        Set(ByVal Value As Boolean)
            _isSymmetric = Value
            ' Each assignment below runs a setter that rebuilds Segments, followed by one more
            ' rebuild at the end of this setter.
            If Value Then
                canTakeTension = True
                canTakeCompression = True
                Einit_neg = Einit_pos
                StressAt_emin = -StressAt_emax
                emin = -emax
            End If
            OnPropertyChanged("isSymmetric")
            CreateStressStrainCurve()
        End Set
    End Property

    Private _canTakeTension As Boolean = True
    Property canTakeTension() As Boolean
        Get
            Return _canTakeTension
        End Get
        Set(ByVal Value As Boolean)
            _canTakeTension = Value
            OnPropertyChanged("canTakeTension")
            CreateStressStrainCurve()
        End Set
    End Property
    Private _canTakeCompression As Boolean = True
    Property canTakeCompression() As Boolean
        Get
            Return _canTakeCompression
        End Get
        Set(ByVal Value As Boolean)
            _canTakeCompression = Value
            OnPropertyChanged("canTakeCompression")
            CreateStressStrainCurve()
        End Set
    End Property
    Private _Einit_pos As Double
    ''' <summary>
    ''' Becomes the linear coefficient of the quadratic. With StressAt_emax fixed, a larger value
    ''' makes the squared coefficient more negative, so the curve bends down more.
    ''' </summary>
    Property Einit_pos() As Double
        Get
            Return _Einit_pos
        End Get
        Set(ByVal Value As Double)
            _Einit_pos = Value
            OnPropertyChanged("Einit_pos")
            If isSymmetric Then
                Einit_neg = Einit_pos
            End If
            CreateStressStrainCurve()
        End Set
    End Property
    Private _StressAt_emax As Double
    ''' <summary>
    ''' Used without unit conversion when the curve is built, so it is treated as already in
    ''' units.Stress, unlike Einit_pos.
    ''' </summary>
    Property StressAt_emax() As Double
        Get
            Return _StressAt_emax
        End Get
        Set(ByVal Value As Double)
            _StressAt_emax = Value
            OnPropertyChanged("StressAt_emax")
            If isSymmetric Then
                StressAt_emin = -StressAt_emax
            End If
            CreateStressStrainCurve()
        End Set
    End Property
    Private _emax As Double
    ''' <summary>
    ''' The quadratic coefficient is divided by emax squared. With emax of 0, Double arithmetic
    ''' yields an infinite or NaN coefficient rather than an error.
    ''' </summary>
    Property emax() As Double
        Get
            Return _emax
        End Get
        Set(ByVal Value As Double)
            _emax = Value
            OnPropertyChanged("emax")
            If isSymmetric Then
                emin = -emax
            End If
            CreateStressStrainCurve()
        End Set
    End Property
    Private _Einit_neg As Double
    ''' <summary>
    ''' Independent of Einit_pos unless symmetry is on or Einit_pos is set while symmetric.
    ''' </summary>
    Property Einit_neg() As Double
        Get
            Return _Einit_neg
        End Get
        Set(ByVal Value As Double)
            _Einit_neg = Value
            OnPropertyChanged("Einit_neg")
            CreateStressStrainCurve()
        End Set
    End Property
    Private _StressAt_emin As Double
    Property StressAt_emin() As Double
        Get
            Return _StressAt_emin
        End Get
        Set(ByVal Value As Double)
            _StressAt_emin = Value
            OnPropertyChanged("StressAt_emin")
            CreateStressStrainCurve()
        End Set
    End Property
    Private _emin As Double
    Property emin() As Double
        Get
            Return _emin
        End Get
        Set(ByVal Value As Double)
            _emin = Value
            OnPropertyChanged("emin")
            CreateStressStrainCurve()
        End Set
    End Property

    ''' <summary>
    ''' Same ordering rules as the trilinear copy: units first so rebuilds use the copied units,
    ''' isSymmetric before the individual values, and every assignment regenerates Segments.
    ''' </summary>
    Public Function Clone() As ParabolicMaterial
        Dim c As New ParabolicMaterial
        With c
            .units = units.Clone
            .NameUI = NameUI
            .Notes = Notes
            .AssignedToEntity = AssignedToEntity
            .Color = Color
            .Type = Type
            .AllowStrainsOutsideCurve = AllowStrainsOutsideCurve
            For Each sg As Material_Segment In Segments
                .Segments.Add(sg.Clone)
            Next
            .isSymmetric = isSymmetric
            .canTakeCompression = canTakeCompression
            .canTakeTension = canTakeTension
            .Einit_neg = Einit_neg
            .Einit_pos = Einit_pos
            .emax = emax
            .emin = emin
            .IsDefault = IsDefault
            .StressAt_emin = StressAt_emin
            .StressAt_emax = StressAt_emax
        End With
        Return c
    End Function

    ''' <summary>
    ''' Fits y = A·x² + B·x, with B the converted initial modulus and A chosen so that A·e² + B·e =
    ''' S, giving A = (S − B·e)/e². Example: B 30000, emax 0.002, StressAt_emax 40 gives A = (40 −
    ''' 60)/0.000004 = −5,000,000 and midpoint (0.001, −5 + 30 = 25).
    ''' </summary>
    Public Overrides Sub CreateStressStrainCurve()
        Segments.Clear()
        With Segments
            If canTakeCompression Then
                Dim Einit_n As Double = UnitsConverter.ConvertStress(Einit_neg, units.ElastisityModulus, units.Stress)
                ' Hits StressAt_emin at emin exactly; the curve passes through the origin because
                ' there is no constant term.
                Dim A_n As Double = (StressAt_emin - Einit_n * emin) / emin ^ 2

                Dim B_n As Double = Einit_n
                ' Midpoint at half the limit strain, passed to the quadratic segment as its extra
                ' point alongside the two end points.
                Dim x0_n As Double = emin / 2
                ' quadratic y values
                Dim y0_n As Double = A_n * x0_n ^ 2 + B_n * x0_n
                ' Runs from (emin, StressAt_emin) to the origin.
                Dim segment1 As New Material_Segment(Material_Segment.SegmentType.Quadratic, emin, StressAt_emin, 0, 0, x0_n, y0_n, 0, 0)
                .Add(segment1)
            End If

            If canTakeTension Then
                Dim Einit_p As Double = UnitsConverter.ConvertStress(Einit_pos, units.ElastisityModulus, units.Stress)
                Dim A_p As Double = (StressAt_emax - Einit_p * emax) / emax ^ 2

                Dim B_p As Double = Einit_p
                Dim x0_p As Double = emax / 2
                ' quadratic y values
                Dim y0_p As Double = A_p * x0_p ^ 2 + B_p * x0_p
                ' Runs from the origin to (emax, StressAt_emax). If both flags are False, Segments
                ' stays empty.
                Dim segment1 As New Material_Segment(Material_Segment.SegmentType.Quadratic, 0, 0, emax, StressAt_emax, x0_p, y0_p, 0, 0)
                .Add(segment1)
            End If
        End With

    End Sub
    ''' <summary>
    ''' The result comes only from the base OtherMaterial comparison. The parabolic parameters are
    ''' not compared here.
    ''' </summary>
    Overloads Function DeepEquals(ByVal v As ParabolicMaterial) As Boolean Implements IDeepEquals(Of ParabolicMaterial).DeepEquals
        With v

            Return MyBase.DeepEquals(v)

        End With


    End Function
End Class

#End Region

''' <summary>
''' ProjectName starts as "Untitled" and the date is stamped at construction. The other strings
''' start as Nothing.
''' </summary>
<Serializable()>
Public Class ProjectInformation
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of ProjectInformation)

    ''' <summary>
    ''' Name of the Owner
    ''' </summary>
    Private _ClientName As String
    Public Property ClientName As String
        Get
            Return _ClientName
        End Get
        Set(ByVal Value As String)
            _ClientName = Value
            OnPropertyChanged("ClientName")
        End Set
    End Property

    ''' <summary>
    ''' Short Name of project
    ''' </summary>
    Private _ProjectName As String = "Untitled"
    Public Property ProjectName As String
        Get
            Return _ProjectName
        End Get
        Set(ByVal Value As String)
            _ProjectName = Value
            OnPropertyChanged("ProjectName")
        End Set
    End Property

    ''' <summary>
    ''' Official Project Number
    ''' </summary>
    Private _ProjectNumber As String
    Public Property ProjectNumber As String
        Get
            Return _ProjectNumber
        End Get
        Set(ByVal Value As String)
            _ProjectNumber = Value
            OnPropertyChanged("ProjectNumber")
        End Set
    End Property

    ''' <summary>
    ''' It will store the creation date of the Project
    ''' </summary>
    Private __Date As DateTime
    Public Property _Date As DateTime
        Get
            Return __Date
        End Get
        Set(ByVal Value As DateTime)
            __Date = Value
            OnPropertyChanged("_Date")
        End Set
    End Property

    ''' <summary>
    ''' Name of the firm in charge of the Project
    ''' </summary>
    Private _CompanyName As String
    Public Property CompanyName As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal Value As String)
            _CompanyName = Value
            OnPropertyChanged("CompanyName")
        End Set
    End Property

    ''' <summary>
    ''' Name of the Engineer in charge of the project
    ''' </summary>
    Private _Engineer As String
    Public Property Engineer As String
        Get
            Return _Engineer
        End Get
        Set(ByVal Value As String)
            _Engineer = Value
            OnPropertyChanged("Engineer")
        End Set
    End Property

    ''' <summary>
    ''' Name of the Engineer in charge of revision
    ''' </summary>
    Private _Checker As String
    Public Property Checker As String
        Get
            Return _Checker
        End Get
        Set(ByVal Value As String)
            _Checker = Value
            OnPropertyChanged("Checker")
        End Set
    End Property

    ''' <summary>
    ''' Name of the Engineer in charge of final revision
    ''' </summary>
    Private _Supervisor As String
    Public Property Supervisor As String
        Get
            Return _Supervisor
        End Get
        Set(ByVal Value As String)
            _Supervisor = Value
            OnPropertyChanged("Supervisor")
        End Set
    End Property

    ''' <summary>
    ''' Name of the General Model
    ''' </summary>
    Private _ModelName As String
    Public Property ModelName As String
        Get
            Return _ModelName
        End Get
        Set(ByVal Value As String)
            _ModelName = Value
            OnPropertyChanged("ModelName")
        End Set
    End Property

    ''' <summary>
    ''' Description of the Model
    ''' </summary>
    Private _ModelDescription As String
    Public Property ModelDescription As String
        Get
            Return _ModelDescription
        End Get
        Set(ByVal Value As String)
            _ModelDescription = Value
            OnPropertyChanged("ModelDescription")
        End Set
    End Property

    ''' <summary>
    ''' Revision Number
    ''' </summary>
    Private _RevisionNumber As String
    Public Property RevisionNumber As String
        Get
            Return _RevisionNumber
        End Get
        Set(ByVal Value As String)
            _RevisionNumber = Value
            OnPropertyChanged("RevisionNumber")
        End Set
    End Property

    ''' <summary>
    ''' Issue Number
    ''' </summary>
    Private _IssueNumber As String
    Public Property IssueNumber As String
        Get
            Return _IssueNumber
        End Get
        Set(ByVal Value As String)
            _IssueNumber = Value
            OnPropertyChanged("IssueNumber")
        End Set
    End Property

    ''' <summary>
    ''' Goes through the property with the local current time, so a change notification is raised
    ''' during construction.
    ''' </summary>
    Public Sub New()
        _Date = Now
    End Sub

    ''' <summary>
    ''' The object initializer runs after the constructor, so the fresh timestamp is replaced by
    ''' this instance's _Date.
    ''' </summary>
    Public Function Clone() As ProjectInformation
        Return New ProjectInformation With {.Checker = Checker, .ClientName = ClientName, .CompanyName = CompanyName, .Engineer = Engineer, .IssueNumber = IssueNumber, .ModelDescription = ModelDescription, .ModelName = ModelName, .ProjectName = ProjectName, .ProjectNumber = ProjectNumber, ._Date = _Date, .RevisionNumber = RevisionNumber, .Supervisor = Supervisor}
    End Function

    ''' <summary>
    ''' Compares all twelve properties. VB string = treats Nothing and an empty string as equal, and
    ''' the dates must have equal ticks. A Nothing argument throws when its first property is read.
    ''' </summary>
    Overloads Function DeepEquals(ByVal v As ProjectInformation) As Boolean Implements IDeepEquals(Of ProjectInformation).DeepEquals
        With v
            Return .Checker = Checker _
                   AndAlso .ClientName = ClientName _
                   AndAlso .CompanyName = CompanyName _
                   AndAlso .Engineer = Engineer _
                   AndAlso .IssueNumber = IssueNumber _
                   AndAlso .ModelDescription = ModelDescription _
                   AndAlso .ModelName = ModelName _
                   AndAlso .ProjectName = ProjectName _
                   AndAlso .ProjectNumber = ProjectNumber _
                   AndAlso ._Date = _Date _
                   AndAlso .RevisionNumber = RevisionNumber _
                   AndAlso .Supervisor = Supervisor
        End With

    End Function
End Class
