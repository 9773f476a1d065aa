' Holds the concrete-specific data (strength fc, an optional user elasticity modulus with its
' flag, a regulation name and a confined flag) on top of the shared material base, and raises a
' property-change notification on every set. The constructor fixes the material type and defaults.
' Clone copies these and several base fields into a new instance. DeepEquals compares the base
' part first, then each concrete field, and returns False at the first difference.
Imports GeneralTools

''' <summary>
''' Class containing the general concrete material parameters
''' </summary>
<Serializable>
Public Class ConcreteMaterial
    Inherits MaterialBaseClass
    Implements IDeepEquals(Of ConcreteMaterial)

    ''' <summary>
    ''' Stored apart from the UserDefinedElasticityModulus flag; both are copied and compared on
    ''' their own, so a changed Euser makes two materials unequal even while the flag is False.
    ''' </summary>
    Private _Euser As Double
    Private _UserDefinedElasticityModulus As Boolean = False
    Private _fc As Double
    ''' <summary>
    ''' Starts as the text "None", not an empty string. The VB string &lt;&gt; in DeepEquals treats
    ''' Nothing and "" as equal.
    ''' </summary>
    Private _Regulation As String = "None"
    Private _Confined As Boolean = False

    Public Property Euser As Double
        Get
            Return _Euser
        End Get
        Set(value As Double)
            _Euser = value
            MyBase.OnPropertyChanged("Euser")
        End Set
    End Property

    Public Property UserDefinedElasticityModulus As Boolean
        Get
            Return _UserDefinedElasticityModulus
        End Get
        Set(value As Boolean)
            _UserDefinedElasticityModulus = value
            MyBase.OnPropertyChanged("UserDefinedElasticityModulus")
        End Set
    End Property

    Public Property fc As Double
        Get
            Return _fc
        End Get
        Set(value As Double)
            _fc = value
            MyBase.OnPropertyChanged("fc")
        End Set
    End Property

    ''' <summary>
    ''' NAME of the regulation to verify + date of regulation
    ''' </summary>
    Public Property Regulation As String
        Get
            Return _Regulation
        End Get
        Set(value As String)
            _Regulation = value
            MyBase.OnPropertyChanged("Regulation")
        End Set
    End Property

    Public Property Confined As Boolean
        Get
            Return _Confined
        End Get
        Set(value As Boolean)
            _Confined = value
            MyBase.OnPropertyChanged("Confined")
        End Set
    End Property

    Public Sub New()
        MyBase.New
        ' Set after MyBase.New so these values replace the base defaults. Clone starts from them,
        ' then overwrites Color and AllowStrainsOutsideCurve with the source values; Type is not
        ' copied and comes only from here.
        MyBase.Type = MaterialType.Concrete
        MyBase.AllowStrainsOutsideCurve = True
        MyBase.Color = System.Drawing.Color.DarkGray
    End Sub

#Region "Methods and Functions"

    ''' <summary>
    ''' Make a clone of the class
    ''' </summary>
    ''' <returns></returns>
    Public Overloads Function Clone() As ConcreteMaterial
        Return New ConcreteMaterial() With {
            .units = Me.units.Clone(), ' this has to be the first line
            .Regulation = Me.Regulation,
            .NameUI = Me.NameUI,
            .Notes = Me.Notes,
            .AssignedToEntity = Me.AssignedToEntity,
            .IsDefault = Me.IsDefault,
            .Confined = Me.Confined,
            .Color = Me.Color,
            .AllowStrainsOutsideCurve = Me.AllowStrainsOutsideCurve,
            .fc = Me.fc,
            .Euser = Me.Euser,
            .UserDefinedElasticityModulus = Me.UserDefinedElasticityModulus
        }
    End Function

    ''' <summary>
    ''' Checks if two classes are equal by comparying each property in the class, returns false as soon as one property is not equal
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Overloads Function DeepEquals(v As ConcreteMaterial) As Boolean Implements IDeepEquals(Of ConcreteMaterial).DeepEquals
        With v
            ' The base comparison runs first, so a difference in shared fields returns False
            ' before any concrete field is read.
            If Not MyBase.DeepEquals(v) Then
                Return False
            End If
        End With

        With v
            If .Regulation <> Me.Regulation Then
                Return False
            End If

            If .Confined <> Me.Confined Then
                Return False
            End If

            ' fc and Euser use exact Double comparison, so values that differ only by rounding
            ' still count as a change.
            If .fc <> Me.fc Then
                Return False
            End If

            If .Euser <> Me.Euser Then
                Return False
            End If

            If .UserDefinedElasticityModulus <> Me.UserDefinedElasticityModulus Then
                Return False
            End If
        End With

        Return True

    End Function


#End Region
End Class
