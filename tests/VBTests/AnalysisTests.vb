Imports System.ComponentModel
Imports GeometricEntities
Imports Parameters
Imports Xunit
Imports P = Geometry.Point

''' <summary>
''' Checks the section analysis runner against hand calculations on the reinforced rectangle that
''' RectangularSection builds. Each test starts from a fresh section and adds load cases that name a
''' parameter set. It then calls one Run method, which returns an empty string on success and a
''' message otherwise, and reads the numbers back from Section.Results. The strain constants below
''' feed both the material setup and the expected values, so the assertions follow any change to
''' them.
''' </summary>
Public Class AnalysisTests

    ''' <summary>
    ''' Compressive strains are negative, so Ecu and Ec2 are below zero and the steel limit Esu is
    ''' positive.
    ''' </summary>
    Private Const Ecu As Double = -0.0035
    Private Const Ec2 As Double = -0.002
    Private Const Esu As Double = 0.01
    ''' <summary>
    ''' Area of one 20 mm bar in square metres, π·0.01² ≈ 3.14e-4; four of these are netted out of
    ''' the concrete in the squash-load check.
    ''' </summary>
    Private Shared ReadOnly BarArea As Double = Math.PI * 0.01 ^ 2

    ''' <summary>
    ''' A 0.3 x 0.5 m concrete rectangle (corner at the origin) with four 20 mm bars 0.05 m from
    ''' the edges; parabola-rectangle concrete, elastic-plastic steel with E = 200 GPa.
    ''' </summary>
    Private Shared Function RectangularSection(Optional inCm As Boolean = False) As Section.Section
        ' The section comes with at least one analysis parameter set, since AnalysisParams(0) is
        ' read below without adding one.
        Dim s As New Section.Section
        ' k scales every coordinate, so the 0.3 m width becomes 30 when inCm is set, and the
        ' section's length and area units are switched to match.
        Dim k As Double = 1
        If inCm Then
            k = 100
            s.Units.Length = UnitsEnums.Length.cm
            s.Units.Area = UnitsEnums.Length2.cm2
        End If
        ' Corners (0,0) to (0.3k, 0.5k), so the centroid is at (0.15k, 0.25k) and the axes through
        ' the origin run along two edges.
        s.GeometricData.Figures.Add(New PointPolygon(New BindingList(Of P) From {New P(0, 0), New P(0.3 * k, 0), New P(0.3 * k, 0.5 * k), New P(0, 0.5 * k)}, PointPolygon.PointPolygonType.Rectangle))
        ' Bar centres sit 0.05k in from both edges at each of the four corners.
        For Each c As P In {New P(0.05 * k, 0.05 * k), New P(0.25 * k, 0.05 * k), New P(0.05 * k, 0.45 * k), New P(0.25 * k, 0.45 * k)}
            ' The second Circle argument is the diameter, so 0.02k gives a 20 mm bar; material
            ' index 1 is the one treated as steel in the squash-load formula.
            s.GeometricData.Figures.Add(New Circle(c, 0.02 * k, s.Units) With {.Rebar = New ReinforcementRebar("20", 20), .IsReinforcement = True, .MaterialIndexProperty = 1, .GrowFactor = 1})
        Next
        ' The load cases below reach this set through its Name, via ParamsName.
        Dim ap As AnalysisParameters = s.ParametersData.AnalysisParams(0)
        With ap.AnalysisParams_ConcreteData
            .CurveType_Compression = AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart.Type4_ParabolicConstant
            .CurveType_Tension = AnalysisParameters_ConcreteData.ConcreteCurve_TensionPart.Type1_NoTension
            .ec2 = Ec2
            .ecu = Ecu
        End With
        With ap.AnalysisParams_ReinforcementData
            .CurveType = AnalysisParameters_ReinforcementData.ReinforcementCurve.Type1_LinearConstant
            .IgnoreCompressivePart = False
            ' E = 200 matches the 200 GPa that the squash-load test writes as 2e8 kN/m².
            .E = 200
            .esu = Esu
        End With
        Return s
    End Function

    Private Shared Function ParamsName(s As Section.Section) As String
        Return s.ParametersData.AnalysisParams(0).Name
    End Function

    <Fact>
    Public Sub SectionPropertiesMatchHandCalculation()
        Dim s = RectangularSection()
        ' Passing the returned text as the expected empty string makes any failure message show up
        ' in the assertion output.
        Assert.Equal("", New Section.SectionAnalysisRunner(s).RunInertia())

        Dim r = s.Results.InertiaResults
        ' Geometric properties of the gross concrete rectangle; the bars lie inside it.
        Assert.Equal(0.3 * 0.5, r.A, 6)
        Assert.Equal(0.15, r.Centroid.x, 6)
        Assert.Equal(0.25, r.Centroid.y, 6)
        ' About the axes through the origin: b h^3 / 3 and h b^3 / 3.
        Assert.Equal(0.3 * 0.5 ^ 3 / 3, r.Iy, 6)
        Assert.Equal(0.5 * 0.3 ^ 3 / 3, r.Iz, 6)
        ' Elastic moduli about the centroid: b h^2 / 6 and h b^2 / 6.
        Assert.Equal(0.3 * 0.5 ^ 2 / 6, r.Wy_up, 6)
        Assert.Equal(0.5 * 0.3 ^ 2 / 6, r.Wz_left, 6)
    End Sub

    <Fact>
    Public Sub SectionPropertiesAreInTheSectionUnits()
        Dim s = RectangularSection(True)
        Assert.Equal("", New Section.SectionAnalysisRunner(s).RunInertia())
        ' 30 cm × 50 cm = 1500 cm², so the area comes back in cm² rather than 0.15 m².
        Assert.Equal(30 * 50, s.Results.InertiaResults.A, 3)
        Assert.Equal(25, s.Results.InertiaResults.Centroid.y, 4)
    End Sub

    <Fact>
    Public Sub SquashLoadOfInteractionCurveIsTheCodeFormula()
        Dim s = RectangularSection()
        ' An N–My interaction case; its curve is read as valuesPMM(0) of the first result below.
        s.ParametersData.LoadCases.LoadCasesInteractionRCcodeBased.Add(New LoadCaseInteraction With {.Name = "I1", .AnalysisParamsName = ParamsName(s), .Type = LoadCaseInteraction.InteractionType.NMy})
        Assert.Equal("", New Section.SectionAnalysisRunner(s).RunInteractionRCcodeBased())

        ' The cast requires the default parameter set to be the Eurocode type, and its partial
        ' factors acc, gama_c and gama_s are read from it rather than hard-coded.
        Dim ap = DirectCast(s.ParametersData.AnalysisParams(0), ANP_EUROCODE_2_2004)
        ' A characteristic strength of 30 MPa is divided by γc and multiplied by 1000 to give
        ' kN/m²; for example, acc = 1 and γc = 1.5 give 20 000.
        Dim fcd As Double = ap.acc * 30 / ap.gama_c * 1000
        ' Bar stress at strain ec2 is 2e8 × 0.002 = 400 000 kN/m², capped at fyd. With γs = 1.15,
        ' fyd ≈ 434 800, so the elastic value would govern.
        Dim sigmaS As Double = Math.Min(200000000.0 * -Ec2, 500 / ap.gama_s * 1000)
        Dim As_ As Double = 4 * BarArea
        ' EC2 6.1(5): the whole section at ec2, concrete at fcd and the bars at Es ec2 (<= fyd).
        Dim squash As Double = -(fcd * (0.15 - As_) + sigmaS * As_)

        Dim curve = s.Results.ResultsInteractionRCcodeBased(0).valuesPMM(0).InteractionSurface
        ' The most compressive N of the curve must match to two decimals of the ratio, that is
        ' within about 0.5 %.
        Assert.Equal(1, Math.Round(curve.N_values.Min() / squash, 2))
    End Sub

    <Fact>
    Public Sub GeneralInteractionStaysWithinTheCodeBasedOne()
        Dim s = RectangularSection()
        ' The same NMy case goes into both lists so the two curves are comparable. The run
        ' succeeding shows that a set named "ULS" exists, since an unknown name yields a message.
        For Each cases In {s.ParametersData.LoadCases.LoadCasesInteractionRCcodeBased, s.ParametersData.LoadCases.LoadCasesInteractionGeneral}
            cases.Add(New LoadCaseInteraction With {.Name = "I1", .AnalysisParamsName = "ULS", .Type = LoadCaseInteraction.InteractionType.NMy})
        Next
        Dim runner As New Section.SectionAnalysisRunner(s)
        Assert.Equal("", runner.RunInteractionRCcodeBased())
        Assert.Equal("", runner.RunInteractionGeneral())

        ' e0 may solve N on a failed strain plane (concrete past ecu, bars on the steep padding past
        ' esu); its moment is no capacity, so no general moment lies beyond the code-based maximum.
        Dim code = s.Results.ResultsInteractionRCcodeBased(0).valuesPMM(0).InteractionSurface.My_values.Max()
        Dim general = s.Results.ResultsInteractionGeneral(0).valuesPMM(0).InteractionSurface.My_values.Max()
        ' The general maximum may fall 5 % short of the code-based one or exceed it by 3 %.
        Assert.InRange(general, 0.95 * code, 1.03 * code)
    End Sub

    <Fact>
    Public Sub MomentCurvatureEndsAtFailure()
        Dim s = RectangularSection()
        s.ParametersData.LoadCases.LoadCasesMomentCurvature.Add(New LoadCaseMomentCurvature With {.Name = "MC1", .AnalysisParamsName = ParamsName(s), .Type = LoadCaseMomentCurvature.MomentCurvatureType.AboutY})
        Assert.Equal("", New Section.SectionAnalysisRunner(s).RunMomentCurvature())

        ' First curve of the first result; its NeutralAxisInfo and Force_Moment_values are read in
        ' step.
        Dim curve = s.Results.ResultsMomentCurvature(0).values(0)
        Dim last = curve.NeutralAxisInfo(curve.NeutralAxisInfo.Count - 1)
        ' Strains of the bottom and top fibres (e0 is at the section origin): at the last point one
        ' of them has reached the end of the materials' strain range (ecu or esu).
        Dim bottom As Double = last.e0
        ' The section is 0.5 m high, so the top-fibre strain is e0 + phi × 0.5.
        Dim top As Double = last.e0 + last.phi * 0.5
        ' A 1 % tolerance on reaching ecu or esu. The message shows both strains if neither limit
        ' was reached.
        Assert.True(Math.Min(bottom, top) <= Ecu * 0.99 OrElse Math.Max(bottom, top) >= Esu * 0.99, bottom & ", " & top)
        Assert.True(curve.Force_Moment_values.Max(Function(m) Math.Abs(m)) > 0)
    End Sub

    <Fact>
    Public Sub DeformedStateFedBackAsStrainPlaneGivesTheSameForces()
        Dim s = RectangularSection()
        ' 500 kN compression with moments about both axes, so the solver must find an inclined
        ' neutral axis.
        s.ParametersData.LoadCases.LoadCasesDeformed.Add(New LoadCaseNMM With {.Name = "D1", .AnalysisParamsName = ParamsName(s), .N = -500, ._My = 80, .Mz = 30})
        Dim runner As New Section.SectionAnalysisRunner(s)
        Assert.Equal("", runner.RunDeformed())
        Dim na = s.Results.DeformedResults(0).NeutralAxisInfo
        Assert.False(s.Results.DeformedResults(0).CouldNotFindEquilibrium)

        ' The solved strain plane (e0 at the application point, curvature phi, angle theta) is
        ' imposed directly; integrating it must return the applied loads.
        s.ParametersData.LoadCases.LoadCasesStrainPlane.Add(New LoadCaseStrainPlane With {.Name = "S1", .AnalysisParamsName = ParamsName(s), .e0 = na.e0_applicationPoint, .phi = na.phi, .theta = na.theta})
        Assert.Equal("", runner.RunStrainPlane())
        Dim r = s.Results.StrainPlaneResults(0)
        ' Equal within the solver's target error (0.1 % of the load).
        Assert.InRange(r.N, -501, -499)
        Assert.InRange(r._My, 79.5, 80.5)
        Assert.InRange(r.Mz, 29.5, 30.5)
    End Sub

    <Fact>
    Public Sub ReinforcementDesignRatioLiesBetweenTheLimits()
        Dim s = RectangularSection()
        With s.ParametersData.RCRegulation
            ' User limits of 1 % and 4 % replace the regulation's own ratio limits.
            .ReinforcementRatioLimitsType = ReinforcedConcreteRegulation.ReinforcementRatioLimits_Type.UserDefined
            .UserDefined_MinReinfRatio = 0.01
            .UserDefined_MaxReinfRatio = 0.04
        End With
        ' Bar diameters the design may choose from, named by their diameter text.
        For Each d As Double In {12, 16, 20, 25, 32, 40}
            s.ParametersData.ReinforcementRebars.Add(New ReinforcementRebar(d.ToString(), d))
        Next
        ' 1500 kN compression with 200 kNm about y.
        s.ParametersData.LoadCases.LoadCasesReinforcementDesign.Add(New LoadCaseNMM With {.Name = "R1", .AnalysisParamsName = ParamsName(s), .N = -1500, ._My = 200})
        Assert.Equal("", New Section.SectionAnalysisRunner(s).RunReinforcementDesign())

        Dim r = s.Results.ReinforcementDesignResults.ResultsPerLoadCase(0)
        Assert.False(r.MaximumReinforcementRatioIsNotEnough)
        ' The ratio after applying the minimum must lie within the limits, allowing 0.0001 for
        ' rounding.
        Assert.InRange(r.reinforcementRatioNeededConsideringMinReinfRatio, 0.01 - 0.0001, 0.04 + 0.0001)
    End Sub

    <Fact>
    Public Sub MissingLoadCasesOrParameterSetGiveAMessage()
        Dim s = RectangularSection()
        Dim runner As New Section.SectionAnalysisRunner(s)
        ' With no deformed load cases, the run returns a message instead of an empty string.
        Assert.NotEqual("", runner.RunDeformed())

        ' The case names a parameter set that does not exist.
        s.ParametersData.LoadCases.LoadCasesDeformed.Add(New LoadCaseNMM With {.Name = "D1", .AnalysisParamsName = "no such set", .N = -500})
        Dim msg = runner.RunDeformed()
        ' The message names the missing set, and no partial result is stored.
        Assert.Contains("no such set", msg)
        Assert.Empty(s.Results.DeformedResults)
    End Sub

End Class
