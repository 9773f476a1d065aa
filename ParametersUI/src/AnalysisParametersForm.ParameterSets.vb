' Keeps the form's analysis parameter sets in step with everything that refers to them by name:
' the load cases of every collection and the set chosen for inertia calculations. The list-changed
' handler uses a snapshot of each set's previous name to carry a rename into those references,
' then retakes the snapshot so the next rename starts from the current names. The add button
' either clones the selected set or builds a fresh one for the active regulation, gives it a free
' name, sorts the list and selects it. The delete button refuses any set still named by a load
' case or by the inertia setting, so it relies on the rename handler having run for every edit.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports GeneralTools
Imports ZedGraph
Imports Section
Imports Parameters

Partial Public Class AnalysisParametersForm
    Inherits System.Windows.Forms.Form

#Region "Class variables"
    ''' <summary>
    ''' Name of the set used for inertia data calculations; renames of that set are carried into it
    ''' and deletion of that set is refused.
    ''' </summary>
    Public analysisParamsForInertiaCalcName As String
    ''' <summary>
    ''' Each set's name as it was after the last list change, so a rename knows the name it
    ''' replaces.
    ''' </summary>
    Private namesBeforeEdit As New Dictionary(Of AnalysisParameters, String)
#End Region
#Region "List of Analysis pParameters changed"

    ''' <summary>
    ''' Runs for every change to the list, not only renames; any change that is not an edit of Name
    ''' skips straight to retaking the snapshot and checking errors.
    ''' </summary>
    Private Sub list_AnalysisParams_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles list_AnalysisParams.ListChanged
        If e.ListChangedType = ListChangedType.ItemChanged AndAlso e.PropertyDescriptor Is TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name") Then
            Dim oldName As String = Nothing
            ' The snapshot is keyed by the set object itself, so this finds the name it had before
            ' this edit even though Name already holds the new text; a set missing from the
            ' snapshot leaves oldName as Nothing.
            namesBeforeEdit.TryGetValue(list_AnalysisParams(e.NewIndex), oldName)
            ' Every load case name equal to oldName is rewritten to this value below.
            Dim newName As String = list_AnalysisParams(e.NewIndex).Name
            ' The name is renamed at each keystroke. A name another set holds, passed through on
            ' the way, takes no references: they wait under the old name for the next one.
            If list_AnalysisParams.Where(Function(anp) anp.Name = newName).Count > 1 Then
                ' Returning here skips the snapshot refresh, so the snapshot keeps the last name
                ' that was unique; if a set goes from "B" to "A" while another set is named "A",
                ' and then to "A1", the references still under "B" move straight to "A1".
                GetErrors()
                Return
            End If
            ' The inertia setting follows a rename the same way a load case does, so the delete
            ' guard below keeps matching the renamed set.
            If analysisParamsForInertiaCalcName = oldName Then
                analysisParamsForInertiaCalcName = newName
            End If
            ' Each load case stores the set by name, so a rename has to be carried into every load
            ' case of every collection.
            For Each lc As Loadcase In AllLoadCases()
                If lc.AnalysisParamsName = oldName Then lc.AnalysisParamsName = newName
            Next
        End If
        ' The snapshot is rebuilt after adds, removes and edits alike, so each set present maps to
        ' its current name; keys are the set objects, so two sets that share a name still get
        ' separate entries.
        namesBeforeEdit = list_AnalysisParams.ToDictionary(Function(anp) anp, Function(anp) anp.Name)
        ' Errors are checked again after every list change, whether or not a rename was carried
        ' through.
        GetErrors()
    End Sub
    ''' <summary>
    ''' Adds a parameter set of the type that matches the active regulation; each Case has the same
    ''' shape and differs only in the concrete AnalysisParameters and regulation types it casts to
    ''' or constructs.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim newParameterSet As AnalysisParameters = Nothing
        ' Each branch casts RCCRegulation and the current item to the types of its code, so both
        ' have to match the active regulation for the cast to succeed.
        Select Case RCCRegulation.Regulation

            Case ReinforcedConcreteCode.UBC97
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    ' When the list has a current item, the new set starts as a copy of it; its
                    ' name and notes are overwritten after the Select.
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_UBC97).Clone
                Else
                    ' With an empty list or no current position, a fresh set is built from the
                    ' form's Name and the regulation object.
                    newParameterSet = New ANP_UBC97(Me.Name, CType(RCCRegulation, RCC_UBC97))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    ' A fresh set gets one other-material entry for each entry in otherMaterials,
                    ' with only the material name filled in.
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.AASHTO_LRFD_2017
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_AASHTO_LRFD_2017).Clone
                Else
                    newParameterSet = New ANP_AASHTO_LRFD_2017(Me.Name, CType(RCCRegulation, RCC_AASHTO_LRFD_2017))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.ACI_318_19
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_ACI_318_05).Clone
                Else
                    newParameterSet = New ANP_ACI_318_05(Me.Name, CType(RCCRegulation, RCC_ACI_318_05))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.CSA_A233_19
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_CSA_A233_19).Clone
                Else
                    newParameterSet = New ANP_CSA_A233_19(Me.Name, CType(RCCRegulation, RCC_CSA_A233_19))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.EUROCODE_2_2004
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_EUROCODE_2_2004).Clone
                Else
                    newParameterSet = New ANP_EUROCODE_2_2004(Me.Name, CType(RCCRegulation, RCC_EUROCODE_2_2004))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.IS_456_2000
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_IS_456_2000).Clone
                Else
                    newParameterSet = New ANP_IS_456_2000(Me.Name, CType(RCCRegulation, RCC_IS_456_2000))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.NZS_3101_2006
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_NZS_3101_06).Clone
                Else
                    newParameterSet = New ANP_NZS_3101_06(Me.Name, CType(RCCRegulation, RCC_NZS_3101_06))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.AS_3600_18
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_AS_3600_18).Clone
                Else
                    newParameterSet = New ANP_AS_3600_18(Me.Name, CType(RCCRegulation, RCC_AS_3600_18))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If
            Case ReinforcedConcreteCode.BS_8110_97 'BS 8110-97
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_BS_8110_97).Clone
                Else
                    newParameterSet = New ANP_BS_8110_97(Me.Name, CType(RCCRegulation, RCC_BS_8110_97))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If

            Case ReinforcedConcreteCode.CP_65_1999
                If list_AnalysisParams.Count > 0 AndAlso BindingContext(list_AnalysisParams).Position > -1 Then
                    newParameterSet = CType(BindingContext(list_AnalysisParams).Current, ANP_CP_65_1999).Clone
                Else
                    newParameterSet = New ANP_CP_65_1999(Me.Name, CType(RCCRegulation, RCC_CP_65_1999))
                    Dim cpOtherMaterial As AnalysisParametersOtherMaterial
                    For Each item As Parameters.OtherMaterial In otherMaterials
                        cpOtherMaterial = New AnalysisParametersOtherMaterial
                        cpOtherMaterial.MaterialName = item.NameUI
                        newParameterSet.AnalysisParams_OtherMaterial.Add(cpOtherMaterial)
                    Next
                End If

        End Select
        ' The name is replaced using the prefix "Analysis Parameters " and the current set names,
        ' so a cloned set does not keep its source's name.
        newParameterSet.Name = GeneralTools.Tools.FindNextAvailableName(analysisParametersNames(), "Analysis Parameters ")
        newParameterSet.Notes = ""
        list_AnalysisParams.Add(newParameterSet)
        ' Sorting by Name moves the new set away from the end, so its position is looked up by
        ' name in the next step rather than taken from the Add.
        list_AnalysisParams.Sort(TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), System.ComponentModel.ListSortDirection.Ascending)
        Dim newIndex As Integer = list_AnalysisParams.FindIndexByProperty(TypeDescriptor.GetProperties(GetType(AnalysisParameters))("Name"), newParameterSet.Name)
        ' The list index is used directly as the combo index, so this selects the right set only
        ' while the combo shows the list in the same order.
        ComboBox1.SelectedIndex = newIndex
        UpdateControls()
    End Sub
    ''' <summary>
    ''' Deletes the set selected in ComboBox1, unless it is still referenced; the reference checks
    ''' compare names, not objects.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The combo index doubles as the index into list_AnalysisParams in every check and in the
        ' removal below.
        Dim i As Integer = ComboBox1.SelectedIndex
        ' A set named by any load case in any collection cannot be deleted. The check uses names,
        ' so it depends on the rename handler having kept those names current.
        If AllLoadCases().Exists(Function(lc) lc.AnalysisParamsName = Me.list_AnalysisParams(i).Name) Then
            MessageBox.Show("Current Analysis Parameters set cannot be deleted, since it is used in one or more load cases", "Cannot delete Analysis Parameters", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf list_AnalysisParams(i).Name = analysisParamsForInertiaCalcName Then
            MessageBox.Show("Current Analysis Parameters set cannot be deleted, since it has been assigned for the inertia data calculations. This can be changed from the Analysis->Calculation Parameters menu item.", "Cannot delete Analysis Parameters", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf MessageBox.Show("Are you sure, do you want to delete current Analysis Parameters set?", "Confirm deletion", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.No Then
            list_AnalysisParams.RemoveAt(i)
            ' The selection stays at the same index if an item now sits there, otherwise it steps
            ' back one. Deleting the last of three sets (i = 2) leaves two items, so index 1 is
            ' selected. Deleting the only set selects -1.
            If i < ComboBox1.Items.Count Then
                ComboBox1.SelectedIndex = i
            Else
                ComboBox1.SelectedIndex = i - 1
            End If
            UpdateControls()
            ' Refreshing the currency manager after the removal lets the bound controls pick up
            ' the new current item.
            m_CurrencyManager.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' The load cases of every collection in LoadCases.
    ''' </summary>
    Private Function AllLoadCases() As List(Of Loadcase)
        ' A new list is built on every call, so the rename loop and the delete check both see the
        ' collections as they are at that moment.
        With Me.LoadCases
            ' The Cast on the first collection gives the chain the element type Loadcase, and the
            ' other collections are appended to it in order.
            Return .LoadCasesDeformed.Cast(Of Loadcase).Concat(.LoadCasesReinforcementCheck).Concat(.LoadCasesReinforcementDesign).Concat(.LoadCasesStrainPlane).Concat(.LoadCasesMomentCurvature).Concat(.LoadCasesInteractionRCcodeBased).Concat(.LoadCasesInteractionGeneral).ToList
        End With
    End Function
#End Region

End Class
