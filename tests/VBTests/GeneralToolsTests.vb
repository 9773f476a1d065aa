Imports System.ComponentModel
Imports Xunit
Imports GeneralTools
Imports Parameters

''' <summary>
''' Checks SortableBindingList and Tools.CompareLists with ConcreteMaterial items. Sorting through a
''' bound grid must reorder the list itself, and lookup by property must find items. A list that has
''' been through a binary round trip must still raise change events, and a comparison must see one
''' edited clone.
''' </summary>
Public Class GeneralToolsTests

    Private Shared Function Concrete(name As String, fc As Double) As ConcreteMaterial
        ' Each material gets its own Units object.
        Return New ConcreteMaterial With {.units = New Units, .NameUI = name, .fc = fc}
    End Function

    <Fact>
    Public Sub SortableBindingListSortsItselfAndFindsByProperty()
        Dim list As New SortableBindingList(Of ConcreteMaterial) From {Concrete("C20", 20), Concrete("C12", 12), Concrete("C30", 30)}
        ' The NameUI descriptor is what FindIndexByProperty compares by.
        Dim nameProp As PropertyDescriptor = TypeDescriptor.GetProperties(GetType(ConcreteMaterial))("NameUI")

        ' Sorting the bound grid must reorder the list itself, so that grid row = list index.
        Using form As New Form, grid As New DataGridView With {.Dock = DockStyle.Fill}
            form.Controls.Add(grid)
            grid.DataSource = list
            form.Show()
            grid.Sort(grid.Columns("NameUI"), ListSortDirection.Descending)
        End Using

        ' Descending by name gives C30, C20, C12 in the list itself, not just in the view.
        Assert.Equal({"C30", "C20", "C12"}, list.Select(Function(m) m.NameUI).ToArray())
        Assert.Equal(2, list.FindIndexByProperty(nameProp, "C12"))
        ' A value that no item has gives −1.
        Assert.Equal(-1, list.FindIndexByProperty(nameProp, "C40"))
    End Sub

    <Fact>
    Public Sub SortableBindingListReportsItemChangesAfterLoading()
        Dim list As New SortableBindingList(Of ConcreteMaterial) From {Concrete("C20", 20)}
        Dim stream As New IO.MemoryStream
        Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        formatter.Serialize(stream, list)
        stream.Position = 0
        ' The loaded list must raise events for its items again, which the handler below checks.
        Dim loaded = DirectCast(formatter.Deserialize(stream), SortableBindingList(Of ConcreteMaterial))

        Dim changes As New List(Of ListChangedType)
        AddHandler loaded.ListChanged, Sub(sender, e) changes.Add(e.ListChangedType)
        loaded(0).NameUI = "C25"
        ' Exactly one ItemChanged event is expected, with no reset or duplicate.
        Assert.Equal({ListChangedType.ItemChanged}, changes.ToArray())
    End Sub

    <Fact>
    Public Sub CompareListsSeesOneChangedItem()
        Dim list1 As New List(Of ConcreteMaterial) From {Concrete("C20", 20), Concrete("C30", 30)}
        ' Clones compare equal item by item to their originals.
        Dim list2 As List(Of ConcreteMaterial) = list1.Select(Function(m) m.Clone()).ToList()
        Assert.True(Tools.CompareLists(list1, list2))

        ' Changing fc on one clone is enough to make the lists differ.
        list2(1).fc = 35
        Assert.False(Tools.CompareLists(list1, list2))
    End Sub

End Class
