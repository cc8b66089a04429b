''' <summary>
''' Collects geometry helpers for drawing elements: bounding rectangles of a range of elements, of
''' two points, of a circle and of an arc; lengths of lines and arcs; angles of points about a
''' centre; arc midpoints; and a conversion between two directions of measuring degrees. The methods
''' do not call each other, so each can be used alone in any order. ruberCalc and rectangSearchA
''' read the shared dxfElem array, and rectangSearchA may also enlarge it. Angles are radians
''' everywhere except convNetAng, which works in degrees.
''' </summary>
Module commonCalc
    ''' <summary>
    ''' pi is cut to 12 decimals, so results differ slightly from Math.PI; the exact comparisons
    ''' such as uAng = pi / 2 in getmidPoint are made against this same constant.
    ''' </summary>
    Public Const pi As Double = 3.141592653589#
    Public Class clsCommonCalc
        ''' <summary>
        ''' rt
        ''' </summary>
        Public Function lineCount(ByVal myfileName As String) As Integer
            Return lineCount
        End Function


        ''' <summary>
        ''' ルーチン名
        ''' LRbuber
        ''' </summary>
        ''' <param name="stNum">検索開始番号</param>
        ''' <param name="enNum">検索終了番号</param>
        ''' <returns>四角の場所と幅高さ</returns>
        ''' <remarks>機能
        ''' レンジスト番号の範囲 dxfElem(stNum) dxfElem(enNum)
        ''' を検索し最大・最小の番地を求める
        ''' 四角の左上右下の座標を求める
        ''' </remarks>
        Public Function ruberCalc(ByVal stNum As Integer, ByVal enNum As Integer) As limAreaElm
            ' Builds one rectangle around all elements dxfElem(stNum) to dxfElem(enNum) in four
            ' separate scans: the largest tx and ty become ax and ay, and the smallest bx and by
            ' become ix and iy; if enNum is below stNum, the loops do not run and the box is just
            ' element stNum.
            Dim ruberRet As limAreaElm
            Dim L%
            L = stNum
            ruberRet.ax = dxfElem(stNum).tx
            ' Each scan is seeded with element stNum and only replaces the value on a strict
            ' improvement, e.g. tx values 5, 8, 6 give ax = 8.
            For L = stNum + 1 To enNum
                If ruberRet.ax < dxfElem(L).tx Then
                    ruberRet.ax = dxfElem(L).tx                  '最大
                Else
                    ruberRet.ax = ruberRet.ax
                End If
            Next
            L = 0
            ruberRet.ay = dxfElem(stNum).ty
            For L = stNum + 1 To enNum
                If ruberRet.ay < dxfElem(L).ty Then
                    ruberRet.ay = dxfElem(L).ty
                Else
                    ruberRet.ay = ruberRet.ay
                End If
            Next
            L = 0
            ruberRet.ix = dxfElem(stNum).bx
            For L = stNum + 1 To enNum
                If ruberRet.ix > dxfElem(L).bx Then
                    ruberRet.ix = dxfElem(L).bx
                Else
                    ruberRet.ix = ruberRet.ix
                End If
            Next
            L = 0
            ruberRet.iy = dxfElem(stNum).by
            ' Starting at stNum rather than stNum + 1 only compares the seed element with itself,
            ' so the result is the same minimum.
            For L = stNum + 0 To enNum
                If ruberRet.iy > dxfElem(L).by Then
                    ruberRet.iy = dxfElem(L).by
                Else
                    ruberRet.iy = ruberRet.iy
                End If
            Next

            ' Width and height come from the extremes, e.g. ax = 8, ix = 1 gives rw = 7.
            ruberRet.rw = ruberRet.ax - ruberRet.ix
            ruberRet.rh = ruberRet.ay - ruberRet.iy

            Return ruberRet
        End Function
        ''' <summary>
        ''' LengthL　長さを求める
        ''' </summary>
        ''' <returns>長さを返す</returns>
        Public Function LengthL(ByVal sitenx As Double, ByVal siteny As Double, _
                                ByVal syutenx As Double, ByVal syuteny As Double) As Double
            ' Plain Euclidean distance; each difference is squared, so point order does not
            ' matter, e.g. (0,0) to (3,4) gives 5.
            Return Math.Sqrt((syutenx - sitenx) ^ 2 + (siteny - syuteny) ^ 2)
        End Function
        ''' <summary>
        ''' ARCの長さを求める
        ''' </summary>
        ''' <returns>長さ</returns>
        Public Function LengthARC(ByVal Sikaku As Double, ByVal Syukaku As Double, ByVal Hankei As Double) As Double
            ' When the start angle exceeds the end angle, the arc is taken to pass through 0, so
            ' the start is moved down by 2 pi; e.g. start 3 pi/2, end pi/2, radius 2 gives a sweep
            ' of pi and a length of 2 pi. Both branches reduce to radius times swept angle.
            Select Case Sikaku
                Case Is > Syukaku
                    Return Hankei * 2 * pi * (Syukaku - (Sikaku - 2 * pi)) / (2 * pi)
                Case Else
                    Return Hankei * 2 * pi * (Syukaku - Sikaku) / (2 * pi)
            End Select
        End Function

        '三角形　　　　 ======
        '      b  |  /|
        '      1  | / |
        '         |/  |
        '        *-----　
        '           b2
        Public Function Khantei(ByVal Takasa As Double, ByVal Teihen As Double) As Double
            ' Returns the triangle's base angle in 0 to pi/2 from the absolute rise over run; a
            ' zero base would divide by zero, so it returns pi/2 directly. For example, height 1
            ' and base 1 give pi/4.
            Select Case Teihen
                Case Is = 0
                    Return pi / 2  '角度の90度　ラジアン表示
                Case Else
                    Return Math.Atan(System.Math.Abs(Takasa / Teihen))
            End Select
        End Function

        Public Function calcAng(ByVal tyusinX As Single, ByVal tyusinY As Single, _
                                ByVal sentakuX As Single, ByVal sentakuY As Single) As Single
            '見かけの角度を求める
            Dim k!, mikake!
            ' k is the acute angle to the horizontal; the vertical cases below return fixed
            ' values, so the placeholder -1 set when dx is 0 is never returned.
            mikake = sentakuY - tyusinY
            Select Case sentakuX - tyusinX
                Case Is = 0
                    k = -1
                Case Else
                    k = Math.Atan(System.Math.Abs(mikake / (sentakuX - tyusinX)))
            End Select
            ' A negative y offset counts as the first quadrant, so angles run from 0 to 2 pi with
            ' y pointing down, as in screen coordinates; e.g. offset (1,-1) gives pi/4 and (1,1)
            ' gives 7 pi/4. If the two points coincide, no case matches and the result stays 0.
            Select Case True
                Case sentakuX - tyusinX > 0 And sentakuY - tyusinY = 0  '第0象限
                    calcAng = 0
                Case sentakuX - tyusinX > 0 And sentakuY - tyusinY < 0  '第1象限
                    calcAng = k
                Case sentakuX - tyusinX = 0 And sentakuY - tyusinY < 0  '90度
                    calcAng = pi / 2
                Case sentakuX - tyusinX < 0 And sentakuY - tyusinY < 0  '2象限
                    calcAng = pi - k
                Case sentakuX - tyusinX < 0 And sentakuY - tyusinY = 0  '180度
                    calcAng = pi
                Case sentakuX - tyusinX < 0 And sentakuY - tyusinY > 0  '3象限
                    calcAng = pi + k
                Case sentakuX - tyusinX = 0 And sentakuY - tyusinY > 0  '270度
                    calcAng = pi + pi / 2
                Case sentakuX - tyusinX > 0 And sentakuY - tyusinY > 0  '4象限
                    calcAng = pi * 2 - k
            End Select
        End Function
        Public Function rectangSearchL(ByVal stPointX As Double, ByVal stPointY As Double, _
                                        ByVal enPointX As Double, ByVal enPointY As Double) As rectPoint
            ' Turns two corner points into a normalised box with tx, ty as the maxima and bx, by
            ' as the minima; e.g. (5,1) and (2,4) give tx 5, ty 4, bx 2, by 1.
            Dim workRec As rectPoint
            ' 最大値の求め方
            If stPointX >= enPointX Then
                workRec.tx = stPointX
            Else
                workRec.tx = enPointX
            End If
            If stPointY >= enPointY Then
                workRec.ty = stPointY
            Else
                workRec.ty = enPointY
            End If
            ' 最小値の求め方
            If stPointX <= enPointX Then
                workRec.bx = stPointX
            Else
                workRec.bx = enPointX
            End If
            If stPointY <= enPointY Then
                workRec.by = stPointY
            Else
                workRec.by = enPointY
            End If
            Return workRec
        End Function
        ''' <summary>
        ''' 円の四角を求める
        ''' </summary>
        ''' <param name="centPointX">中心点座標</param>
        Public Function rectangSearchC(ByVal centPointX As Double, ByVal cetPointY As Double, _
                                        ByVal radVal As Double) As rectPoint
            Dim workRec As rectPoint
            ' The box of a circle is the square of side 2 times radVal centred on the centre
            ' point.
            workRec.bx = centPointX - radVal
            workRec.by = cetPointY - radVal
            workRec.tx = centPointX + radVal
            workRec.ty = cetPointY + radVal
            Return workRec
        End Function

        Public Function rectangSearchA(ByVal centPointX As Double, ByVal cetPointY As Double, _
                                        ByVal radVal As Double, ByVal stAng As Double, ByVal enAng As String) As rectPoint
            Dim j As Short
            Dim workRec As rectPoint
            ' Candidate points for the arc box are kept in slots 0 to 5: slots 0 to 3 hold the
            ' right, top, left and bottom extremes of the circle, and slots 4 and 5 hold the start
            ' and end points of dxfElem(ec). Slot 6 is neither filled nor read.
            Dim poleSutr(6) As poleExp
            Dim stx, sty, enx, eny As Double
            For j = 0 To 5
                poleSutr(j).ex = False
            Next
            ' An axis extreme is a candidate only when the arc's angle range covers that
            ' direction, also where sa lies below 0.
            If dxfElem(ec).sa < 0 And dxfElem(ec).ea >= 0 Then
                poleSutr(0).ex = True
                poleSutr(0).x = dxfElem(ec).cx + dxfElem(ec).ra
                poleSutr(0).y = dxfElem(ec).cy
            End If
            ' In Visual Basic, And binds tighter than Or, so each test reads as (range covers the
            ' positive angle) Or (range covers the same direction written as a negative angle).
            If dxfElem(ec).sa < pi / 2 And dxfElem(ec).ea >= pi / 2 Or dxfElem(ec).sa < -3 * pi / 2 And dxfElem(ec).ea >= -3 * pi / 2 Then
                poleSutr(1).ex = True
                poleSutr(1).x = dxfElem(ec).cx
                poleSutr(1).y = dxfElem(ec).cy + dxfElem(ec).ra
            End If
            If dxfElem(ec).sa < pi And dxfElem(ec).ea >= pi Or dxfElem(ec).sa < -pi And dxfElem(ec).ea >= -pi Then
                poleSutr(2).ex = True
                poleSutr(2).x = dxfElem(ec).cx - dxfElem(ec).ra
                poleSutr(2).y = dxfElem(ec).cy
            End If
            If dxfElem(ec).sa < 3 * pi / 2 And dxfElem(ec).ea >= 3 * pi / 2 Or dxfElem(ec).sa < -pi / 2 And dxfElem(ec).ea >= -pi / 2 Then
                poleSutr(3).ex = True
                poleSutr(3).x = dxfElem(ec).cx
                poleSutr(3).y = dxfElem(ec).cy - dxfElem(ec).ra
            End If
            ' The start and end points are always candidates, so each first-candidate search below
            ' stops at index 4 at the latest, and j is always a valid start index.
            poleSutr(4).ex = True
            poleSutr(4).x = dxfElem(ec).sx
            poleSutr(4).y = dxfElem(ec).sy
            poleSutr(5).ex = True
            poleSutr(5).x = dxfElem(ec).ex
            poleSutr(5).y = dxfElem(ec).ey
            Dim i As Short
            For j = 0 To 5
                If poleSutr(j).ex = True Then
                    stx = poleSutr(j).x
                    Exit For
                End If
            Next
            ' Continues from the first candidate and keeps the largest x among the flagged slots.
            ' For centre (0,0), radius 1 and angles -pi/4 to pi/4, the candidates are (1,0),
            ' (0.707,-0.707) and (0.707,0.707), which gives tx 1, bx 0.707, ty 0.707 and by
            ' -0.707.
            For i = j To 5
                If poleSutr(i).ex = True And stx < poleSutr(i).x Then
                    stx = poleSutr(i).x
                Else
                    stx = stx
                End If
            Next
            For j = 0 To 5
                If poleSutr(j).ex = True Then
                    sty = poleSutr(j).y
                    Exit For
                End If
            Next
            For i = j To 5
                If poleSutr(i).ex = True And sty < poleSutr(i).y Then
                    sty = poleSutr(i).y
                Else
                    sty = sty
                End If
            Next

            For j = 0 To 5
                If poleSutr(j).ex = True Then
                    enx = poleSutr(j).x
                    Exit For
                End If
            Next
            For i = j To 5
                If poleSutr(i).ex = True And enx > poleSutr(i).x Then
                    enx = poleSutr(i).x
                Else
                    enx = enx
                End If
            Next

            For j = 0 To 5
                If poleSutr(j).ex = True Then
                    eny = poleSutr(j).y
                    Exit For
                End If
            Next
            For i = j To 5
                If poleSutr(i).ex = True And eny > poleSutr(i).y Then
                    eny = poleSutr(i).y
                Else
                    eny = eny
                End If
            Next

            workRec.bx = enx
            workRec.by = eny
            workRec.tx = stx
            workRec.ty = sty
            ' Whenever ec is a multiple of 100, including 0, the shared array is resized to ec +
            ' 100 with its contents kept. The box is returned either way.
            If ec Mod 100 = 0 Then
                ReDim Preserve dxfElem(ec + 100)
            End If
            Return workRec

        End Function
        ''' <summary>
        ''' 与えられた角度の中間点の座標を返す
        ''' </summary>
        Public Function getmidPoint(ByVal cx As Double, ByVal cy As Double, ByVal ra As Double, _
                                    ByVal sa As Double, ByVal ea As Double) As pointData
            Dim uAng As Double
            Dim retPoint As pointData
            ' The middle angle is the average of the start and end. One wrap into 0 to 2 pi
            ' follows, e.g. sa = -pi/2 and ea = 0 give -pi/4, which becomes 7 pi/4.
            uAng = sa + (ea - sa) / 2
            If uAng < 0 Then
                uAng = pi * 2 + uAng
            End If
            If uAng > pi * 2 Then
                uAng = uAng - pi * 2
            End If
            ' Every quadrant branch gives the same point as cx + ra cos(uAng), cy + ra sin(uAng),
            ' with y pointing up; e.g. sa 0 and ea pi give (cx, cy + ra).
            If uAng >= 0 And uAng < pi / 2 Or uAng = pi * 2 Then '第１象限
                retPoint.X = cx + ra * Math.Cos(uAng)
                retPoint.Y = cy + ra * Math.Sin(uAng)
            ElseIf uAng = pi / 2 Then         '９０度
                retPoint.X = cx
                retPoint.Y = cy + ra
            ElseIf uAng > pi / 2 And uAng <= pi Then '第２象限
                retPoint.X = cx - ra * Math.Cos(pi - uAng)
                retPoint.Y = cy + ra * Math.Sin(pi - uAng)
            ElseIf uAng > pi And uAng < (pi * 3 / 2) Then '第３象限
                retPoint.X = cx - ra * Math.Cos(uAng - (pi))
                retPoint.Y = cy - ra * Math.Sin(uAng - (pi))
            ElseIf uAng = pi * 3 / 2 Then     '２７０度
                retPoint.X = cx
                retPoint.Y = cy - ra
            ElseIf uAng > (pi * 3 / 2) And uAng < pi * 2 Then  '第４象限
                retPoint.X = cx + ra * Math.Cos(pi * 2 - uAng)
                retPoint.Y = cy - ra * Math.Sin(pi * 2 - uAng)
            Else
                ' This branch is reached only when uAng is still outside 0 to 2 pi after the
                ' single wrap, or is not a number. After the modal message, the returned point
                ' keeps its default zero coordinates.
                MsgBox("角度を計算する点が同一です。", MsgBoxStyle.OkOnly, "演算エラー　DXFレトリバー")
            End If
            Return retPoint
        End Function
        ''' <summary>
        ''' 与えられた角度を「数学　角度」に変換する
        ''' 寸法の角度　→　数学の角度
        ''' </summary>
        Public Function convNetAng(ByVal Kakudo As Double) As Double
            Dim noAng As Double
            ' Works in degrees. A negative input is shifted up by 360 once, then any positive
            ' angle is mirrored as 360 minus it, reversing the direction of measurement; e.g. 90
            ' gives 270, -90 gives 90, and 360 gives 0. Inputs below -360 stay negative and give
            ' 0.
            If Kakudo < 0 Then
                Kakudo = 360 + Kakudo
            End If
            If Kakudo = 0 Then
                noAng = 0
            ElseIf Kakudo > 0 Then
                noAng = 360 - Kakudo
            End If
            Return noAng
        End Function
    End Class
    ''' <summary>
    ''' One candidate point for the arc box in rectangSearchA; ex marks whether the point takes part
    ''' in the maximum and minimum scans, and unflagged slots are skipped.
    ''' </summary>
    Private Structure poleExp
        '//四角を求める時の軸の交点XY
        Public x As Double, y As Double
        '最大座標を求めるのか最小座標を求めるのか
        Public ex As Boolean
    End Structure
End Module
