''' <summary>
''' Describes a rebar size by a display name and a diameter, with both setters raising change
''' notifications. Equality is split: Equals matches on Name alone, while DeepEquals also requires
''' the same Diameter.
''' </summary>
<Serializable>
Public Class ReinforcementRebar

    Inherits GeneralTools.NotifyPropertyChangedClass
    Implements GeneralTools.IDeepEquals(Of ReinforcementRebar)

    ''' <summary>
    ''' Defaults kept by the parameterless constructor: name Φ20 and diameter 2 / 100, that is 0.02.
    ''' </summary>
    Private _Name As String = "Φ20"
    Private _Diameter As Double = 2 / 100

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            _Name = value
            OnPropertyChanged("Name")
        End Set
    End Property

    Public Property Diameter As Double
        Get
            Return _Diameter
        End Get
        Set(value As Double)
            _Diameter = value
            OnPropertyChanged("Diameter")
        End Set
    End Property

    Public Sub New(__Name As String, __Diameter As Double)
        Name = __Name
        Diameter = __Diameter
    End Sub

    Public Sub New()
    End Sub

    Public Overloads Function Clone() As ReinforcementRebar
        Return New ReinforcementRebar(Name, Diameter)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        ' Two rebars with the same name but different diameters count as equal here, and any other
        ' object, including Nothing, gives False.
        If TypeOf obj Is ReinforcementRebar Then
            Return CType(obj, ReinforcementRebar).Name = Name
        Else
            Return False
        End If
    End Function

    Public Overloads Function DeepEquals(v As ReinforcementRebar) As Boolean Implements GeneralTools.IDeepEquals(Of ReinforcementRebar).DeepEquals
        Return v.Name = Name AndAlso
            v.Diameter = Diameter
    End Function

End Class
