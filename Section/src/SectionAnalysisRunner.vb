Imports Parameters
Imports Results
Imports SectionAnalysis
Imports ConcreteCurve = Parameters.AnalysisParameters_ConcreteData.ConcreteCurve_CompressionPart
Imports ConcreteTension = Parameters.AnalysisParameters_ConcreteData.ConcreteCurve_TensionPart

''' <summary>
''' Turns a section into the solver's input and runs each analysis into Section.Results.
''' The solver works in consistent units (Section.consistentUnits: kN, m, kPa); geometry, materials
''' and loads are converted to them, and the results are converted back to Section.Units.
''' Every Run function returns "" when it ran, or the message to show when it could not run.
''' </summary>
Public Class SectionAnalysisRunner

    ''' <summary>
    ''' The section whose model every run reads and whose Results each run replaces. Unit
    ''' conversions read Section.Units and Section.consistentUnits at the moment they are called, so
    ''' results come out in the units the section has when the run happens.
    ''' </summary>
    Private ReadOnly Section As Global.Section.Section

    Public Sub New(ByVal _section As Global.Section.Section)
        Section = _section
    End Sub

#Region "Analysis model"

    ''' <summary>
    ''' New model for one run: polygons of the section and fresh materials (in the order of
    ''' ModelData.Materials.GetAllMaterials) built with the given parameter set.
    ''' </summary>
    Public Function CreateAnalysisModel(ByVal analysisParams As AnalysisParameters) As AnalysisModel
        Dim model As New AnalysisModel
        ' Factor from the section's length unit to the consistent one. With lengths in mm it is
        ' 0.001, so a corner at (250, 500) goes into the model at (0.25, 0.5).
        Dim k As Double = UnitsConverter.ConvertLength(1, Section.Units.Length, Section.consistentUnits.Length)

        Dim pols As New List(Of Geometry.Polygon)
        ' Non-reinforcement polygons are added first, then reinforcement ones, and model.Polygons
        ' keeps that order.
        pols.AddRange(Section.GeometricData.PolygonsForCLCreatorHoles_NonReinforcement)
        pols.AddRange(Section.GeometricData.PolygonsForCLCreatorHoles_Reinforcement)
        For Each pol As Geometry.Polygon In pols
            ' Each polygon is cloned before scaling, so the section's own geometry stays in the
            ' section's units.
            Dim p As Geometry.Polygon = pol.Clone()
            For Each s As Geometry.Segment In p.Segments
                s.P1 = New Geometry.Point(s.P1.x * k, s.P1.y * k)
                s.P2 = New Geometry.Point(s.P2.x * k, s.P2.y * k)
                ' An arc centre is scaled only where the segment has one, so segments without a
                ' centre are left as they are.
                If s.ArcCenter IsNot Nothing Then s.ArcCenter = New Geometry.Point(s.ArcCenter.x * k, s.ArcCenter.y * k)
            Next
            model.Polygons.Add(p)
        Next

        ' Materials are built in GetAllMaterials order, so an index into that list also picks the
        ' matching material of the model; InertiaOf relies on this for the base material. Anything
        ' that is neither concrete nor reinforcement is cast to OtherMaterial.
        For Each mat As MaterialBaseClass In Section.ParametersData.Materials.GetAllMaterials
            If TypeOf mat Is ConcreteMaterial Then
                model.Materials.Add(CreateConcrete(DirectCast(mat, ConcreteMaterial), analysisParams))
            ElseIf TypeOf mat Is ReinforcementMaterial Then
                model.Materials.Add(CreateReinforcement(DirectCast(mat, ReinforcementMaterial), analysisParams))
            Else
                model.Materials.Add(CreateOtherMaterial(DirectCast(mat, OtherMaterial), analysisParams))
            End If
        Next

        ' The model gets clones of the calculation parameters, the set and the regulation, so a
        ' run shares none of these objects with the section.
        model.CalculationParams = Section.ParametersData.CalculationParams.Clone()
        model.AnalysisParams = analysisParams.Clone()
        model.RCRegulation = Section.ParametersData.RCRegulation.Clone()
        Return model
    End Function

    ''' <summary>
    ''' Design strengths of the set: fc and fy divided by the set's partial factors where the set
    ''' has them (Eurocode also takes acc); codes with strength reduction factors keep fc and fy.
    ''' </summary>
    Private Sub DesignFactors(ByVal ap As AnalysisParameters, ByRef concreteFactor As Double, ByRef steelFactor As Double)
        ' Both factors start at 1, and any set type not listed below keeps them, so its strengths
        ' reach the solver unreduced. For Eurocode, acc = 0.85, gama_c = 1.5 and gama_s = 1.15
        ' give 0.567 and 0.870.
        concreteFactor = 1
        steelFactor = 1
        If TypeOf ap Is ANP_EUROCODE_2_2004 Then
            With DirectCast(ap, ANP_EUROCODE_2_2004)
                concreteFactor = .acc / .gama_c
                steelFactor = 1 / .gama_s
            End With
        ElseIf TypeOf ap Is ANP_BS_8110_97 Then
            With DirectCast(ap, ANP_BS_8110_97)
                concreteFactor = 1 / .gama_c
                steelFactor = 1 / .gama_s
            End With
        ElseIf TypeOf ap Is ANP_CP_65_1999 Then
            With DirectCast(ap, ANP_CP_65_1999)
                concreteFactor = 1 / .gama_c
                steelFactor = 1 / .gama_s
            End With
        ElseIf TypeOf ap Is ANP_IS_456_2000 Then
            With DirectCast(ap, ANP_IS_456_2000)
                concreteFactor = 1 / .gama_c
                steelFactor = 1 / .gama_s
            End With
        End If
    End Sub

    Private Shared Function Seg(ByVal name As String, ByVal e1 As Double, ByVal s1 As Double, ByVal e2 As Double, ByVal s2 As Double) As StressStrainSegment
        ' A linear segment from (e1, s1) to (e2, s2); the index and the other point arguments are
        ' zero.
        Return New StressStrainSegment(0, name, e1, s1, e2, s2, 0, 0, 0, 0, StressStrainSegmentType.Linear)
    End Function

    ''' <summary>
    ''' Pieces of a curve f from e1 to e2 as quadratic segments through start, middle and end.
    ''' </summary>
    Private Shared Sub AddCurve(ByVal curve As List(Of StressStrainSegment), ByVal name As String, ByVal e1 As Double, ByVal e2 As Double, ByVal pieces As Integer, ByVal f As Func(Of Double, Double))
        ' Equal pieces. For e1 = -0.002, e2 = 0 and 8 pieces, piece 0 runs from -0.002 to -0.00175
        ' with its middle at -0.001875, and the last piece ends exactly at 0. Each quadratic is
        ' fixed by f at three strains, so more pieces follow f more closely.
        For i As Integer = 0 To pieces - 1
            Dim a As Double = e1 + (e2 - e1) * i / pieces
            Dim b As Double = e1 + (e2 - e1) * (i + 1) / pieces
            Dim m As Double = (a + b) / 2
            curve.Add(New StressStrainSegment(0, name, a, f(a), b, f(b), m, f(m), 0, 0, StressStrainSegmentType.Quadratic))
        Next
    End Sub

    ''' <summary>
    ''' Concrete from fc and E and the set's concrete curve; strains are negative in compression and
    ''' the curve ends at ecu, so the solver sees crushing beyond it.
    ''' </summary>
    Private Function CreateConcrete(ByVal cm As ConcreteMaterial, ByVal ap As AnalysisParameters) As SectionAnalysis.Material
        Dim cu As Parameters.Units = Section.consistentUnits
        Dim cd As AnalysisParameters_ConcreteData = ap.AnalysisParams_ConcreteData
        Dim name As String = cm.NameUI
        Dim mat As New SectionAnalysis.Material With {.name = name, .Type = SectionAnalysis.Material.MaterialType.Concrete,
            .confined = cm.Confined, .AllowStrainsOutsideCurve = cm.AllowStrainsOutsideCurve}

        ' fc goes to consistent stress for the curves. fc_MPa is kept apart because the formulas
        ' below for E, n and fct are written in MPa.
        Dim fc As Double = UnitsConverter.ConvertStress(cm.fc, cm.units.Stress, cu.Stress)
        Dim fc_MPa As Double = UnitsConverter.ConvertStress(cm.fc, cm.units.Stress, UnitsEnums.getStress_MPa)
        Dim E As Double
        If cm.UserDefinedElasticityModulus Then
            E = UnitsConverter.ConvertStress(cm.Euser, cm.units.ElastisityModulus, cu.Stress)
        Else
            ' EC2 Ecm = 22000 (fcm/10)^0.3 MPa with fcm = fc + 8. fc = 30 MPa gives 3.8^0.3 ≈
            ' 1.49, so E ≈ 32800 MPa before conversion to consistent stress.
            E = UnitsConverter.ConvertStress(22000 * ((fc_MPa + 8) / 10) ^ 0.3, UnitsEnums.getStress_MPa, cu.Stress)
        End If

        Dim concreteFactor, steelFactor As Double
        ' Only concreteFactor is used for concrete; the steel factor is not used here.
        DesignFactors(ap, concreteFactor, steelFactor)
        ' The curves peak at the design value fcd, while mat.fc below keeps the unfactored fc.
        Dim fcd As Double = fc * concreteFactor
        Dim ec1 As Double = cd.ec1
        Dim ec2 As Double = cd.ec2
        Dim ecu As Double = cd.ecu
        ' Confined concrete scales the strength and all three strains by the set's confinement
        ' factors before any curve is built.
        If cm.Confined Then
            fcd *= cd.fc_confinedFactor
            ec1 *= cd.ec1_confinedFactor
            ec2 *= cd.ec2_confinedFactor
            ecu *= cd.ecu_confinedFactor
        End If
        mat.fc = fc

        Dim curve As List(Of StressStrainSegment) = mat.StressStrainCurve
        ' Each compressive curve runs from ecu, the most negative strain, up to zero strain, with
        ' negative stresses. A curve type not listed here adds no compressive segments.
        Select Case cd.CurveType_Compression
            Case ConcreteCurve.Type1_Rectangular
                ' The stress block covers the outer lamda share of ecu. ecu = -0.0035 and lamda =
                ' 0.8 give eBlock = -0.0007, so c·fcd acts from -0.0035 to -0.0007 and the stress
                ' is zero from there to 0.
                Dim eBlock As Double = ecu * (1 - cd.lamda)
                curve.Add(New StressStrainSegment(0, name, ecu, -cd.c * fcd, eBlock, -cd.c * fcd, 0, 0, 0, 0, StressStrainSegmentType.Constant))
                curve.Add(Seg(name, eBlock, 0, 0, 0))
            Case ConcreteCurve.Type2_Triangular
                curve.Add(Seg(name, ecu, -fcd, 0, 0))
            Case ConcreteCurve.Type3_Bilinear
                curve.Add(New StressStrainSegment(0, name, ecu, -fcd, ec2, -fcd, 0, 0, 0, 0, StressStrainSegmentType.Constant))
                curve.Add(Seg(name, ec2, -fcd, 0, 0))
            Case ConcreteCurve.Type4_ParabolicConstant, ConcreteCurve.Type8_BS81110_97
                Dim fpeak As Double = fcd
                ' The BS 8110 curve peaks at 0.67 fcd, while the parabolic-constant curve peaks at
                ' fcd. Both are a plateau from ecu to ec2 and then one parabola from ec2 to 0.
                If cd.CurveType_Compression = ConcreteCurve.Type8_BS81110_97 Then fpeak = 0.67 * fcd
                curve.Add(New StressStrainSegment(0, name, ecu, -fpeak, ec2, -fpeak, 0, 0, 0, 0, StressStrainSegmentType.Constant))
                ' One quadratic piece fits this f exactly, since f is a parabola with f(ec2) =
                ' -fpeak and f(0) = 0.
                AddCurve(curve, name, ec2, 0, 1, Function(eps) -fpeak * (1 - (1 - eps / ec2) ^ 2))
            Case ConcreteCurve.Type5_ParabolicLinear
                ' Linear from -0.85 fcd at ecu to -fcd at ec2, then the parabola rises to zero
                ' stress at strain 0.
                curve.Add(Seg(name, ecu, -0.85 * fcd, ec2, -fcd))
                AddCurve(curve, name, ec2, 0, 1, Function(eps) -fcd * (1 - (1 - eps / ec2) ^ 2))
            Case ConcreteCurve.Type6_Eurocode2
                ' EC2 3.1.7: n = 2 up to 50 MPa, smaller above.
                Dim n As Double = 2
                ' For fc = 70 MPa: (90 - 70)/100 = 0.2 and 0.2^4 = 0.0016, so n = 1.4 + 23.4 ×
                ' 0.0016 = 1.437. The parabola part is split into 8 quadratic pieces whatever n
                ' is.
                If fc_MPa > 50 Then n = 1.4 + 23.4 * ((90 - fc_MPa) / 100) ^ 4
                curve.Add(New StressStrainSegment(0, name, ecu, -fcd, ec2, -fcd, 0, 0, 0, 0, StressStrainSegmentType.Constant))
                AddCurve(curve, name, ec2, 0, 8, Function(eps) -fcd * (1 - (1 - eps / ec2) ^ n))
            Case ConcreteCurve.Type7_Eurocode2SLS
                ' EC2 3.1.5 (Sargin): s/fc = (k eta - eta^2) / (1 + (k - 2) eta), eta = e / ec1.
                Dim kS As Double = 1.05 * E * Math.Abs(ec1) / fcd
                ' This curve has no plateau: it runs in 10 pieces straight from ecu to 0.
                AddCurve(curve, name, ecu, 0, 10, Function(eps) -fcd * (kS * eps / ec1 - (eps / ec1) ^ 2) / (1 + (kS - 2) * eps / ec1))
        End Select

        If cd.CurveType_Tension = ConcreteTension.Type2_TriangularZero Then
            ' Linear up to the tensile strength (EC2 fctm = 0.30 fc^(2/3)), then no stress.
            Dim fct As Double = UnitsConverter.ConvertStress(0.3 * fc_MPa ^ (2 / 3), UnitsEnums.getStress_MPa, cu.Stress) * concreteFactor
            ' Only the rising branch is added; with E = 32800 MPa it ends at strain 2.9/32800 ≈
            ' 0.000088. Any other tension curve type adds nothing above zero strain.
            curve.Add(Seg(name, 0, 0, fct / E, fct))
        End If
        Return mat
    End Function

    ''' <summary>
    ''' Reinforcement from fy and the set's E, esu, curve type, hardening and limits; symmetric in
    ''' compression unless the set ignores the compressive part.
    ''' </summary>
    Private Function CreateReinforcement(ByVal rm As ReinforcementMaterial, ByVal ap As AnalysisParameters) As SectionAnalysis.Material
        Dim cu As Parameters.Units = Section.consistentUnits
        Dim rd As AnalysisParameters_ReinforcementData = ap.AnalysisParams_ReinforcementData
        Dim name As String = rm.NameUI
        Dim mat As New SectionAnalysis.Material With {.name = name, .Type = SectionAnalysis.Material.MaterialType.Reinforcement,
            .AllowStrainsOutsideCurve = rm.AllowStrainsOutsideCurve}

        Dim concreteFactor, steelFactor As Double
        DesignFactors(ap, concreteFactor, steelFactor)
        ' fy = 500 MPa with steelFactor 1/1.15 gives fyd ≈ 434.8 MPa. With E = 200000 MPa, eyd
        ' below is about 0.00217.
        Dim fyd As Double = UnitsConverter.ConvertStress(rm.fy, rm.units.Stress, cu.Stress) * steelFactor
        ' The set's E is read in the material's modulus unit, not in its stress unit.
        Dim E As Double = UnitsConverter.ConvertStress(rd.E, rm.units.ElastisityModulus, cu.Stress)
        Dim eyd As Double = fyd / E
        mat.fyd = fyd
        mat.eyd_Reinforcement = eyd

        ' Both ultimate strains start at esu. Each is replaced by the magnitude of the set's limit
        ' strain where that limit is applied, so a signed limit works either way.
        Dim esuT As Double = rd.esu
        Dim esuC As Double = rd.esu
        If rd.Apply_Limit_strain_tension Then esuT = Math.Abs(rd.Limit_strain_tension)
        If rd.Apply_Limit_strain_compression Then esuC = Math.Abs(rd.Limit_strain_compression)
        Dim fuT As Double = fyd
        Dim fuC As Double = fyd
        ' Only the linear-linear curve hardens: hf = 1.08 lifts the end stress to 1.08 × 434.8 ≈
        ' 469.6 MPa. Any other curve type keeps a flat plateau at fyd.
        If rd.CurveType = AnalysisParameters_ReinforcementData.ReinforcementCurve.Type2_LinearLinear Then
            fuT = rd.hf * fyd
            fuC = rd.hf * fyd
        End If
        ' The stress limits default to Double.MaxValue, so Math.Min below leaves the stresses
        ' unchanged unless a limit is applied.
        Dim limT As Double = Double.MaxValue
        Dim limC As Double = Double.MaxValue
        If rd.Apply_Limit_stress_tension Then limT = UnitsConverter.ConvertStress(Math.Abs(rd.Limit_stress_tension), rm.units.Stress, cu.Stress)
        If rd.Apply_Limit_stress_compression Then limC = UnitsConverter.ConvertStress(Math.Abs(rd.Limit_stress_compression), rm.units.Stress, cu.Stress)

        Dim curve As List(Of StressStrainSegment) = mat.StressStrainCurve
        ' Segments run in strain order from -esuC through -eyd, 0 and eyd to esuT. When the
        ' compressive part is ignored, one zero-stress segment covers the whole compressive range.
        If rd.IgnoreCompressivePart Then
            curve.Add(Seg(name, -esuC, 0, 0, 0))
        Else
            curve.Add(Seg(name, -esuC, -Math.Min(fuC, limC), -eyd, -Math.Min(fyd, limC)))
            curve.Add(Seg(name, -eyd, -Math.Min(fyd, limC), 0, 0))
        End If
        ' Tension branch: elastic up to eyd, then to fuT at esuT, with each stress capped by limT.
        curve.Add(Seg(name, 0, 0, eyd, Math.Min(fyd, limT)))
        curve.Add(Seg(name, eyd, Math.Min(fyd, limT), esuT, Math.Min(fuT, limT)))
        Return mat
    End Function

    ''' <summary>
    ''' Other materials take their own segments, divided by the set's partial safety factor for
    ''' that material.
    ''' </summary>
    Private Function CreateOtherMaterial(ByVal om As OtherMaterial, ByVal ap As AnalysisParameters) As SectionAnalysis.Material
        Dim cu As Parameters.Units = Section.consistentUnits
        Dim mat As New SectionAnalysis.Material With {.name = om.NameUI, .Type = SectionAnalysis.Material.MaterialType.Other,
            .AllowStrainsOutsideCurve = om.AllowStrainsOutsideCurve}
        ' Stresses are divided by the set's partial factor for the entry whose MaterialName equals
        ' this NameUI. Without such an entry gamma stays 1.
        Dim gamma As Double = 1
        Dim p As AnalysisParametersOtherMaterial = ap.AnalysisParams_OtherMaterial.Find(Function(t) t.MaterialName = om.NameUI)
        If p IsNot Nothing Then gamma = p.PartialSafetyFactor

        ' i numbers the segments in order. Strains pass unchanged, and only the four stresses are
        ' converted and divided by gamma. Any segment type other than Constant, Linear and
        ' Quadratic becomes Cubic.
        Dim i As Integer = 0
        For Each s As Material_Segment In om.Segments
            Dim f As Func(Of Double, Double) = Function(v) UnitsConverter.ConvertStress(v, om.units.Stress, cu.Stress) / gamma
            Dim segType As StressStrainSegmentType
            Select Case s.Type
                Case Material_Segment.SegmentType.Constant : segType = StressStrainSegmentType.Constant
                Case Material_Segment.SegmentType.Linear : segType = StressStrainSegmentType.Linear
                Case Material_Segment.SegmentType.Quadratic : segType = StressStrainSegmentType.Quadratic
                Case Else : segType = StressStrainSegmentType.Cubic
            End Select
            mat.StressStrainCurve.Add(New StressStrainSegment(i, om.NameUI, s.eStart, f(s.sStart), s.eEnd, f(s.sEnd), s.e3, f(s.s3), s.e4, f(s.s4), segType))
            i += 1
        Next
        Return mat
    End Function

#End Region

#Region "Load cases"

    ''' <summary>
    ''' Checks that there are load cases and that each names an existing parameter set; returns the
    ''' message to show, or "".
    ''' </summary>
    Private Function CheckLoadCases(Of T As Loadcase)(ByVal cases As IList(Of T), ByVal kind As String) As String
        ' Stops at the first problem, either an empty list or the first case whose set name
        ' matches no set, so only one message is returned.
        If cases.Count = 0 Then Return "No " & kind & " load cases have been defined."
        For Each lc As T In cases
            If FindAnalysisParameters(lc.AnalysisParamsName) Is Nothing Then
                Return "Load case """ & lc.Name & """ uses the analysis parameters set """ & lc.AnalysisParamsName & """, which does not exist."
            End If
        Next
        Return ""
    End Function

    Public Function FindAnalysisParameters(ByVal name As String) As AnalysisParameters
        For Each ap As AnalysisParameters In Section.ParametersData.AnalysisParams
            ' Exact, case-sensitive name match; the first set with that name wins, and Nothing is
            ' returned when none matches.
            If ap.Name = name Then Return ap
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Model of the load case's parameter set with its origin moved to the point the loads act at
    ''' (CalculationParameters.LoadsApplicationPoint); app returns that point in consistent units.
    ''' </summary>
    Private Function ModelFor(ByVal lc As Loadcase, ByRef app As Geometry.Point) As AnalysisModel
        ' Callers run CheckLoadCases first, so the set named by lc exists here.
        Dim model As AnalysisModel = CreateAnalysisModel(FindAnalysisParameters(lc.AnalysisParamsName))
        ' Any other application point choice keeps the origin, so app stays (0, 0).
        app = New Geometry.Point(0, 0)
        Select Case Section.ParametersData.CalculationParams.LoadsApplicationPoint
            Case CalculationParameters.Loads_Application_Point.Centroid
                ' The centroid and plastic centre come from this same model, so they are in
                ' consistent units and use this set's materials.
                app = InertiaOf(model).Centroid
            Case CalculationParameters.Loads_Application_Point.PlasticCenter
                app = InertiaOf(model).PlasticCenter
        End Select
        For Each pol As Geometry.Polygon In model.Polygons
            ' The polygons are moved only after both points are found, so the points are measured
            ' in the unmoved model.
            pol.TranslateOrigin2(app.x, app.y)
        Next
        Return model
    End Function

    ''' <summary>
    ''' Section properties of a copy of the model, with the base material of the calculation
    ''' parameters unless geometric properties are asked for.
    ''' </summary>
    Private Function InertiaOf(ByVal model As AnalysisModel) As InertiaData
        Dim cp As CalculationParameters = Section.ParametersData.CalculationParams
        Dim baseIndex As Integer = -1
        ' baseIndex stays -1 when geometric properties are asked for or no base material is set.
        ' IndexOf also gives -1 for a base material that is not in the list.
        If Not cp.UseGeometricPropertiesForInetriaCalc AndAlso cp.BaseMaterialForInertiaCalc IsNot Nothing Then
            baseIndex = Section.ParametersData.Materials.GetAllMaterials.IndexOf(cp.BaseMaterialForInertiaCalc)
        End If
        Dim solver As New Solver
        ' The solver gets a clone, so the model passed in, which ModelFor moves afterwards, is not
        ' the solver's own.
        solver.analysisModel = DirectCast(model.Clone(), AnalysisModel)
        Return solver.CalculateInertiaData(baseIndex)
    End Function

    Private Function NMMToConsistent(ByVal lc As LoadCaseNMM) As LoadCaseNMM
        Dim u As Parameters.Units = Section.Units
        Dim cu As Parameters.Units = Section.consistentUnits
        ' The clone keeps the user's load case in section units; only N, My and Mz of the copy are
        ' converted.
        Dim c As LoadCaseNMM = DirectCast(lc.Clone(), LoadCaseNMM)
        c.N = UnitsConverter.ConvertForce(lc.N, u.Force, cu.Force)
        c._My = UnitsConverter.ConvertMoment(lc._My, u.Moment_Force, u.Moment_Length, cu.Moment_Force, cu.Moment_Length)
        c.Mz = UnitsConverter.ConvertMoment(lc.Mz, u.Moment_Force, u.Moment_Length, cu.Moment_Force, cu.Moment_Length)
        Return c
    End Function

#End Region

#Region "Runs"

    ''' <summary>
    ''' Section properties, with the base material of the calculation parameters unless geometric
    ''' properties are asked for. Uses the inertia parameter set, else the first set.
    ''' </summary>
    Public Function RunInertia() As String
        Dim ap As AnalysisParameters = Section.ParametersData.AnalysisParamsForInertiaCalculations
        ' Without an inertia set the first set is used; with no sets at all the run stops with a
        ' message.
        If ap Is Nothing AndAlso Section.ParametersData.AnalysisParams.Count > 0 Then ap = Section.ParametersData.AnalysisParams(0)
        If ap Is Nothing Then Return "No analysis parameters set has been defined."

        ' Properties come back in consistent units and are converted field by field, each with its
        ' own power of length. For example, 0.09 m² becomes 900 cm² when the area unit is cm².
        Dim r As InertiaData = InertiaOf(CreateAnalysisModel(ap))

        Dim u As Parameters.Units = Section.Units
        Dim cu As Parameters.Units = Section.consistentUnits
        r.A = UnitsConverter.ConvertLength2(r.A, cu.Area, u.Area)
        r.Iy = UnitsConverter.ConvertLength4(r.Iy, cu.SecondInertiaMoment, u.SecondInertiaMoment)
        r.Iz = UnitsConverter.ConvertLength4(r.Iz, cu.SecondInertiaMoment, u.SecondInertiaMoment)
        r.Iyz = UnitsConverter.ConvertLength4(r.Iyz, cu.SecondInertiaMoment, u.SecondInertiaMoment)
        r.Ip = UnitsConverter.ConvertLength4(r.Ip, cu.SecondInertiaMoment, u.SecondInertiaMoment)
        r.Iy_principal = UnitsConverter.ConvertLength4(r.Iy_principal, cu.SecondInertiaMoment, u.SecondInertiaMoment)
        r.Iz_principal = UnitsConverter.ConvertLength4(r.Iz_principal, cu.SecondInertiaMoment, u.SecondInertiaMoment)
        r.MomentOfArea_y = UnitsConverter.ConvertLength3(r.MomentOfArea_y, cu.FirstInertiaMoment, u.FirstInertiaMoment)
        r.MomentOfArea_z = UnitsConverter.ConvertLength3(r.MomentOfArea_z, cu.FirstInertiaMoment, u.FirstInertiaMoment)
        r.Wy_up = UnitsConverter.ConvertLength3(r.Wy_up, cu.SectionModuli, u.SectionModuli)
        r.Wy_down = UnitsConverter.ConvertLength3(r.Wy_down, cu.SectionModuli, u.SectionModuli)
        r.Wz_left = UnitsConverter.ConvertLength3(r.Wz_left, cu.SectionModuli, u.SectionModuli)
        r.Wz_right = UnitsConverter.ConvertLength3(r.Wz_right, cu.SectionModuli, u.SectionModuli)
        r.Wply = UnitsConverter.ConvertLength3(r.Wply, cu.SectionModuli, u.SectionModuli)
        r.Wplz = UnitsConverter.ConvertLength3(r.Wplz, cu.SectionModuli, u.SectionModuli)
        ' Gyration radii are plain lengths. Centroid and plastic centre are points, and ToPoint
        ' passes Nothing through.
        r.GyrationRadiusAboutY = ToLength(r.GyrationRadiusAboutY)
        r.GyrationRadiusAboutZ = ToLength(r.GyrationRadiusAboutZ)
        r.Centroid = ToPoint(r.Centroid)
        r.PlasticCenter = ToPoint(r.PlasticCenter)

        ' Storing any result makes Section.modelIsLocked return True.
        Section.Results.InertiaResults = r
        Return ""
    End Function

    Public Function RunInteractionRCcodeBased() As String
        Return RunInteraction(True)
    End Function

    Public Function RunInteractionGeneral() As String
        Return RunInteraction(False)
    End Function

    Private Function RunInteraction(ByVal codeBased As Boolean) As String
        Dim cases As GeneralTools.SortableBindingList(Of LoadCaseInteraction)
        Dim results As List(Of InteractionResults)
        If codeBased Then
            ' The two kinds differ only in their load cases, their result list and the solver
            ' method called.
            cases = Section.ParametersData.LoadCases.LoadCasesInteractionRCcodeBased
            results = Section.Results.ResultsInteractionRCcodeBased
        Else
            cases = Section.ParametersData.LoadCases.LoadCasesInteractionGeneral
            results = Section.Results.ResultsInteractionGeneral
        End If
        ' The check comes before the results are cleared, so a failed check leaves the previous
        ' results in place. The same holds for the other runs.
        Dim msg As String = CheckLoadCases(cases, "interaction")
        If msg <> "" Then Return msg

        results.Clear()
        For Each lc As LoadCaseInteraction In cases
            Dim c As LoadCaseInteraction = DirectCast(lc.Clone(), LoadCaseInteraction)
            ' Only the axial force values are converted. The copy goes to the solver while lc
            ' keeps section units.
            c.AxialForceValues = lc.AxialForceValues.ConvertAll(Function(v) UnitsConverter.ConvertForce(v, Section.Units.Force, Section.consistentUnits.Force))
            Dim app As Geometry.Point = Nothing
            Dim solver As New Solver
            ' ModelFor reads the set name from lc. app is filled, but interaction results are
            ' converted without it.
            solver.analysisModel = ModelFor(lc, app)
            Dim r As InteractionResults
            If codeBased Then
                r = solver.Interaction_RCcodeBased(c)
            Else
                r = solver.Interaction_general(c)
            End If
            ' Either list may be Nothing, and only the lists present are converted.
            If r.valuesPMM IsNot Nothing Then
                For Each curve As SingleInteractionCurvePMM In r.valuesPMM
                    curve.Nmax = ToForce(curve.Nmax)
                    curve.Nmin = ToForce(curve.Nmin)
                    With curve.InteractionSurface
                        .N_values = .N_values.ConvertAll(AddressOf ToForce)
                        .My_values = .My_values.ConvertAll(AddressOf ToMoment)
                        .Mz_values = .Mz_values.ConvertAll(AddressOf ToMoment)
                        .phi_values = .phi_values.ConvertAll(AddressOf ToCurvature)
                    End With
                Next
            End If
            If r.valuesMM IsNot Nothing Then
                For Each curve As SingleInteractionCurveMM In r.valuesMM
                    ' curve.value is a force only when the axial force is varied; otherwise it
                    ' stays as the solver returned it.
                    If lc.Variation = LoadCaseInteraction.ValueToVary.AxialForce Then curve.value = ToForce(curve.value)
                    With curve.InteractionList
                        .My_values = .My_values.ConvertAll(AddressOf ToMoment)
                        .Mz_values = .Mz_values.ConvertAll(AddressOf ToMoment)
                        .phis = .phis.ConvertAll(AddressOf ToCurvature)
                    End With
                Next
            End If
            results.Add(r)
        Next
        Return ""
    End Function

    Public Function RunMomentCurvature() As String
        Dim cases = Section.ParametersData.LoadCases.LoadCasesMomentCurvature
        Dim msg As String = CheckLoadCases(cases, "moment-curvature")
        If msg <> "" Then Return msg

        Section.Results.ResultsMomentCurvature.Clear()
        For Each lc As LoadCaseMomentCurvature In cases
            Dim c As LoadCaseMomentCurvature = DirectCast(lc.Clone(), LoadCaseMomentCurvature)
            c.AxialForceValues = lc.AxialForceValues.ConvertAll(Function(v) UnitsConverter.ConvertForce(v, Section.Units.Force, Section.consistentUnits.Force))
            Dim app As Geometry.Point = Nothing
            Dim solver As New Solver
            solver.analysisModel = ModelFor(lc, app)
            Dim r As MomentForce_CurvatureStrainResults = solver.MomentCurvature(c)

            ' An axial case gives axial force against strain, the others moment against curvature.
            Dim axial As Boolean = lc.Type = LoadCaseMomentCurvature.MomentCurvatureType.Axial
            ' A bending case converts curvature on x and moment on y.
            Dim x As Func(Of Double, Double) = AddressOf ToCurvature
            Dim y As Func(Of Double, Double) = AddressOf ToMoment
            If axial Then
                ' Strain has no unit, so the x values of an axial case pass unchanged.
                x = Function(v As Double) v
                y = AddressOf ToForce
            End If
            For Each curve As SingleMomentForce_CurvatureStrainCurve In r.values
                If lc.Variation = LoadCaseMomentCurvature.ValueToVary.AxialForce Then curve.value = ToForce(curve.value)
                curve.e_phi_values = curve.e_phi_values.ConvertAll(Function(v) x(v))
                curve.Force_Moment_values = curve.Force_Moment_values.ConvertAll(Function(v) y(v))
                ' Each bilinearization or ultimate point that exists is converted on both axes
                ' with the same x and y functions as the curve.
                For Each p As Geometry.Point In {curve.BilinearizationPoint_Positive, curve.BilinearizationPoint_Negative, curve.UltimatePoint_Positive, curve.UltimatePoint_Negative}
                    If p IsNot Nothing Then
                        p.x = x(p.x)
                        p.y = y(p.y)
                    End If
                Next
                ' Neutral axis data is also moved from the application point to the section
                ' origin.
                If curve.NeutralAxisInfo IsNot Nothing Then curve.NeutralAxisInfo.ForEach(Sub(nai) ConvertNeutralAxis(nai, app))
            Next
            Section.Results.ResultsMomentCurvature.Add(r)
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Deformed state for each N-My-Mz case; each result keeps its analysis model (consistent
    ''' units), which the drawing control reads for stresses.
    ''' </summary>
    Public Function RunDeformed() As String
        Dim cases = Section.ParametersData.LoadCases.LoadCasesDeformed
        Dim msg As String = CheckLoadCases(cases, "deformed state")
        If msg <> "" Then Return msg

        Section.Results.DeformedResults.Clear()
        For Each lc As LoadCaseNMM In cases
            Dim app As Geometry.Point = Nothing
            Dim solver As New Solver
            solver.analysisModel = ModelFor(lc, app)
            Dim r As DeformedResults = solver.DeformedConfiguration(NMMToConsistent(lc))
            ' The stored model is the solver's: it stays in consistent units with its polygons
            ' moved to app, unlike the numbers converted below.
            r.AnalysisModel = solver.analysisModel
            ConvertNeutralAxis(r.NeutralAxisInfo, app)
            r.MinStress = ToStress(r.MinStress)
            r.MaxStress = ToStress(r.MaxStress)
            ConvertStressInformation(r.StressInformation, app)
            r.ReinforcementForces = r.ReinforcementForces.ConvertAll(AddressOf ToForce)
            Section.Results.DeformedResults.Add(r)
        Next
        Return ""
    End Function

    Public Function RunStrainPlane() As String
        Dim cases = Section.ParametersData.LoadCases.LoadCasesStrainPlane
        Dim msg As String = CheckLoadCases(cases, "strain plane")
        If msg <> "" Then Return msg

        Section.Results.StrainPlaneResults.Clear()
        For Each lc As LoadCaseStrainPlane In cases
            Dim c As LoadCaseStrainPlane = DirectCast(lc.Clone(), LoadCaseStrainPlane)
            ' Curvature is per unit of the moment length unit, so the case's phi goes from section
            ' to consistent units; e0 has no unit and is used as it is.
            c.phi = UnitsConverter.ConvertCurvature(lc.phi, Section.Units.Moment_Length, Section.consistentUnits.Moment_Length)
            Dim app As Geometry.Point = Nothing
            Dim solver As New Solver
            solver.analysisModel = ModelFor(lc, app)
            Dim r As StrainPlaneResults = solver.StrainPlaneConfiguration(c)
            r.AnalysisModel = solver.analysisModel
            ' e0 of the load case is at the application point; e0_Origin is at the section origin.
            Dim ya As Double = app.RotateSystem(c.theta).y
            r.e0_Origin = lc.e0 - c.phi * ya
            r.N = ToForce(r.N)
            r._My = ToMoment(r._My)
            r.Mz = ToMoment(r.Mz)
            r.Force_T = ToForce(r.Force_T)
            r.Force_C = ToForce(r.Force_C)
            ' The solver's resultant positions are about app and are kept as the application point
            ' values. Adding ya in consistent length before converting gives the positions about
            ' the origin.
            r.z_T_applicationPoint = ToLength(r.z_T)
            r.z_C_applicationPoint = ToLength(r.z_C)
            r.z_T = ToLength(r.z_T + ya)
            r.z_C = ToLength(r.z_C + ya)
            r.MinStress = ToStress(r.MinStress)
            r.MaxStress = ToStress(r.MaxStress)
            ConvertStressInformation(r.StressInformation, app)
            r.ReinforcementForces = r.ReinforcementForces.ConvertAll(AddressOf ToForce)
            Section.Results.StrainPlaneResults.Add(r)
        Next
        Return ""
    End Function

    Public Function RunReinforcementCheck() As String
        Dim cases = Section.ParametersData.LoadCases.LoadCasesReinforcementCheck
        Dim msg As String = CheckLoadCases(cases, "reinforcement check")
        If msg <> "" Then Return msg

        Dim res As New ReinforcementCheckResults With {.ResultsPerLoadCase = New List(Of ReinforcementCheckResultsForLC)}
        For Each lc As LoadCaseNMM In cases
            Dim design As New ReinforcementDesign
            ' Nothing passed to a ByRef argument becomes a temporary in VB, so the application
            ' point is dropped; only r.x is converted back.
            design.analysisModel = ModelFor(lc, Nothing)
            SetRatioLimits(design.minReinfRatio, design.maxReinfRatio)
            ' MinRatio, MaxRatio and RatioPlaced are written for each case, so res ends with the
            ' values of the last case.
            res.MinRatio = design.minReinfRatio
            res.MaxRatio = design.maxReinfRatio
            Dim ratioPlaced As Double
            Dim r As ReinforcementCheckResultsForLC = design.Check(NMMToConsistent(lc), ratioPlaced)
            r.x = ToLength(r.x)
            res.ResultsPerLoadCase.Add(r)
            res.RatioPlaced = ratioPlaced
        Next
        Section.Results.ReinforcementCheckResults = res
        Return ""
    End Function

    Public Function RunReinforcementDesign() As String
        Dim cases = Section.ParametersData.LoadCases.LoadCasesReinforcementDesign
        Dim msg As String = CheckLoadCases(cases, "reinforcement design")
        If msg <> "" Then Return msg

        ' Rebar diameters are in the section's rebar diameter unit.
        Dim rebars As New GeneralTools.SortableBindingList(Of ReinforcementRebar)
        For Each rb As ReinforcementRebar In Section.ParametersData.ReinforcementRebars
            ' Rebars are converted once and the list is shared by every design in the loop. A Φ16
            ' of 16 in mm becomes 0.016 m.
            rebars.Add(New ReinforcementRebar(rb.Name, UnitsConverter.ConvertLength(rb.Diameter, Section.Units.RebarDiameter, Section.consistentUnits.Length)))
        Next

        Dim minRatio, maxRatio As Double
        Dim perCase As New List(Of ReinforcementDesignResultsForLoadCase)
        For Each lc As LoadCaseNMM In cases
            Dim design As New ReinforcementDesign
            design.analysisModel = ModelFor(lc, Nothing)
            design.ReinforcementRebars = rebars
            SetRatioLimits(design.minReinfRatio, design.maxReinfRatio)
            minRatio = design.minReinfRatio
            ' The ratios stored in the results are those of the last case.
            maxRatio = design.maxReinfRatio
            Dim r As ReinforcementDesignResultsForLoadCase = design.Design(NMMToConsistent(lc))
            r.x = ToLength(r.x)
            ' Needed areas go to the rebar area unit, not the section's area unit.
            r.NeededReinforcementAreas = r.NeededReinforcementAreas.ConvertAll(Function(v) UnitsConverter.ConvertLength2(v, Section.consistentUnits.Area, Section.Units.RebarArea))
            For Each rb As ReinforcementRebar In r.PlacedReinforcements
                ' Placed rebar diameters go back to the rebar diameter unit, matching the
                ' section's rebar list.
                rb.Diameter = UnitsConverter.ConvertLength(rb.Diameter, Section.consistentUnits.Length, Section.Units.RebarDiameter)
            Next
            perCase.Add(r)
        Next
        Dim res As New ReinforcementDesignResults(perCase) With {.MinRatio = minRatio, .MaxRatio = maxRatio}
        Section.Results.ReinforcementDesignResults = res
        Return ""
    End Function

    ''' <summary>
    ''' The code's user-defined reinforcement ratio limits; otherwise the design's own defaults stay.
    ''' </summary>
    Private Sub SetRatioLimits(ByRef minRatio As Double, ByRef maxRatio As Double)
        Dim rc As ReinforcedConcreteRegulation = Section.ParametersData.RCRegulation
        ' Any other limits type leaves the arguments untouched, so the design keeps the limits it
        ' had.
        If rc.ReinforcementRatioLimitsType = ReinforcedConcreteRegulation.ReinforcementRatioLimits_Type.UserDefined Then
            minRatio = rc.UserDefined_MinReinfRatio
            maxRatio = rc.UserDefined_MaxReinfRatio
        End If
    End Sub

#End Region

#Region "Units of the results"

    Private Function ToForce(ByVal v As Double) As Double
        Return UnitsConverter.ConvertForce(v, Section.consistentUnits.Force, Section.Units.Force)
    End Function

    Private Function ToMoment(ByVal v As Double) As Double
        Dim cu As Parameters.Units = Section.consistentUnits
        Return UnitsConverter.ConvertMoment(v, cu.Moment_Force, cu.Moment_Length, Section.Units.Moment_Force, Section.Units.Moment_Length)
    End Function

    Private Function ToCurvature(ByVal v As Double) As Double
        ' Curvature is per unit of the moment length unit: 0.01 1/m becomes 0.00001 1/mm.
        Return UnitsConverter.ConvertCurvature(v, Section.consistentUnits.Moment_Length, Section.Units.Moment_Length)
    End Function

    Private Function ToLength(ByVal v As Double) As Double
        Return UnitsConverter.ConvertLength(v, Section.consistentUnits.Length, Section.Units.Length)
    End Function

    Private Function ToStress(ByVal v As Double) As Double
        Return UnitsConverter.ConvertStress(v, Section.consistentUnits.Stress, Section.Units.Stress)
    End Function

    Private Function ToPoint(ByVal p As Geometry.Point) As Geometry.Point
        ' A missing point stays missing instead of failing.
        If p Is Nothing Then Return Nothing
        Return New Geometry.Point(ToLength(p.x), ToLength(p.y))
    End Function

    ''' <summary>
    ''' The solver's plane is about the application point app; e0 and the resultant positions are
    ''' also given about the section origin, where the drawing control reads them.
    ''' </summary>
    Private Sub ConvertNeutralAxis(ByVal nai As NeutralAxisInformation, ByVal app As Geometry.Point)
        ' The order matters: e0 is shifted with phi and ya still in consistent units, and only
        ' then is phi converted.
        Dim ya As Double = app.RotateSystem(nai.theta).y
        nai.e0_applicationPoint = nai.e0
        nai.e0 = nai.e0 - nai.phi * ya
        nai.phi = ToCurvature(nai.phi)
        nai.Force_T = ToForce(nai.Force_T)
        nai.Force_C = ToForce(nai.Force_C)
        nai.z_T_applicationPoint = ToLength(nai.z_T)
        nai.z_C_applicationPoint = ToLength(nai.z_C)
        ' Adding ya before converting turns positions about app into positions about the section
        ' origin.
        nai.z_T = ToLength(nai.z_T + ya)
        nai.z_C = ToLength(nai.z_C + ya)
    End Sub

    Private Sub ConvertStressInformation(ByVal list As List(Of StressesPerMaterial), ByVal app As Geometry.Point)
        For Each s As StressesPerMaterial In list
            s.MaxStress = ToStress(s.MaxStress)
            s.MinStress = ToStress(s.MinStress)
            ' Stress locations come relative to app, so adding app gives section-origin positions
            ' before conversion. (0.05, -0.1) with app (0.2, 0.3) m gives (0.25, 0.2) m, which is
            ' (250, 200) in mm.
            If s.MaxStressLocation IsNot Nothing Then s.MaxStressLocation = ToPoint(New Geometry.Point(s.MaxStressLocation.x + app.x, s.MaxStressLocation.y + app.y))
            If s.MinStressLocation IsNot Nothing Then s.MinStressLocation = ToPoint(New Geometry.Point(s.MinStressLocation.x + app.x, s.MinStressLocation.y + app.y))
            ' The area per material is converted with the section's area unit.
            s.Area = UnitsConverter.ConvertLength2(s.Area, Section.consistentUnits.Area, Section.Units.Area)
        Next
    End Sub

#End Region

End Class
