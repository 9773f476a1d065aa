' Stands in for an outside enum-description helper library (namespace Campari.Software.Reflection):
' an attribute giving an enum member a display text, and a helper listing an enum's members with
' those texts for binding to a ComboBox.
Imports System.Reflection

Namespace Campari.Software.Reflection

    ''' <summary>
    ''' Display text of an enum member.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Field, AllowMultiple:=False)>
    Public NotInheritable Class EnumDescriptionAttribute
        Inherits Attribute

        Public ReadOnly Property Description As String

        Public Sub New(description As String)
            Me.Description = description
        End Sub
    End Class

    Public NotInheritable Class EnumHelper

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The members of the enum type in declaration order, each as Key = the enum value and
        ''' Value = its EnumDescription text (its name when it has none).
        ''' </summary>
        Public Shared Function ToList(enumType As Type) As IList
            Dim list As New List(Of KeyValuePair(Of [Enum], String))
            For Each field As FieldInfo In enumType.GetFields(BindingFlags.Public Or BindingFlags.Static)
                Dim attr = CType(Attribute.GetCustomAttribute(field, GetType(EnumDescriptionAttribute)), EnumDescriptionAttribute)
                Dim text As String = If(attr Is Nothing, field.Name, attr.Description)
                list.Add(New KeyValuePair(Of [Enum], String)(CType(field.GetValue(Nothing), [Enum]), text))
            Next
            Return list
        End Function
    End Class

End Namespace
