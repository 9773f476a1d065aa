' Holds a project's name and path; two instances count as equal when their paths match, and Clone
' copies both fields into a new instance.
Imports GeneralTools.GeneralFunctions
Imports GeometricEntities
Imports Geometry
Imports Parameters
Imports Results
Imports SectionAnalysis
Imports System.IO

<Serializable>
Public Class projectStruct
    Public Name As String
    Public path As String

    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj Is projectStruct Then
            ' Name is ignored, so entries with different names but the same path compare equal;
            ' any other type, including Nothing, gives False.
            Return CType(obj, projectStruct).path = path
        Else
            Return False
        End If
    End Function

    Function Clone() As projectStruct
        Return New projectStruct With {.Name = Name, .path = path}
    End Function
End Class
