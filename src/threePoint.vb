Module threePoint
    Public Class clsThreePoint
        ''' <summary>
        ''' The circle through three points and the arc from point 1 through point 2 to point 3,
        ''' stored as getArc stores arcs: sa and ea in radians, running counterclockwise from sa to
        ''' ea, with sa lowered by 2π where it would exceed ea. bu is the tangent of a quarter of the
        ''' included angle, negative for a clockwise arc, and va is 0 counterclockwise and 1
        ''' clockwise. Three points on one line give no circle and bu 0.
        ''' </summary>
        Public Function cir_3Point(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, _
                                   ByVal x3 As Double, ByVal y3 As Double) As threePntData
            Dim a1 As Double = x2 - x1, b1 As Double = y2 - y1
            Dim a2 As Double = x3 - x1, b2 As Double = y3 - y1
            ' Twice the signed area of the triangle: positive when the points turn counterclockwise.
            Dim d As Double = 2 * (a1 * b2 - b1 * a2)
            If d = 0 Then Return cir_3Point
            cir_3Point.cx = x1 + (b2 * (a1 ^ 2 + b1 ^ 2) - b1 * (a2 ^ 2 + b2 ^ 2)) / d
            cir_3Point.cy = y1 + (a1 * (a2 ^ 2 + b2 ^ 2) - a2 * (a1 ^ 2 + b1 ^ 2)) / d
            cir_3Point.ra = Math.Sqrt((x1 - cir_3Point.cx) ^ 2 + (y1 - cir_3Point.cy) ^ 2)
            Dim ang1 As Double = pointAngle(cir_3Point.cx, cir_3Point.cy, x1, y1)
            Dim ang3 As Double = pointAngle(cir_3Point.cx, cir_3Point.cy, x3, y3)
            If d > 0 Then
                cir_3Point.va = 0
                cir_3Point.sa = ang1 : cir_3Point.ea = ang3
            Else
                cir_3Point.va = 1
                cir_3Point.sa = ang3 : cir_3Point.ea = ang1
            End If
            If cir_3Point.sa > cir_3Point.ea Then cir_3Point.sa = cir_3Point.sa - 2 * pi
            cir_3Point.bu = Math.Tan((cir_3Point.ea - cir_3Point.sa) / 4)
            If d < 0 Then cir_3Point.bu = -cir_3Point.bu
        End Function

        ''' <summary>
        ''' The direction from the centre to the point, 0 up to 2π.
        ''' </summary>
        Private Function pointAngle(ByVal cx As Double, ByVal cy As Double, ByVal x As Double, ByVal y As Double) As Double
            pointAngle = Math.Atan2(y - cy, x - cx)
            If pointAngle < 0 Then pointAngle = pointAngle + 2 * pi
        End Function
    End Class
End Module
