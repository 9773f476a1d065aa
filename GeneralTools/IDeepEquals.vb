''' <summary>
''' Value comparison of two objects of the same type, member by member (as opposed to Equals,
''' which for the data classes stays reference equality).
''' </summary>
Public Interface IDeepEquals(Of T)
    Function DeepEquals(v As T) As Boolean
End Interface
