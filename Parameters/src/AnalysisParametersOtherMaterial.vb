Imports GeneralTools

''' <summary>
''' For concrete materials if required by regulation for reinforcement materials
''' For concrete materials parameters 0.85, 0.002, e.g. see clause EN1992-1-1 §3.1.7
''' </summary>
<Serializable>
Public Class AnalysisParametersOtherMaterial
    Inherits NotifyPropertyChangedClass
    Implements IDeepEquals(Of AnalysisParametersOtherMaterial)

    ''' <summary>
    ''' Each Stop option is held apart from the value it enables: assigning a value does not
    ''' switch its flag on, and the value is kept while its flag is False. With the initializers
    ''' below, a new instance has a partial safety factor of 1 and uses the whole stress-strain
    ''' curve. Every stop option is off, with its value at 0.
    ''' </summary>
    Private _MaterialName As String = ""
    Private _PartialSafetyFactor As Double = 1
    Private _UseWholeStressStrainCurve As Boolean = True
    Private _StopWhenReachingMaxMinStress As Boolean = False
    Private _StopAtPositiveStressValue As Boolean = False
    Private _PositiveStressValueToStop As Double = 0
    Private _StopAtNegativeStressValue As Boolean = False
    Private _NegativeStressValueToStop As Double = 0
    Private _StopAtPositiveStrainValue As Boolean = False
    Private _PositiveStrainValueToStop As Double = 0
    Private _StopAtNegativeStrainValue As Boolean = False
    Private _NegativeStrainValueToStop As Double = 0
    Private _StopPositiveStrainAtDefinedPoint As Boolean = False
    ''' <summary>
    ''' These fields have no initializer, so the defined-point distances and strain limits start
    ''' at 0.
    ''' </summary>
    Private _DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain As Double
    Private _PositiveStrainLimit As Double
    Private _StopNegativeStrainAtDefinedPoint As Boolean = False
    Private _DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain As Double
    Private _NegativeStrainLimit As Double

    ''' <summary>
    ''' All defaults come from the field initializers, and Clone builds its copy through this
    ''' constructor before assigning every property.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Name of materials to which the constrain is applied
    ''' </summary>
    Public Property MaterialName As String
        Get
            Return _MaterialName
        End Get
        Set(value As String)
            ' The material is linked by this text alone. Nothing in this class follows a
            ' rename of that material or checks that the name exists.
            _MaterialName = value
            ' Every setter in this class calls OnPropertyChanged on each assignment, even when
            ' the value is unchanged, so a notification goes out on every write, including
            ' those made by Clone.
            MyBase.OnPropertyChanged("MaterialName")
        End Set
    End Property

    ''' <summary>
    ''' Partial safety factor of materials to which the constrain is applied
    ''' </summary>
    Public Property PartialSafetyFactor As Double
        Get
            Return _PartialSafetyFactor
        End Get
        Set(value As Double)
            ' There is no range check, so a factor of zero, a negative factor or any other
            ' value is stored as given.
            _PartialSafetyFactor = value
            MyBase.OnPropertyChanged("PartialSafetyFactor")
        End Set
    End Property

    ''' <summary>
    ''' Use the whole stress strain curve for output, stop based om min/max values
    ''' </summary>
    Public Property UseWholeStressStrainCurve As Boolean
        Get
            Return _UseWholeStressStrainCurve
        End Get
        Set(value As Boolean)
            _UseWholeStressStrainCurve = value
            MyBase.OnPropertyChanged("UseWholeStressStrainCurve")
        End Set
    End Property

    ''' <summary>
    ''' If True is user defined the material is cut after reaching maximum stress
    ''' </summary>
    Public Property StopWhenReachingMaxMinStress As Boolean
        Get
            Return _StopWhenReachingMaxMinStress
        End Get
        Set(value As Boolean)
            _StopWhenReachingMaxMinStress = value
            MyBase.OnPropertyChanged("StopWhenReachingMaxMinStress")
        End Set
    End Property

    ''' <summary>
    ''' If True the positive stress values usere defined are not exceeded even if higher stressese are reached 
    ''' </summary>
    Public Property StopAtPositiveStressValue As Boolean
        Get
            Return _StopAtPositiveStressValue
        End Get
        Set(value As Boolean)
            _StopAtPositiveStressValue = value
            MyBase.OnPropertyChanged("StopAtPositiveStressValue")
        End Set
    End Property
    ''' <summary>
    ''' Stress values to which the curve is cut 
    ''' </summary>
    Public Property PositiveStressValueToStop As Double
        Get
            Return _PositiveStressValueToStop
        End Get
        Set(value As Double)
            _PositiveStressValueToStop = value
            MyBase.OnPropertyChanged("PositiveStressValueToStop")
        End Set
    End Property
    ''' <summary>
    ''' If True the negative stress values usere defined are not exceeded even if higher stressese are reached 
    ''' </summary>
    Public Property StopAtNegativeStressValue As Boolean
        Get
            Return _StopAtNegativeStressValue
        End Get
        Set(value As Boolean)
            _StopAtNegativeStressValue = value
            MyBase.OnPropertyChanged("StopAtNegativeStressValue")
        End Set
    End Property
    ''' <summary>
    ''' Stress values to which the curve is cut 
    ''' </summary>
    Public Property NegativeStressValueToStop As Double
        Get
            Return _NegativeStressValueToStop
        End Get
        Set(value As Double)
            _NegativeStressValueToStop = value
            MyBase.OnPropertyChanged("NegativeStressValueToStop")
        End Set
    End Property

    ''' <summary>
    ''' If True the constrain is applied and the user defined positive strain value are not exceeded even if higher strains are reached 
    ''' </summary>
    Public Property StopAtPositiveStrainValue As Boolean
        Get
            Return _StopAtPositiveStrainValue
        End Get
        Set(value As Boolean)
            _StopAtPositiveStrainValue = value
            MyBase.OnPropertyChanged("StopAtPositiveStrainValue")
        End Set
    End Property
    ''' <summary>
    ''' Strain values to which the curve is cut 
    ''' </summary>
    Public Property PositiveStrainValueToStop As Double
        Get
            Return _PositiveStrainValueToStop
        End Get
        Set(value As Double)
            _PositiveStrainValueToStop = value
            MyBase.OnPropertyChanged("PositiveStrainValueToStop")
        End Set
    End Property
    ''' <summary>
    ''' If True the constrain is applied and the user defined negative strain value are not exceeded even if higher strains are reached 
    ''' </summary>
    Public Property StopAtNegativeStrainValue As Boolean
        Get
            Return _StopAtNegativeStrainValue
        End Get
        Set(value As Boolean)
            _StopAtNegativeStrainValue = value
            MyBase.OnPropertyChanged("StopAtNegativeStrainValue")
        End Set
    End Property
    ''' <summary>
    ''' Strain values to which the curve is cut 
    ''' </summary>
    Public Property NegativeStrainValueToStop As Double
        Get
            Return _NegativeStrainValueToStop
        End Get
        Set(value As Double)
            _NegativeStrainValueToStop = value
            MyBase.OnPropertyChanged("NegativeStrainValueToStop")
        End Set
    End Property

    ''' <summary>
    ''' IF True the max positive strain value is defined at a user defined distance from the fiber with maximum positive strain in the section
    ''' </summary>
    Public Property StopPositiveStrainAtDefinedPoint As Boolean
        Get
            Return _StopPositiveStrainAtDefinedPoint
        End Get
        Set(value As Boolean)
            _StopPositiveStrainAtDefinedPoint = value
            MyBase.OnPropertyChanged("StopPositiveStrainAtDefinedPoint")
        End Set
    End Property
    ''' <summary>
    ''' User defined distance from the fiber with maximum positive strain in the section at which the strain value is returned and to which the stress-strain curve is cut
    ''' </summary>
    Public Property DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain As Double
        Get
            Return _DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain
        End Get
        Set(value As Double)
            _DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain = value
            MyBase.OnPropertyChanged("DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain")
        End Set
    End Property
    ''' <summary>
    ''' Strain value to which the curve is cut 
    ''' </summary>
    Public Property PositiveStrainLimit As Double
        Get
            Return _PositiveStrainLimit
        End Get
        Set(value As Double)
            _PositiveStrainLimit = value
            MyBase.OnPropertyChanged("PositiveStrainLimit")
        End Set
    End Property

    ''' <summary>
    ''' If True the max negative strain value is defined at a user defined distance from the fiber with maximum negative strain in the section
    ''' </summary>
    Public Property StopNegativeStrainAtDefinedPoint As Boolean
        Get
            Return _StopNegativeStrainAtDefinedPoint
        End Get
        Set(value As Boolean)
            _StopNegativeStrainAtDefinedPoint = value
            MyBase.OnPropertyChanged("StopNegativeStrainAtDefinedPoint")
        End Set
    End Property
    ''' <summary>
    ''' User defined distance from the fiber with maximum negative strain in the section at which the strain value is returned and to which the stress-strain curve is cut
    ''' </summary>
    Public Property DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain As Double
        Get
            Return _DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain
        End Get
        Set(value As Double)
            _DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain = value
            MyBase.OnPropertyChanged("DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain")
        End Set
    End Property
    ''' <summary>
    ''' Strain value to which the curve is cut 
    ''' </summary>
    Public Property NegativeStrainLimit As Double
        Get
            Return _NegativeStrainLimit
        End Get
        Set(value As Double)
            _NegativeStrainLimit = value
            MyBase.OnPropertyChanged("NegativeStrainLimit")
        End Set
    End Property

    ''' <summary>
    ''' Every field is a String, Double or Boolean, so this field-by-field copy shares nothing
    ''' that can change with the source. A property added to the class must also be added here
    ''' and in DeepEquals. Otherwise copies lose it and comparisons miss it.
    ''' </summary>
    Public Function Clone() As AnalysisParametersOtherMaterial
        Return New AnalysisParametersOtherMaterial With {
            .MaterialName = Me.MaterialName,
            .PartialSafetyFactor = Me.PartialSafetyFactor,
            .UseWholeStressStrainCurve = Me.UseWholeStressStrainCurve,
            .StopWhenReachingMaxMinStress = Me.StopWhenReachingMaxMinStress,
            .StopAtPositiveStressValue = Me.StopAtPositiveStressValue,
            .PositiveStressValueToStop = Me.PositiveStressValueToStop,
            .StopAtNegativeStressValue = Me.StopAtNegativeStressValue,
            .NegativeStressValueToStop = Me.NegativeStressValueToStop,
            .StopAtPositiveStrainValue = Me.StopAtPositiveStrainValue,
            .PositiveStrainValueToStop = Me.PositiveStrainValueToStop,
            .StopAtNegativeStrainValue = Me.StopAtNegativeStrainValue,
            .NegativeStrainValueToStop = Me.NegativeStrainValueToStop,
            .StopPositiveStrainAtDefinedPoint = Me.StopPositiveStrainAtDefinedPoint,
            .DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain = Me.DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain,
            .PositiveStrainLimit = Me.PositiveStrainLimit,
            .StopNegativeStrainAtDefinedPoint = Me.StopNegativeStrainAtDefinedPoint,
            .DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain = Me.DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain,
            .NegativeStrainLimit = Me.NegativeStrainLimit
        }
    End Function

    ''' <summary>
    ''' v must not be Nothing. All fields are compared, including values whose flag is off, so
    ''' editing a disabled limit still makes the two objects unequal. Checks stop at the first
    ''' difference, and their order does not affect the result because only a Boolean is
    ''' returned.
    ''' </summary>
    Public Function DeepEquals(v As AnalysisParametersOtherMaterial) As Boolean Implements IDeepEquals(Of AnalysisParametersOtherMaterial).DeepEquals
        With v
            ' A MaterialName of Nothing compares equal to an empty string here, because Visual
            ' Basic treats a Nothing string as "" in comparisons.
            If .MaterialName <> Me.MaterialName Then
                Return False
            End If
            ' Doubles are compared exactly, so 1.15 and 1.1500000000000001 are different
            ' values and count as a change. A NaN is never equal to itself, so an object
            ' holding NaN is unequal even to its own clone.
            If .PartialSafetyFactor <> Me.PartialSafetyFactor Then
                Return False
            End If
            If .UseWholeStressStrainCurve <> Me.UseWholeStressStrainCurve Then
                Return False
            End If

            If .StopWhenReachingMaxMinStress <> Me.StopWhenReachingMaxMinStress Then
                Return False
            End If
            If .StopAtPositiveStressValue <> Me.StopAtPositiveStressValue Then
                Return False
            End If
            If .PositiveStressValueToStop <> Me.PositiveStressValueToStop Then
                Return False
            End If
            If .StopAtNegativeStressValue <> Me.StopAtNegativeStressValue Then
                Return False
            End If
            If .NegativeStressValueToStop <> Me.NegativeStressValueToStop Then
                Return False
            End If
            If .StopAtPositiveStrainValue <> Me.StopAtPositiveStrainValue Then
                Return False
            End If
            If .PositiveStrainValueToStop <> Me.PositiveStrainValueToStop Then
                Return False
            End If
            If .StopAtNegativeStrainValue <> Me.StopAtNegativeStrainValue Then
                Return False
            End If
            If .NegativeStrainValueToStop <> Me.NegativeStrainValueToStop Then
                Return False
            End If
            If .StopPositiveStrainAtDefinedPoint <> Me.StopPositiveStrainAtDefinedPoint Then
                Return False
            End If
            If .DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain <> Me.DefinedPointPositiveStrainFromFiberUnderMostPositiveStrain Then
                Return False
            End If
            If .PositiveStrainLimit <> Me.PositiveStrainLimit Then
                Return False
            End If
            If .StopNegativeStrainAtDefinedPoint <> Me.StopNegativeStrainAtDefinedPoint Then
                Return False
            End If
            If .DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain <> Me.DefinedPointNegativeStrainFromFiberUnderMostNegativeStrain Then
                Return False
            End If
            If .NegativeStrainLimit <> Me.NegativeStrainLimit Then
                Return False
            End If
        End With


        ' Reached only when all 18 fields match.
        Return True
    End Function

End Class
