Imports System.ComponentModel
Imports GeneralTools

''' <summary>
''' Collection of material properties, one collection for each material type
''' </summary>
<Serializable>
Public Class MaterialsCollection
    Implements IDeepEquals(Of MaterialsCollection)

#Region "Variables and Constructor"

    ''' <summary>
    ''' List of Materials Used to specify concrete sections
    ''' </summary>
    Public ConcreteMaterials As New SortableBindingList(Of ConcreteMaterial)
    ''' <summary>
    ''' List of Materials Used to specify steel reinforcement
    ''' </summary>
    Public ReinforcementMaterials As New SortableBindingList(Of ReinforcementMaterial)
    ''' <summary>
    ''' List of Materials used to define all other materials (other than concrete or reinforcement steel) with general stress-strain curves (except linear, bi-linear and tri-linear materials)
    ''' </summary>
    Public MaterialsGeneral As New SortableBindingList(Of OtherMaterial)
    ''' <summary>
    ''' List of Materials used to define all other materials (other than concrete or reinforcement steel) with linear stress-strain curves
    ''' </summary>
    Public MaterialsLinear As New SortableBindingList(Of LinearMaterial)
    ''' <summary>
    ''' List of Materials used to define all other materials (other than concrete or reinforcement steel) with bi-linear stress-strain curves
    ''' </summary>
    Public MaterialsBilinear As New SortableBindingList(Of BilinearMaterial)
    ''' <summary>
    ''' List of Materials used to define all other materials (other than concrete or reinforcement steel) with tri-linear stress-strain curves
    ''' </summary>
    Public MaterialsTrilinear As New SortableBindingList(Of TrilinearMaterial)
    ''' <summary>
    ''' List of Materials used to define all other materials (other than concrete or reinforcement steel) with parabolic stress-strain curves
    ''' </summary>
    Public MaterialsParabolic As New SortableBindingList(Of ParabolicMaterial)

#End Region

    ''' <summary>
    ''' Collection of all currently defined materials for all classes excluding reinforcement
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property GetMaterialsNonReinforcement As SortableBindingList(Of MaterialBaseClass)
        Get
            ' Builds a new list on every read, so adding to or removing from the result leaves
            ' the seven typed lists unchanged. The material objects are the same instances, so
            ' edits to their properties do reach this collection. Reinforcement materials are
            ' left out here.
            Dim myList As New SortableBindingList(Of MaterialBaseClass)
            For Each material As ConcreteMaterial In ConcreteMaterials
                myList.Add(material)
            Next

            For Each material As OtherMaterial In MaterialsGeneral
                myList.Add(material)
            Next

            For Each material As LinearMaterial In MaterialsLinear
                myList.Add(material)
            Next

            For Each material As BilinearMaterial In MaterialsBilinear
                myList.Add(material)
            Next

            For Each material As TrilinearMaterial In MaterialsTrilinear
                myList.Add(material)
            Next

            For Each material As ParabolicMaterial In MaterialsParabolic
                myList.Add(material)
            Next

            ' The string must match the NameUI property of MaterialBaseClass exactly. The
            ' descriptor is looked up by name, so renaming that property is not caught at
            ' compile time. Sorting puts the result in name order whatever the order of the
            ' loops above.
            myList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), ComponentModel.ListSortDirection.Ascending)

            Return myList
        End Get
    End Property

    ''' <summary>
    ''' Collection of all currently defined materials for all classes
    ''' </summary>
    ''' <returns></returns>
    ReadOnly Property GetAllMaterials As SortableBindingList(Of MaterialBaseClass)
        Get
            ' Same as GetMaterialsNonReinforcement, but reinforcement materials are included
            ' after concrete. The result is again a fresh list that holds the original
            ' instances.
            Dim myList As New SortableBindingList(Of MaterialBaseClass)
            For Each material As ConcreteMaterial In ConcreteMaterials
                myList.Add(material)
            Next

            For Each material As ReinforcementMaterial In ReinforcementMaterials
                myList.Add(material)
            Next

            For Each material As OtherMaterial In MaterialsGeneral
                myList.Add(material)
            Next

            For Each material As LinearMaterial In MaterialsLinear
                myList.Add(material)
            Next

            For Each material As BilinearMaterial In MaterialsBilinear
                myList.Add(material)
            Next

            For Each material As TrilinearMaterial In MaterialsTrilinear
                myList.Add(material)
            Next

            For Each material As ParabolicMaterial In MaterialsParabolic
                myList.Add(material)
            Next

            myList.Sort(TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), ComponentModel.ListSortDirection.Ascending)

            Return myList
        End Get
    End Property

#Region "Methods and Functions"

    ''' <summary>
    ''' Make a clone of the class
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As MaterialsCollection
        ' Each item goes through its own Clone rather than being added by reference, so the
        ' copy can be edited and later compared against this collection with DeepEquals. A new
        ' material list added to this class must also be added here, in DeepEquals and in both
        ' getters. Otherwise copies drop it and comparisons ignore it.
        Dim newObject As New MaterialsCollection
        With newObject
            For Each material In ConcreteMaterials
                .ConcreteMaterials.Add(material.Clone)
            Next

            For Each material In ReinforcementMaterials
                .ReinforcementMaterials.Add(material.Clone)
            Next

            For Each material In MaterialsGeneral
                .MaterialsGeneral.Add(material.Clone)
            Next

            For Each material In MaterialsLinear
                .MaterialsLinear.Add(material.Clone)
            Next

            For Each material In MaterialsBilinear
                .MaterialsBilinear.Add(material.Clone)
            Next

            For Each material In MaterialsTrilinear
                .MaterialsTrilinear.Add(material.Clone)
            Next

            For Each material In MaterialsParabolic
                .MaterialsParabolic.Add(material.Clone)
            Next
        End With

        Return newObject
    End Function

    ''' <summary>
    ''' Checks if two classes are equal by comparying each property in the class, returns false as soon as one property is not equal
    ''' </summary>
    ''' <param name="v"></param>
    ''' <returns></returns>
    Public Overloads Function DeepEquals(v As MaterialsCollection) As Boolean Implements IDeepEquals(Of MaterialsCollection).DeepEquals
        ' v must not be Nothing. Only a Boolean comes back, so the caller cannot tell which
        ' list differed. ModelData records only that materials changed.
        With v
            'Check if ConcreteMaterials are equal
            If Not Tools.CompareLists(.ConcreteMaterials, Me.ConcreteMaterials) Then
                Return False
            End If

            'Check if ReinforcementMaterials are equal
            If Not Tools.CompareLists(.ReinforcementMaterials, Me.ReinforcementMaterials) Then
                Return False
            End If

            'Check if MaterialsGeneral are equal
            If Not Tools.CompareLists(.MaterialsGeneral, Me.MaterialsGeneral) Then
                Return False
            End If

            'Check if MaterialsLinear are equal
            If Not Tools.CompareLists(.MaterialsLinear, Me.MaterialsLinear) Then
                Return False
            End If

            'Check if MaterialsBilinear are equal
            If Not Tools.CompareLists(.MaterialsBilinear, Me.MaterialsBilinear) Then
                Return False
            End If

            'Check if MaterialsTrilinear are equal
            If Not Tools.CompareLists(.MaterialsTrilinear, Me.MaterialsTrilinear) Then
                Return False
            End If

            'Check if MaterialsParabolic are equal
            If Not Tools.CompareLists(.MaterialsParabolic, Me.MaterialsParabolic) Then
                Return False
            End If
        End With

        Return True
    End Function

#End Region

End Class
