Imports System.ComponentModel
Imports Xunit
Imports Parameters

''' <summary>
''' Tests the parameter model with no forms involved. NewModelData builds a minimal Eurocode model:
''' one concrete with fc 30 and one ULS set with default values that also serves for inertia
''' calculations. Most tests clone that model, change one part of the copy, and check three things:
''' the original is untouched, DeepEquals sees the change, and occuredChangeParametersData names the
''' part that changed. Others cover default factors by code, set name and strength, unit conversion,
''' material ordering, load case comparison, and cloning of curves whose negative side differs.
''' </summary>
Public Class ParametersTests

    Private Shared Function NewModelData() As ModelData
        Dim code As New RCC_EUROCODE_2_2004
        Dim data As New ModelData With {.RCRegulation = code}
        data.Materials.ConcreteMaterials.Add(New ConcreteMaterial With {.units = New Units, .NameUI = "Concrete 1", .fc = 30})
        Dim params As New ANP_EUROCODE_2_2004("ULS", code)
        params.ApplyDefaultValues(code.Regulation, 30, New Units)
        data.AnalysisParams.Add(params)
        ' The inertia set is the same object as the only entry of AnalysisParams, not a separate
        ' copy.
        data.AnalysisParamsForInertiaCalculations = params
        Return data
    End Function

    <Fact>
    Public Sub ModelDataCloneIsIndependentAndDeepEqualsNamesTheChangedPart()
        Dim original As ModelData = NewModelData()
        Dim copy As ModelData = original.Clone()
        Assert.True(copy.DeepEquals(original))

        ' A factor of the code's own subclass is seen through AnalysisParameters.DeepEquals.
        DirectCast(copy.AnalysisParams(0), ANP_EUROCODE_2_2004).gama_c = 1.2
        ' The original keeps its ULS default of 1.5, so Clone copied the parameter set instead of
        ' sharing it.
        Assert.Equal(1.5, DirectCast(original.AnalysisParams(0), ANP_EUROCODE_2_2004).gama_c)
        Assert.False(copy.DeepEquals(original))
        ' A failed DeepEquals leaves the copy recording which part of the data differed.
        Assert.Equal(ModelData.occuredChange.AnalysisParams, copy.occuredChangeParametersData)

        ' A fresh clone puts only one change in play for each check.
        copy = original.Clone()
        copy.Materials.ConcreteMaterials(0).fc = 40
        Assert.Equal(30.0, original.Materials.ConcreteMaterials(0).fc)
        Assert.False(copy.DeepEquals(original))
        Assert.Equal(ModelData.occuredChange.Materials, copy.occuredChangeParametersData)

        ' Base materials for inertia that differ only in their curve segments.
        Dim glass As New LinearMaterial With {.units = New Units, .NameUI = "Glass", .E_pos = 70000, .emax = 0.001}
        original.CalculationParams.BaseMaterialForInertiaCalc = glass
        copy = original.Clone()
        copy.CalculationParams.BaseMaterialForInertiaCalc = glass.Clone()
        ' glass.Clone is a different object with the same values, so DeepEquals compares by value,
        ' not by reference.
        Assert.True(copy.DeepEquals(original))
        ' Only E_pos changes, from 70000 to 80000, and the change is filed under
        ' CalculationParams.
        copy.CalculationParams.BaseMaterialForInertiaCalc = New LinearMaterial With {.units = New Units, .NameUI = "Glass", .E_pos = 80000, .emax = 0.001}
        Assert.False(copy.DeepEquals(original))
        Assert.Equal(ModelData.occuredChange.CalculationParams, copy.occuredChangeParametersData)
    End Sub

    <Fact>
    Public Sub ModelDataWithoutInertiaParametersClonesAndCompares()
        Dim original As ModelData = NewModelData()
        ' Clone and DeepEquals must both cope with a missing inertia set.
        original.AnalysisParamsForInertiaCalculations = Nothing
        Dim copy As ModelData = original.Clone()
        Assert.True(copy.DeepEquals(original))

        copy.AnalysisParamsForInertiaCalculations = copy.AnalysisParams(0)
        ' A set on one side and Nothing on the other counts as a difference.
        Assert.False(copy.DeepEquals(original))
    End Sub

    <Fact>
    Public Sub RegulationCloneKeepsTheMaterialLists()
        Dim code As New RCC_UBC97
        code.ConcreteList.Add(New ConcreteMaterial With {.units = New Units, .NameUI = "Concrete 1", .fc = 30})
        ' The clone must carry the entries of ConcreteList for DeepEquals to hold.
        Assert.True(code.Clone().DeepEquals(code))
    End Sub

    <Fact>
    Public Sub ApplyDefaultValuesFollowsCodeAndStrength()
        Dim code As New RCC_EUROCODE_2_2004
        Dim uls As New ANP_EUROCODE_2_2004("ULS", code)
        uls.ApplyDefaultValues(code.Regulation, 70, New Units)
        ' EN 1992-1-1 Table 3.1 for fck = 70 MPa: ecu2 = 2.66 per mille, lambda = 0.75.
        Assert.Equal(-0.00266, uls.AnalysisParams_ConcreteData.ecu, 5)
        Assert.Equal(0.75, uls.AnalysisParams_ConcreteData.lamda, 10)

        ' The clone starts with ULS values, so the 1.0 below appears only because
        ' ApplyDefaultValues looks at the set's Name.
        Dim sls As ANP_EUROCODE_2_2004 = DirectCast(uls.Clone(), ANP_EUROCODE_2_2004)
        sls.Name = "SLS"
        sls.ApplyDefaultValues(code.Regulation, 70, New Units)
        Assert.Equal(1.0, sls.gama_c)
        ' The ULS set keeps its 1.5, so the clone is independent of it.
        Assert.Equal(1.5, uls.gama_c)

        ' A new ACI set named SLS starts with the serviceability factor.
        Assert.Equal(1.0, New ANP_ACI_318_05("SLS", New RCC_ACI_318_05).phi_CompressionControlled)
    End Sub

    <Fact>
    Public Sub UnitsConvertLengthAndStress()
        ' 5 ft is 5 × 304.8 mm = 1524 mm.
        Assert.Equal(1524.0, UnitsConverter.ConvertLength(5, UnitsEnums.Length.ft, UnitsEnums.Length.mm), 6)
        ' 30 MPa is 30 × 1000 kPa = 30000 kPa.
        Assert.Equal(30000.0, UnitsConverter.ConvertStress(30, UnitsEnums.getStress_MPa, UnitsEnums.getStress_kPa), 6)
        Assert.Equal(6.894757, UnitsConverter.ConvertStress(1, UnitsEnums.getStress_ksi, UnitsEnums.getStress_MPa), 3)
    End Sub

    <Fact>
    Public Sub GetAllMaterialsListsEveryMaterialInNameOrder()
        Dim materials As New MaterialsCollection
        materials.ConcreteMaterials.Add(New ConcreteMaterial With {.units = New Units, .NameUI = "C30"})
        materials.ReinforcementMaterials.Add(New ReinforcementMaterial With {.units = New Units, .NameUI = "B500"})
        materials.MaterialsLinear.Add(New LinearMaterial With {.units = New Units, .NameUI = "Glass"})

        Dim all = materials.GetAllMaterials
        ' Ordering is by name alone across all material kinds: B500 comes before C30, which comes
        ' before Glass.
        Assert.Equal({"B500", "C30", "Glass"}, all.Select(Function(m) m.NameUI).ToArray())
        ' Leaving out the reinforcement keeps the concrete and the linear material.
        Assert.Equal(2, materials.GetMaterialsNonReinforcement.Count)
    End Sub

    <Fact>
    Public Sub LoadCaseDeepEqualsSeesOneChangedAxialForce()
        Dim lc As New LoadCaseInteraction With {.Name = "lc 1", .AnalysisParamsName = "ULS"}
        lc.AxialForceValues.AddRange({-100, 0, 100})
        Dim copy = DirectCast(lc.Clone(), LoadCaseInteraction)
        Assert.True(copy.DeepEquals(lc))

        ' Only the middle value changes, from 0 to 50, so DeepEquals must compare the lists
        ' element by element.
        copy.AxialForceValues(1) = 50
        Assert.False(copy.DeepEquals(lc))
    End Sub

    <Fact>
    Public Sub CloneOfNonSymmetricMaterialsKeepsTheNegativeSide()
        Dim linear As New LinearMaterial With {.units = New Units, .NameUI = "L"}
        With linear
            ' With isSymmetric False the negative side holds its own values, and Clone must copy
            ' them rather than mirror the positive side.
            .isSymmetric = False
            .E_pos = 200000 : .emax = 0.01
            .E_neg = 100000 : .emin = -0.002
        End With
        Dim linearCopy = linear.Clone()
        Assert.Equal(100000.0, linearCopy.E_neg)
        Assert.True(linearCopy.DeepEquals(linear))

        Dim trilinear As New TrilinearMaterial With {.units = New Units, .NameUI = "T"}
        With trilinear
            .isSymmetric = False
            .E1_pos = 200000 : .ey1_pos = 0.002 : .E2_pos = 2000 : .ey2_pos = 0.01 : .E3_pos = 0 : .emax = 0.02
            .E1_neg = 100000 : .ey1_neg = -0.001 : .E2_neg = 1000 : .ey2_neg = -0.005 : .E3_neg = 0 : .emin = -0.01
        End With
        Dim trilinearCopy = trilinear.Clone()
        Assert.Equal(100000.0, trilinearCopy.E1_neg)
        Assert.Equal(-0.001, trilinearCopy.ey1_neg)
        Assert.True(trilinearCopy.DeepEquals(trilinear))

        Dim parabolic As New ParabolicMaterial With {.units = New Units, .NameUI = "P"}
        With parabolic
            .isSymmetric = False
            .Einit_pos = 30000 : .emax = 0.003 : .StressAt_emax = 60
            .Einit_neg = 10000 : .emin = -0.002 : .StressAt_emin = -15
        End With
        Dim parabolicCopy = parabolic.Clone()
        Assert.Equal(10000.0, parabolicCopy.Einit_neg)
        Assert.True(parabolicCopy.DeepEquals(parabolic))
    End Sub

End Class
