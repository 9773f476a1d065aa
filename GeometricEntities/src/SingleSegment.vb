' Wraps one Geometry.Segment and draws it, straight or as a circular arc, with a Graphics whose
' transform maps model coordinates to device coordinates.
Imports Geometry
Imports System.Drawing

<Serializable()> _
Public Class SingleSegment

    Private _seg As Geometry.Segment
    Public Property Seg() As Geometry.Segment
        Get
            Return _seg
        End Get
        Set(ByVal value As Geometry.Segment)
            _seg = value
        End Set
    End Property
    Public DrawLastSegmentsWithDash As Boolean = False
    Public Sub New(ByVal __seg As Segment)
        _seg = __seg
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal Pen As Pen)
        Dim GS As System.Drawing.Drawing2D.GraphicsState = Nothing
        Try
            If Me.Seg.Type = SegmentType.CircleArc AndAlso Me.Seg.Radius < Geometry.GeometricParameters.ZeroDist Then
                Exit Sub
            End If
            Dim args(3) As PointF, c, sw As PointF
            args(0).X = Me.Seg.P1.x
            args(0).Y = Me.Seg.P1.y
            args(1).X = Me.Seg.P2.x
            args(1).Y = Me.Seg.P2.y
            If Me.Seg.Type = SegmentType.CircleArc Then
                c.X = Me.Seg.ArcCenter.x
                c.Y = Me.Seg.ArcCenter.y
                sw.X = Me.Seg.ArcCenter.x - Me.Seg.Radius
                sw.Y = Me.Seg.ArcCenter.y - Me.Seg.Radius
            End If

            args(2) = c
            args(3) = sw

            ' After transformation, r is the device distance from the centre to P1. sw, the centre
            ' minus the radius on both axes, has 2r subtracted from its Y to give the rectangle
            ' corner.
            g.Transform.TransformPoints(args)

            GS = g.Save()
            g.ResetTransform()

            If Me.Seg.Type = SegmentType.Straight Then
                g.DrawLine(Pen, args(0), args(1))
            Else

                Dim r As Double = Math.Sqrt(Math.Pow(args(2).X - args(0).X, 2) + Math.Pow(args(2).Y - args(0).Y, 2)), _
                    RCT As RectangleF = New RectangleF(args(3).X, args(3).Y - 2 * r, 2 * r, 2 * r)
                If RCT.Width > 0.0! AndAlso RCT.Height > 0.0! Then
                    'clockwise
                    g.DrawArc(Pen, RCT, -CSng(Me.Seg.theta1), - _
                              CSng(Me.Seg.TotalAngle))
                End If
            End If

        Catch

        Finally
            ' Restores only when Save was reached; an early exit or exception leaves GS as
            ' Nothing.
            If GS IsNot Nothing Then
                g.Restore(GS)
            End If
        End Try

    End Sub


End Class
