Imports GeneralTools

''' <summary>
''' Class containing the general model parameters
''' </summary>
<Serializable>
Public Class ModelData
    Implements IDeepEquals(Of ModelData)

    ''' <summary>
    ''' Calculation parameters "General"
    ''' </summary>
    Public CalculationParams As New CalculationParameters

    ''' <summary>
    ''' Regulationparameters (Eurocode, ACI, ...) all revelant teh reinforced concrete regulations to design and to autmatically calculate RC sections
    ''' </summary>
    Public RCRegulation As ReinforcedConcreteRegulation

    ''' <summary>
    ''' Calculation parameters for analysis
    ''' </summary>
    Public AnalysisParams As New SortableBindingList(Of AnalysisParameters)
    ''' <summary>
    ''' Caclualtion parameters for calculation of inertia
    ''' </summary>
    Public AnalysisParamsForInertiaCalculations As AnalysisParameters
    ''' <summary>
    ''' Loads cases that are user defined and other standard load cases that are used for the design calculations of the section
    ''' </summary>
    Public LoadCases As New LoadCasesCollection
    ''' <summary>
    ''' Materials that are used to define concrete sections
    ''' </summary>
    Public Materials As New MaterialsCollection
    ''' <summary>
    ''' User defined rebar materials
    ''' </summary>
    Public ReinforcementRebars As New SortableBindingList(Of ReinforcementRebar)


    ''' <summary>
    ''' Set only by DeepEquals, and only when it returns False, to the first part found
    ''' different. A True result leaves the previous value in place, so read it only right after
    ''' a False comparison. It is stored on this instance, not on the argument.
    ''' </summary>
    Public occuredChangeParametersData As occuredChange

    ''' <summary>
    ''' Clone the Model Data
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As ModelData
        ' RCRegulation has no initializer and must be set before Clone, because its Clone call
        ' is made on whatever it holds. AnalysisParamsForInertiaCalculations may be Nothing.
        Dim newObject As New ModelData

        With newObject
            .CalculationParams = Me.CalculationParams.Clone

            .RCRegulation = Me.RCRegulation.Clone

            ' The lists created by the field initializers are replaced, and each element is
            ' cloned, so the copy shares no list with this instance.
            .AnalysisParams = New SortableBindingList(Of AnalysisParameters)
            For Each item In Me.AnalysisParams
                .AnalysisParams.Add(item.Clone)
            Next

            .AnalysisParamsForInertiaCalculations = Me.AnalysisParamsForInertiaCalculations?.Clone

            .LoadCases = Me.LoadCases.Clone

            .Materials = Me.Materials.Clone

            .ReinforcementRebars = New SortableBindingList(Of ReinforcementRebar)
            For Each item In Me.ReinforcementRebars
                .ReinforcementRebars.Add(item.Clone)
            Next

        End With


        Return newObject
    End Function


    ''' <summary>
    ''' Checks run in a fixed order and stop at the first difference, so when several parts
    ''' changed only the earliest is reported. For example, changed load cases and changed
    ''' materials give LoadCases.
    ''' </summary>
    Public Function DeepEquals(v As ModelData) As Boolean Implements IDeepEquals(Of ModelData).DeepEquals

        With v
            If Not .CalculationParams.DeepEquals(Me.CalculationParams) Then
                occuredChangeParametersData = occuredChange.CalculationParams
                Return False
            End If

            If Not .RCRegulation.DeepEquals(Me.RCRegulation) Then
                occuredChangeParametersData = occuredChange.RCRegulation
                Return False
            End If

            If Not Tools.CompareLists(Of AnalysisParameters)(.AnalysisParams, Me.AnalysisParams) Then
                occuredChangeParametersData = occuredChange.AnalysisParams
                Return False
            End If

            ' The enum has no member for the inertia analysis parameters, so a change here is
            ' reported as CalculationParams.
            If If(.AnalysisParamsForInertiaCalculations Is Nothing, Me.AnalysisParamsForInertiaCalculations IsNot Nothing, Me.AnalysisParamsForInertiaCalculations Is Nothing OrElse Not .AnalysisParamsForInertiaCalculations.DeepEquals(Me.AnalysisParamsForInertiaCalculations)) Then
                occuredChangeParametersData = occuredChange.CalculationParams
                Return False
            End If

            If Not .LoadCases.DeepEquals(Me.LoadCases) Then
                occuredChangeParametersData = occuredChange.LoadCases
                Return False
            End If

            If Not .Materials.DeepEquals(Me.Materials) Then
                occuredChangeParametersData = occuredChange.Materials
                Return False
            End If

            If Not Tools.CompareLists(Of ReinforcementRebar)(.ReinforcementRebars, Me.ReinforcementRebars) Then
                occuredChangeParametersData = occuredChange.ReinfRebars
                Return False
            End If

        End With

        Return True
    End Function

    Public Enum occuredChange
        CalculationParams
        RCRegulation
        AnalysisParams
        LoadCases
        Materials
        ReinfRebars
    End Enum
End Class
