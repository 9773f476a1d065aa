Imports System.ComponentModel
Imports System.Runtime.Serialization

''' <summary>
''' BindingList that can be sorted by a property and searched by a property value. Sorting
''' reorders the list itself (a bound DataGridView sorts the list, so grid row = list index).
''' </summary>
<Serializable()> Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

    ' The sort state is not saved (a PropertyDescriptor cannot be), so a loaded list is unsorted.
    <NonSerialized()> Private _isSorted As Boolean
    <NonSerialized()> Private _sortDirection As ListSortDirection
    <NonSerialized()> Private _sortProperty As PropertyDescriptor

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Sorts the items in place by the value of the property. Equal values keep their order.
    ''' </summary>
    Public Sub Sort(prop As PropertyDescriptor, direction As ListSortDirection)
        ApplySortCore(prop, direction)
    End Sub

    ''' <summary>
    ''' Index of the first item whose property value equals key, -1 if there is none.
    ''' </summary>
    Public Function FindIndexByProperty(prop As PropertyDescriptor, key As Object) As Integer
        Return FindCore(prop, key)
    End Function

    ''' <summary>
    ''' Same as FindIndexByProperty, looking only at the items that are of type TItem.
    ''' </summary>
    Public Function FindIndexByProperty(Of TItem)(prop As PropertyDescriptor, key As Object) As Integer
        For i As Integer = 0 To Count - 1
            If TypeOf Items(i) Is TItem AndAlso Equals(prop.GetValue(Items(i)), key) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The items' change handlers are not saved, so after loading each item is added again to
    ''' have its changes reported by the list as before.
    ''' </summary>
    <OnDeserialized()>
    Private Sub OnDeserialized(context As StreamingContext)
        Dim loaded As New List(Of T)(Items)
        Dim raise As Boolean = RaiseListChangedEvents
        RaiseListChangedEvents = False
        Clear()
        For Each item As T In loaded
            Add(item)
        Next
        RaiseListChangedEvents = raise
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property SupportsSearchingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _isSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _sortDirection
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _sortProperty
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(prop As PropertyDescriptor, direction As ListSortDirection)
        Dim itemsList = TryCast(Items, List(Of T))
        If itemsList Is Nothing Then Return

        ' OrderBy is a stable sort, so items with equal values keep their order.
        Dim sorted As List(Of T)
        If direction = ListSortDirection.Ascending Then
            sorted = itemsList.OrderBy(Function(item) prop.GetValue(item), New ValueComparer).ToList()
        Else
            sorted = itemsList.OrderByDescending(Function(item) prop.GetValue(item), New ValueComparer).ToList()
        End If

        itemsList.Clear()
        itemsList.AddRange(sorted)

        _sortProperty = prop
        _sortDirection = direction
        _isSorted = True
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub RemoveSortCore()
        _isSorted = False
        _sortProperty = Nothing
    End Sub

    Protected Overrides Function FindCore(prop As PropertyDescriptor, key As Object) As Integer
        For i As Integer = 0 To Count - 1
            If Equals(prop.GetValue(Items(i)), key) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Compares property values: Nothing first, IComparable values by their own order, anything
    ''' else by its text.
    ''' </summary>
    <Serializable()> Private Class ValueComparer
        Implements IComparer(Of Object)

        Public Function Compare(x As Object, y As Object) As Integer Implements IComparer(Of Object).Compare
            If x Is Nothing AndAlso y Is Nothing Then Return 0
            If x Is Nothing Then Return -1
            If y Is Nothing Then Return 1
            If TypeOf x Is IComparable AndAlso x.GetType() Is y.GetType() Then Return System.Collections.Comparer.Default.Compare(x, y)
            Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCulture)
        End Function
    End Class

End Class
