''' <summary>
''' Turns a polyline segment, given as two end points and a bulge, into a full arc record, and
''' converts number strings between exponent notation and plain digits. getArc calls getVector for
''' the turning direction and getRad for the radius. It then intersects the chord's perpendicular
''' bisector with a circle of that radius about the start point to get two candidate centres, and
''' keeps one by direction and bulge size. getpointAngle gives both end angles, from which getArc
''' orders the sweep and derives the arc length and mid point into a threePntData. indConv and
''' addConv share no state with the arc code, and addConv's output is a form indConv reads back.
''' </summary>
Module DxfConv
    ''' <summary>
    ''' Holds no fields: every call works on its own locals, and getArc creates its own
    ''' commonCalc.clsCommonCalc for le and an.
    ''' </summary>
    Public Class clsDxfConv

        ''' <summary>
        ''' Positive bulge turns counterclockwise, zero or negative clockwise, and a magnitude above
        ''' 1 gives more than a half circle. The end points must differ, since no centre branch runs
        ''' when they coincide.
        ''' </summary>
        Public Function getArc(ByVal stpointX As Double, ByVal stpointY As Double, ByVal enpointX As Double, ByVal enpointY As Double, ByVal polyMount As Double) As threePntData
            Dim vector As Double
            vector = getVector(polyMount)
            Dim rad As Double
            rad = getRad(stpointX, stpointY, enpointX, enpointY, polyMount)
            getArc.ra = rad
            ' Chord mid point: both candidate centres lie on the perpendicular bisector through
            ' it, and the mirroring step for large bulges reflects through it.
            Dim ct_2pntX As Double = stpointX + (enpointX - stpointX) / 2
            Dim ct_2pntY As Double = stpointY + (enpointY - stpointY) / 2
            Dim slope As Double
            Dim seppen As Double
            Dim seppenCross As Double
            Dim seppenCt As Double
            ' For a slanted chord, slope and seppen give the chord line y = slope * x + seppen,
            ' seppenCross is the perpendicular slope, and seppenCt is the intercept of the
            ' bisector through the mid point. Axis-parallel chords skip this to avoid dividing by
            ' zero, and slope and seppen stay 0.
            If enpointX <> stpointX And enpointY <> stpointY Then
                slope = (enpointY - stpointY) / (enpointX - stpointX)
                seppen = enpointY - enpointX * slope
                seppenCross = -(1 / slope)
                seppenCt = ct_2pntY + ct_2pntX / slope
            End If
            ' cctd(4), cctd(5) and cctd(6), cctd(7) are the two candidate centres, the points on
            ' the bisector at distance rad from the start point; cctd(0) to cctd(3) hold
            ' intermediate terms.
            Dim cctd(7) As Double
            If enpointX <> stpointX And enpointY <> stpointY Then
                ' Substituting the bisector into (x - stpointX)^2 + (y - stpointY)^2 = rad^2 gives
                ' cctd(1) x^2 + cctd(2) x + cctd(3) = 0, solved by the quadratic formula. Example:
                ' start (0, 0), end (2, 2), bulge tan(pi / 8), about 0.414, so rad is 2. The
                ' bisector is y = -x + 2, the equation becomes 2x^2 - 4x = 0, and the candidates
                ' are (2, 0) and (0, 2).
                cctd(0) = seppenCt - stpointY   'A
                cctd(1) = 1 + seppenCross ^ 2                              'cctd(1) ^ 2 = seppenCroによるxの係数
                cctd(2) = 2 * cctd(0) * seppenCross - 2 * stpointX                   'xの係数
                cctd(3) = stpointX ^ 2 + cctd(0) ^ 2 - rad ^ 2                   'xの定数項
                cctd(4) = (-cctd(2) + Math.Sqrt((cctd(2) ^ 2) - 4 * cctd(1) * cctd(3))) / (2 * cctd(1))  'scx(0)
                cctd(5) = seppenCross * cctd(4) + seppenCt                      'scx(1)
                cctd(6) = (-cctd(2) - Math.Sqrt((cctd(2) ^ 2) - 4 * cctd(1) * cctd(3))) / (2 * cctd(1))  'scx(0)
                cctd(7) = seppenCross * cctd(6) + seppenCt                  'scx(1)
            ElseIf enpointX = stpointX Then
                cctd(0) = stpointX ^ 2 + (ct_2pntY - stpointY) ^ 2 - rad ^ 2
                cctd(4) = (2 * stpointX + Math.Sqrt((2 * stpointX) ^ 2 - 4 * cctd(0))) / 2
                cctd(5) = ct_2pntY
                cctd(6) = (2 * stpointX - Math.Sqrt((2 * stpointX) ^ 2 - 4 * cctd(0))) / 2
                cctd(7) = ct_2pntY
            ElseIf enpointY = stpointY Then
                cctd(0) = stpointY ^ 2 + (ct_2pntX - stpointX) ^ 2 - rad ^ 2
                cctd(4) = ct_2pntX
                cctd(5) = (2 * stpointY + Math.Sqrt((2 * stpointY) ^ 2 - 4 * cctd(0))) / 2
                cctd(6) = ct_2pntX
                cctd(7) = (2 * stpointY - Math.Sqrt((2 * stpointY) ^ 2 - 4 * cctd(0))) / 2
            End If

            Dim centpointX As Double
            Dim centpointY As Double
            ' For vector 0 (counterclockwise) this keeps the candidate to the left of the travel
            ' direction from start to end, and for vector 1 the one to the right. Each branch
            ' states left or right for one chord direction, tested against the chord line or, for
            ' axis-parallel chords, against stpointX or stpointY. In the example above, travel to
            ' the upper right with vector 0 keeps (0, 2), which lies above y = x.
            If stpointX < enpointX And stpointY <> enpointY Then
                Select Case vector
                    Case 0
                        If cctd(5) > slope * cctd(4) + seppen Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                    Case 1
                        If cctd(5) < slope * cctd(4) + seppen Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                End Select
            ElseIf stpointX = enpointX And stpointY < enpointY Then
                Select Case vector
                    Case 0
                        If cctd(4) < stpointX Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                    Case 1
                        If cctd(4) > stpointX Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                End Select
            ElseIf stpointX > enpointX And stpointY <> enpointY Then
                Select Case vector
                    Case 0
                        If cctd(5) < slope * cctd(4) + seppen Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                    Case 1
                        If cctd(5) > slope * cctd(4) + seppen Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                End Select
            ElseIf stpointX > enpointX And stpointY = enpointY Then
                Select Case vector
                    Case 0
                        If cctd(5) < stpointY Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                    Case 1
                        If cctd(5) > stpointY Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                End Select
            ElseIf stpointX = enpointX And stpointY > enpointY Then
                Select Case vector
                    Case 0
                        If cctd(4) > stpointX Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                    Case 1
                        If cctd(4) < stpointX Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                End Select
            ElseIf stpointX < enpointX And stpointY = enpointY Then
                Select Case vector
                    Case 0
                        If cctd(5) > stpointY Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                    Case 1
                        If cctd(5) < stpointY Then
                            centpointX = cctd(4)
                            centpointY = cctd(5)
                        Else
                            centpointX = cctd(6)
                            centpointY = cctd(7)
                        End If
                End Select
            End If
            ' A bulge beyond 1 spans more than a half circle, so its centre lies across the chord:
            ' the other candidate, mirrored through the chord mid point.
            If Math.Abs(polyMount) > 1 Then
                centpointX = 2 * ct_2pntX - centpointX
                centpointY = 2 * ct_2pntY - centpointY
            End If
            getArc.cx = centpointX
            getArc.cy = centpointY

            Dim startAng As Double
            Dim endAng As Double
            ' Both angles are in radians, in the range 0 up to pi * 2.
            startAng = getpointAngle(centpointX, centpointY, stpointX, stpointY)
            endAng = getpointAngle(centpointX, centpointY, enpointX, enpointY)

            ' The result always runs from sa up to ea. For vector 1 the end points are swapped,
            ' and when sa would exceed ea it is lowered by pi * 2.
            Select Case vector
                Case 0
                    ' Both angles at 0 are taken as a full circle from 0 to pi * 2.
                    If startAng = 0 And endAng = 0 Then
                        getArc.sa = startAng : getArc.ea = pi * 2
                    ElseIf startAng > endAng Then
                        ' Example: counterclockwise from 3pi/2 to pi/2 gives sa = -pi/2 and ea =
                        ' pi/2, a sweep of pi.
                        getArc.sa = startAng - pi * 2 : getArc.ea = endAng
                    Else
                        getArc.sa = startAng : getArc.ea = endAng
                    End If
                Case 1
                    If startAng = 0 And endAng = 0 Then
                        getArc.sa = endAng : getArc.ea = pi * 2
                    ElseIf startAng < endAng Then
                        ' Clockwise from 0.5 to 6 wraps through 0, so it is stored as sa = 6 - pi
                        ' * 2 and ea = 0.5.
                        getArc.sa = endAng - pi * 2 : getArc.ea = startAng
                    Else
                        ' Clockwise from pi/2 to 0 is stored as the counterclockwise range sa = 0,
                        ' ea = pi/2.
                        getArc.sa = endAng : getArc.ea = startAng
                    End If
            End Select
            ' The circumference scaled by the swept fraction of a turn reduces to ra * (ea - sa):
            ' rad 2 over a sweep of pi / 2 gives pi.
            getArc.ci = (getArc.ra * 2) * pi * (getArc.ea - getArc.sa) / (pi * 2)


            '中点座標
            Dim midAng As Double
            ' The mid angle of the sweep. sa is at least -pi * 2 and ea at most pi * 2, so midAng
            ' lies between -pi and pi * 2, and one wrap brings it into 0 to pi * 2.
            midAng = (getArc.sa + (getArc.ea - getArc.sa) / 2)
            If midAng < 0 Then midAng = pi * 2 + midAng
            If midAng > pi * 2 Then midAng -= pi * 2
            ' Each quadrant branch reduces to cx + ra * cos(midAng), cy + ra * sin(midAng). And
            ' binds tighter than Or, so this tests for the first quadrant or exactly pi * 2. The
            ' ranges cover all of 0 to pi * 2, so the final Else is reached only for a NaN angle,
            ' and then le and an are left unset.
            If midAng >= 0 And midAng < pi / 2 Or midAng = pi * 2 Then
                getArc.mx = getArc.cx + getArc.ra * Math.Cos(midAng)
                getArc.my = getArc.cy + getArc.ra * Math.Sin(midAng)
            ElseIf midAng = pi / 2 Then
                getArc.mx = getArc.cx
                getArc.my = getArc.cy + getArc.ra
            ElseIf midAng > pi / 2 And midAng <= pi Then
                getArc.mx = getArc.cx - getArc.ra * Math.Cos(pi - midAng)
                getArc.my = getArc.cy + getArc.ra * Math.Sin(pi - midAng)
            ElseIf midAng > pi And midAng < pi * 3 / 2 Then
                getArc.mx = getArc.cx - getArc.ra * Math.Cos(midAng - pi)
                getArc.my = getArc.cy - getArc.ra * Math.Sin(midAng - pi)
            ElseIf midAng = pi * 3 / 2 Then
                getArc.mx = getArc.cx
                getArc.my = getArc.cy - getArc.ra
            ElseIf midAng > pi * 3 / 2 And midAng < pi * 2 Then
                getArc.mx = getArc.cx + getArc.ra * Math.Cos(pi * 2 - midAng)
                getArc.my = getArc.cy - getArc.ra * Math.Sin(pi * 2 - midAng)
            Else
                MsgBox("角度を計算する点が同一です。", , "演算エラー　DXFレトリバー")
                Exit Function
            End If

            Dim clsCommon As New commonCalc.clsCommonCalc
            ' LengthL gets the two end points, and Khantei gets the chord's absolute rise and run.
            getArc.le = clsCommon.LengthL(stpointX, stpointY, enpointX, enpointY)
            getArc.an = clsCommon.Khantei(Math.Abs(stpointY - enpointY), Math.Abs(stpointX - enpointX))
        End Function

        ''' <summary>
        ''' A positive bulge gives 0; zero and negative bulges both give 1.
        ''' </summary>
        Private Function getVector(ByVal polyMount As Double) As Double
            If polyMount > 0 Then
                getVector = 0
            Else
                getVector = 1
            End If
        End Function

        ''' <summary>
        ''' The bulge is the tangent of a quarter of the included angle, and radius = half chord /
        ''' sin(half angle). Example: chord 2, bulge 1 gives an angle of pi and a radius of 1.
        ''' </summary>
        Private Function getRad(ByVal stpointX As Double, ByVal stpointY As Double, ByVal enpointX As Double, ByVal enpointY As Double, ByVal polyMount As Double) As Double
            Dim s As Double
            Dim le As Double

            s = 4 * Math.Atan(polyMount)
            le = Math.Sqrt((enpointX - stpointX) ^ 2 + (enpointY - stpointY) ^ 2)
            ' Abs is needed because a negative bulge gives a negative angle and sine: bulge -1
            ' gives s = -pi and sin(-pi / 2) = -1, still radius 1 for chord 2.
            getRad = Math.Abs(le / 2 / Math.Sin(s / 2))
        End Function

        ''' <summary>
        ''' Returns the counterclockwise angle of the point seen from the centre, in radians from 0
        ''' up to below pi * 2. The atan of absolute rise over run is the reference angle, and the
        ''' branches place it in its quadrant. Points straight above or below get fixed values, so a
        ''' zero run never reaches the result. A point on the centre shows a message and returns 0.
        ''' </summary>
        Private Function getpointAngle(ByVal centpointX As Double, ByVal centpointY As Double, ByVal pointX As Double, ByVal pointY As Double) As Double
            Dim ansX As Double
            Dim ansY As Double
            Dim answer As Double
            ansX = Math.Abs(pointX - centpointX)
            ansY = Math.Abs(pointY - centpointY)
            answer = Math.Atan(ansY / ansX)

            If centpointX < pointX And centpointY <= pointY Then
                getpointAngle = answer
            ElseIf centpointX = pointX And centpointY < pointY Then
                getpointAngle = pi / 2
            ElseIf centpointX > pointX And centpointY <= pointY Then
                getpointAngle = pi - answer
            ElseIf centpointX > pointX And centpointY > pointY Then
                getpointAngle = pi + answer
            ElseIf centpointX = pointX And centpointY > pointY Then
                getpointAngle = pi * 3 / 2
            ElseIf centpointX < pointX And centpointY > pointY Then
                getpointAngle = pi * 2 - answer
            Else
                MsgBox("角度を計算する点が同一です。", , "演算エラー　DXFレトリバー")
            End If
        End Function


        ''' <summary>
        ''' Rewrites exponent notation as plain digits, such as 1.5E+03 as 1500. indStr must contain
        ''' an uppercase E, since reading cnvSp(1) fails when Split finds none. The sign comes off
        ''' the mantissa and the point is removed. Zeros are then padded on the left for a negative
        ''' exponent or on the right for a positive one.
        ''' </summary>
        Public Function indConv(ByVal indStr As String) As String
            Dim indNum(2) As Integer
            Dim indU As String
            Dim indInt As String
            Dim cnv As String
            cnv = indStr
            Dim cnvSp() As String
            Dim vMainus As Boolean

            cnvSp = Split(indStr, "E")

            ' indNum(0) is measured before the point is removed, so it still counts the point; the
            ' sign removal below lowers it by one.
            indNum(0) = Len(cnvSp(0))
            indNum(1) = Len(cnvSp(1))

            ' Drops a leading zero from the exponent: 05 becomes 5, and +05 or -05 become +5 or
            ' -5.
            If indNum(1) = 2 And Left(cnvSp(1), 1) = "0" Then
                cnvSp(1) = Right(cnvSp(1), 1)
            ElseIf indNum(1) = 3 And Mid(cnvSp(1), 2, 1) = "0" Then
                cnvSp(1) = Left(cnvSp(1), 1) + Right(cnvSp(1), 1)
            End If

            ' vMainus is False for a negative mantissa; the sign is dropped here and put back in
            ' front of the finished digits.
            If Val(cnvSp(0)) < 0 Then
                cnvSp(0) = Mid(cnvSp(0), 2)
                indNum(0) = indNum(0) - 1
                vMainus = False
            Else
                vMainus = True
            End If

            Dim indA As Integer
            ' indA is the 1-based position of the point in the unsigned mantissa, or 0 if it has
            ' none; with a point, indA - 1 digits stand before it.
            indA = InStr(cnvSp(0), ".")

            If indA = 0 Then
                cnvSp(0) = cnvSp(0)
            Else
                cnvSp(0) = Left(cnvSp(0), indA - 1) + Mid(cnvSp(0), indA + 1)
            End If

            If Val(cnvSp(1)) < 0 Then
                If indA = 0 Then
                    indU = "0."
                    Dim indManA As Integer
                    ' An exponent of -n pads n - 1 zeros after the 0.: 5E-03 gives 0.005.
                    For indManA = 0 To Math.Abs(indA + Val(cnvSp(1))) - 2
                        indU = indU + "0"
                    Next
                    If vMainus = False Then
                        indInt = "-" + indU + cnvSp(0)
                    Else
                        indInt = indU + cnvSp(0)
                    End If
                Else
                    indU = "0."
                    Dim indManA As Integer
                    ' Pads -(indA + exponent) + 1 zeros: 1.5E-03 has indA 2 and gets two zeros,
                    ' giving 0.0015, while 1.5E-01 gets none and gives 0.15.
                    For indManA = 0 To -(indA + Val(cnvSp(1)))
                        indU = indU + "0"
                    Next
                    If vMainus = False Then
                        indInt = "-" + indU + cnvSp(0)
                    Else
                        indInt = indU + cnvSp(0)
                    End If
                End If
            ElseIf Val(cnvSp(1)) > 0 Then
                If indA = 0 Then
                    ' Without a point, d digits already span d - 1 exponent places; a larger
                    ' exponent appends exponent - d + 1 zeros, so 5E+03 gives 5000.
                    If indNum(0) - 1 = CDbl(cnvSp(1)) Then
                        indInt = cnvSp(0)
                    ElseIf indNum(0) - 1 < CDbl(cnvSp(1)) Then
                        indU = ""
                        Dim indManA As Integer
                        For indManA = 0 To Val(cnvSp(1)) - indNum(0)
                            indU = indU + "0"
                        Next
                        indInt = cnvSp(0) + indU
                    ElseIf indNum(0) - 1 > CDbl(cnvSp(1)) Then
                        indU = ""
                        Dim indManA As Integer
                        For indManA = 0 To Val(cnvSp(1)) - indNum(0)
                            indU = indU + "0"
                        Next
                        indInt = cnvSp(0) + indU
                    End If
                Else
                    indU = ""
                    Dim indManA As Integer
                    ' indNum(0) counts the point here, so exponent - indNum(0) + 2 zeros follow:
                    ' 1.5E+03 has indNum(0) 3 and gets two zeros, giving 1500.
                    For indManA = 0 To Val(cnvSp(1)) - indNum(0) + 1
                        indU = indU + "0"
                    Next
                    indInt = cnvSp(0) + indU
                    ' Fewer exponent places than fraction digits leave the decimal point inside
                    ' the digits: "1.234E+01" gives "12.34".
                    If indA - 1 + Val(cnvSp(1)) < Len(cnvSp(0)) Then
                        indInt = Left(cnvSp(0), indA - 1 + Val(cnvSp(1))) + "." + Mid(cnvSp(0), indA + Val(cnvSp(1)))
                    End If
                End If
                ' The sign is restored for positive exponents; the negative-exponent branches have
                ' already added it.
                If vMainus = False Then indInt = "-" + indInt
            End If
            indConv = indInt
        End Function

        ''' <summary>
        ''' Turns plain digits into exponent notation. Zero and magnitudes from 1 up to below 10 are
        ''' returned unchanged.
        ''' </summary>
        Public Function addConv(ByVal addStr As String) As String
            If Math.Abs(Val(addStr)) >= 1 And Math.Abs(Val(addStr)) < 10 Or Val(addStr) = 0 Then
                addConv = addStr
            ElseIf Math.Abs(Val(addStr)) < 1 Then
                Dim addDouble As String
                Dim addE As String
                Dim addNum As String
                ' Dividing by 1E+20 pushes the value far enough below 1 that Str writes it in
                ' exponent form. 20 is added back to the exponent, and Format pads it to two
                ' digits. Example: 0.005 becomes 5E-23, the exponent -23 + 20 = -3 is written as
                ' -03, giving 5E-03.
                addDouble = Trim(Str(Val(addStr) / 1.0E+20))
                addE = Mid(addDouble, InStr(addDouble, "E") + 1)
                addNum = Left(addDouble, InStr(addDouble, "E") - 1)
                addConv = addNum + "E" + Format(Val(addE) + 20, "0#")

            ElseIf Math.Abs(Val(addStr)) >= 10 Then
                Dim addDouble As String
                Dim addE As String
                Dim addNum As String
                ' Multiplying by 1E+20 forces exponent form from the other side: 1500 becomes
                ' 1.5E+23, and the exponent 23 - 20 = 3 is written as +03. The result 1.5E+03 is
                ' turned back into 1500 by indConv.
                addDouble = Trim(Str(Val(addStr) * 1.0E+20))
                addE = Mid(addDouble, InStr(addDouble, "E") + 1)
                addNum = Left(addDouble, InStr(addDouble, "E") - 1)
                addConv = addNum + "E+" + Format(Val(addE) - 20, "0#")
            End If
        End Function

    End Class

    ''' <summary>
    ''' An arc as getArc and cir_3Point return it. bu is its bulge and va its turning direction (0
    ''' counterclockwise, 1 clockwise).
    ''' </summary>
    Public Structure threePntData
        ''' <summary>
        ''' Centre of the arc.
        ''' </summary>
        Public cx As Double
        Public cy As Double
        ''' <summary>
        ''' Angles in radians with sa no greater than ea, so ea - sa is the counterclockwise sweep;
        ''' sa is negative when the sweep crosses angle 0.
        ''' </summary>
        Public sa As Double
        Public ea As Double
        Public ra As Double
        ''' <summary>
        ''' Point on the arc halfway through the sweep.
        ''' </summary>
        Public mx As Double
        Public my As Double
        ''' <summary>
        ''' Arc length, ra times the sweep.
        ''' </summary>
        Public ci As Double
        ''' <summary>
        ''' Taken from commonCalc in getArc, from the chord's end points and from its rise and run.
        ''' </summary>
        Public le As Double
        Public an As Double
        ''' <summary>
        ''' getArc leaves bu and va at their default values.
        ''' </summary>
        Public bu As Double
        Public va As Double
    End Structure

End Module
