''' <summary>
''' Maps DXF drawing elements to on-screen pens and pixel geometry, and hit-tests a cursor position
''' against them. readSetting loads eight color-to-pen slots from stored settings into the shared
''' lineContents array, and indicPen reads those slots to choose an element's color, width and dash
''' style. The write routines turn each element's drawing coordinates in grElm into scaled, offset
''' and vertically flipped pixel values in regrElm. elmSearch later reads those pixel values to find
''' the element under the cursor and toggle its sc flag, and indicPen draws any element with that
''' flag set as a thick dotted pen. SaveImage separately re-encodes an image file as a JPEG.
''' </summary>
Module Graphic
    ''' <summary>
    ''' Eight slots, indexes 0 to 7. indicPen matches slots 0 to 6 by color number, and slot 7 is
    ''' the fallback pen for any number none of them match. Until readSetting runs, every slot holds
    ''' zeros and an empty color.
    ''' </summary>
    Public lineContents(7) As penImpress
    ''' <summary>
    ''' One pen slot: no is the color number it matches, after indicPen subtracts one, and co and wi
    ''' are the color and width drawn for it.
    ''' </summary>
    Structure penImpress
        Dim no As Short
        Dim co As Color
        Dim wi As Short
    End Structure
    ''' <summary>
    ''' Pen chosen for one element by indicPen; va holds a dash style name, one of "Nothing",
    ''' "DashDot" or "Dot".
    ''' </summary>
    Structure penCont
        Dim co As Color
        Dim wi As Short
        Dim va As String
    End Structure

    Public Class clsGraphic

        ''' <summary>
        ''' Fills lineContents from stored settings under "DXF_Retriever", one key per slot named
        ''' "01" to "08" in each of the linekind, colerkind and widthkind subkeys. Str puts a
        ''' leading space before a positive number, so Trim is needed to get "1" and then "01". With
        ''' nothing stored, slot n defaults to number n, showColor(n) and width 1, so slot 2 is
        ''' green at width 1. Slot 7 defaults to number 0, the pink of color 10 and width 3.
        ''' </summary>
        Public Sub readSetting()
            Dim cn As Short
            For cn = 0 To 7
                If cn = 7 Then
                    lineContents(cn).no = GetSetting("DXF_Retriever", "linekind", "0" & Trim(Str(cn + 1)), 0)
                Else
                    lineContents(cn).no = GetSetting("DXF_Retriever", "linekind", "0" & Trim(Str(cn + 1)), cn)
                End If
                If cn = 7 Then
                    lineContents(cn).co = showColor(GetSetting("DXF_Retriever", "colerkind", "0" & Trim(Str(cn + 1)), 10))
                    lineContents(cn).wi = GetSetting("DXF_Retriever", "widthkind", "0" & Trim(Str(cn + 1)), 3)
                Else
                    lineContents(cn).co = showColor(GetSetting("DXF_Retriever", "colerkind", "0" & Trim(Str(cn + 1)), cn))
                    lineContents(cn).wi = GetSetting("DXF_Retriever", "widthkind", "0" & Trim(Str(cn + 1)), 1)
                End If
            Next cn
        End Sub

        ''' <summary>
        ''' Re-encodes the image at fileName as a JPEG beside it, at the same path with the
        ''' encoder's first listed extension, using quality as the JPEG quality parameter.
        ''' </summary>
        Public Shared Sub SaveImage(ByVal fileName As String, ByVal quality As Integer)
            ' The image is copied and the file let go at once, so the JPEG may replace it.
            Dim source As New Bitmap(fileName)
            Dim img As New Bitmap(source)
            source.Dispose()
            Dim ep As New System.Drawing.Imaging.EncoderParameters(1)
            Dim esq As New System.Drawing.Imaging.EncoderParameter _
                (System.Drawing.Imaging.Encoder.Quality, quality)
            ep.Param(0) = esq
            Dim ie As System.Drawing.Imaging.ImageCodecInfo = GetEncoderInfo("image/jpeg")
            ' FilenameExtension is a semicolon list of wildcard patterns. The first pattern is
            ' taken, GetExtension keeps only its extension and ToLower lowercases it, so a first
            ' entry such as "*.JPG" turns "plan.bmp" into "plan.jpg".
            Dim ext As String = ie.FilenameExtension.Split(";"c)(0)
            ext = System.IO.Path.GetExtension(ext).ToLower()
            Dim name As String = System.IO.Path.ChangeExtension(fileName, ext)
            ' When fileName already has that extension, this overwrites the source file, which
            ' works only because source was disposed above.
            img.Save(name, ie, ep)
            img.Dispose()
        End Sub

        ''' <summary>
        ''' Scans the installed encoders in order and returns the first whose MimeType equals
        ''' mimeType exactly, or Nothing when none matches.
        ''' </summary>
        Private Shared Function GetEncoderInfo(ByVal mimeType As String) As System.Drawing.Imaging.ImageCodecInfo
            Dim j As Integer
            Dim encoders As System.Drawing.Imaging.ImageCodecInfo()
            encoders = System.Drawing.Imaging.ImageCodecInfo.GetImageEncoders()
            For j = 0 To encoders.Length() - 1 Step 1
                If (encoders(j).MimeType = mimeType) Then
                    Return encoders(j)
                End If
            Next j
            Return Nothing
        End Function

        ''' <summary>
        ''' Maps a color index to a fixed color: -1 white, 0 red, 1 yellow, 2 green, 3 cyan, 4 blue,
        ''' 5 magenta, 6 black, 10 pink. RGB packs red in the low byte, the order FromOle reads. Any
        ''' other index matches no case, and the function returns the default Color value,
        ''' Color.Empty.
        ''' </summary>
        Public Function showColor(ByVal colorNum As Short) As Color
            Select Case colorNum
                Case -1
                    showColor = ColorTranslator.FromOle(RGB(255, 255, 255))
                Case 0
                    showColor = ColorTranslator.FromOle(RGB(255, 0, 0))
                Case 1
                    showColor = ColorTranslator.FromOle(RGB(255, 255, 0))
                Case 2
                    showColor = ColorTranslator.FromOle(RGB(0, 255, 0))
                Case 3
                    showColor = ColorTranslator.FromOle(RGB(0, 255, 255))
                Case 4
                    showColor = ColorTranslator.FromOle(RGB(0, 0, 255))
                Case 5
                    showColor = ColorTranslator.FromOle(RGB(255, 0, 255))
                Case 6
                    showColor = ColorTranslator.FromOle(RGB(0, 0, 0))
                Case 10
                    showColor = ColorTranslator.FromOle(RGB(255, 163, 177))
            End Select
        End Function

        ''' <summary>
        ''' Builds the pen for element elmNo from its DXF color, line type and selection flag. It
        ''' reads lineContents, so readSetting must have run first.
        ''' </summary>
        Public Function indicPen(ByVal elmNo As Long) As penCont
            Dim colorNumber As Integer
            ' The element's co is one higher than the slot numbers: co 3 gives 2, which with
            ' default settings matches slot 2 and draws green at width 1.
            colorNumber = dxfElem(elmNo).co - 1
            ' Slots are tried in order 0 to 6 and the first equal number wins, so when two slots
            ' share a number the lower one hides the other. Slot 7's own number is never compared.
            If colorNumber = lineContents(0).no Then
                indicPen.co = lineContents(0).co
                indicPen.wi = lineContents(0).wi
            ElseIf colorNumber = lineContents(1).no Then
                indicPen.co = lineContents(1).co
                indicPen.wi = lineContents(1).wi
            ElseIf colorNumber = lineContents(2).no Then
                indicPen.co = lineContents(2).co
                indicPen.wi = lineContents(2).wi
            ElseIf colorNumber = lineContents(3).no Then
                indicPen.co = lineContents(3).co
                indicPen.wi = lineContents(3).wi
            ElseIf colorNumber = lineContents(4).no Then
                indicPen.co = lineContents(4).co
                indicPen.wi = lineContents(4).wi
            ElseIf colorNumber = lineContents(5).no Then
                indicPen.co = lineContents(5).co
                indicPen.wi = lineContents(5).wi
            ElseIf colorNumber = lineContents(6).no Then
                indicPen.co = lineContents(6).co
                indicPen.wi = lineContents(6).wi
            Else
                indicPen.co = lineContents(7).co
                indicPen.wi = lineContents(7).wi
            End If

            ' Continuous and unrecognised line types both get "Nothing", and HIDDEN becomes "Dot".
            Select Case dxfElem(elmNo).va
                Case "CONTINUOUS"
                    indicPen.va = "Nothing"
                Case "DashDot"
                    indicPen.va = "DashDot"
                Case "HIDDEN"
                    indicPen.va = "Dot"
                Case Else
                    indicPen.va = "Nothing"
            End Select

            ' A selected element overrides the slot's width and the line type with a width-3
            ' dotted pen; it keeps the slot's color.
            If dxfElem(elmNo).sc Then
                indicPen.wi = 3
                indicPen.va = "Dot"
            End If

        End Function

        ''' <summary>
        ''' Converts element elmNo's bounding box, center and radius from drawing units to pixels in
        ''' regrElm.
        ''' </summary>
        Public Sub writePoint(ByVal elmNo As Integer)
            regrElm(elmNo).rx = CInt(grElm(elmNo).rx * picData.re * ratio + picData.mx)
            regrElm(elmNo).ry = CInt((picData.hi - grElm(elmNo).ry * picData.re + picData.my) * ratio)
            ' Each x becomes (x times re plus mx) times ratio, and each y becomes (hi minus y
            ' times re, plus my) times ratio. Subtracting from hi flips the axis, so a larger
            ' drawing y lands higher on the image. With re 2, ratio 1, mx 10, my 0 and hi 100, the
            ' point (5, 5) maps to (20, 90).
            regrElm(elmNo).rx = CInt(grElm(elmNo).rx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).ry = CInt((picData.hi - grElm(elmNo).ry * picData.re) * ratio + picData.my * ratio)
            ' Width and radius are lengths, so they are scaled but not offset; rh copies rw to
            ' keep the bounding box square.
            regrElm(elmNo).rw = CInt(grElm(elmNo).rw * picData.re * ratio)
            regrElm(elmNo).rh = regrElm(elmNo).rw
            regrElm(elmNo).cx = CInt(grElm(elmNo).cx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).cy = CInt((picData.hi - grElm(elmNo).cy * picData.re) * ratio + picData.my * ratio)
            ' The pixel radius is scaled from the DXF element's ra rather than from grElm.
            regrElm(elmNo).ra = CInt(dxfElem(elmNo).ra * picData.re * ratio)
        End Sub

        ''' <summary>
        ''' Maps a line element's two endpoints to pixels with the same scale, offset and vertical
        ''' flip as writePoint.
        ''' </summary>
        Public Sub writeLine(ByVal elmNo As Integer)
            regrElm(elmNo).sx = CInt(grElm(elmNo).sx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).sy = CInt((picData.hi - grElm(elmNo).sy * picData.re) * ratio + picData.my * ratio)
            regrElm(elmNo).ex = CInt(grElm(elmNo).ex * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).ey = CInt((picData.hi - grElm(elmNo).ey * picData.re) * ratio + picData.my * ratio)
        End Sub
        ''' <summary>
        ''' Maps an arc's endpoints, bounding square, center and radius to pixels as writeLine and
        ''' writeCircle do, then sets its start angle and sweep in degrees.
        ''' </summary>
        Public Sub writeARC(ByVal elmNo As Integer)
            Dim c As New commonCalc.clsCommonCalc
            Dim saa As Single, swa As Single
            regrElm(elmNo).sx = CInt(grElm(elmNo).sx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).sy = CInt((picData.hi - grElm(elmNo).sy * picData.re) * ratio + picData.my * ratio)
            regrElm(elmNo).ex = CInt(grElm(elmNo).ex * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).ey = CInt((picData.hi - grElm(elmNo).ey * picData.re) * ratio + picData.my * ratio)
            regrElm(elmNo).rx = CInt(grElm(elmNo).rx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).ry = CInt((picData.hi - grElm(elmNo).ry * picData.re) * ratio + picData.my * ratio)
            regrElm(elmNo).rw = CInt(grElm(elmNo).rw * picData.re * ratio)
            regrElm(elmNo).rh = regrElm(elmNo).rw
            regrElm(elmNo).cx = CInt(grElm(elmNo).cx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).cy = CInt((picData.hi - grElm(elmNo).cy * picData.re) * ratio + picData.my * ratio)
            regrElm(elmNo).ra = CInt(dxfElem(elmNo).ra * picData.re * ratio)

            ' saa is the DXF end angle in degrees, with a full turn added when grElm's ea is
            ' negative, so ea -pi/2 gives 270 rather than -90. convNetAng then converts it for
            ' regrElm.sa.
            If grElm(elmNo).ea < 0 Then
                saa = CSng((dxfElem(elmNo).ea + 2 * pi) * 180 / pi)
            Else
                saa = CSng(dxfElem(elmNo).ea * 180 / pi)
            End If
            ' The sweep is the end angle minus the start angle, in degrees. For example, sa 0 and
            ' ea pi/2 give 90. An arc whose start lies above its end passes through angle 0, so
            ' a full turn is added: sa 5pi/3 and ea pi/3 give 120.
            swa = CSng((dxfElem(elmNo).ea - dxfElem(elmNo).sa) * 180 / pi)
            If swa < 0 Then swa = swa + 360

            regrElm(elmNo).sa = CInt(c.convNetAng(saa))
            ' CInt rounds the sweep to whole degrees.
            regrElm(elmNo).sw = CInt(swa)
        End Sub
        ''' <summary>
        ''' Maps a circle's bounding square, center and radius to pixels with the same formulas as
        ''' writePoint.
        ''' </summary>
        Public Sub writeCircle(ByVal elmNo As Integer)
            regrElm(elmNo).rx = CInt(grElm(elmNo).rx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).ry = CInt((picData.hi - grElm(elmNo).ry * picData.re) * ratio + picData.my * ratio)
            regrElm(elmNo).rw = CInt(grElm(elmNo).rw * picData.re * ratio)
            regrElm(elmNo).rh = regrElm(elmNo).rw
            regrElm(elmNo).cx = CInt(grElm(elmNo).cx * picData.re * ratio + picData.mx * ratio)
            regrElm(elmNo).cy = CInt((picData.hi - grElm(elmNo).cy * picData.re) * ratio + picData.my * ratio)
            regrElm(elmNo).ra = CInt(dxfElem(elmNo).ra * picData.re * ratio)
        End Sub

        ''' <summary>
        ''' Finds the first element, in index order 0 to ec - 1, that passes within cursorHani
        ''' pixels of the cursor at (X, Y), toggles its sc flag and returns True. It returns False
        ''' when nothing is hit. It reads regrElm, so the write routines must have run for the
        ''' current view. fi 1 is tested as a line segment, 2 as an arc and 3 as a circle, and other
        ''' values are skipped.
        ''' </summary>
        Public Function elmSearch(ByVal X As Integer, ByVal Y As Integer) As Boolean
            elmSearch = False
            Dim c As New commonCalc.clsCommonCalc
            Dim cra As Single
            Dim sl As Single, su As Single, y1 As Single
            Dim a As Single, b As Single, cc As Single
            Dim k As Short
            For k = 0 To ec - 1
                Select Case dxfElem(k).fi
                    Case 1
                        ' For a non-vertical segment, the line y = sl*x + y1 is put into the
                        ' cursor circle (x - X)^2 + (y - Y)^2 = cursorHani^2, giving a*x^2 + b*x +
                        ' cc = 0. A non-negative discriminant means the line passes within
                        ' cursorHani. Take a segment from (0, 0) to (10, 0) with cursorHani 4:
                        ' cursor (5, 3) gives 100 - 72 = 28, a hit, while cursor (5, 5) gives 100
                        ' - 136, a miss.
                        If regrElm(k).ex - regrElm(k).sx <> 0 Then
                            sl = (regrElm(k).ey - regrElm(k).sy) / (regrElm(k).ex - regrElm(k).sx)
                            y1 = regrElm(k).sy - (sl * (regrElm(k).sx))
                            a = 1 + (sl ^ 2)
                            b = 2 * (y1 - Y) * sl - (2 * X)
                            cc = (y1 - Y) ^ 2 + X ^ 2 - (cursorHani ^ 2)
                            ' The discriminant only tests the infinite line, so the cursor must
                            ' also lie strictly between the endpoints along the dominant axis: x
                            ' for slopes up to 1, y for steeper ones. Elements with negative fl
                            ' are never hit here.
                            If regrElm(k).sx < regrElm(k).ex And Math.Abs(sl) <= 1 Then
                                If b ^ 2 - (4 * a * cc) >= 0 And _
                                   regrElm(k).sx < X And X < regrElm(k).ex And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    ' Each hit flips the flag, so a second hit on the same element
                                    ' clears its selection.
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If

                            ElseIf regrElm(k).sx > regrElm(k).ex And Math.Abs(sl) <= 1 Then
                                If b ^ 2 - (4 * a * cc) >= 0 And _
                                   regrElm(k).sx > X And X > regrElm(k).ex And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If

                            ElseIf regrElm(k).sy < regrElm(k).ey And Math.Abs(sl) > 1 Then
                                If b ^ 2 - (4 * a * cc) >= 0 And _
                                    regrElm(k).sy < Y And Y < regrElm(k).ey And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If

                            ElseIf regrElm(k).sy > regrElm(k).ey And Math.Abs(sl) > 1 Then
                                If b ^ 2 - (4 * a * cc) >= 0 And _
                                   regrElm(k).sy > Y And Y > regrElm(k).ey And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If
                            End If
                        ElseIf regrElm(k).ex - regrElm(k).sx = 0 Then
                            ' A vertical segment has no slope, so the circle is solved in y at x =
                            ' sx instead. The discriminant reduces to 4*(cursorHani^2 - (sx -
                            ' X)^2), a hit when the cursor is within cursorHani horizontally and
                            ' strictly between sy and ey. A zero-length segment matches neither
                            ' branch below and is never hit.
                            y1 = regrElm(k).sx
                            a = 1
                            b = -2 * Y
                            cc = Y ^ 2 + (y1 - X) ^ 2 - (cursorHani ^ 2)
                            If regrElm(k).sy < regrElm(k).ey Then
                                If b ^ 2 - (4 * a * cc) >= 0 And _
                                   regrElm(k).sy < Y And Y < regrElm(k).ey And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If
                            ElseIf regrElm(k).sy > regrElm(k).ey Then
                                If b ^ 2 - (4 * a * cc) >= 0 And _
                                    regrElm(k).sy > Y And Y > regrElm(k).ey And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If
                            End If
                        End If
                    Case 2
                        ' su from calcAng is compared with the DXF start and end angles in
                        ' radians, and cra from LengthL must lie strictly inside the ring from ra
                        ' - cursorHani to ra + cursorHani.
                        su = c.calcAng(regrElm(k).cx, regrElm(k).cy, X, Y)
                        cra = c.LengthL(regrElm(k).cx, regrElm(k).cy, X, Y)
                        If cra > regrElm(k).ra - cursorHani And cra < regrElm(k).ra + cursorHani Then
                            ' When sa exceeds ea the arc runs through angle 0, so su is accepted
                            ' in either piece: with sa 5pi/3 and ea pi/3, su 0.2 is a hit. And
                            ' binds tighter than Or, so each piece carries its own fl test.
                            If dxfElem(k).sa > dxfElem(k).ea Then
                                If su >= dxfElem(k).sa And su <= 2 * pi And dxfElem(k).fl >= 0 Or _
                                    su >= 0 And su <= dxfElem(k).ea And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If
                            ElseIf dxfElem(k).sa < 0 Then
                                If su >= dxfElem(k).sa + 2 * pi And su <= 2 * pi And dxfElem(k).fl >= 0 Or _
                                    su >= dxfElem(k).sa And su <= dxfElem(k).ea And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If
                            Else
                                ' Here the arc lies within a single turn, and su must fall between
                                ' sa and ea inclusive.
                                If su >= dxfElem(k).sa And su <= dxfElem(k).ea And dxfElem(k).fl >= 0 Then
                                    elmSearch = True
                                    If Not dxfElem(k).sc Then
                                        dxfElem(k).sc = True
                                    Else
                                        dxfElem(k).sc = False
                                    End If
                                    Exit Function
                                End If
                            End If
                        End If
                    Case 3
                        ' A full circle needs only the ring test, with no angle check.
                        cra = c.LengthL(regrElm(k).cx, regrElm(k).cy, X, Y)
                        If cra > regrElm(k).ra - cursorHani And cra < regrElm(k).ra + cursorHani Then
                            elmSearch = True
                            If Not dxfElem(k).sc Then
                                dxfElem(k).sc = True
                            Else
                                dxfElem(k).sc = False
                            End If
                            Exit Function
                        End If
                End Select
            Next k
        End Function
    End Class
End Module
