' Builds a fixed library of reinforcement steel grades in nineteen sets and shows one set at a
' time in a grid, with the set picked from a combo box. Load calls addDefaultSets, which fills
' each set with yield strengths written in that set's own units and converts them into the form's
' Units. Load then selects index 5, and the combo handler points currentList at the matching set
' and binds its reinfMats to the grid. Units is never assigned in this class, so it must be set
' from outside before the form loads, because the conversion and the fy column header both read
' it. Each of the two buttons sets its own public flag and closes the dialog with OK, and the
' flags and currentList stay readable afterwards.
Imports Parameters

Public Class ReinforcementLibraryForm

    ''' <summary>
    ''' Each set starts empty and is filled only by addDefaultSets. That method appends to
    ''' reinfMats, so running it a second time would add every grade again.
    ''' </summary>
    Public Australian_NZ_RS As New ReinforcementSet
    Public ASTM_RS As New ReinforcementSet
    Public CSA_RS As New ReinforcementSet
    Public BS_RS As New ReinforcementSet
    Public European04_RS As New ReinforcementSet
    Public European_RS As New ReinforcementSet
    Public UNI_RS As New ReinforcementSet
    Public GOST_RS As New ReinforcementSet
    Public JIS_RS As New ReinforcementSet
    Public JIS_Civil_RS As New ReinforcementSet
    Public GB_RS As New ReinforcementSet
    Public GB_Civil_RS As New ReinforcementSet
    Public JTG04_RS As New ReinforcementSet
    Public TB05_RS As New ReinforcementSet
    Public KS01_RS As New ReinforcementSet
    Public KS_RS As New ReinforcementSet
    Public IS_RS As New ReinforcementSet
    Public CNS560_RS As New ReinforcementSet
    Public CNS_RS As New ReinforcementSet

    ''' <summary>
    ''' This is the target unit system for every set. The class only reads it, in ChangeUnits, in
    ''' the fy column header and as the shared units object given to converted materials.
    ''' </summary>
    Public Units As Parameters.Units
    ''' <summary>
    ''' The combo handler sets this to the set whose reinfMats the grid is bound to. An index with
    ''' no matching case leaves the previous value in place.
    ''' </summary>
    Public currentList As ReinforcementSet
    ''' <summary>
    ''' Load resets this to False and Button1 sets it to True just before the dialog closes with OK.
    ''' </summary>
    Public insertAllReinforcementMaterials As Boolean = False
    ''' <summary>
    ''' Load resets this to False and Button3 sets it to True just before the dialog closes with OK.
    ''' </summary>
    Public insertSelectedMaterials As Boolean = False

    ''' <summary>
    ''' Each block gives one set a fresh Units object describing how its fy literals are written,
    ''' adds one cloned material per grade, and then converts the whole set with ChangeUnits. When
    ''' it finishes, every set's fy values are in Units.Stress, whichever unit system they were
    ''' written in.
    ''' </summary>
    Public Sub addDefaultSets()
        ' This is the template material. Only its units is set here, so every other property of
        ' each grade comes from the ReinforcementMaterial defaults that Clone carries over.
        Dim bm As New ReinforcementMaterial
        bm.units = New Units

        With Australian_NZ_RS
            ' The set's units record the system the fy literals below are written in. ChangeUnits
            ' compares them with the target, so they must match the literals.
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial

            ' Each grade starts from a clone of the template, so setting NameUI and fy never
            ' touches bm or any earlier grade.
            RM = bm.Clone
            ' Cloning the units again gives each material its own Units object, whatever bm.Clone
            ' does with the field. These material units are a default Units and not the set's
            ' metric units, and they are only replaced if ChangeUnits actually converts this set.
            RM.units = RM.units.Clone
            RM.NameUI = "300E"
            RM.fy = 300
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "500E"
            RM.fy = 500
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "500N"
            RM.fy = 500
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "NZ 53421/3422"
            RM.fy = 485
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "250R"
            RM.fy = 250
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "250S"
            RM.fy = 250
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "400Y"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "450W"
            RM.fy = 450
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "450F"
            RM.fy = 450
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "D500L"
            RM.fy = 500
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "D500N"
            RM.fy = 500
            .reinfMats.Add(RM)

        End With
        ' This runs only after the set is complete, so every grade is converted in one pass.
        ' ChangeUnits does not update the set's own units, so a second call on the same set would
        ' convert the fy values again.
        ChangeUnits(Units, Australian_NZ_RS)

        With ASTM_RS
            .units = New Units
            ' This is the only set written in US units, so its fy literals (40 to 75) are in the
            ' stress unit that Set_US_Units selects. ChangeUnits converts from that unit rather
            ' than from the metric one.
            .units.Set_US_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Grade 40"
            RM.fy = 40
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Grade 50"
            RM.fy = 50
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Grade 60"
            RM.fy = 60
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Grade 75"
            RM.fy = 75
            .reinfMats.Add(RM)

        End With
        ' For a metric target the ASTM values are converted, while the metric sets below stay
        ' unchanged if their units deep-equal the target.
        ChangeUnits(Units, ASTM_RS)

        With CSA_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "300R"
            RM.fy = 300
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "400R"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "500R"
            RM.fy = 500
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "400W"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "500W"
            RM.fy = 500
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, CSA_RS)

        With BS_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S250"
            RM.fy = 250
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S460"
            RM.fy = 460
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, BS_RS)

        With European04_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Class A"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Class B"
            RM.fy = 500
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Class C"
            RM.fy = 600
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, European04_RS)

        With European_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S220"
            RM.fy = 220
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S250"
            RM.fy = 250
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S300"
            RM.fy = 300
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S400"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S460"
            RM.fy = 460
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "S500"
            RM.fy = 500
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, European_RS)

        With UNI_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "FeB22k"
            RM.fy = 215
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "FeB32k"
            RM.fy = 315
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "FeB38k"
            RM.fy = 375
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "FeB44k"
            RM.fy = 430
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "B450C"
            RM.fy = 450
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, UNI_RS)

        With GOST_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "A240"
            RM.fy = 200
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "A300"
            RM.fy = 250
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "A400"
            RM.fy = 330
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "A600"
            RM.fy = 435
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "A800"
            RM.fy = 565
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "AT600"
            RM.fy = 465
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "AT800"
            RM.fy = 600
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "AT1000"
            RM.fy = 775
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, GOST_RS)

        'JIS_RS
        With JIS_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SR235"
            RM.fy = 235
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SR295"
            RM.fy = 295
            .reinfMats.Add(RM)

            ' Some grades share an fy value (SD295A and SD295B here), and some names appear in
            ' more than one set (S250, HRB335, SD24). Each entry is still a separate material
            ' object, and the grid shows them by name only.
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD295A"
            RM.fy = 295
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD295B"
            RM.fy = 295
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD345"
            RM.fy = 345
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD390"
            RM.fy = 390
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, JIS_RS)

        'JIS_Civil_RS
        With JIS_Civil_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SR235"
            RM.fy = 235
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD295A"
            RM.fy = 295
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD295B"
            RM.fy = 295
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD345"
            RM.fy = 345
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, JIS_Civil_RS)

        With GB_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "HPB235"
            RM.fy = 235
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "HRB335"
            RM.fy = 335
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "HRB400"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "RRB400"
            RM.fy = 400
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, GB_RS)

        With GB_Civil_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Grade 1"
            RM.fy = 240
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Grade 2"
            RM.fy = 340
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Grade 3"
            RM.fy = 380
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "5 Hao"
            RM.fy = 280
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, GB_Civil_RS)

        With JTG04_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "R235"
            RM.fy = 235
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "HRB335"
            RM.fy = 335
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "HRB400"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "KL400"
            RM.fy = 400
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, JTG04_RS)

        With TB05_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Q235"
            RM.fy = 235
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "HRB335"
            RM.fy = 335
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, TB05_RS)

        With KS01_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD240"
            RM.fy = 240
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD300"
            RM.fy = 300
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD350"
            RM.fy = 350
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD400"
            RM.fy = 400
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD500"
            RM.fy = 500
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD600"
            RM.fy = 600
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, KS01_RS)

        With KS_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD24"
            ' These non-round literals are converted like any other value and are shown through
            ' the grid's number formatter.
            RM.fy = 235.3596
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD30"
            RM.fy = 294.1995
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD35"
            RM.fy = 343.23275
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD40"
            RM.fy = 392.266
            .reinfMats.Add(RM)


            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD50"
            RM.fy = 490.3325
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, KS_RS)

        With IS_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Fe240"
            RM.fy = 240
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Fe250"
            RM.fy = 250
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Fe415"
            RM.fy = 415
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "Fe500"
            RM.fy = 500
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, IS_RS)

        With CNS560_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SR240"
            RM.fy = 235.3596
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SR300"
            RM.fy = 294.1995
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD280"
            RM.fy = 274.5862
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD280W"
            RM.fy = 274.5862
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD420"
            RM.fy = 411.8793
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD420W"
            RM.fy = 411.8793
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD490"
            RM.fy = 480.52585
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, CNS560_RS)

        With CNS_RS
            .units = New Units
            .units.Set_Metric_Units()

            Dim RM As ReinforcementMaterial
            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD24"
            RM.fy = 235.3596
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD28"
            RM.fy = 274.5862
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD30"
            RM.fy = 294.1995
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD35"
            RM.fy = 343.23275
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD42"
            RM.fy = 411.8793
            .reinfMats.Add(RM)

            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD42W"
            RM.fy = 411.8793
            .reinfMats.Add(RM)


            RM = bm.Clone
            RM.units = RM.units.Clone
            RM.NameUI = "SD50"
            RM.fy = 490.3325
            .reinfMats.Add(RM)

        End With
        ChangeUnits(Units, CNS_RS)

    End Sub

    ''' <summary>
    ''' The grid raises this for every cell it paints. Only Double values, which in practice means
    ''' the fy column, are turned into text by NumberFormatter. Setting FormattingApplied tells the
    ''' grid to show that string as-is, and NameUI strings skip the branch and get the grid's
    ''' default formatting.
    ''' </summary>
    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        If TypeOf (e.Value) Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = NumberFormatter.Number.ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The sets are filled before the index is chosen, so the combo handler binds the grid to
    ''' populated lists that are already converted. The columns are rebuilt after that first
    ''' binding.
    ''' </summary>
    Private Sub ReinforcementLibraryForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        addDefaultSets()
        ' Index 5 maps to European_RS in the combo handler, so that set is shown first. Setting
        ' the index raises SelectedIndexChanged whenever it differs from the current one.
        ComboBox1.SelectedIndex = 5

        ' Clearing removes any columns generated automatically by the binding at the line above.
        ' With AutoGenerateColumns off, later rebinding from the combo handler reuses the two
        ' columns defined below.
        DataGridView1.Columns.Clear()
        DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        DataGridView1.AutoGenerateColumns = False
        DataGridView1.AutoSize = True

        Dim col1 As New DataGridViewTextBoxColumn
        ' DataPropertyName must match the property names on ReinforcementMaterial exactly,
        ' otherwise the column binds to nothing and stays blank.
        col1.DataPropertyName = "NameUI"
        col1.HeaderText = "NameUI"
        col1.SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns.Add(col1)

        Dim col2 As New DataGridViewTextBoxColumn
        col2.DataPropertyName = "fy"
        ' The header takes its stress label from Units, the same system the fy values were
        ' converted into. It is built once at load, so changing Units later updates neither the
        ' header nor the values.
        col2.HeaderText = "fy [" + Units.Stress_string + "]"
        ' With Programmatic mode, clicking the header does not sort the grid by itself, and a sort
        ' has to be started from code.
        col2.SortMode = DataGridViewColumnSortMode.Programmatic
        DataGridView1.Columns.Add(col2)


        ' Both flags are cleared when the form loads, so a dialog closed any other way than
        ' through the two buttons reports neither choice.
        insertAllReinforcementMaterials = False
        insertSelectedMaterials = False

    End Sub

    ''' <summary>
    ''' Conversion runs only when the set's units differ from toUnits by DeepEquals. Each fy is
    ''' converted from the set's stress unit to the target's, for example 500 written in metric
    ''' units becomes the same stress in US units. On a match nothing changes, and fy keeps its
    ''' literal value while each material keeps the units cloned from bm.
    ''' </summary>
    Private Sub ChangeUnits(ByVal toUnits As Parameters.Units, ByVal cs As ReinforcementSet)
        If cs.units.DeepEquals(toUnits) = False Then
            For Each rm As ReinforcementMaterial In cs.reinfMats
                ' The source unit is read from the set, not from the material, because the
                ' materials' own units were never set to the system their literals use.
                rm.fy = UnitsConverter.ConvertStress(rm.fy, cs.units.Stress, toUnits.Stress)
                ' Every converted material is given the form's Units object itself, not toUnits
                ' and not a copy. They therefore all share one reference, and toUnits is only used
                ' for the comparison and the target stress.
                rm.units = Me.Units
            Next
        End If
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a modal form, so this returns OK with the all-materials flag
    ''' set.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        insertAllReinforcementMaterials = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' This works like Button1, but sets the selected-materials flag instead. Which rows count as
    ''' selected is left to whatever reads the grid after the dialog closes.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        insertSelectedMaterials = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    ''' <summary>
    ''' The case numbers must follow the order of the combo box items, because index 0 to 18 each
    ''' map to one set. An index outside that range, such as -1 when the selection is cleared,
    ''' matches no case and rebinds whatever currentList already held.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Select Case ComboBox1.SelectedIndex
            Case 0
                currentList = Australian_NZ_RS
            Case 1
                currentList = ASTM_RS
            Case 2
                currentList = CSA_RS
            Case 3
                currentList = BS_RS
            Case 4
                currentList = European04_RS
            Case 5
                currentList = European_RS
            Case 6
                currentList = UNI_RS
            Case 7
                currentList = GOST_RS
            Case 8
                currentList = JIS_RS
            Case 9
                currentList = JIS_Civil_RS
            Case 10
                currentList = GB_RS
            Case 11
                currentList = GB_Civil_RS
            Case 12
                currentList = JTG04_RS
            Case 13
                currentList = TB05_RS
            Case 14
                currentList = KS01_RS
            Case 15
                currentList = KS_RS
            Case 16
                currentList = IS_RS
            Case 17
                currentList = CNS560_RS
            Case 18
                currentList = CNS_RS
        End Select

        ' The grid is bound to the set's list directly, so edits made in the grid change the
        ' materials held in that set.
        DataGridView1.DataSource = currentList.reinfMats
        DataGridView1.Refresh()
    End Sub

    ''' <summary>
    ''' Cancelling the event keeps the form from entering its default context-help mode after the
    ''' title-bar help button is pressed. The help file opens directly instead.
    ''' </summary>
    Private Sub ReinforcementLibraryForm_HelpButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        HelpRequest()
        e.Cancel = True
    End Sub

    ''' <summary>
    ''' F1 presses arrive here and open the same help topic as the title-bar button.
    ''' </summary>
    Private Sub ReinforcementLibraryForm_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        HelpRequest()
    End Sub

    ''' <summary>
    ''' This opens a fixed topic in the compiled help file, which is expected in the application's
    ''' startup folder. Both help events share it, so the topic only has to change in one place.
    ''' </summary>
    Private Sub HelpRequest()
        Help.ShowHelp(Me, Application.StartupPath + "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "reinforcementgradelibraryform.htm")
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub
End Class
