' Holds a drawing's figures, dimension lines and labels in three public lists and answers queries
' over them. Clone builds a new instance by calling Clone on every element. The hit tests return
' an index into the matching list, or -1. The polygon properties flatten the figures' polygons,
' either all of them or split into two complementary sets, reinforcement and non-reinforcement.
' DeepEquals records in occuredChangeGeometricData which list first differed, so that field only
' means something after a DeepEquals call that returned False.
Imports Geometry
Imports GeneralTools

<Serializable()> _
Public Class GeometricData
    Implements ICloneable, IDeepEquals(Of GeometricData)
    ''' <summary>
    ''' Categories that DeepEquals writes into occuredChangeGeometricData, in the order it checks
    ''' them.
    ''' </summary>
    Public Enum occuredChange As Integer
        Geometry
        DimensionLine
        Label
    End Enum
    ''' <summary>
    ''' Set on Me, not on the argument, and left unchanged when DeepEquals returns True.
    ''' </summary>
    Public occuredChangeGeometricData As occuredChange

    Public Figures As New List(Of IFigure)
    Public DimensionLines As New List(Of DimensionLine)
    Public Labels As New List(Of Label)

    ''' <summary>
    ''' New lists are created and each element is cloned through its own Clone.
    ''' occuredChangeGeometricData is not copied, so the clone starts at Geometry, the enum's zero
    ''' value.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim GD As New GeometricData
        For Each f In Me.Figures
            GD.Figures.Add(f.Clone)
        Next
        For Each d In Me.DimensionLines
            GD.DimensionLines.Add(d.Clone)
        Next
        For Each lbl In Me.Labels
            GD.Labels.Add(lbl.Clone)
        Next
        Return GD
    End Function

    'Geometry
    Public Function HitTestPolygon(ByVal p As Geometry.Point, ByVal excludeLinesOfReinforcementLines As Boolean) As Integer
        ' Returns an index into Figures, or -1. With excludeLinesOfReinforcementLines,
        ' reinforcement lines, circles and rectangles are hit only through their circles.
        Dim hovering As New List(Of Integer)
        ' i tracks the position in Figures because For Each gives no index; it is reused later as
        ' the loop variable over newHovering.
        Dim i As Integer = 0
        'In arrayList hovering all figures which have at least one polygon pt inside
        For Each f As IFigure In Figures
            Dim pointIsInside As Boolean = False
            ' For ReinforcementLine and ReinforcementCircle, the flag decides whether only their
            ' Circles are tested or the whole figure through its own PointInside.
            If TypeOf f Is GeometricEntities.ReinforcementLine Then
                Dim RL As ReinforcementLine = f
                If excludeLinesOfReinforcementLines Then
                    For Each c In RL.Circles
                        If c.PointInside(New Point(p.x, p.y)) Then pointIsInside = True
                    Next
                Else
                    If RL.PointInside(New Point(p.x, p.y)) Then
                        pointIsInside = True
                    End If
                End If

            ElseIf TypeOf f Is GeometricEntities.ReinforcementCircle Then
                Dim RC As ReinforcementCircle = f
                If excludeLinesOfReinforcementLines Then
                    For Each c In RC.Circles
                        If c.PointInside(New Point(p.x, p.y)) Then pointIsInside = True
                    Next
                Else
                    If RC.PointInside(New Point(p.x, p.y)) Then
                        pointIsInside = True
                    End If
                End If
            ElseIf excludeLinesOfReinforcementLines AndAlso TypeOf f Is ReinforcementRectangle Then
                For Each c In DirectCast(f, ReinforcementRectangle).Circles
                    If c.PointInside(New Point(p.x, p.y)) Then pointIsInside = True
                Next
            Else
                pointIsInside = f.PointInside(New Point(p.x, p.y))
            End If
            If pointIsInside Then hovering.Add(i)
            i += 1
        Next

        'Excluding those which second one in hovering (lying) is in the first one
        'This can be more optimalised but for the array size ten it does not worth of timing
        Dim IsLying As New List(Of Integer)
        ' Every ordered pair is checked. When Figures(i1).FigureInsideFigure(Figures(i2)) is true,
        ' i2 is dropped. If two figures report this of each other, both are dropped and the result
        ' can be -1. An index may enter IsLying more than once, which Contains tolerates.
        For Each i1 As Integer In hovering
            For Each i2 As Integer In hovering
                If i1 <> i2 Then
                    If Me.Figures(i1).FigureInsideFigure(Me.Figures(i2)) Then IsLying.Add(i2)
                End If
            Next
        Next

        Dim newHovering As New List(Of Integer)
        For Each item As Integer In hovering
            If Not IsLying.Contains(item) Then
                newHovering.Add(item)
            End If
        Next

        ' Reinforcement figures win. For example, with newHovering = {0, 3} and Figures(3) a
        ' ReinforcementLine, 3 is returned even though 0 comes first. Otherwise the lowest
        ' remaining index is returned, because hovering was filled in Figures order.
        For Each i In newHovering
            If TypeOf Figures(i) Is ReinforcementCircle OrElse _
                TypeOf Figures(i) Is ReinforcementLine OrElse _
                (TypeOf Figures(i) Is Circle _
                    AndAlso DirectCast(Figures(i), Circle).IsReinforcement) Then
                Return i
            End If
        Next
        If newHovering.Count > 0 Then
            Return newHovering(0)
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Returns the index of the first dimension line whose HitTest accepts Point within the
    ''' tolerance zeroDist, or -1 when none does or the list is empty.
    ''' </summary>
    Public Function HitTestDimensionLine(ByVal Point As Geometry.Point, ByVal zeroDist As Double) As Integer
        Dim i As Integer = 0
        For Each dim_line As GeometricEntities.DimensionLine In DimensionLines
            If dim_line.HitTest(Point, zeroDist) Then
                Return i
            End If
            i = i + 1
        Next
        Return -1
    End Function
    Public Function HitTestLabel(ByVal Point As Geometry.Point) As Integer
        Dim i As Integer = 0
        For Each lbl In Labels
            If lbl.HitTest(Point) Then
                Return i
            End If
            i = i + 1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A new list is built on every read, so adding to or removing from it does not alter Figures.
    ''' </summary>
    ReadOnly Property Polygons() As List(Of Polygon)
        Get
            Dim L As New List(Of Polygon)
            For Each item As GeometricEntities.IFigure In Me.Figures
                L.AddRange(item.Polygons)
            Next
            Return L
        End Get
    End Property


    ''' <summary>
    ''' Skips reinforcement Circles, ReinforcementLine and ReinforcementCircle; the empty Then
    ''' branches act as skips. Every other type, ReinforcementRectangle included, contributes its
    ''' polygons, so with the next property this splits Polygons into two disjoint sets.
    ''' </summary>
    ReadOnly Property PolygonsForCLCreatorHoles_NonReinforcement() As List(Of Polygon)
        Get
            Dim L As New List(Of Polygon)
            For Each item As GeometricEntities.IFigure In Me.Figures
                If TypeOf item Is GeometricEntities.Circle AndAlso _
                    DirectCast(item, GeometricEntities.Circle).IsReinforcement Then
                Else
                    If TypeOf item Is GeometricEntities.ReinforcementLine Then
                    ElseIf TypeOf item Is GeometricEntities.ReinforcementCircle Then

                    Else
                        L.AddRange(item.Polygons)
                    End If
                End If
            Next
            Return L
        End Get
    End Property
    ''' <summary>
    ''' The exact complement of the previous property: a Circle contributes only when
    ''' IsReinforcement is set, and every ReinforcementLine and ReinforcementCircle contributes.
    ''' </summary>
    ReadOnly Property PolygonsForCLCreatorHoles_Reinforcement() As List(Of Polygon)
        Get
            Dim L As New List(Of Polygon)
            For Each item As GeometricEntities.IFigure In Me.Figures
                If TypeOf item Is GeometricEntities.Circle Then
                    If DirectCast(item, GeometricEntities.Circle).IsReinforcement Then
                        L.AddRange(item.Polygons)
                    End If
                ElseIf TypeOf item Is GeometricEntities.ReinforcementLine Then
                    L.AddRange(item.Polygons)
                ElseIf TypeOf item Is GeometricEntities.ReinforcementCircle Then
                    L.AddRange(item.Polygons)
                End If
            Next
            Return L
        End Get
    End Property

    ''' <summary>
    ''' Compares figures, then dimension lines, then labels, and stops at the first difference. A
    ''' Nothing argument throws NullReferenceException at v.Figures.
    ''' </summary>
    Public Function DeepEquals(ByVal v As GeometricData) As Boolean Implements IDeepEquals(Of GeometricData).DeepEquals
        ' CompareLists receives the argument's list first. Because later lists are skipped after a
        ' difference, only the earliest differing category is recorded; for example, Geometry when
        ' both the figures and the labels changed.
        If Not GeneralTools.Tools.CompareLists(Of GeometricEntities.IFigure)(v.Figures, Me.Figures) Then
            occuredChangeGeometricData = occuredChange.Geometry
            Return False
        End If
        If Not GeneralTools.Tools.CompareLists(Of GeometricEntities.DimensionLine)(v.DimensionLines, Me.DimensionLines) Then
            occuredChangeGeometricData = occuredChange.DimensionLine
            Return False
        End If
        If Not GeneralTools.Tools.CompareLists(Of GeometricEntities.Label)(v.Labels, Me.Labels) Then
            occuredChangeGeometricData = occuredChange.Label
            Return False
        End If
        Return True
    End Function
End Class
