' Holds the serializable result containers for cross-section analyses, and copies them. The
' containers cover interaction curves, deformed states, moment–curvature curves, neutral-axis data
' and a collection that groups them. Each container has a Clone method that rebuilds its lists and
' calls Clone on the objects nested inside. ResultsCollection.Clone sits at the top and reaches
' down through InteractionResults, DeformedResults and MomentForce_CurvatureStrainResults to the
' curve and neutral-axis classes. A copy can therefore be edited without changing the original's
' lists.
Imports Parameters
Imports Geometry

''' <summary>
''' Holds one load case's interaction curves in two optional lists, one for PMM curves and one for
''' MM curves, and tags them with an interaction type.
''' </summary>
<System.Serializable()> Public Class InteractionResults

    Public Property LoadCaseName As String
    ''' <summary>
    ''' NMy is used unless a caller sets another type.
    ''' </summary>
    Public Property Type As LoadCaseInteraction.InteractionType = LoadCaseInteraction.InteractionType.NMy

    ''' <summary>
    ''' The constructor leaves valuesPMM and valuesMM as Nothing, so a caller must create a list
    ''' before adding curves; either list may stay Nothing.
    ''' </summary>
    Public valuesPMM As List(Of SingleInteractionCurvePMM)

    Public valuesMM As List(Of SingleInteractionCurveMM)


    Sub New(ByVal __LoadCaseName As String)

        LoadCaseName = __LoadCaseName

    End Sub

    ''' <summary>
    ''' Builds a new result through the constructor, so the name is carried over, then copies Type
    ''' and clones each curve one by one. With three PMM curves the copy gets a new list of three
    ''' clones, and adding a fourth to it leaves the original at three.
    ''' </summary>
    Public Function Clone() As InteractionResults

        Dim newResults As New InteractionResults(LoadCaseName)

        With newResults

            .Type = Type

            ' A Nothing list in the source stays Nothing in the copy, and an empty list becomes a
            ' new empty list, so the copy matches the source's state.
            If Not valuesPMM Is Nothing Then
                .valuesPMM = New List(Of SingleInteractionCurvePMM)
                For Each curve In valuesPMM
                    .valuesPMM.Add(curve.Clone)
                Next
            End If

            If Not valuesMM Is Nothing Then
                .valuesMM = New List(Of SingleInteractionCurveMM)
                For Each curve In valuesMM
                    .valuesMM.Add(curve.Clone)
                Next
            End If

        End With

        Return newResults

    End Function

End Class

''' <summary>
''' Holds one PMM curve at a given value, with its surface data, the Nmin/Nmax bounds and an
''' optional display color.
''' </summary>
<System.Serializable()> Public Class SingleInteractionCurvePMM

    Public Property value As Double
    Public InteractionSurface As InteractionMN
    Public Property Nmin As Double
    Public Property Nmax As Double
    ''' <summary>
    ''' colorHasBeenSet travels with color in Clone, so a copy keeps the same answer on whether
    ''' color was assigned or is still the structure's default.
    ''' </summary>
    Public Property colorHasBeenSet As Boolean = False
    Public Property color As Drawing.Color

    Public Function Clone() As SingleInteractionCurvePMM
        ' Clones InteractionSurface, so that field must not be Nothing when Clone is called;
        ' Drawing.Color is a structure and is copied by value.
        Return New SingleInteractionCurvePMM With {.value = value, .InteractionSurface = InteractionSurface.Clone, .Nmin = Nmin, .Nmax = Nmax, .color = color, .colorHasBeenSet = colorHasBeenSet}
    End Function

    ''' <summary>
    ''' Holds the numeric series of one interaction curve at a single theta, as separate lists of
    ''' Double for N, My, Mz, e0, phi and phi factors.
    ''' </summary>
    <System.Serializable()> Public Class InteractionMN

        Public Property theta As Double

        Public N_values As New List(Of Double)
        Public My_values As New List(Of Double)
        Public Mz_values As New List(Of Double)
        Public e0_values As New List(Of Double)

        Public phi_values As New List(Of Double)
        Public phiFactors As New List(Of Double)

        Public Function Clone() As InteractionMN

            Dim newInteractionMN As New InteractionMN

            With newInteractionMN

                .theta = theta

                ' N_values, My_values, Mz_values, e0_values and phi_values are enumerated with no
                ' guard, so each must be non-Nothing before Clone; the field initializers satisfy
                ' this unless a caller assigns Nothing.
                .N_values = New List(Of Double)
                For Each val In N_values
                    .N_values.Add(val)
                Next

                .My_values = New List(Of Double)
                For Each val In My_values
                    .My_values.Add(val)
                Next

                .Mz_values = New List(Of Double)
                For Each val In Mz_values
                    .Mz_values.Add(val)
                Next

                .e0_values = New List(Of Double)
                For Each val In e0_values
                    .e0_values.Add(val)
                Next

                .phi_values = New List(Of Double)
                For Each val In phi_values
                    .phi_values.Add(val)
                Next

                ' phiFactors alone is checked for Nothing; a source holding Nothing yields an
                ' empty list in the copy, not Nothing.
                .phiFactors = New List(Of Double)
                If Not phiFactors Is Nothing Then
                    For Each val In phiFactors
                        .phiFactors.Add(val)
                    Next
                End If

            End With

            Return newInteractionMN

        End Function

    End Class

End Class

''' <summary>
''' Holds one MM curve at a given value, with its list data and an optional display color handled
''' the same way as in the PMM curve.
''' </summary>
<System.Serializable()> Public Class SingleInteractionCurveMM

    Public Property value As Double
    Public InteractionList As InteractionMM
    Public Property colorHasBeenSet As Boolean = False
    Public Property color As Drawing.Color

    Public Function Clone() As SingleInteractionCurveMM
        ' InteractionList is cloned directly, so it must be set before Clone is called.
        Return New SingleInteractionCurveMM With {.value = value, .InteractionList = InteractionList.Clone, .color = color, .colorHasBeenSet = colorHasBeenSet}
    End Function

    ''' <summary>
    ''' Holds the My/Mz series of an MM curve, with phi factor, phi, e0 and theta lists alongside.
    ''' </summary>
    <System.Serializable()> Public Class InteractionMM

        Public My_values As New List(Of Double)
        Public Mz_values As New List(Of Double)
        Public phiFactors As New List(Of Double)

        Public phis As New List(Of Double)
        Public e0s As New List(Of Double)
        Public thetas As New List(Of Double)

        Public Function Clone() As InteractionMM

            Dim newInteractionList As New InteractionMM

            With newInteractionList

                ' My_values and Mz_values are copied unguarded and must not be Nothing; the four
                ' lists after them are guarded and become empty lists in the copy when the source
                ' holds Nothing.
                .My_values = New List(Of Double)
                For Each val In My_values
                    .My_values.Add(val)
                Next

                .Mz_values = New List(Of Double)
                For Each val In Mz_values
                    .Mz_values.Add(val)
                Next

                .phiFactors = New List(Of Double)
                If Not phiFactors Is Nothing Then
                    For Each val In phiFactors
                        .phiFactors.Add(val)
                    Next
                End If

                .phis = New List(Of Double)
                If Not phis Is Nothing Then
                    For Each val In phis
                        .phis.Add(val)
                    Next
                End If

                .e0s = New List(Of Double)
                If Not e0s Is Nothing Then
                    For Each val In e0s
                        .e0s.Add(val)
                    Next
                End If

                .thetas = New List(Of Double)
                If Not thetas Is Nothing Then
                    For Each val In thetas
                        .thetas.Add(val)
                    Next
                End If
            End With

            Return newInteractionList

        End Function

    End Class

End Class

''' <summary>
''' Holds the stress extremes, their locations and the area for one material; it has no Clone, so
''' DeformedResults.Clone copies its six properties field by field.
''' </summary>
<System.Serializable()> Public Class StressesPerMaterial

    Public Property MaterialName As String
    Public Property MaxStressLocation As Point
    Public Property MinStressLocation As Point
    Public Property Area As Double
    Public Property MaxStress As Double
    Public Property MinStress As Double

End Class

''' <summary>
''' Holds one load case's deformed state: the equilibrium outcome, the stress range, the
''' neutral-axis data, stresses for each material and the reinforcement forces.
''' </summary>
<System.Serializable()> Public Class DeformedResults

    Public Property LoadCaseName As String
    Public Property AnalysisModel As Object
    Public Property NeutralAxisInfo As NeutralAxisInformation
    Public Property adequate As Boolean
    Public Property CouldNotFindEquilibrium As Boolean = False
    Public Property MinStress As Double
    Public Property MaxStress As Double
    Public StressInformation As New List(Of StressesPerMaterial)
    Public ReinforcementForces As New List(Of Double)

    Sub New(ByVal __LoadCaseName As String)

        LoadCaseName = __LoadCaseName
        ' The neutral axis starts at zero e0, phi and theta, so NeutralAxisInfo is set from
        ' construction on and Clone can call NeutralAxisInfo.Clone unless a caller later assigns
        ' Nothing.
        NeutralAxisInfo = New NeutralAxisInformation(0, 0, 0)

    End Sub

    Public Function Clone() As DeformedResults

        Dim newDeformedResults As New DeformedResults(LoadCaseName)

        With newDeformedResults

            .adequate = adequate
            .CouldNotFindEquilibrium = CouldNotFindEquilibrium
            .LoadCaseName = LoadCaseName
            ' AnalysisModel is typed Object and is assigned, not cloned, so the original and the
            ' copy share the same model instance.
            .AnalysisModel = AnalysisModel
            .MaxStress = MaxStress
            .MinStress = MinStress
            .NeutralAxisInfo = NeutralAxisInfo.Clone
            .StressInformation = New List(Of StressesPerMaterial)
            ' Each StressesPerMaterial is rebuilt and both of its Point locations are cloned, so
            ' both locations must be set on every entry.
            For Each obj In StressInformation
                Dim newStress As New StressesPerMaterial
                newStress.Area = obj.Area
                newStress.MaterialName = obj.MaterialName
                newStress.MaxStress = obj.MaxStress
                newStress.MaxStressLocation = obj.MaxStressLocation.Clone
                newStress.MinStress = obj.MinStress
                newStress.MinStressLocation = obj.MinStressLocation.Clone
                .StressInformation.Add(newStress)
            Next
            ' The forces are Doubles, so adding them to a new list gives a copy that is
            ' independent of the source list.
            .ReinforcementForces = New List(Of Double)
            For Each RF In ReinforcementForces
                .ReinforcementForces.Add(RF)
            Next
        End With

        Return newDeformedResults

    End Function

End Class

''' <summary>
''' Holds one load case's moment–curvature (or force–strain) curves.
''' </summary>
<System.Serializable()> Public Class MomentForce_CurvatureStrainResults

    Public Property LoadCaseName As String
    ''' <summary>
    ''' The constructor does not create values, and Clone enumerates it with no guard, so values
    ''' must be assigned before a clone is made.
    ''' </summary>
    Public values As List(Of SingleMomentForce_CurvatureStrainCurve)

    Sub New(ByVal __LoadCaseName As String)

        LoadCaseName = __LoadCaseName

    End Sub

    Public Function Clone() As MomentForce_CurvatureStrainResults

        Dim newResults As New MomentForce_CurvatureStrainResults(LoadCaseName)

        With newResults

            .values = New List(Of SingleMomentForce_CurvatureStrainCurve)
            For Each curve In values
                .values.Add(curve.Clone)
            Next

        End With

        Return newResults

    End Function

End Class

''' <summary>
''' Holds one curve as paired lists of strain/curvature and force/moment values, the neutral axis at
''' each step, and the bilinearization points for both signs.
''' </summary>
<System.Serializable()> Public Class SingleMomentForce_CurvatureStrainCurve

    Public Property value As Double
    Public e_phi_values As List(Of Double)
    Public Force_Moment_values As List(Of Double)
    Public NeutralAxisInfo As List(Of NeutralAxisInformation)

    Public Property colorHasBeenSet As Boolean = False
    Public Property color As Drawing.Color

    Public Property BilinearizationSuccessful As Boolean
    Public Property BilinearizationPoint_Positive As Point
    Public Property UltimatePoint_Positive As Point
    Public Property BilinearizationPoint_Negative As Point
    Public Property UltimatePoint_Negative As Point

    Public Function Clone() As SingleMomentForce_CurvatureStrainCurve

        Dim newsingleMomentForce_CurvatureStrain As New SingleMomentForce_CurvatureStrainCurve

        With newsingleMomentForce_CurvatureStrain

            .value = value

            ' The three lists are enumerated unguarded, so all must be non-Nothing when Clone
            ' runs; neutral-axis entries are cloned, not shared.
            .e_phi_values = New List(Of Double)
            For Each val In e_phi_values
                .e_phi_values.Add(val)
            Next

            .Force_Moment_values = New List(Of Double)
            For Each val In Force_Moment_values
                .Force_Moment_values.Add(val)
            Next

            .NeutralAxisInfo = New List(Of NeutralAxisInformation)
            For Each Info In NeutralAxisInfo
                .NeutralAxisInfo.Add(Info.Clone)
            Next

            .color = color
            .colorHasBeenSet = colorHasBeenSet
            .BilinearizationSuccessful = BilinearizationSuccessful
            ' The four bilinearization points are cloned only when BilinearizationSuccessful is
            ' True; otherwise they keep their default in the copy, whatever the source holds.
            If BilinearizationSuccessful Then
                .BilinearizationPoint_Positive = BilinearizationPoint_Positive.Clone
                .UltimatePoint_Positive = UltimatePoint_Positive.Clone
                .BilinearizationPoint_Negative = BilinearizationPoint_Negative.Clone
                .UltimatePoint_Negative = UltimatePoint_Negative.Clone
            End If

        End With

        Return newsingleMomentForce_CurvatureStrain

    End Function

End Class

''' <summary>
''' Holds a strain plane, given by e0, phi and theta, together with the tension and compression
''' resultants, their z positions and application points.
''' </summary>
<System.Serializable()> Public Class NeutralAxisInformation

    Public Property e0 As Double
    Public Property e0_applicationPoint As Double
    Public Property phi As Double
    Public Property theta As Double
    Public Property Force_T As Double
    Public Property z_T As Double
    Public Property Force_C As Double
    Public Property z_C As Double
    Public Property z_T_applicationPoint As Double
    Public Property z_C_applicationPoint As Double

    Sub New(ByVal _e0 As Double, ByVal _phi As Double, ByVal _theta As Double)
        e0 = _e0
        phi = _phi
        theta = _theta
    End Sub

    Public Function Clone() As NeutralAxisInformation
        ' e0, phi and theta go through the constructor, and the other seven properties are copied
        ' after it, so all ten values reach the copy.
        Dim newNeutralAxis As New NeutralAxisInformation(e0, phi, theta)
        With newNeutralAxis
            .e0_applicationPoint = e0_applicationPoint
            .Force_T = Force_T
            .z_T = z_T
            .Force_C = Force_C
            .z_C = z_C
            .z_C_applicationPoint = z_C_applicationPoint
            .z_T_applicationPoint = z_T_applicationPoint
        End With
        Return newNeutralAxis
    End Function

End Class



''' <summary>
''' Groups every result type for one analysis: list-valued results for each load case, plus single
''' inertia and reinforcement design/check results that may be absent.
''' </summary>
<System.Serializable()> Public Class ResultsCollection

    Public ResultsMomentCurvature As New List(Of MomentForce_CurvatureStrainResults)

    Public DeformedResults As New List(Of Results.DeformedResults)

    Public StrainPlaneResults As New List(Of Results.StrainPlaneResults)

    Public InertiaResults As Results.InertiaData

    Public ResultsInteractionRCcodeBased As New List(Of InteractionResults)
    Public ResultsInteractionGeneral As New List(Of InteractionResults)

    Public ReinforcementDesignResults As ReinforcementDesignResults
    Public ReinforcementCheckResults As ReinforcementCheckResults

    ''' <summary>
    ''' Rebuilds each list by cloning its entries in order, so the copy keeps the source's load-case
    ''' order and count.
    ''' </summary>
    Public Function Clone() As ResultsCollection
        Dim newResCol As New ResultsCollection
        With newResCol
            .ResultsMomentCurvature = New List(Of MomentForce_CurvatureStrainResults)
            For Each loadCase In ResultsMomentCurvature
                .ResultsMomentCurvature.Add(loadCase.Clone)
            Next
            .DeformedResults = New List(Of DeformedResults)
            For Each loadCase In Me.DeformedResults
                .DeformedResults.Add(loadCase.Clone)
            Next
            .StrainPlaneResults = New List(Of StrainPlaneResults)
            For Each loadCase In Me.StrainPlaneResults
                .StrainPlaneResults.Add(loadCase.Clone)
            Next
            ' The three single-object results are cloned only when present; when the source holds
            ' Nothing, the copy's field also stays Nothing.
            If Not InertiaResults Is Nothing Then
                .InertiaResults = InertiaResults.Clone
            End If
            .ResultsInteractionRCcodeBased = New List(Of InteractionResults)
            For Each loadCase In ResultsInteractionRCcodeBased
                .ResultsInteractionRCcodeBased.Add(loadCase.Clone)
            Next
            .ResultsInteractionGeneral = New List(Of InteractionResults)
            For Each loadCase In ResultsInteractionGeneral
                .ResultsInteractionGeneral.Add(loadCase.Clone)
            Next
            If Not ReinforcementDesignResults Is Nothing Then
                .ReinforcementDesignResults = ReinforcementDesignResults.Clone
            End If
            If Not ReinforcementCheckResults Is Nothing Then
                .ReinforcementCheckResults = ReinforcementCheckResults.Clone
            End If
        End With
        Return newResCol
    End Function

End Class
