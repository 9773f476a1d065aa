' Groups load cases into seven bindable lists, one per analysis kind: three hold LoadCaseNMM, two
' hold LoadCaseInteraction, and one each holds strain plane and moment curvature cases. Clone
' builds a new collection by cloning every case into the matching list, and DeepEquals compares
' the lists pairwise. Both rely on each case type's own Clone and DeepEquals, so a field added to
' a case class must be handled there to be copied and compared here.
Imports GeneralTools

<Serializable>
Public Class LoadCasesCollection
  Implements IDeepEquals(Of LoadCasesCollection)


  ''' <summary>
  ''' The lists are public fields created with each instance, so Clone and DeepEquals read whichever
  ''' list object is currently assigned.
  ''' </summary>
  Public LoadCasesDeformed As New SortableBindingList(Of LoadCaseNMM)
  Public LoadCasesReinforcementCheck As New SortableBindingList(Of LoadCaseNMM)
  Public LoadCasesReinforcementDesign As New SortableBindingList(Of LoadCaseNMM)
  Public LoadCasesStrainPlane As New SortableBindingList(Of LoadCaseStrainPlane)
  Public LoadCasesMomentCurvature As New SortableBindingList(Of LoadCaseMomentCurvature)
  Public LoadCasesInteractionRCcodeBased As New SortableBindingList(Of LoadCaseInteraction)
  Public LoadCasesInteractionGeneral As New SortableBindingList(Of LoadCaseInteraction)

#Region "Methods"

  ''' <summary>
  ''' Each case is cloned rather than shared, so editing the copy leaves this collection untouched,
  ''' and the order within each list is kept. The CType casts succeed because each case class's
  ''' Clone returns a new instance of its own type.
  ''' </summary>
  Public Function Clone() As LoadCasesCollection

    Dim mlcc = New LoadCasesCollection

    With mlcc


      For Each lc In LoadCasesDeformed
        .LoadCasesDeformed.Add(CType(lc.Clone(), LoadCaseNMM))
      Next

      For Each lc In LoadCasesReinforcementCheck
        .LoadCasesReinforcementCheck.Add(CType(lc.Clone(), LoadCaseNMM))
      Next

      For Each lc In LoadCasesReinforcementDesign
        .LoadCasesReinforcementDesign.Add(CType(lc.Clone(), LoadCaseNMM))
      Next

      For Each lc In LoadCasesStrainPlane
        .LoadCasesStrainPlane.Add(CType(lc.Clone(), LoadCaseStrainPlane))
      Next

      For Each lc In LoadCasesMomentCurvature
        .LoadCasesMomentCurvature.Add(CType(lc.Clone(), LoadCaseMomentCurvature))
      Next

      For Each lc In LoadCasesInteractionRCcodeBased
        .LoadCasesInteractionRCcodeBased.Add(CType(lc.Clone(), LoadCaseInteraction))
      Next

      For Each lc In LoadCasesInteractionGeneral
        .LoadCasesInteractionGeneral.Add(CType(lc.Clone(), LoadCaseInteraction))
      Next

    End With

    Return mlcc
  End Function

  ''' <summary>
  ''' The lists are compared in declaration order, and the first unequal pair ends the check;
  ''' element comparison is left to Tools.CompareLists.
  ''' </summary>
  Public Function DeepEquals(v As LoadCasesCollection) As Boolean Implements IDeepEquals(Of LoadCasesCollection).DeepEquals
    With v

      Return Tools.CompareLists(Of LoadCaseNMM)(.LoadCasesDeformed, LoadCasesDeformed) _
      AndAlso
      Tools.CompareLists(Of LoadCaseNMM)(.LoadCasesReinforcementCheck, LoadCasesReinforcementCheck) _
      AndAlso
      Tools.CompareLists(Of LoadCaseNMM)(.LoadCasesReinforcementDesign, LoadCasesReinforcementDesign) _
      AndAlso
      Tools.CompareLists(Of LoadCaseStrainPlane)(.LoadCasesStrainPlane, LoadCasesStrainPlane) _
      AndAlso
      Tools.CompareLists(Of LoadCaseMomentCurvature)(.LoadCasesMomentCurvature, LoadCasesMomentCurvature) _
      AndAlso
      Tools.CompareLists(Of LoadCaseInteraction)(.LoadCasesInteractionRCcodeBased, LoadCasesInteractionRCcodeBased) _
      AndAlso
      Tools.CompareLists(Of LoadCaseInteraction)(.LoadCasesInteractionGeneral, LoadCasesInteractionGeneral)
    End With
  End Function

#End Region ' METHODS

End Class
