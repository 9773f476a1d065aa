''' <summary>
''' Describes a reinforcement steel material with a regulation label held as text and a value fy, on
''' top of the shared material data from MaterialBaseClass. Both setters raise change notifications,
''' and Clone and DeepEquals each cover these two fields besides the inherited ones.
''' </summary>
<Serializable>
Public Class ReinforcementMaterial

    Inherits MaterialBaseClass
    Implements GeneralTools.IDeepEquals(Of ReinforcementMaterial)

    Private _Regulation As String
    Private _fy As Double

    Public Property Regulation As String
        Get
            Return _Regulation
        End Get
        Set(value As String)
            _Regulation = value
            OnPropertyChanged("Regulation")
        End Set
    End Property

    Public Property fy As Double
        Get
            Return _fy
        End Get
        Set(value As Double)
            _fy = value
            OnPropertyChanged("fy")
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        ' Every new instance starts typed as reinforcement, with strains outside its curve
        ' disallowed and the colour dark red; Clone then overwrites the last two with the source's
        ' values.
        Type = MaterialBaseClass.MaterialType.Reinforcement
        AllowStrainsOutsideCurve = False
        Color = System.Drawing.Color.DarkRed
    End Sub

    Public Function Clone() As ReinforcementMaterial
        ' The units object is cloned, not shared, so unit changes on the copy do not reach this
        ' instance.
        Return New ReinforcementMaterial With {
            .units = units.Clone(),
            .Regulation = Regulation,
            .NameUI = NameUI,
            .Notes = Notes,
            .AssignedToEntity = AssignedToEntity,
            .IsDefault = IsDefault,
            .Color = Color,
            .AllowStrainsOutsideCurve = AllowStrainsOutsideCurve,
            .fy = fy
        }
    End Function

    Public Overloads Function DeepEquals(v As ReinforcementMaterial) As Boolean Implements GeneralTools.IDeepEquals(Of ReinforcementMaterial).DeepEquals
        Return MyBase.DeepEquals(v) AndAlso
            v.Regulation = Regulation AndAlso
            v.fy = fy
    End Function

End Class
