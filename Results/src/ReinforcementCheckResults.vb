' Serializable containers that carry the results of reinforcement checks and designs for each load
' case, along with a section's inertia data. Every class has a Clone that builds a new instance,
' copies the scalar values and rebuilds each list. Location points, rebars and inertia points are
' duplicated through their own Clone rather than reused. StrainPlaneResults can also be turned
' into a DeformedResults for a given plane orientation. ReinforcementDesignResults works out its
' overall adequate flag once, in its constructor, from the per-load-case entries.
Imports Geometry
Imports Parameters
<Serializable>
Public Class StrainPlaneResults
    Property LoadCaseName As String
    Property AnalysisModel As Object
    Property adequate As Boolean
    Property N As Double
    Property _My As Double
    Property Mz As Double
    Property Force_T As Double
    Property Force_C As Double
    Property z_T As Double
    Property z_C As Double
    Property z_T_applicationPoint As Double
    Property z_C_applicationPoint As Double
    Property e0_Origin As Double
    Property MinStress As Double
    Property MaxStress As Double
    ''' <summary>
    ''' Both lists start empty through their initializers, so GetDeformedResults and Clone can loop
    ''' over them even when nothing was added.
    ''' </summary>
    Public StressInformation As New List(Of StressesPerMaterial)
    Public ReinforcementForces As New List(Of Double)

    ''' <summary>
    ''' Copies the stored results into a new DeformedResults and fills its NeutralAxisInfo. e0 there
    ''' comes from e0_Origin, and phi and theta come from the arguments. N, _My, Mz and LoadCaseName
    ''' are not carried across.
    ''' </summary>
    Public Function GetDeformedResults(e0 As Double, phi As Double, theta As Double) As DeformedResults
        Dim deformed_results As New DeformedResults("") With {
            .AnalysisModel = AnalysisModel,
            .adequate = adequate,
            .MaxStress = MaxStress,
            .MinStress = MinStress
        }
        deformed_results.NeutralAxisInfo.e0 = e0_Origin
        deformed_results.NeutralAxisInfo.phi = phi
        deformed_results.NeutralAxisInfo.theta = theta

        deformed_results.NeutralAxisInfo.Force_C = Force_C
        deformed_results.NeutralAxisInfo.Force_T = Force_T
        deformed_results.NeutralAxisInfo.z_C = z_C
        deformed_results.NeutralAxisInfo.z_C_applicationPoint = z_C_applicationPoint
        deformed_results.NeutralAxisInfo.z_T = z_T
        deformed_results.NeutralAxisInfo.z_T_applicationPoint = z_T_applicationPoint

        ' Every entry must have non-null MaxStressLocation and MinStressLocation. Otherwise the
        ' Clone calls below throw a NullReferenceException.
        For Each stressInfo As StressesPerMaterial In StressInformation
            Dim stress_per_material As New StressesPerMaterial() With {
                .Area = stressInfo.Area,
                .MaterialName = stressInfo.MaterialName,
                .MaxStress = stressInfo.MaxStress,
                .MaxStressLocation = stressInfo.MaxStressLocation.Clone(),
                .MinStress = stressInfo.MinStress,
                .MinStressLocation = stressInfo.MinStressLocation.Clone()
            }
            deformed_results.StressInformation.Add(stress_per_material)
        Next

        ' A fresh list holding the copied values means later edits to either object's force list
        ' don't reach the other. Doubles are value types, so copying each element is enough.
        deformed_results.ReinforcementForces = New List(Of Double)
        For Each force As Double In ReinforcementForces
            deformed_results.ReinforcementForces.Add(force)
        Next

        Return deformed_results
    End Function

    Public Sub New(__LoadCaseName As String)
        LoadCaseName = __LoadCaseName
    End Sub

    ''' <summary>
    ''' Returns a copy in which the stress entries are rebuilt and their locations cloned.
    ''' AnalysisModel, however, is the same object reference as in the source.
    ''' </summary>
    Public Function Clone() As StrainPlaneResults
        Dim clone_results As New StrainPlaneResults(LoadCaseName) With {
            .adequate = adequate,
            .LoadCaseName = LoadCaseName,
            .AnalysisModel = AnalysisModel,
            .MaxStress = MaxStress,
            .MinStress = MinStress
        }
        ' Replaces the list from the field initializer so the loop below fills a list that belongs
        ' only to the clone.
        clone_results.StressInformation = New List(Of StressesPerMaterial)
        clone_results.N = N
        clone_results._My = _My
        clone_results.Mz = Mz
        clone_results.Force_T = Force_T
        clone_results.Force_C = Force_C
        clone_results.z_C = z_C
        clone_results.z_C_applicationPoint = z_C_applicationPoint
        clone_results.z_T = z_T
        clone_results.z_T_applicationPoint = z_T_applicationPoint
        clone_results.e0_Origin = e0_Origin
        ' Follows the same per-material copy as GetDeformedResults, with the same null requirement
        ' on the two location points.
        For Each stress_per_material As StressesPerMaterial In StressInformation
            Dim new_stress_per_material As New StressesPerMaterial() With {
                .Area = stress_per_material.Area,
                .MaterialName = stress_per_material.MaterialName,
                .MaxStress = stress_per_material.MaxStress,
                .MaxStressLocation = stress_per_material.MaxStressLocation.Clone(),
                .MinStress = stress_per_material.MinStress,
                .MinStressLocation = stress_per_material.MinStressLocation.Clone()
            }
            clone_results.StressInformation.Add(new_stress_per_material)
        Next

        clone_results.ReinforcementForces = New List(Of Double)
        For Each force As Double In ReinforcementForces
            clone_results.ReinforcementForces.Add(force)
        Next

        Return clone_results
    End Function

End Class
''' <summary>
''' Check outcome for a single load case. It defaults to adequate, within the axial-force limits,
''' and both UnderTension and UnderCompression set to True, until the caller overwrites them.
''' </summary>
<Serializable>
Public Class ReinforcementCheckResultsForLC
    Property LoadCaseName As String


    Property Ratio As Double
    Property outside_axial_force_limits As Boolean = False
    Property adequate As Boolean = True
    Property x As Double
    Property x_d As Double
    Property UnderTension As Boolean = True
    Property UnderCompression As Boolean = True

    Public Sub New(__LoadCaseName As String)
        LoadCaseName = __LoadCaseName
    End Sub

    ''' <summary>
    ''' Every property is a value type or a string, so a member-by-member copy gives a fully
    ''' independent result.
    ''' </summary>
    Public Function Clone() As ReinforcementCheckResultsForLC
        Return New ReinforcementCheckResultsForLC(LoadCaseName) With
             {
            .Ratio = Ratio,
            .outside_axial_force_limits = outside_axial_force_limits,
            .adequate = adequate,
            .x = x,
            .x_d = x_d,
            .UnderTension = UnderTension,
            .UnderCompression = UnderCompression
            }
    End Function
End Class

''' <summary>
''' Check summary across load cases, with the placed, minimum and maximum ratios.
''' </summary>
<Serializable>
Public Class ReinforcementCheckResults
    ''' <summary>
    ''' This field has no initializer. It must be assigned before Clone is called, or the For Each
    ''' at the start of Clone throws a NullReferenceException.
    ''' </summary>
    Public ResultsPerLoadCase As List(Of ReinforcementCheckResultsForLC)
    Property RatioPlaced As Double
    Property MinRatio As Double
    Property MaxRatio As Double


    ''' <summary>
    ''' Clones each load-case entry through its own Clone, so the new list shares no entries with
    ''' the source.
    ''' </summary>
    Public Function Clone() As ReinforcementCheckResults
        Dim cloned_cls As New ReinforcementCheckResults()
        cloned_cls.ResultsPerLoadCase = New List(Of ReinforcementCheckResultsForLC)
        For Each res As ReinforcementCheckResultsForLC In ResultsPerLoadCase
            cloned_cls.ResultsPerLoadCase.Add(res.Clone)
        Next

        cloned_cls.RatioPlaced = RatioPlaced
        cloned_cls.MinRatio = MinRatio
        cloned_cls.MaxRatio = MaxRatio
        Return cloned_cls
    End Function
End Class
''' <summary>
''' Design outcome for a single load case. It holds the needed areas, the placed rebars, the integer
''' list ReinforcementsWithProblem, the needed and placed ratios, and flags on how the placed ratio
''' compares with the limits.
''' </summary>
<Serializable>
Public Class ReinforcementDesignResultsForLoadCase
    Property LoadCaseName As String
    Public NeededReinforcementAreas As New List(Of Double)
    Public PlacedReinforcements As New List(Of ReinforcementRebar)
    Public ReinforcementsWithProblem As New List(Of Integer)
    Property reinforcementRatioNeeded As Double
    Property reinforcementRatioNeededConsideringMinReinfRatio As Double
    Property reinforcementRatioPlaced As Double
    Property MinimumReinforcementRatioIsEnough As Boolean = False
    Property MaximumReinforcementRatioIsNotEnough As Boolean = False
    Property PlacedReinforcementExceedsMaximumRatio As Boolean = False
    Property adequate As Boolean = True
    Property x As Double
    Property x_d As Double
    Property UnderTension As Boolean = True
    Property UnderCompression As Boolean = True

    Public Sub New(__LoadCaseName As String)
        LoadCaseName = __LoadCaseName
    End Sub

    ''' <summary>
    ''' The three lists are rebuilt. Rebars are cloned, while areas and integers are plain value
    ''' copies, so changing the clone's lists leaves the source untouched.
    ''' </summary>
    Public Function Clone() As ReinforcementDesignResultsForLoadCase
        Dim Cloned_res As New ReinforcementDesignResultsForLoadCase(LoadCaseName)
        With Cloned_res
            .NeededReinforcementAreas = New List(Of Double)
            For Each area As Double In NeededReinforcementAreas
                .NeededReinforcementAreas.Add(area)
            Next
            .PlacedReinforcements = New List(Of ReinforcementRebar)
            For Each reinf As ReinforcementRebar In PlacedReinforcements
                .PlacedReinforcements.Add(reinf.Clone())
            Next
            .ReinforcementsWithProblem = New List(Of Integer)
            For Each reinfwithproblem As Integer In ReinforcementsWithProblem
                .ReinforcementsWithProblem.Add(reinfwithproblem)
            Next

            .reinforcementRatioNeeded = reinforcementRatioNeeded
            .reinforcementRatioNeededConsideringMinReinfRatio = reinforcementRatioNeededConsideringMinReinfRatio
            .reinforcementRatioPlaced = reinforcementRatioPlaced
            .MinimumReinforcementRatioIsEnough = MinimumReinforcementRatioIsEnough
            .MaximumReinforcementRatioIsNotEnough = MaximumReinforcementRatioIsNotEnough
            .PlacedReinforcementExceedsMaximumRatio = PlacedReinforcementExceedsMaximumRatio
            .adequate = adequate
            .x = x
            .x_d = x_d
            .UnderTension = UnderTension
            .UnderCompression = UnderCompression
        End With
        Return Cloned_res
    End Function
End Class

''' <summary>
''' Design summary across all load cases, with the overall adequacy, ratio limits and placed rebars.
''' </summary>
<Serializable>
Public Class ReinforcementDesignResults
    Public ResultsPerLoadCase As List(Of ReinforcementDesignResultsForLoadCase)
    ''' <summary>
    ''' Being a ReadOnly auto property, it can be assigned only in the constructor. It therefore
    ''' keeps the value computed there even if entries change later.
    ''' </summary>
    ReadOnly Property adequate As Boolean = True

    Property MinRatio As Double
    Property MaxRatio As Double
    Public PlacedReinforcements As New List(Of ReinforcementRebar)

    ''' <summary>
    ''' adequate comes out True unless at least one entry is inadequate. For example, three entries
    ''' flagged True, False, True give False, and an empty list gives True. Passing Nothing throws a
    ''' NullReferenceException inside the loop. The list is stored by reference, not copied.
    ''' </summary>
    Public Sub New(_ResultsPerLoadCase As List(Of ReinforcementDesignResultsForLoadCase))
        ResultsPerLoadCase = _ResultsPerLoadCase
        adequate = True
        For Each result As ReinforcementDesignResultsForLoadCase In Me.ResultsPerLoadCase
            If Not result.adequate Then
                adequate = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' The constructor recomputes adequate from the cloned entries. The result matches the source
    ''' only if no entry's adequate flag has changed since the source was built.
    ''' </summary>
    Public Function Clone() As ReinforcementDesignResults
        Dim deepClonedResultPerLoadCase As New List(Of ReinforcementDesignResultsForLoadCase)
        For Each res As ReinforcementDesignResultsForLoadCase In ResultsPerLoadCase
            deepClonedResultPerLoadCase.Add(res.Clone)
        Next
        Dim Cloned_cls As New ReinforcementDesignResults(deepClonedResultPerLoadCase)
        ' The clone's PlacedReinforcements already exists as an empty list from the field
        ' initializer, so the cloned rebars are simply appended to it.
        For Each reinf As ReinforcementRebar In PlacedReinforcements
            Cloned_cls.PlacedReinforcements.Add(reinf.Clone())
        Next
        Cloned_cls.MinRatio = MinRatio
        Cloned_cls.MaxRatio = MaxRatio
        Return Cloned_cls
    End Function
End Class
''' <summary>
''' Section properties: area, second moments about the axes and principal axes, first moments,
''' centroid, radii of gyration, elastic moduli for each extreme fibre, principal angle, plastic
''' centre and plastic moduli. All numeric values default to 0.
''' </summary>
<Serializable>
Public Class InertiaData
    Property Iyz As Double = 0
    Property Iz As Double = 0
    Property Iy As Double = 0
    Property A As Double = 0
    Property Iz_principal As Double = 0
    Property Iy_principal As Double = 0

    Property Ip As Double = 0
    Property MomentOfArea_z As Double = 0
    Property MomentOfArea_y As Double = 0
    ''' <summary>
    ''' Centroid and PlasticCenter have no default. Both must be set before Clone is called, because
    ''' Clone calls Clone on each of them.
    ''' </summary>
    Property Centroid As Point
    Property GyrationRadiusAboutZ As Double = 0
    Property GyrationRadiusAboutY As Double = 0
    Property Wy_up As Double = 0
    Property Wy_down As Double = 0
    Property Wz_left As Double = 0
    Property Wz_right As Double = 0
    Property PrincipalAngle As Double = 0
    Property PlasticCenter As Point
    Property Wplz As Double = 0
    Property Wply As Double = 0

    ''' <summary>
    ''' Returns a copy of every value, with new Point objects produced by Clone for the centroid and
    ''' the plastic centre.
    ''' </summary>
    Public Function Clone() As InertiaData
        Return New InertiaData() With {
            .A = A,
            .Iy = Iy,
            .Iz = Iz,
            .Iyz = Iyz,
            .Iy_principal = Iy_principal,
            .Iz_principal = Iz_principal,
            .Ip = Ip,
            .MomentOfArea_y = MomentOfArea_y,
            .MomentOfArea_z = MomentOfArea_z,
            .Centroid = Centroid.Clone(),
            .GyrationRadiusAboutY = GyrationRadiusAboutY,
            .GyrationRadiusAboutZ = GyrationRadiusAboutZ,
            .Wy_up = Wy_up,
            .Wy_down = Wy_down,
            .Wz_left = Wz_left,
            .Wz_right = Wz_right,
            .PrincipalAngle = PrincipalAngle,
            .PlasticCenter = PlasticCenter.Clone(),
            .Wply = Wply,
            .Wplz = Wplz
        }
    End Function
End Class
