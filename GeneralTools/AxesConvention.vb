''' <summary>
''' Names shown for the horizontal and vertical axes of the drawing (e.g. x-y or y-z).
''' </summary>
<Serializable()> Public Class AxesConvention
    Implements IDeepEquals(Of AxesConvention)

    Public Enum AxisName
        X
        Y
        Z
    End Enum

    Public Property HorizontalAxisName As AxisName = AxisName.X
    Public Property VerticalAxisName As AxisName = AxisName.Y

    ''' <summary>
    ''' Name of the horizontal axis as written in labels ("x", "y" or "z").
    ''' </summary>
    Public Function getHorAxisName() As String
        Return HorizontalAxisName.ToString().ToLowerInvariant()
    End Function

    ''' <summary>
    ''' Name of the vertical axis as written in labels ("x", "y" or "z").
    ''' </summary>
    Public Function getVerAxisName() As String
        Return VerticalAxisName.ToString().ToLowerInvariant()
    End Function

    Public Function Clone() As AxesConvention
        Return New AxesConvention With {.HorizontalAxisName = HorizontalAxisName, .VerticalAxisName = VerticalAxisName}
    End Function

    Public Function DeepEquals(v As AxesConvention) As Boolean Implements IDeepEquals(Of AxesConvention).DeepEquals
        Return v.HorizontalAxisName = HorizontalAxisName AndAlso v.VerticalAxisName = VerticalAxisName
    End Function

End Class
