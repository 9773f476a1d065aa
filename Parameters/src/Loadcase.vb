' Base of all load case kinds. It holds the name and the analysis parameters name, which defaults
' to "ULS", raises change notifications for both, and requires each subclass to supply Clone. Its
' DeepEquals compares these two strings and is called first by every subclass comparison.
Imports GeneralTools

<Serializable>
Public MustInherit Class Loadcase
  Inherits NotifyPropertyChangedClass
  Implements IDeepEquals(Of Loadcase)

#Region "Fields"

  Private _Name As String = ""

  ''' <summary>
  ''' Name of the analysis parameters
  ''' </summary>
  Private _AnalysisParamsName As String = "ULS"

#End Region ' FIELDS

#Region "Properties"

  Property Name() As String
    Set(ByVal newval As String)

      _Name = newval

      OnPropertyChanged("Name")

    End Set
    Get
      Return _Name
    End Get
  End Property

  Property AnalysisParamsName() As String
    Set(ByVal newval As String)

      _AnalysisParamsName = newval

      OnPropertyChanged("AnalysisParamsName")

    End Set
    Get
      Return _AnalysisParamsName
    End Get
  End Property

#End Region ' PROPERTIES

#Region "Methods"

  Public MustOverride Function Clone() As Loadcase

  ''' <summary>
  ''' Subclasses declare their DeepEquals with Overloads rather than Overrides, so a call made
  ''' through a Loadcase-typed reference runs only this name comparison.
  ''' </summary>
  Public Overridable Overloads Function DeepEquals(v As Loadcase) As Boolean _
    Implements IDeepEquals(Of Loadcase).DeepEquals
    With v
      Return .Name = Name _
        AndAlso
        .AnalysisParamsName = AnalysisParamsName
    End With
  End Function

#End Region ' METHODS

End Class
