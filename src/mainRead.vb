''' <summary>
''' Parses DXF drawings into the shared dxfElem array, one slot per POINT, LINE, ARC or CIRCLE
''' entity, hands POLYLINE to PolyTask.clsPolyTask, and then scales and places the drawing for
''' display. readDxf_new holds the file as Shift JIS lines and gives each reader the index of the
''' entity name; the reader consumes that entity's code/value pairs and returns the index of the
''' closing 0 code. readDxf does the same through a VB file number and LineInput. Every reader fills
''' dxfElem(ec), derives end points, length and boxes, then advances ec, so calcRatio and zeroModi,
''' which work over slots 0 to ec-1, must run after a read.
''' </summary>
Module mainRead
    Public Class clsMainRead
        ''' <summary>
        ''' One run of equal entries after elemSort: el holds the size value taken from elmLenght,
        ''' cn the value from elmColor, and ts how many consecutive sorted entries shared both; ts
        ''' is a Short.
        ''' </summary>
        Private Structure elmProp
            Public el As Single
            Public cn As Single
            Public ts As Short
        End Structure

        ''' <summary>
        ''' Runs for lines, arcs, circles and points, built by elemSort in descending size order;
        ''' Nothing means no element of that kind, which readDxf_new reports as noelmL, noelmA,
        ''' noelmC or noelmP. readDxf_new sets all four back to Nothing before each parse, because
        ''' elemSort appends to whatever array is already there.
        ''' </summary>
        Private lineLeng() As elmProp
        Private arcRad() As elmProp
        Private circDia() As elmProp
        Private pointDia() As elmProp


        ''' <summary>
        ''' Counts lines in the system default ANSI encoding.
        ''' </summary>
        Public Function getFileLines(ByVal targetName As String) As Integer
            ' Counts by reading until Peek returns -1, echoing every line to the debug output; an
            ' empty file gives 0, and a final line break adds no extra count because ReadLine
            ' returns no empty trailing line.
            Dim Lines As Integer
            Dim aLine As String
            Dim fileStreamReader As New System.IO.StreamReader(targetName, System.Text.Encoding.Default)
            While fileStreamReader.Peek() <> -1
                aLine = fileStreamReader.ReadLine()
                System.Diagnostics.Debug.WriteLine(aLine)
                Lines = Lines + 1
            End While
            fileStreamReader.Close()
            getFileLines = Lines
        End Function
        ''' <summary>
        ''' Full parse for the newer path: resets the shared element state, loads every line with
        ''' code page 932, dispatches each entity name to its reader, then fits the drawing with
        ''' calcRatio and builds the text report returned in rtstr. Each reader returns the index of
        ''' the 0 line that ended its entity; the For loop's Next then steps to the following line,
        ''' which holds the next entity name, so no entity is passed over.
        ''' </summary>
        Public Function readDxf_new(ByVal myfileName As String) As readData
            '1.1.0, UIユニットの生成を廃止
            Dim rtstr As readData
            Dim cnt As Integer
            Dim readline As String
            Dim wPLen As Single
            Dim tot As Double
            Dim i As Short
            Dim elmKind As Double
            Dim enc As System.Text.Encoding
            Dim aLine As String
            '要素の初期化
            dxfElem = Nothing
            dxfLines = Nothing
            lineLeng = Nothing : arcRad = Nothing : circDia = Nothing : pointDia = Nothing

            ec = 0
            'Shift JISで読み込む
            enc = System.Text.Encoding.GetEncoding(932)
            ' Holding all lines in memory lets the readers take and return indexes; in DXF each
            ' group code sits on one line and its value on the next.
            dxfLines = System.IO.File.ReadAllLines(myfileName, enc)
            'ポリライン用クラス
            Dim pTask As New PolyTask.clsPolyTask
            '要素の空き確保（100）
            ReDim dxfElem(100)
            '--------図形要素探索--------
            For cnt = 0 To dxfLines.Length - 1
                '読み取り行の取得
                aLine = dxfLines(cnt)
                ' Only a line whose whole text equals an entity name starts an entity. Example:
                ' lines POINT, 8, L1, 10, 5, 20, 3, 0, LINE at indexes 0 to 8: readPoint_new(0)
                ' stores layer L1 and point (5,3), stops on the 0 at index 7 and returns 7, Next
                ' moves to 8, and LINE goes to ReadLine_new.
                Select Case aLine
                    '１点表示
                    Case "POINT"
                        cnt = readPoint_new(cnt)
                        '１つの図形要素取得→データ利用

                        'ポリライン
                    Case "POLYLINE"
                        'PolyTaskオブジェクトにcntの読み取り開始として受け渡してそちらで読ませる
                        'ファイル全体を一気に読むため、たが外せない
                        cnt = pTask.readPolyline_new(cnt)

                        '直線
                    Case "LINE"
                        cnt = ReadLine_new(cnt)
                        '円弧
                    Case "ARC"
                        cnt = ReadARC_new(cnt)
                        '円
                    Case "CIRCLE"
                        cnt = ReadCircle_new(cnt)
                    ' TEXT entities are not parsed; their code and value lines are then met one at
                    ' a time by this loop and fall through as non-entity lines.
                    Case "TEXT"
                        Continue For
                    Case Else
                        readline = readline
                End Select
            Next cnt

            System.Diagnostics.Debug.WriteLine("ファイルの最後まで読み終えました")

            ' calcRatio needs ec and the filled dxfElem slots, so it runs only after every entity
            ' has been read.
            calcRatio()
            'プロパティバー用

            Dim elemData As New ArrayList
            ' Builds one clsArrangement per element whose gr is 0 or more, from a kind letter, a
            ' size and the co value; elements with negative gr are left out of the grouping but
            ' still count toward the total length summed further down.
            For cnt = 0 To ec - 1
                If dxfElem(cnt).gr >= 0 Then
                    tot = tot + dxfElem(cnt).le
                    ' Takes the last decimal digit of fi, so fi values that differ by tens map to
                    ' the same kind. Example: fi = 12 gives 12 - Int(1.2) * 10 = 2, an arc; the
                    ' readers in this class store 0 to 3 directly.
                    elmKind = dxfElem(cnt).fi - Int(dxfElem(cnt).fi / 10) * 10
                    If elmKind = 0 Then
                        ' Points enter with size 0, so their runs differ only by color.
                        elemData.Add(New clsArrangement("P", 0, dxfElem(cnt).co))
                    ElseIf elmKind = 1 Then
                        elemData.Add(New clsArrangement("L", dxfElem(cnt).le, dxfElem(cnt).co))
                    ElseIf elmKind = 2 Then
                        elemData.Add(New clsArrangement("A", dxfElem(cnt).ra, dxfElem(cnt).co))
                    ElseIf elmKind = 3 Then
                        ' Circles are listed by diameter, twice the value in ra, while arcs above
                        ' use ra itself. Example: a circle with ra 2.5 is listed as 5.
                        elemData.Add(New clsArrangement("C", dxfElem(cnt).ra * 2, dxfElem(cnt).co))
                    End If
                End If
            Next

            ' elemSort sorts elemData and appends its runs to lineLeng, arcRad, circDia and
            ' pointDia, which the report sections below read.
            elemSort(elemData)

            'read PointsData
            If Not (pointDia Is Nothing) Then
                ' Writes each run as el-cn, a tab, then ts, with a comma between runs and none
                ' after the last, so the loop stops one short and the final run is written on its
                ' own. Example: runs (10,1,2) and (5,1,1) give 10-1, tab, 2, comma, 5-1, tab, 1,
                ' then CR LF.
                For i = 0 To pointDia.Length - 2
                    rtstr.co = rtstr.co & pointDia(i).el & "-" & pointDia(i).cn & vbTab & pointDia(i).ts & ","
                Next i
                rtstr.co = rtstr.co & pointDia(pointDia.Length - 1).el & "-" & pointDia(pointDia.Length - 1).cn & vbTab & pointDia(pointDia.Length - 1).ts
                rtstr.co = rtstr.co & vbCrLf
            Else
                ' Every section ends with CR LF, so the report always has one line per kind in the
                ' order points, lines, arcs, circles, whether or not that kind is present.
                rtstr.co = rtstr.co & "noelmP" & vbCrLf
            End If

            'read LinesData
            If Not (lineLeng Is Nothing) Then
                For i = 0 To lineLeng.Length - 2
                    rtstr.co = rtstr.co & lineLeng(i).el & "-" & lineLeng(i).cn & vbTab & lineLeng(i).ts & ","
                Next i
                rtstr.co = rtstr.co & lineLeng(lineLeng.Length - 1).el & "-" & lineLeng(lineLeng.Length - 1).cn & vbTab & lineLeng(lineLeng.Length - 1).ts
                rtstr.co = rtstr.co & vbCrLf
            Else
                rtstr.co = rtstr.co & "noelmL" & vbCrLf
            End If
            'read ARCsData
            If Not (arcRad Is Nothing) Then
                For i = 0 To arcRad.Length - 2
                    rtstr.co = rtstr.co & arcRad(i).el & "-" & arcRad(i).cn & vbTab & arcRad(i).ts & ","
                Next i
                rtstr.co = rtstr.co & arcRad(arcRad.Length - 1).el & "-" & arcRad(arcRad.Length - 1).cn & vbTab & arcRad(arcRad.Length - 1).ts
                rtstr.co = rtstr.co & vbCrLf

            Else
                rtstr.co = rtstr.co & "noelmA" & vbCrLf
            End If
            'read CIRCsDATA
            If Not (circDia Is Nothing) Then
                For i = 0 To circDia.Length - 2
                    rtstr.co = rtstr.co & circDia(i).el & "-" & circDia(i).cn & vbTab & circDia(i).ts & ","
                Next i
                rtstr.co = rtstr.co & circDia(circDia.Length - 1).el & "-" & circDia(circDia.Length - 1).cn & vbTab & circDia(circDia.Length - 1).ts
                rtstr.co = rtstr.co & vbCrLf
            Else
                rtstr.co = rtstr.co & "noelmC" & vbCrLf
            End If

            ' Sums the stored length of every element in slots 0 to ec-1, including those the gr
            ' test above left out of the grouping.
            For cnt = 0 To ec - 1
                wPLen = wPLen + dxfElem(cnt).le
            Next
            ' A total of exactly 0 writes noelmLen and leaves rtstr.ll unset. Example: two POINT
            ' entities each store le = 2π, giving about 12.566 as both rtstr.ll and the last
            ' report line.
            If Not wPLen = 0 Then
                rtstr.ll = wPLen
                rtstr.co = rtstr.co & wPLen
                rtstr.co = rtstr.co & vbCrLf
            Else
                rtstr.co = rtstr.co & "noelmLen" & vbCrLf
            End If

            readDxf_new = rtstr

        End Function

        ''' <summary>
        ''' Sorts descending on elmLenght through MyComparer, then walks the sorted list once,
        ''' merging each entry into the last run of its kind when both size and color match and
        ''' otherwise starting a new run with count 1. Only the newest run is compared, so equal
        ''' entries merge only when the sort left them next to each other. Example: lines sized 10,
        ''' 10, 5, all of color 7, give lineLeng (10,7,2) and (5,7,1).
        ''' </summary>
        Private Sub elemSort(ByVal al As ArrayList)
            Dim MyComparer As New MyComparer
            Dim eData As clsArrangement
            MyComparer.Key = MyComparer.SortKey.elmLenght
            MyComparer.Order = SortOrder.Descending
            al.Sort(MyComparer)
            For Each eData In al
                Select Case eData.elmKind
                    Case "L"
                        ' The first entry of a kind creates the array with a single run; later
                        ' growth keeps Length - 1 as the index of the newest run.
                        If lineLeng Is Nothing Then
                            ReDim lineLeng(0)
                            lineLeng(0).el = eData.elmLenght
                            lineLeng(0).cn = eData.elmColor
                            lineLeng(0).ts = 1
                        ElseIf (lineLeng(lineLeng.Length - 1).el = eData.elmLenght) And _
                            (lineLeng(lineLeng.Length - 1).cn = eData.elmColor) Then
                            lineLeng(lineLeng.Length - 1).ts = lineLeng(lineLeng.Length - 1).ts + 1
                        Else
                            ' ReDim Preserve to the old Length raises the upper bound by one and
                            ' keeps earlier runs, so the new slot sits at Length - 1 after the
                            ' resize.
                            ReDim Preserve lineLeng(lineLeng.Length)
                            lineLeng(lineLeng.Length - 1).el = eData.elmLenght
                            lineLeng(lineLeng.Length - 1).cn = eData.elmColor
                            lineLeng(lineLeng.Length - 1).ts = 1
                        End If
                    Case "A"
                        If arcRad Is Nothing Then
                            ReDim arcRad(0)
                            arcRad(0).el = eData.elmLenght
                            arcRad(0).cn = eData.elmColor
                            arcRad(0).ts = 1
                        ElseIf (arcRad(arcRad.Length - 1).el = eData.elmLenght) And _
                            (arcRad(arcRad.Length - 1).cn = eData.elmColor) Then
                            arcRad(arcRad.Length - 1).ts = arcRad(arcRad.Length - 1).ts + 1
                        Else
                            ReDim Preserve arcRad(arcRad.Length)
                            arcRad(arcRad.Length - 1).el = eData.elmLenght
                            arcRad(arcRad.Length - 1).cn = eData.elmColor
                            arcRad(arcRad.Length - 1).ts = 1
                        End If
                    Case "C"
                        If circDia Is Nothing Then
                            ReDim circDia(0)
                            circDia(0).el = eData.elmLenght
                            circDia(0).cn = eData.elmColor
                            circDia(0).ts = 1
                        ElseIf (circDia(circDia.Length - 1).el = eData.elmLenght) And _
                            (circDia(circDia.Length - 1).cn = eData.elmColor) Then
                            circDia(circDia.Length - 1).ts = circDia(circDia.Length - 1).ts + 1
                        Else
                            ReDim Preserve circDia(circDia.Length)
                            circDia(circDia.Length - 1).el = eData.elmLenght
                            circDia(circDia.Length - 1).cn = eData.elmColor
                            circDia(circDia.Length - 1).ts = 1
                        End If
                    Case "P"
                        If pointDia Is Nothing Then
                            ReDim pointDia(0)
                            pointDia(0).el = eData.elmLenght
                            pointDia(0).cn = eData.elmColor
                            pointDia(0).ts = 1
                        ElseIf (pointDia(pointDia.Length - 1).el = eData.elmLenght) And _
                            (pointDia(pointDia.Length - 1).cn = eData.elmColor) Then
                            pointDia(pointDia.Length - 1).ts = pointDia(pointDia.Length - 1).ts + 1
                        Else
                            ReDim Preserve pointDia(pointDia.Length)
                            pointDia(pointDia.Length - 1).el = eData.elmLenght
                            pointDia(pointDia.Length - 1).cn = eData.elmColor
                            pointDia(pointDia.Length - 1).ts = 1
                        End If
                End Select
            Next
            MyComparer.Key = MyComparer.SortKey.elmKind
        End Sub

        ''' <summary>
        ''' Older parse path that reads through a VB file number instead of an array of lines; each
        ''' reader consumes lines up to and including a 0 code, so the next LineInput here returns
        ''' the following entity name. Unlike readDxf_new it only rebuilds dxfElem and ec and then
        ''' calls calcRatio; no runs or report are built.
        ''' </summary>
        Public Sub readDxf(ByVal myfileName As String)
            Dim fileNo As Integer
            Dim readline As String
            Dim aLine As String
            dxfElem = Nothing
            ec = 0
            Dim pTask As New PolyTask.clsPolyTask
            '要素の初期化
            ReDim dxfElem(100)

            ' FreeFile supplies an unused file number, and every reader below reads through it, so
            ' they all advance the same read position.
            fileNo = FreeFile()
            FileOpen(fileNo, myfileName, OpenMode.Input)
            '--------図形要素探索--------
            Do While Not EOF(fileNo)
                readline = LineInput(fileNo)
                Select Case readline
                    '１点表示
                    Case "POINT"
                        Call readPoint(fileNo)
                        '１つの図形要素取得→データ利用

                        'ポリライン
                    Case "POLYLINE"
                        Call pTask.readPolyline(fileNo)
                        '直線
                    Case "LINE"
                        Call Me.ReadLine(fileNo)
                        '円弧
                    Case "ARC"
                        Call ReadARC(fileNo)
                        '円
                    Case "CIRCLE"
                        Call ReadCircle(fileNo)
                    Case "TEXT"
                        Continue Do
                    Case Else
                        aLine = aLine
                End Select
            Loop
            System.Diagnostics.Debug.WriteLine("ファイルの最後まで読み終えました")
            ' The file is closed before calcRatio, which works only on dxfElem.
            FileClose(fileNo)
            calcRatio()
        End Sub

        ''' <summary>
        ''' Fits the extents of slots 0 to ec-1 into picData with a margin of 10, setting re, mx and
        ''' my; no return value is assigned on any path, so callers receive 0.
        ''' </summary>
        Public Function calcRatio() As Single

            Dim ratio, ir, iv As Single
            Dim rLimArea As limAreaElm
            Dim cComp As commonCalc.clsCommonCalc
            '外形寸法算出
            If ec = 0 Then Exit Function
            cComp = New commonCalc.clsCommonCalc
            rLimArea = cComp.ruberCalc(0, ec - 1)
            ' A zero rw skips the fit, so the divisions below never use it; picData then stays as
            ' it was.
            If Not rLimArea.rw = 0 Then
                ratio = rLimArea.rh / rLimArea.rw
                ir = (picData.hi - 10) / (picData.wi - 10)
                iv = ir
                ' Compares height-to-width ratios: when (hi-10)/(wi-10) is below rh/rw, height
                ' sets the scale and the drawing is centred across wi; otherwise width sets it and
                ' it is centred along hi with my negated. Example: hi 210, wi 410, rh 100, rw 100
                ' give 0.5 < 1, so re = 200/100 = 2 and mx = (410 - 200)/2 = 105.
                If iv < ratio Then
                    picData.re = (picData.hi - 10) / rLimArea.rh
                    ''1.2.0Y Modify 
                    picData.my = -4
                    picData.mx = (picData.wi - (rLimArea.rw * picData.re)) / 2
                Else
                    picData.re = (picData.wi - 10) / rLimArea.rw
                    '1.2.0X Modify
                    picData.mx = 4
                    ' Example of this branch: hi 410, wi 210, rh 100, rw 100 give ir 2 against
                    ' ratio 1, so re = 200/100 = 2, mx = 4 and my = -(410 - 200)/2 = -105.
                    picData.my = (picData.hi - (rLimArea.rh * picData.re)) / 2 * -1
                End If
            End If
            '1.1.0, No need if return retio.
        End Function

        ''' <summary>
        ''' Copies each element's coordinates into grElm shifted by the ix and iy that ruberCalc
        ''' returns for slots 0 to ec-1, while rw and rh are copied unshifted; grElm must already
        ''' have at least ec slots. Only fi values 0 to 3 are handled, so an element whose fi has a
        ''' tens digit is not copied. Example: with ix 10 and iy -5, a line from (12,0) to (20,5)
        ''' becomes (2,5) to (10,10).
        ''' </summary>
        Public Sub zeroModi()
            Dim ub As Long
            Dim rLimArea As limAreaElm
            Dim cComp As New commonCalc.clsCommonCalc

            rLimArea = cComp.ruberCalc(0, ec - 1)
            For ub = 0 To ec - 1
                Select Case dxfElem(ub).fi
                    '1.2.0, Point
                    Case 0
                        grElm(ub).rx = dxfElem(ub).rx - rLimArea.ix
                        grElm(ub).ry = dxfElem(ub).ry - rLimArea.iy
                        grElm(ub).rw = dxfElem(ub).rw
                        grElm(ub).rh = dxfElem(ub).rh
                        grElm(ub).cx = dxfElem(ub).cx - rLimArea.ix
                        grElm(ub).cy = dxfElem(ub).cy - rLimArea.iy
                        '1.2.0, Line
                    Case 1
                        ' Lines carry only end points, so no box or centre fields are copied for
                        ' them.
                        grElm(ub).sx = dxfElem(ub).sx - rLimArea.ix
                        grElm(ub).sy = dxfElem(ub).sy - rLimArea.iy
                        grElm(ub).ex = dxfElem(ub).ex - rLimArea.ix
                        grElm(ub).ey = dxfElem(ub).ey - rLimArea.iy
                    Case 2
                        ' Arcs get their end points as well as the full-circle box and centre
                        ' shifted.
                        grElm(ub).sx = dxfElem(ub).sx - rLimArea.ix
                        grElm(ub).sy = dxfElem(ub).sy - rLimArea.iy
                        grElm(ub).ex = dxfElem(ub).ex - rLimArea.ix
                        grElm(ub).ey = dxfElem(ub).ey - rLimArea.iy
                        grElm(ub).rx = dxfElem(ub).rx - rLimArea.ix
                        grElm(ub).ry = dxfElem(ub).ry - rLimArea.iy
                        grElm(ub).rw = dxfElem(ub).rw
                        grElm(ub).rh = dxfElem(ub).rh
                        grElm(ub).cx = dxfElem(ub).cx - rLimArea.ix
                        grElm(ub).cy = dxfElem(ub).cy - rLimArea.iy
                    Case 3
                        grElm(ub).rx = dxfElem(ub).rx - rLimArea.ix
                        grElm(ub).ry = dxfElem(ub).ry - rLimArea.iy
                        grElm(ub).rw = dxfElem(ub).rw
                        grElm(ub).rh = dxfElem(ub).rh
                        grElm(ub).cx = dxfElem(ub).cx - rLimArea.ix
                        grElm(ub).cy = dxfElem(ub).cy - rLimArea.iy
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Reads one POINT from the line after its name: Val parses each code line, ignoring
        ''' leading spaces, and for codes 8, 6, 62, 10 and 20 the next line is stored, while any
        ''' other code skips its value line. A 0 code ends the entity and its index is returned; the
        ''' loop also stops once cnt reaches the last index.
        ''' </summary>
        Public Function readPoint_new(ByVal filecol As Integer) As Integer
            Dim cnt As Integer
            Dim readline As String
            Dim rLimArea As rectPoint
            Dim cComp As New commonCalc.clsCommonCalc
            cnt = filecol + 1
            Do
                readline = dxfLines(cnt)
                dxfElem(ec).fl = 0
                dxfElem(ec).fi = 0
                If Val(readline) = 8 Then
                    cnt = cnt + 1
                    readline = dxfLines(cnt)
                    dxfElem(ec).la = readline
                ElseIf Val(readline) = 6 Then
                    cnt = cnt + 1
                    readline = dxfLines(cnt)
                    dxfElem(ec).va = readline
                ElseIf Val(readline) = 62 Then
                    cnt = cnt + 1
                    readline = dxfLines(cnt)
                    dxfElem(ec).co = Val(readline)
                ElseIf Val(readline) = 10 Then
                    cnt = cnt + 1
                    readline = dxfLines(cnt)
                    dxfElem(ec).sx = Val(readline)
                ElseIf Val(readline) = 20 Then
                    cnt = cnt + 1
                    readline = dxfLines(cnt)
                    dxfElem(ec).sy = Val(readline)
                ElseIf Val(readline) = 0 Then
                    Exit Do
                Else
                    cnt = cnt + 1
                    readline = dxfLines(cnt)
                End If
                ' This step runs after every branch, so a handled code has moved cnt past its
                ' value as well: two lines per pair.
                cnt = cnt + 1
            Loop While Not cnt = (dxfLines.Length - 1)
            ' The point becomes a circle of radius 1: cx, cy must take the read x, y before sx,
            ' sy, ex, ey are rewritten as the corners of the 2-by-2 box. Example: a point at (5,3)
            ' gets centre (5,3), corners (4,2) and (6,4), and le = 2π ≈ 6.283.
            dxfElem(ec).ex = dxfElem(ec).sx
            dxfElem(ec).ey = dxfElem(ec).sy
            dxfElem(ec).cx = dxfElem(ec).sx
            dxfElem(ec).cy = dxfElem(ec).sy
            dxfElem(ec).ra = 1
            dxfElem(ec).sx = dxfElem(ec).cx - dxfElem(ec).ra
            dxfElem(ec).sy = dxfElem(ec).cy - dxfElem(ec).ra
            dxfElem(ec).ex = dxfElem(ec).cx + dxfElem(ec).ra
            dxfElem(ec).ey = dxfElem(ec).cy + dxfElem(ec).ra
            dxfElem(ec).le = dxfElem(ec).ra * 2 * pi
            ' bx, by, tx, ty come from rectangSearchC; rx takes bx and ry takes ty, with rw and rh
            ' both set to the diameter, and zeroModi later shifts these.
            rLimArea = cComp.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty
            'for resize
            dxfElem(ec).rx = rLimArea.bx
            dxfElem(ec).ry = rLimArea.ty
            dxfElem(ec).rw = dxfElem(ec).ra * 2
            dxfElem(ec).rh = dxfElem(ec).ra * 2
            ' ec advances only after the slot is complete. When it reaches a multiple of 100 the
            ' array grows to upper bound ec + 100, so dxfElem(ec) exists for the next reader.
            ' Example: the initial ReDim gives indexes 0 to 100; after the 100th element ec is 100
            ' and the bound becomes 200.
            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)
            Return cnt
        End Function

        ''' <summary>
        ''' Same index protocol as readPoint_new, storing codes 10 and 20 as the start point and 11
        ''' and 21 as the end point, then storing LengthL, the Khantei result for (ey - sy, ex - sx)
        ''' and the rectangSearchL box. No rx, ry, rw or rh values are set for lines.
        ''' </summary>
        Private Function ReadLine_new(ByVal filecol As Integer) As Integer
            Dim cnt As Integer
            Dim readline As String
            Dim rLimArea As rectPoint
            Dim cComp As commonCalc.clsCommonCalc
            cnt = filecol + 1
            Do
                readline = dxfLines(cnt)
                dxfElem(ec).fi = 1
                Select Case Val(readline)
                    Case 8
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).la = readline
                    Case 6
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).va = readline
                    Case 62
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).co = Val(readline)
                    Case 10
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).sx = Val(readline)
                    Case 20
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).sy = Val(readline)
                    Case 11
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).ex = Val(readline)
                    Case 21
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).ey = Val(readline)
                    Case 0
                        Exit Do
                    Case Else
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                End Select
                cnt = cnt + 1
            Loop While Not cnt = (dxfLines.Length - 1)

            cComp = New commonCalc.clsCommonCalc
            dxfElem(ec).le = cComp.LengthL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
            dxfElem(ec).an = cComp.Khantei(dxfElem(ec).ey - dxfElem(ec).sy, dxfElem(ec).ex - dxfElem(ec).sx)
            rLimArea = cComp.rectangSearchL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty

            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)
            Return cnt
        End Function

        ''' <summary>
        ''' Reads centre (10, 20), radius (40) and start and end angles (50, 51), turning the angles
        ''' from degrees into radians as they are read. The steps after the loop arrange sa and ea
        ''' before the end points are computed, then le comes from LengthARC, bx to ty from the arc
        ''' box of rectangSearchA, and rx, ry, rw, rh from the full circle.
        ''' </summary>
        Private Function ReadARC_new(ByVal filecol As Integer) As Integer
            Dim cnt As Integer
            Dim readline As String
            Dim cComp As New commonCalc.clsCommonCalc
            Dim rLimArea As rectPoint
            cnt = filecol + 1
            Do
                readline = dxfLines(cnt)
                dxfElem(ec).fi = 2
                Select Case Val(readline)
                    Case 8
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).la = readline
                    Case 6
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).va = readline
                    Case 62
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).co = Val(readline)
                    Case 10
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).cx = Val(readline)
                    Case 20
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).cy = Val(readline)
                    Case 40
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).ra = Val(readline)
                    Case 50
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).sa = Val(readline) * pi / 180
                    Case 51
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).ea = Val(readline) * pi / 180
                    Case 0
                        Exit Do
                    Case Else
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                End Select
                cnt = cnt + 1
            Loop While Not cnt = (dxfLines.Length - 1)
            '開始角、終了角有無のチェック
            If dxfElem(ec).ea = 0 Then
                dxfElem(ec).ea = 2 * pi
            End If
            ' Both angles negative: both rise by 2π when sa < ea, otherwise only ea does. Example:
            ' -90 and -30 degrees become 270 and 330 degrees in radians.
            If (dxfElem(ec).sa < 0 And dxfElem(ec).ea < 0) Then
                If dxfElem(ec).sa < dxfElem(ec).ea Then
                    dxfElem(ec).sa = dxfElem(ec).sa + 2 * pi
                    dxfElem(ec).ea = dxfElem(ec).ea + 2 * pi
                Else
                    dxfElem(ec).sa = dxfElem(ec).sa
                    dxfElem(ec).ea = dxfElem(ec).ea + 2 * pi
                End If
            End If
            ' Both non-negative with sa above ea, so the arc passes 0 degrees: sa drops by 2π to
            ' lie below ea. Example: 270 and 90 degrees give sa = -π/2 and ea = π/2.
            If (dxfElem(ec).sa >= 0 And dxfElem(ec).ea > 0) Then
                If dxfElem(ec).sa > dxfElem(ec).ea Then
                    dxfElem(ec).sa = dxfElem(ec).sa - 2 * pi
                    dxfElem(ec).ea = dxfElem(ec).ea
                End If
            End If
            ' This test also sees the result of the step above. sa rises by 2π only when that
            ' still leaves it below ea; in the example above, -π/2 + 2π = 3π/2 is not below π/2,
            ' so sa stays -π/2.
            If (dxfElem(ec).sa < 0 And dxfElem(ec).ea > 0) Then
                If (dxfElem(ec).sa + 2 * pi) < dxfElem(ec).ea Then
                    dxfElem(ec).sa = dxfElem(ec).sa + 2 * pi
                    dxfElem(ec).ea = dxfElem(ec).ea
                Else
                    dxfElem(ec).sa = dxfElem(ec).sa
                    dxfElem(ec).ea = dxfElem(ec).ea
                End If
            End If
            ' A non-negative start with a negative end gets ea raised by 2π. Example: 30 and -30
            ' degrees give ea equal to 330 degrees in radians.
            If (dxfElem(ec).sa >= 0 And dxfElem(ec).ea < 0) Then
                dxfElem(ec).sa = dxfElem(ec).sa
                dxfElem(ec).ea = dxfElem(ec).ea + 2 * pi
            End If
            ' zahyouX and zahyouY turn each angle into a point on the circle, wrapping a negative
            ' angle by 2π first, so sa = -π/2 yields the point straight below the centre.
            dxfElem(ec).sx = zahyouX(dxfElem(ec).sa, dxfElem(ec).ra, dxfElem(ec).cx)
            dxfElem(ec).sy = zahyouY(dxfElem(ec).sa, dxfElem(ec).ra, dxfElem(ec).cy)
            dxfElem(ec).ex = zahyouX(dxfElem(ec).ea, dxfElem(ec).ra, dxfElem(ec).cx)
            dxfElem(ec).ey = zahyouY(dxfElem(ec).ea, dxfElem(ec).ra, dxfElem(ec).cy)
            dxfElem(ec).le = cComp.LengthARC(dxfElem(ec).sa, dxfElem(ec).ea, dxfElem(ec).ra)
            rLimArea = cComp.rectangSearchA(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra, dxfElem(ec).sa, dxfElem(ec).ea)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty
            ' This second call replaces rLimArea with the full-circle box only after bx to ty have
            ' taken the arc box.
            rLimArea = cComp.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
            'resize用
            dxfElem(ec).rx = rLimArea.bx
            dxfElem(ec).ry = rLimArea.ty
            dxfElem(ec).rw = dxfElem(ec).ra * 2
            dxfElem(ec).rh = dxfElem(ec).ra * 2
            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)

            Return cnt
        End Function

        ''' <summary>
        ''' Reads centre (10, 20) and radius (40) with the same index protocol, then stores the
        ''' square from centre minus radius to centre plus radius in sx, sy, ex, ey and the
        ''' circumference 2πr in le. Example: centre (0,0) and radius 2 give corners (-2,-2) and
        ''' (2,2) and le ≈ 12.566.
        ''' </summary>
        Private Function ReadCircle_new(ByVal filecol As Integer) As Integer

            Dim cnt As Integer
            Dim readline As String
            Dim rLimArea As rectPoint
            Dim cComp As New commonCalc.clsCommonCalc
            cnt = filecol + 1
            Do
                readline = dxfLines(cnt)
                dxfElem(ec).fi = 3
                Select Case Val(readline)
                    Case 8
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).la = readline
                    Case 6
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).va = readline
                    Case 62
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).co = Val(readline)
                    Case 10
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).cx = Val(readline)
                    Case 20
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).cy = Val(readline)
                    Case 40
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                        dxfElem(ec).ra = Val(readline)
                    Case 0
                        Exit Do
                    Case Else
                        cnt = cnt + 1
                        readline = dxfLines(cnt)
                End Select
                cnt = cnt + 1
            Loop While Not cnt = (dxfLines.Length - 1)
            dxfElem(ec).sx = dxfElem(ec).cx - dxfElem(ec).ra
            dxfElem(ec).sy = dxfElem(ec).cy - dxfElem(ec).ra
            dxfElem(ec).ex = dxfElem(ec).cx + dxfElem(ec).ra
            dxfElem(ec).ey = dxfElem(ec).cy + dxfElem(ec).ra
            dxfElem(ec).le = dxfElem(ec).ra * 2 * pi
            rLimArea = cComp.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty
            'for resize
            dxfElem(ec).rx = rLimArea.bx
            dxfElem(ec).ry = rLimArea.ty
            dxfElem(ec).rw = dxfElem(ec).ra * 2
            dxfElem(ec).rh = dxfElem(ec).ra * 2
            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)
            Return cnt
        End Function

        ''' <summary>
        ''' LineInput counterpart of readPoint_new with the same code handling; reading consumes the
        ''' lines, so the closing 0 line is taken here, and the loop also ends at end of file.
        ''' </summary>
        Public Sub readPoint(ByVal fileNo As Integer)
            Dim readline As String
            Dim rLimArea As rectPoint
            Dim cComp As New commonCalc.clsCommonCalc
            Do
                readline = LineInput(fileNo)
                dxfElem(ec).fl = 0
                dxfElem(ec).fi = 0
                If Val(readline) = 8 Then
                    readline = LineInput(fileNo)
                    dxfElem(ec).la = readline
                ElseIf Val(readline) = 6 Then
                    readline = LineInput(fileNo)
                    dxfElem(ec).va = readline
                ElseIf Val(readline) = 62 Then
                    readline = LineInput(fileNo)
                    dxfElem(ec).co = Val(readline)
                ElseIf Val(readline) = 10 Then
                    readline = LineInput(fileNo)
                    dxfElem(ec).sx = Val(readline)
                ElseIf Val(readline) = 20 Then
                    readline = LineInput(fileNo)
                    dxfElem(ec).sy = Val(readline)
                ElseIf Val(readline) = 0 Then
                    Exit Do
                Else
                    readline = LineInput(fileNo)
                End If
            Loop While Not EOF(fileNo)
            dxfElem(ec).ex = dxfElem(ec).sx
            dxfElem(ec).ey = dxfElem(ec).sy
            dxfElem(ec).cx = dxfElem(ec).sx
            dxfElem(ec).cy = dxfElem(ec).sy
            dxfElem(ec).ra = 1
            dxfElem(ec).sx = dxfElem(ec).cx - dxfElem(ec).ra
            dxfElem(ec).sy = dxfElem(ec).cy - dxfElem(ec).ra
            dxfElem(ec).ex = dxfElem(ec).cx + dxfElem(ec).ra
            dxfElem(ec).ey = dxfElem(ec).cy + dxfElem(ec).ra
            dxfElem(ec).le = dxfElem(ec).ra * 2 * pi
            rLimArea = cComp.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty
            'for resize
            dxfElem(ec).rx = rLimArea.bx
            dxfElem(ec).ry = rLimArea.ty
            dxfElem(ec).rw = dxfElem(ec).ra * 2
            dxfElem(ec).rh = dxfElem(ec).ra * 2
            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)

        End Sub

        ''' <summary>
        ''' LineInput counterpart of ReadLine_new with the same codes and derived values; the 0 line
        ''' is consumed here, so readDxf's next LineInput returns the following entity name.
        ''' </summary>
        Private Sub ReadLine(ByVal fileNo As Integer)
            Dim readline As String
            Dim rLimArea As rectPoint
            Dim cComp As commonCalc.clsCommonCalc
            Do
                readline = LineInput(fileNo)
                dxfElem(ec).fi = 1
                Select Case Val(readline)
                    Case 8
                        readline = LineInput(fileNo)
                        dxfElem(ec).la = readline
                    Case 6
                        readline = LineInput(fileNo)
                        dxfElem(ec).va = readline
                    Case 62
                        readline = LineInput(fileNo)
                        dxfElem(ec).co = Val(readline)
                    Case 10
                        readline = LineInput(fileNo)
                        dxfElem(ec).sx = Val(readline)
                    Case 20
                        readline = LineInput(fileNo)
                        dxfElem(ec).sy = Val(readline)
                    Case 11
                        readline = LineInput(fileNo)
                        dxfElem(ec).ex = Val(readline)
                    Case 21
                        readline = LineInput(fileNo)
                        dxfElem(ec).ey = Val(readline)
                    Case 0
                        Exit Do
                    Case Else
                        readline = LineInput(fileNo)
                End Select
            Loop While Not EOF(fileNo)

            cComp = New commonCalc.clsCommonCalc
            dxfElem(ec).le = cComp.LengthL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
            dxfElem(ec).an = cComp.Khantei(dxfElem(ec).ey - dxfElem(ec).sy, dxfElem(ec).ex - dxfElem(ec).sx)
            rLimArea = cComp.rectangSearchL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty

            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)
        End Sub

        ''' <summary>
        ''' LineInput counterpart of ReadARC_new; the angle steps after the loop repeat the same
        ''' sequence, so a change there has to be made in both methods for the two parse paths to
        ''' give the same arcs.
        ''' </summary>
        Private Sub ReadARC(ByVal fileNo As Integer)
            Dim readline As String
            Dim rLimArea As rectPoint
            Dim cComp As New commonCalc.clsCommonCalc
            Do
                readline = LineInput(fileNo)
                dxfElem(ec).fi = 2
                Select Case Val(readline)
                    Case 8
                        readline = LineInput(fileNo)
                        dxfElem(ec).la = readline
                    Case 6
                        readline = LineInput(fileNo)
                        dxfElem(ec).va = readline
                    Case 62
                        readline = LineInput(fileNo)
                        dxfElem(ec).co = Val(readline)
                    Case 10
                        readline = LineInput(fileNo)
                        dxfElem(ec).cx = Val(readline)
                    Case 20
                        readline = LineInput(fileNo)
                        dxfElem(ec).cy = Val(readline)
                    Case 40
                        readline = LineInput(fileNo)
                        dxfElem(ec).ra = Val(readline)
                    Case 50
                        readline = LineInput(fileNo)
                        dxfElem(ec).sa = Val(readline) * pi / 180
                    Case 51
                        readline = LineInput(fileNo)
                        dxfElem(ec).ea = Val(readline) * pi / 180
                    Case 0
                        Exit Do
                    Case Else
                        readline = LineInput(fileNo)
                End Select
            Loop While Not EOF(fileNo)
            '開始角、終了角有無のチェック
            If dxfElem(ec).ea = 0 Then
                dxfElem(ec).ea = 2 * pi
            End If
            If (dxfElem(ec).sa < 0 And dxfElem(ec).ea < 0) Then
                If dxfElem(ec).sa < dxfElem(ec).ea Then
                    dxfElem(ec).sa = dxfElem(ec).sa + 2 * pi
                    dxfElem(ec).ea = dxfElem(ec).ea + 2 * pi
                Else
                    dxfElem(ec).sa = dxfElem(ec).sa
                    dxfElem(ec).ea = dxfElem(ec).ea + 2 * pi
                End If
            End If
            If (dxfElem(ec).sa >= 0 And dxfElem(ec).ea > 0) Then
                If dxfElem(ec).sa > dxfElem(ec).ea Then
                    dxfElem(ec).sa = dxfElem(ec).sa - 2 * pi
                    dxfElem(ec).ea = dxfElem(ec).ea
                End If
            End If
            If (dxfElem(ec).sa < 0 And dxfElem(ec).ea > 0) Then
                If (dxfElem(ec).sa + 2 * pi) < dxfElem(ec).ea Then
                    dxfElem(ec).sa = dxfElem(ec).sa + 2 * pi
                    dxfElem(ec).ea = dxfElem(ec).ea
                Else
                    dxfElem(ec).sa = dxfElem(ec).sa
                    dxfElem(ec).ea = dxfElem(ec).ea
                End If
            End If
            If (dxfElem(ec).sa >= 0 And dxfElem(ec).ea < 0) Then
                dxfElem(ec).sa = dxfElem(ec).sa
                dxfElem(ec).ea = dxfElem(ec).ea + 2 * pi
            End If

            dxfElem(ec).sx = zahyouX(dxfElem(ec).sa, dxfElem(ec).ra, dxfElem(ec).cx)
            dxfElem(ec).sy = zahyouY(dxfElem(ec).sa, dxfElem(ec).ra, dxfElem(ec).cy)
            dxfElem(ec).ex = zahyouX(dxfElem(ec).ea, dxfElem(ec).ra, dxfElem(ec).cx)
            dxfElem(ec).ey = zahyouY(dxfElem(ec).ea, dxfElem(ec).ra, dxfElem(ec).cy)
            dxfElem(ec).le = cComp.LengthARC(dxfElem(ec).sa, dxfElem(ec).ea, dxfElem(ec).ra)
            rLimArea = cComp.rectangSearchA(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra, dxfElem(ec).sa, dxfElem(ec).ea)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty
            rLimArea = cComp.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
            'resize用
            dxfElem(ec).rx = rLimArea.bx
            dxfElem(ec).ry = rLimArea.ty
            dxfElem(ec).rw = dxfElem(ec).ra * 2
            dxfElem(ec).rh = dxfElem(ec).ra * 2
            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)
        End Sub

        ''' <summary>
        ''' LineInput counterpart of ReadCircle_new, producing the same box, length and resize
        ''' fields from codes 10, 20 and 40.
        ''' </summary>
        Private Sub ReadCircle(ByVal fileNo As Integer)
            Dim readline As String
            Dim rLimArea As rectPoint
            Dim cComp As New commonCalc.clsCommonCalc
            Do
                readline = LineInput(fileNo)
                dxfElem(ec).fi = 3
                Select Case Val(readline)
                    Case 8
                        readline = LineInput(fileNo)
                        dxfElem(ec).la = readline
                    Case 6
                        readline = LineInput(fileNo)
                        dxfElem(ec).va = readline
                    Case 62
                        readline = LineInput(fileNo)
                        dxfElem(ec).co = Val(readline)
                    Case 10
                        readline = LineInput(fileNo)
                        dxfElem(ec).cx = Val(readline)
                    Case 20
                        readline = LineInput(fileNo)
                        dxfElem(ec).cy = Val(readline)
                    Case 40
                        readline = LineInput(fileNo)
                        dxfElem(ec).ra = Val(readline)
                    Case 0
                        Exit Do
                    Case Else
                        readline = LineInput(fileNo)
                End Select
            Loop While Not EOF(fileNo)
            dxfElem(ec).sx = dxfElem(ec).cx - dxfElem(ec).ra
            dxfElem(ec).sy = dxfElem(ec).cy - dxfElem(ec).ra
            dxfElem(ec).ex = dxfElem(ec).cx + dxfElem(ec).ra
            dxfElem(ec).ey = dxfElem(ec).cy + dxfElem(ec).ra
            dxfElem(ec).le = dxfElem(ec).ra * 2 * pi
            rLimArea = cComp.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
            dxfElem(ec).bx = rLimArea.bx
            dxfElem(ec).by = rLimArea.by
            dxfElem(ec).tx = rLimArea.tx
            dxfElem(ec).ty = rLimArea.ty
            'for resize
            dxfElem(ec).rx = rLimArea.bx
            dxfElem(ec).ry = rLimArea.ty
            dxfElem(ec).rw = dxfElem(ec).ra * 2
            dxfElem(ec).rh = dxfElem(ec).ra * 2
            ec = ec + 1
            If (ec Mod 100) = 0 Then ReDim Preserve dxfElem(ec + 100)
        End Sub

        ''' <summary>
        ''' Returns centerX + Hankei·cos(Kakudo), worked out per quadrant with shifted sines and
        ''' cosines and exact values at π/2 and 3π/2; Kakudo must lie between -2π and 2π for a
        ''' branch to apply, a negative angle being wrapped once by 2π. Example: Kakudo = 3π/4,
        ''' Hankei 2, centerX 0 takes the second branch: 0 - 2·sin(π/4) ≈ -1.414, which equals
        ''' 2·cos(135°).
        ''' </summary>
        Private Function zahyouX(ByVal Kakudo As Double, ByVal Hankei As Double, ByVal centerX As Double) As Double
            If Kakudo < 0 Then Kakudo = (2 * pi) + Kakudo
            If (Kakudo >= 0) And (Kakudo < (pi / 2)) Then
                zahyouX = centerX + Hankei * Math.Cos(Kakudo)
            ElseIf Kakudo = pi / 2 Then
                zahyouX = centerX
            ElseIf (Kakudo > (pi / 2)) And (Kakudo < (pi)) Then
                zahyouX = centerX - Hankei * Math.Sin(Kakudo - (pi / 2))
            ElseIf (Kakudo >= (pi)) And (Kakudo < (3 * pi) / 2) Then
                zahyouX = centerX - Hankei * Math.Cos(Kakudo - (pi))
            ElseIf Kakudo = (3 * pi) / 2 Then
                zahyouX = centerX
            ElseIf (Kakudo > (3 * pi) / 2) And (Kakudo <= (2 * pi)) Then
                zahyouX = centerX + Hankei * Math.Sin(Kakudo - (3 * pi) / 2)
            End If
        End Function

        ''' <summary>
        ''' Returns centerY + Hankei·sin(Kakudo) by the same quadrant split and range as zahyouX.
        ''' Example: Kakudo = 5π/4, Hankei 2, centerY 1 gives 1 - 2·sin(π/4) ≈ -0.414.
        ''' </summary>
        Private Function zahyouY(ByVal Kakudo As Double, ByVal Hankei As Double, ByVal centerY As Double) As Double
            If Kakudo < 0 Then Kakudo = (2 * pi) + Kakudo
            If (Kakudo >= 0) And (Kakudo < pi / 2) Then
                zahyouY = centerY + (Hankei * Math.Sin(Kakudo))
            ElseIf Kakudo = pi / 2 Then
                zahyouY = centerY + Hankei
            ElseIf ((Kakudo > (pi / 2)) And (Kakudo < pi)) Then
                zahyouY = centerY + Hankei * Math.Cos(Kakudo - (pi / 2))
            ElseIf ((Kakudo >= pi) And (Kakudo < ((3 * pi) / 2))) Then
                zahyouY = centerY - Hankei * Math.Sin(Kakudo - pi)
            ElseIf Kakudo = ((3 * pi) / 2) Then
                zahyouY = centerY - Hankei
            ElseIf ((Kakudo > ((3 * pi) / 2)) And (Kakudo <= 2 * pi)) Then
                zahyouY = centerY - Hankei * Math.Cos(Kakudo - ((3 * pi) / 2))
            End If
        End Function

    End Class

    Private Structure poleExp
        Public x As Double
        Public y As Double
        Public ex As Boolean
    End Structure

End Module
