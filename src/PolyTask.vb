Option Strict Off
Option Explicit On

Module PolyTask
    ''' <summary>
    ''' One vertex of the polyline being read. readVertex sets X and Y from codes 10 and 20 and bu
    ''' from code 42; bu is reset to 0 for each vertex, so a vertex without code 42 starts a
    ''' straight segment. fit becomes 1 only when the vertex's code 70 value is exactly 1.
    ''' </summary>
    Private Structure rootData
        Dim X As Double
        Dim Y As Double
        Dim bu As Double
        Dim fit As Integer
    End Structure

    ''' <summary>
    ''' Reader state. In polyInfo, la holds the code 8 text and cl is set when the header's code 70
    ''' value is exactly 1. readVertex returns one of these with lc as the dxfLines index where it
    ''' stopped, ef set when SEQEND follows the vertex, and bf set when the vertex had any code 42
    ''' line.
    ''' </summary>
    Private Structure polCont
        Dim lc As Integer
        Dim cl As Boolean 'closed flug
        Dim la As String
        Dim ef As Boolean
        Dim bf As Boolean
    End Structure

    ''' <summary>
    ''' A candidate point for the middle of a merged arc: its coordinates and le, which is how far
    ''' its position along the run's summed ci lies from half that sum. Kukei and Gousei pick the
    ''' candidate with the smallest le as the third point of the new arc.
    ''' </summary>
    Private Structure pointInfo
        Dim x As Double
        Dim y As Double
        Dim le As Double
    End Structure

    ''' <summary>
    ''' One straight segment between consecutive vertices, as makeElement sees it. lo is LengthL of
    ''' its ends. fbu and bbu are bulge estimates taken from the circle data cir_3Point returns for
    ''' the bend at its start vertex and at its end vertex, each scaled by this segment's share of
    ''' the two-segment length. bu is their mean and decides between line and arc.
    ''' </summary>
    Private Structure newPolyData
        Dim la As String
        Dim sx As Double
        Dim sy As Double
        Dim ex As Double
        Dim ey As Double
        Dim lo As Double
        Dim bu As Double
        Dim fbu As Double
        Dim bbu As Double
        Dim an As Integer
    End Structure

    ''' <summary>
    ''' Tuning values that each reader sets before it starts. getElement and Kukei use ra as the
    ''' relative radius tolerance. getElement uses [of] as the allowed centre distance, as a
    ''' fraction of the radius, and mo multiplies the mean radius it passes to Gousei. addElm and
    ''' stock1 compare radii against li. [of] is bracketed because Of is a Visual Basic keyword.
    ''' </summary>
    Private Structure convValue
        Dim ra As Single
        Dim [of] As Single
        Dim mo As Short
        Dim li As Short
    End Structure

    ''' <summary>
    ''' Vertices of the current polyline at indexes 0..vercnt-1. The readers ReDim it to 0..3000
    ''' before and after each polyline, which clears the old vertices; readVertex stops the program
    ''' when vercnt passes 3000.
    ''' </summary>
    Private polyElement() As rootData
    ''' <summary>
    ''' Per-segment scratch for makeElement, indexed by cnt. It is never cleared between polylines,
    ''' but makeElement writes each field it reads for the current polyline earlier in the same
    ''' call, so stale records are never used.
    ''' </summary>
    Private newElement(3000) As newPolyData

    ''' <summary>
    ''' Header data of the polyline being read: its layer text and closed flag. Both readers clear
    ''' cl at their start and after each finished polyline. la is only replaced when a code 8 line
    ''' is read, so a polyline without one keeps the previous polyline's layer.
    ''' </summary>
    Dim polyInfo As polCont
    ''' <summary>
    ''' Output of makeElement on the smoothing route, one record per segment at indexes 0..cnt-1,
    ''' with fi 1 for a straight segment and 2 for an arc. It is not cleared between polylines, so
    ''' only indexes below cnt belong to the current one.
    ''' </summary>
    Private transElement(3000) As Module1.drawData
    ''' <summary>
    ''' Elements that addElm copies to dxfElem, at indexes 0..outCnt-1. On the smoothing route Mama
    ''' and Gousei append to it and Kukei may fold its last record into the first; on the direct
    ''' route changeElement1 fills it.
    ''' </summary>
    Private outElement(3000) As Module1.drawData
    ''' <summary>
    ''' Second-stage buffer filled by Mama2 and Gousei2 and counted by collCnt. stock1 writes it
    ''' out, and addElm reads its radius at the same index as outElement when choosing between line
    ''' and arc output.
    ''' </summary>
    Private collElement(3000) As Module1.drawData
    Private convInfo As convValue
    'written shape buffer
    Private outCnt As Integer 'circle and arc second data counter
    ''' <summary>
    ''' Number of records in collElement; the smoothing route resets it together with collElement
    ''' after each polyline.
    ''' </summary>
    Private collCnt As Integer

    ''' <summary>
    ''' Number of vertices kept in polyElement. readVertex advances it for every vertex except one
    ''' that repeats the previous vertex exactly.
    ''' </summary>
    Private vercnt As Integer 'vertex count
    ''' <summary>
    ''' Number of records that makeElement put in transElement on the smoothing route, or that
    ''' changeElement1 put in outElement on the direct route, where the reader copies it into outCnt
    ''' before writing.
    ''' </summary>
    Private cnt As Integer 'data counter
    '書き込みラインを格納する領域
    Public lastElement(17, 5000) As String
    ''' <summary>
    ''' Next free column in lastElement; makeLine and makeARC stop the program once it passes 5000.
    ''' </summary>
    Public hndCnt As Integer

    ''' <summary>
    ''' The class has no fields of its own: every method works on the module-level buffers and
    ''' counters, so all instances share one state and polylines must be read one at a time.
    ''' </summary>
    Class clsPolyTask
        ''' <summary>
        ''' Reads a polyline's header group codes with LineInput from the open file fileNo until
        ''' EOF, then takes the same two routes as readPolyline_new. Its smoothing route merges arcs
        ''' with getElement, which uses the convInfo tolerances, instead of getElement2.
        ''' </summary>
        Public Sub readPolyline(ByVal fileNo As Integer)
            Dim someStr As String
            Dim someVal As Double
            Static wpolCont As polCont
            ' oneMore starts each polyline from the setting and is set by a bulge seen in it. Either
            ' sends the polyline the direct route.
            Static oneMore As Boolean = False
            Dim speedMode As Boolean
            ' Any value put in convInfo before the call is overwritten here, so the tolerances are
            ' the same for every polyline.
            convInfo.ra = 0.3
            convInfo.of = 0.5
            convInfo.mo = 1
            convInfo.li = 1000
            ' GetSetting returns the stored text, or False when nothing is stored, and with Option
            ' Strict Off it is converted to Boolean. A stored True makes oneMore False, which is
            ' the only way into the smoothing route.
            speedMode = GetSetting("DXF_Retriever", "output", "smorthing", False)
            oneMore = Not speedMode
            ' Clears vertex storage before the first vertex. vercnt is expected to be 0 here, as
            ' the finish of the previous polyline leaves it.
            ReDim polyElement(3000)
            polyInfo.cl = False
            Do
                someStr = LineInput(fileNo)
                ' Val reads the leading number of the group code line, so a line such as " 8"
                ' gives 8. A line with no leading number gives 0 and takes the code 0 branch.
                someVal = Val(someStr)
                If someVal = 8 Then
                    someStr = LineInput(fileNo)
                    polyInfo.la = someStr
                ElseIf someVal = 70 Then
                    someStr = LineInput(fileNo)
                    ' Only a flag value of exactly 1 marks the polyline closed; 0 or any other
                    ' value leaves cl False.
                    If Val(someStr) = 1 Then
                        polyInfo.cl = True
                    End If
                ElseIf someVal = 0 Then
                    someStr = LineInput(fileNo)
                    If someStr = "VERTEX" Then
                        ' Each pass reads up to two vertices. When the first read already meets
                        ' SEQEND the second is skipped, and ef then finishes the polyline below.
                        Do
                            wpolCont = readVertex(fileNo)
                            If wpolCont.bf Then oneMore = wpolCont.bf
                            If Not wpolCont.ef = True Then
                                wpolCont = readVertex(fileNo)
                                If wpolCont.bf Then oneMore = wpolCont.bf
                            End If
                            ' Smoothing route, taken only when the setting asked for it and no
                            ' vertex so far had a bulge code. The buffers and counters are cleared
                            ' afterwards so that the next polyline starts at index 0.
                            If oneMore = False And wpolCont.ef = True Then
                                makeElement()
                                Call getElement()
                                Kukei()
                                Call writePolyline()
                                ReDim polyElement(3000)
                                ReDim outElement(3000)
                                ReDim collElement(3000)
                                vercnt = 0
                                cnt = 0
                                polyInfo.cl = False
                                outCnt = 0
                                collCnt = 0
                                Exit Sub
                            ElseIf wpolCont.ef = True Then
                                changeElement1()
                                outCnt = cnt
                                Call writePolyline()
                                ReDim polyElement(3000)
                                ReDim outElement(3000)
                                vercnt = 0
                                cnt = 0
                                outCnt = 0
                                polyInfo.cl = False
                                Exit Sub
                            End If
                        Loop Until EOF(fileNo)
                    End If
                Else
                    ' Any other group code: its value line is consumed so that the next read is a
                    ' code line again.
                    someStr = LineInput(fileNo)
                End If
            Loop Until EOF(fileNo)
        End Sub

        ''' <summary>
        ''' Reads one POLYLINE entity from dxfLines and returns the index of the last line it
        ''' consumed, so the caller can go on from there. After a finished polyline this is the
        ''' SEQEND name line. filecol is the index of the line just before the entity's first group
        ''' code. The entity's elements are appended to dxfElem through writePolyline.
        ''' </summary>
        Public Function readPolyline_new(ByVal filecol As Integer) As Integer
            Dim someStr As String
            Dim someVal As Double
            ' Static, but each use follows a fresh readVertex result, so nothing carries over
            ' between calls.
            Static wpolCont As polCont
            ' oneMore starts each polyline from the setting and is set by a bulge seen in it.
            Static oneMore As Boolean = False
            Dim speedMode As Boolean

            ' Step past the line at filecol so that the first read is a group code.
            filecol = filecol + 1
            convInfo.ra = 0.3
            convInfo.of = 0.5
            convInfo.mo = 1
            convInfo.li = 1000
            speedMode = GetSetting("DXF_Retriever", "output", "smorthing", False)
            oneMore = Not speedMode
            ReDim polyElement(3000)
            polyInfo.cl = False
            Do
                ' Each pass reads a code line at filecol. Branches that read a value move filecol
                ' onto it, and the step at the end of the pass moves on to the next code line.
                someStr = dxfLines(filecol)
                someVal = Val(someStr)
                If someVal = 8 Then
                    filecol = filecol + 1
                    someStr = dxfLines(filecol)
                    ' The layer text is kept as read, with no trimming.
                    polyInfo.la = someStr
                ElseIf someVal = 70 Then
                    filecol = filecol + 1
                    someStr = dxfLines(filecol)
                    If Val(someStr) = 1 Then
                        polyInfo.cl = True
                    End If
                ElseIf someVal = 0 Then
                    filecol = filecol + 1
                    ' An entity name other than VERTEX falls through and is skipped like any other
                    ' value line.
                    someStr = dxfLines(filecol)
                    If someStr = "VERTEX" Then
                        Do
                            ' readVertex is handed the index of the VERTEX name line. It returns
                            ' in lc the index of the name line that follows the vertex (the next
                            ' VERTEX or SEQEND), so feeding lc back starts the next vertex there.
                            wpolCont = readVertex(filecol)
                            filecol = wpolCont.lc
                            ' Once any vertex has had a bulge code, oneMore stays True for the
                            ' rest of this polyline; the next call sets it again from the setting.
                            If wpolCont.bf Then oneMore = wpolCont.bf
                            If Not wpolCont.ef = True Then
                                wpolCont = readVertex(filecol)
                                filecol = wpolCont.lc
                                If wpolCont.bf Then oneMore = wpolCont.bf
                            End If
                            ' The calls run in this order because each reads what the previous one
                            ' wrote. makeElement fills transElement and cnt, getElement2 moves
                            ' them into outElement and outCnt, Kukei may fold the last outElement
                            ' into the first and lower outCnt, and writePolyline appends
                            ' outElement 0..outCnt-1 to dxfElem.
                            If oneMore = False And wpolCont.ef = True Then
                                makeElement()
                                Call getElement2()
                                Kukei()
                                Call writePolyline()
                                ' newElement and transElement are not cleared here; the next
                                ' polyline rewrites them from index 0 once cnt is back at 0.
                                ReDim polyElement(3000)
                                ReDim outElement(3000)
                                ReDim collElement(3000)
                                vercnt = 0
                                cnt = 0
                                polyInfo.cl = False
                                outCnt = 0
                                collCnt = 0
                                Return filecol
                            ElseIf wpolCont.ef = True Then
                                changeElement1()
                                ' changeElement1 counts outElement in cnt, and addElm reads outCnt.
                                outCnt = cnt
                                Call writePolyline()
                                ReDim polyElement(3000)
                                ReDim outElement(3000)
                                vercnt = 0
                                cnt = 0
                                outCnt = 0
                                polyInfo.cl = False
                                Return filecol
                            End If

                        Loop Until filecol = dxfLines.Length - 1
                    End If
                Else
                    ' Any other group code: consume its value line.
                    filecol = filecol + 1
                    someStr = dxfLines(filecol)
                End If
                ' Move from the last line read to the next code line.
                filecol = filecol + 1
            Loop Until filecol = dxfLines.Length - 1
            Return filecol
        End Function

        ''' <summary>
        ''' Reads the group codes of one vertex from dxfLines, starting at the line after cathCol,
        ''' into polyElement(vercnt). It stops on a 0 code naming VERTEX or SEQEND, leaving lc on
        ''' that name line, and then advances vercnt unless the vertex repeated the previous one. A
        ''' 0 code naming any other entity is passed over and reading goes on. On ENDSEC it returns
        ''' at once without advancing vercnt and with ef False.
        ''' </summary>
        Private Function readVertex(ByVal cathCol As Integer) As polCont
            Dim wstorageVal As Double
            Dim someStr As String
            Dim wpoly As polCont
            ' preX and preY are Static. The first vertex of a polyline (vercnt 0) is never taken
            ' for a repeat, so only a vertex equal to the one before it in the same polyline is.
            Static preX As Double
            Static preY As Double
            ' Set to 1 when X matches the previous vertex and to 2 when Y then matches as well;
            ' only 2 counts as a repeat. This depends on code 10 coming before code 20 within the
            ' vertex.
            Dim juplecntX As Integer = 0
            wpoly.ef = False
            ' bu and fit are cleared because the slot may already hold data: after a repeated
            ' vertex, the next vertex is written into the same slot.
            polyElement(vercnt).bu = 0
            polyElement(vercnt).fit = 0

            Do
                cathCol = cathCol + 1
                someStr = dxfLines(cathCol)
                wstorageVal = Val(someStr)
                If wstorageVal = 10 Then
                    cathCol = cathCol + 1
                    someStr = dxfLines(cathCol)
                    polyElement(vercnt).X = Val(someStr)
                    If vercnt > 0 And preX = polyElement(vercnt).X Then
                        juplecntX = 1
                    End If
                    preX = polyElement(vercnt).X
                ElseIf wstorageVal = 20 Then
                    cathCol = cathCol + 1
                    someStr = dxfLines(cathCol)
                    polyElement(vercnt).Y = Val(someStr)
                    ' Example: a previous vertex (5, 7) and this vertex (5, 7) give 2, and the
                    ' slot is reused. A vertex at (5, 8) leaves the count at 1 and is kept.
                    If juplecntX = 1 And preY = polyElement(vercnt).Y Then
                        juplecntX = juplecntX + 1
                    End If
                    preY = polyElement(vercnt).Y
                ElseIf wstorageVal = 42 Then
                    ' Any code 42 line sets bf, even one whose value is 0, so such a vertex still
                    ' sends the polyline down the direct route.
                    wpoly.bf = True
                    cathCol = cathCol + 1
                    someStr = dxfLines(cathCol)
                    polyElement(vercnt).bu = Val(someStr)
                ElseIf wstorageVal = 70 Then
                    cathCol = cathCol + 1
                    someStr = dxfLines(cathCol)
                    ' fit gets 1 only when the value is exactly 1; other flag values leave it 0.
                    If Val(someStr) = 1 Then
                        polyElement(vercnt).fit = Val(someStr)
                    End If
                ElseIf wstorageVal = 0 Then '次のレコードに入ったかの判定
                    cathCol = cathCol + 1
                    someStr = dxfLines(cathCol)
                    If someStr = "VERTEX" Then '次のレコードがvertexだった場合
                        Exit Do
                    ElseIf someStr = "ENDSEC" Then '次のレコードがendsecだった場合、
                        wpoly.lc = cathCol
                        Return wpoly
                    ElseIf someStr = "SEQEND" Then '次のレコードがseqendだった場合(ここしか実際ない)
                        wpoly.ef = True
                        Exit Do
                    End If
                Else '所望レコードまで読み飛ばす場合
                    cathCol = cathCol + 1
                    someStr = dxfLines(cathCol)
                    someStr = someStr
                End If
            Loop Until cathCol = (dxfLines.Length - 1)
            ' A repeated vertex leaves vercnt unchanged, so the next vertex overwrites its slot
            ' and the shape keeps one copy of the point.
            If juplecntX = 2 Then
                vercnt = vercnt
            Else
                vercnt = vercnt + 1
            End If
            ' polyElement ends at index 3000. Once vercnt passes 3000, a message box is shown and
            ' End stops the whole program before any vertex is written beyond that index.
            If vercnt > 3000 Then
                MsgBox("VERTEXの数が予定数を越えました。", , "フローエラー　DXFレトリバー")
                End
            End If
            ' lc is the index of the VERTEX or SEQEND name line, or the last index if the lines
            ' ran out first.
            wpoly.lc = cathCol
            Return wpoly
        End Function

        ''' <summary>
        ''' Smoothing step: replaces each straight segment by a line or by an arc whose bulge is
        ''' estimated from the circles through neighbouring vertices, so a run of short chords along
        ''' a curve becomes arcs. Results go to transElement 0..cnt-1 for getElement and
        ''' getElement2, and cnt is expected to be 0 on entry.
        ''' </summary>
        Private Sub makeElement()
            'VERTEXレコードから2点間の出力要素を
            'transElementバッファに格納する
            Dim oneVirtual As threePntData
            Dim twoVirtual As threePntData
            Dim ccnt As Integer
            Dim threePnt As New threePoint.clsThreePoint
            Dim DX As New DxfConv.clsDxfConv
            Dim CC As New commonCalc.clsCommonCalc
            Dim vera2 As Double
            Dim vera1 As Double
            ' With two vertices there is no bend to estimate from, so the single segment is
            ' written straight into transElement(0) as a line; ccnt is still 0 at this point.
            If vercnt = 2 Then 'bottom2 point
                transElement(ccnt).fl = 0
                transElement(ccnt).fi = 1
                transElement(ccnt).la = ""
                transElement(ccnt).va = ""
                transElement(ccnt).co = 0
                transElement(ccnt).sx = polyElement(ccnt).X
                transElement(ccnt).sy = polyElement(ccnt).Y
                transElement(ccnt).mx = (polyElement(ccnt).X + polyElement(ccnt + 1).X) / 2
                transElement(ccnt).my = (polyElement(ccnt).Y + polyElement(ccnt + 1).Y) / 2
                transElement(ccnt).ex = polyElement(ccnt + 1).X
                transElement(ccnt).ey = polyElement(ccnt + 1).Y
                transElement(ccnt).cx = 0
                transElement(ccnt).cy = 0
                transElement(ccnt).sa = 0
                transElement(ccnt).ea = 0
                transElement(ccnt).ra = 0
                transElement(ccnt).le = 0
                transElement(ccnt).an = 0
                transElement(ccnt).bu = 0
                transElement(ccnt).la = "1"
                transElement(ccnt).va = "CONTINUOUS"
                transElement(ccnt).co = 1
                cnt = 1
                Exit Sub
            ElseIf vercnt = 1 Then
                Exit Sub
            End If

            ' One pass per segment from ccnt to ccnt+1. The first segment only looks ahead to the
            ' next vertex, the last only looks back to the previous one, and the others look both
            ' ways.
            For ccnt = 0 To vercnt - 2
                If ccnt = 0 Then
                    newElement(cnt).sx = polyElement(ccnt).X
                    newElement(cnt).sy = polyElement(ccnt).Y
                    newElement(cnt).ex = polyElement(ccnt + 1).X
                    newElement(cnt).ey = polyElement(ccnt + 1).Y
                    newElement(cnt).lo = CC.LengthL(polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y)
                    newElement(cnt).bu = 0
                    newElement(cnt).fbu = 0

                    ' The circle through vertices 0, 1 and 2 is the bend at the first segment's
                    ' end. No vertex lies before the first segment, so its fbu stays 0.
                    oneVirtual = threePnt.cir_3Point(polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y, polyElement(ccnt + 2).X, polyElement(ccnt + 2).Y)
                    vera2 = CC.LengthL(polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y, polyElement(ccnt + 2).X, polyElement(ccnt + 2).Y)
                    ' The bend's bulge is shared between the two segments by length. Example: lo
                    ' 3, next segment 1 and bulge 0.4 give bbu 0.4 * 3 / 4 = 0.3.
                    newElement(cnt).bbu = oneVirtual.bu * newElement(cnt).lo / (newElement(cnt).lo + vera2)
                    newElement(cnt).an = oneVirtual.va

                ElseIf ccnt = vercnt - 2 Then 'vertexの数は2以上だからccntが0だった場合は条件は成立していることになる 従ってelse以下はccnt=1を頭とした時の場合のことだ。
                    newElement(cnt).sx = polyElement(ccnt).X
                    newElement(cnt).sy = polyElement(ccnt).Y
                    newElement(cnt).ex = polyElement(ccnt + 1).X
                    newElement(cnt).ey = polyElement(ccnt + 1).Y
                    newElement(cnt).lo = CC.LengthL(polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y)
                    newElement(cnt).bu = 0

                    ' The circle through ccnt-1, ccnt and ccnt+1 is the bend at this segment's
                    ' start. No vertex lies after the last segment, so its bbu is 0.
                    oneVirtual = threePnt.cir_3Point(polyElement(ccnt - 1).X, polyElement(ccnt - 1).Y, polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y)
                    ' The other share is the previous segment's lo, which was written one pass
                    ' earlier.
                    newElement(cnt).fbu = oneVirtual.bu * newElement(cnt).lo / (newElement(cnt).lo + newElement(cnt - 1).lo)
                    newElement(cnt).bbu = 0
                    newElement(cnt).an = oneVirtual.va

                Else
                    newElement(cnt).sx = polyElement(ccnt).X
                    newElement(cnt).sy = polyElement(ccnt).Y
                    newElement(cnt).ex = polyElement(ccnt + 1).X
                    newElement(cnt).ey = polyElement(ccnt + 1).Y
                    newElement(cnt).lo = CC.LengthL(polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y)
                    newElement(cnt).bu = 0

                    ' Middle segments get both estimates: fbu from the bend at their start, shared
                    ' with the previous segment, and bbu from the bend at their end, shared with
                    ' the next segment.
                    oneVirtual = threePnt.cir_3Point(polyElement(ccnt - 1).X, polyElement(ccnt - 1).Y, polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y)
                    newElement(cnt).fbu = oneVirtual.bu * newElement(cnt).lo / (newElement(cnt).lo + newElement(cnt - 1).lo)

                    twoVirtual = threePnt.cir_3Point(polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y, polyElement(ccnt + 2).X, polyElement(ccnt + 2).Y)
                    vera2 = CC.LengthL(polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y, polyElement(ccnt + 2).X, polyElement(ccnt + 2).Y)
                    newElement(cnt).bbu = twoVirtual.bu * newElement(cnt).lo / (newElement(cnt).lo + vera2)
                    newElement(cnt).an = twoVirtual.va

                End If
                ' This layer text is replaced by "1" when transElement is filled below.
                newElement(cnt).la = " 1"

                cnt = cnt + 1
                ' newElement ends at index 3000; past that, a message box is shown and End stops
                ' the program.
                If cnt > 3000 Then
                    MsgBox("出力要素の数が予定数を越えました。", , "フローエラー(コード003)　DXFレトリバー")
                    End
                End If
            Next

            ' A closing segment is added when the end vertices differ in X or in Y.
            If polyInfo.cl And (polyElement(0).X <> polyElement(vercnt - 1).X Or _
            polyElement(0).Y <> polyElement(vercnt - 1).Y) Then
                ' The closing segment runs from the last vertex back to vertex 0. The circle
                ' through vercnt-2, vercnt-1 and 0 gives both this segment's fbu and the previous
                ' segment's bbu. The circle through the last vertex, 0 and 1 gives this segment's
                ' bbu and also the first segment's fbu, which was 0.
                newElement(cnt).sx = polyElement(vercnt - 1).X
                newElement(cnt).sy = polyElement(vercnt - 1).Y
                newElement(cnt).ex = polyElement(0).X
                newElement(cnt).ey = polyElement(0).Y
                newElement(cnt).lo = CC.LengthL(polyElement(vercnt - 1).X, polyElement(vercnt - 1).Y, polyElement(0).X, polyElement(0).Y)
                newElement(cnt).bu = 0
                oneVirtual = threePnt.cir_3Point(polyElement(vercnt - 2).X, polyElement(vercnt - 2).Y, polyElement(vercnt - 1).X, polyElement(vercnt - 1).Y, polyElement(0).X, polyElement(0).Y)
                vera2 = CC.LengthL(polyElement(vercnt - 2).X, polyElement(vercnt - 2).Y, polyElement(vercnt - 1).X, polyElement(vercnt - 1).Y)
                newElement(cnt).fbu = oneVirtual.bu * newElement(cnt).lo / (newElement(cnt).lo + newElement(cnt - 1).lo)
                newElement(cnt - 1).bbu = oneVirtual.bu * newElement(cnt - 1).lo / (newElement(cnt - 1).lo + newElement(cnt).lo)

                oneVirtual = threePnt.cir_3Point(polyElement(vercnt - 1).X, polyElement(vercnt - 1).Y, polyElement(0).X, polyElement(0).Y, polyElement(1).X, polyElement(1).Y)
                newElement(cnt).bbu = oneVirtual.bu * newElement(cnt).lo / (newElement(cnt).lo + newElement(0).lo)
                newElement(0).fbu = oneVirtual.bu * newElement(0).lo / (newElement(0).lo + newElement(cnt).lo)
                cnt = cnt + 1
            ElseIf polyInfo.cl And polyElement(0).X = polyElement(vercnt - 1).X And _
            polyInfo.cl And polyElement(0).Y = polyElement(vercnt - 1).Y Then
                ' The shape is closed and its last vertex repeats vertex 0, so the bend there is
                ' at vercnt-2, 0 and 1. Its circle gives the first segment's fbu and the last
                ' segment's bbu.
                oneVirtual = threePnt.cir_3Point(polyElement(vercnt - 2).X, polyElement(vercnt - 2).Y, polyElement(0).X, polyElement(0).Y, polyElement(1).X, polyElement(1).Y)
                newElement(0).fbu = oneVirtual.bu * newElement(0).lo / (newElement(0).lo + newElement(cnt - 1).lo)
                vera1 = CC.LengthL(polyElement(0).X, polyElement(0).Y, polyElement(1).X, polyElement(1).Y)
                newElement(cnt - 1).bbu = oneVirtual.bu * newElement(cnt - 1).lo / (newElement(cnt - 1).lo + newElement(0).lo)
            ElseIf Not polyInfo.cl And polyElement(0).X = polyElement(vercnt - 1).X And _
            Not polyInfo.cl And polyElement(0).Y = polyElement(vercnt - 1).Y Then
                ' An open polyline whose ends meet is handled the same way, as a closed loop.
                oneVirtual = threePnt.cir_3Point(polyElement(vercnt - 2).X, polyElement(vercnt - 2).Y, polyElement(0).X, polyElement(0).Y, polyElement(1).X, polyElement(1).Y)
                newElement(0).fbu = oneVirtual.bu * newElement(0).lo / (newElement(0).lo + newElement(cnt - 1).lo)
                vera1 = CC.LengthL(polyElement(0).X, polyElement(0).Y, polyElement(1).X, polyElement(1).Y)
                newElement(cnt - 1).bbu = oneVirtual.bu * newElement(cnt - 1).lo / (newElement(cnt - 1).lo + newElement(0).lo)
            Else
                ' Open shape with separate ends: the first segment has only a bbu and the last
                ' only an fbu, and doubling keeps the mean taken below equal to the single
                ' estimate. Example: bbu 0.3 and fbu 0 become 0.6 and 0, and (0 + 0.6) / 2 = 0.3.
                newElement(0).bbu = newElement(0).bbu * 2
                newElement(cnt - 1).fbu = newElement(cnt - 1).fbu * 2
            End If
            '上で格納したデータから重複する線分を探し、バッファを作り直す。
            For ccnt = 0 To cnt - 1
                ' A zero sum gives a straight line. This also happens when the two estimates
                ' cancel, as with 0.2 and -0.2.
                If newElement(ccnt).fbu + newElement(ccnt).bbu = 0 Then
                    transElement(ccnt).fl = 0
                    transElement(ccnt).fi = 1
                    transElement(ccnt).la = newElement(ccnt).la
                    transElement(ccnt).va = ""
                    transElement(ccnt).co = 0
                    transElement(ccnt).sx = newElement(ccnt).sx
                    transElement(ccnt).sy = newElement(ccnt).sy
                    transElement(ccnt).mx = (newElement(ccnt).sx + newElement(ccnt).ex) / 2
                    transElement(ccnt).my = (newElement(ccnt).sy + newElement(ccnt).ey) / 2
                    transElement(ccnt).ex = newElement(ccnt).ex
                    transElement(ccnt).ey = newElement(ccnt).ey
                    transElement(ccnt).cx = 0
                    transElement(ccnt).cy = 0
                    transElement(ccnt).sa = 0
                    transElement(ccnt).ea = 0
                    transElement(ccnt).ra = 0
                    transElement(ccnt).le = 0
                    transElement(ccnt).an = 0
                    transElement(ccnt).bu = 0
                Else
                    transElement(ccnt).fl = 0
                    transElement(ccnt).fi = 2
                    transElement(ccnt).la = ""
                    transElement(ccnt).va = ""
                    transElement(ccnt).co = 0
                    ' The arc's bulge is the mean of the two estimates.
                    newElement(ccnt).bu = (newElement(ccnt).fbu + newElement(ccnt).bbu) / 2
                    ' The arc's centre, angles, radius, midpoint, le and an are taken from getArc
                    ' for the segment ends and that bulge.
                    oneVirtual = DX.getArc(newElement(ccnt).sx, newElement(ccnt).sy, newElement(ccnt).ex, newElement(ccnt).ey, newElement(ccnt).bu)
                    transElement(ccnt).sx = newElement(ccnt).sx
                    transElement(ccnt).sy = newElement(ccnt).sy
                    transElement(ccnt).mx = oneVirtual.mx
                    transElement(ccnt).my = oneVirtual.my
                    transElement(ccnt).ex = newElement(ccnt).ex
                    transElement(ccnt).ey = newElement(ccnt).ey
                    transElement(ccnt).cx = oneVirtual.cx
                    transElement(ccnt).cy = oneVirtual.cy
                    transElement(ccnt).sa = oneVirtual.sa
                    transElement(ccnt).ea = oneVirtual.ea
                    transElement(ccnt).ra = oneVirtual.ra
                    transElement(ccnt).le = oneVirtual.le
                    transElement(ccnt).an = oneVirtual.an
                    transElement(ccnt).bu = newElement(ccnt).bu
                    ' ci reduces to ra * (ea - sa); for example, ra 2, sa 0 and ea 1.5 give 3.
                    ' Gousei uses ci as each element's share of a run's length.
                    transElement(ccnt).ci = oneVirtual.ra * pi * 2 * (oneVirtual.ea - oneVirtual.sa) / (2 * pi)
                End If
                ' Every element gets la "1", va CONTINUOUS and co 1, overwriting what the branches
                ' above set.
                transElement(ccnt).la = "1"
                transElement(ccnt).va = "CONTINUOUS"
                transElement(ccnt).co = 1
            Next
        End Sub

        ''' <summary>
        ''' Merges runs of consecutive arcs in transElement that look like one arc into outElement,
        ''' using fixed tolerances. The radius must be within 20% of the run's first arc and the
        ''' centre closer than 0.2 times that arc's radius, and the mean radius is multiplied by
        ''' 1.0. Elements outside a run are copied through Mama. sbCcnt is where the next run may
        ''' start, and outCnt is expected to be 0 on entry.
        ''' </summary>
        Private Sub getElement2()

            Dim ccnt As Integer
            Dim circum As Double
            Dim cctCnt As Integer
            Dim sbCcnt As Integer
            Dim indefiner As Single = 0.2
            Dim ratio As Single = 1.0
            Dim avAve As Double
            Dim Cal As New commonCalc.clsCommonCalc

            Dim ref_length As Single = 0.2
            Dim subc As Double
            Dim stock1 As Integer
            ' Example: cnt 4, arcs 0 to 2 with radii 10, 10.5 and 9.8 and near centres, and
            ' element 3 a line. The first pass matches 1 and 2 (circum 30.3, cctCnt 3), fails on
            ' 3, merges 0..2 and sets sbCcnt to 3. The second pass is at the last index and copies
            ' it, so outCnt ends at 2. With cnt 0 the loop does not run.
            Do While sbCcnt <= cnt - 1
                If sbCcnt = cnt - 1 Then
                    mama(sbCcnt)
                    Exit Sub
                Else
                    stock1 = sbCcnt
                End If
                For ccnt = sbCcnt + 1 To cnt - 1
                    ' Only an arc can start a run; a line is copied alone. A line also never joins
                    ' a run, since its ra of 0 is not above the lower bound set by a positive
                    ' radius.
                    If transElement(stock1).fi = 2 Then
                        subc = Cal.LengthL(transElement(stock1).cx, transElement(stock1).cy, transElement(ccnt).cx, transElement(ccnt).cy)
                        ' Each element is compared with the run's first arc, not with its
                        ' neighbour. Example: a first radius of 10 accepts radii strictly between
                        ' 8 and 12, with centres closer than 2.
                        If transElement(ccnt).ra < transElement(stock1).ra * (1 + indefiner) And _
                        transElement(ccnt).ra > transElement(stock1).ra * (1 - indefiner) And _
                        subc < transElement(stock1).ra * ref_length Then
                            ' circum sums the radii in the run and cctCnt counts them; the first
                            ' match also counts the first arc.
                            If cctCnt = 0 Then
                                circum = transElement(stock1).ra
                                cctCnt = 1
                            End If
                            circum = circum + transElement(ccnt).ra
                            cctCnt = cctCnt + 1
                            ' A run still open at the last element ends the walk. Gousei is given
                            ' the index after the run, so it merges stock1 through ccnt.
                            If ccnt = cnt - 1 Then
                                If cctCnt = 0 Then
                                    mama(sbCcnt)
                                    sbCcnt = ccnt
                                    Exit For
                                End If
                                avAve = circum / cctCnt * ratio
                                ' Both signs of the first arc's bulge lead to the same call.
                                If transElement(stock1).bu > 0 Then
                                    Call Gousei(stock1, ccnt + 1, avAve)
                                    sbCcnt = ccnt
                                    cctCnt = 0
                                    Exit Sub
                                Else
                                    Call Gousei(stock1, ccnt + 1, avAve)
                                    sbCcnt = ccnt
                                    cctCnt = 0
                                    Exit Sub
                                End If
                            End If
                        Else
                            ' No run has formed: stock1 is copied alone, and the next pass starts
                            ' at the element that failed.
                            If cctCnt = 0 Then
                                mama(sbCcnt)
                                sbCcnt = ccnt
                                Exit For
                            End If
                            ' A run of two or more ended before ccnt: Gousei merges
                            ' stock1..ccnt-1, and the next pass starts at ccnt.
                            avAve = circum / cctCnt * ratio
                            If transElement(stock1).bu > 0 Then
                                Call Gousei(stock1, ccnt, avAve)
                                sbCcnt = ccnt

                                cctCnt = 0
                                Exit For
                            Else
                                Call Gousei(stock1, ccnt, avAve)
                                sbCcnt = ccnt

                                cctCnt = 0
                                Exit For
                            End If
                        End If
                    Else
                        mama(sbCcnt)
                        sbCcnt = ccnt
                        Exit For
                    End If
                Next

            Loop
        End Sub
        ''' <summary>
        ''' Same walk as getElement2, but with the convInfo tolerances: the radius must be within
        ''' convInfo.ra of the run's first arc, the centre distance below convInfo.[of] times its
        ''' radius, and the mean radius is multiplied by convInfo.mo. With ra 0.3 and of 0.5, a
        ''' first radius of 10 accepts radii strictly between 7 and 13 and centres closer than 5.
        ''' </summary>
        Private Sub getElement()
            Dim ccnt As Integer
            Dim circum As Double
            Dim koukan As Integer
            Dim cctCnt As Integer
            Dim sbCcnt As Integer
            Dim avAve As Double
            Dim SM As New commonCalc.clsCommonCalc
            Dim subc As Double
            Do While sbCcnt <= cnt - 1
                If sbCcnt = cnt - 1 Then
                    mama(sbCcnt)
                    Exit Sub
                Else
                    koukan = sbCcnt
                End If
                For ccnt = koukan + 1 To cnt - 1
                    If transElement(koukan).fi = 2 Then
                        subc = SM.LengthL(transElement(koukan).cx, transElement(koukan).cy, transElement(ccnt).cx, transElement(ccnt).cy)
                        If transElement(ccnt).ra < transElement(koukan).ra * (1 + convInfo.ra) And _
                        transElement(ccnt).ra > transElement(koukan).ra * (1 - convInfo.ra) And _
                        subc < transElement(koukan).ra * convInfo.of Then
                            If cctCnt = 0 Then
                                circum = transElement(koukan).ra
                                cctCnt = 1
                            End If
                            circum = circum + transElement(ccnt).ra
                            cctCnt = cctCnt + 1
                            ' A run that reaches the last element ends the walk. Gousei is given
                            ' cnt, so the last element is included.
                            If ccnt = cnt - 1 Then
                                If cctCnt = 0 Then
                                    mama(sbCcnt)
                                    sbCcnt = ccnt
                                    Exit For
                                End If
                                ' mo scales the mean radius handed to Gousei; with mo 1 it is the
                                ' plain mean.
                                avAve = circum / cctCnt * convInfo.mo
                                If transElement(koukan).bu > 0 Then
                                    Call Gousei(koukan, ccnt + 1, avAve)
                                    sbCcnt = ccnt
                                    cctCnt = 0
                                    Exit Sub
                                Else
                                    Call Gousei(koukan, ccnt + 1, avAve)
                                    sbCcnt = ccnt
                                    cctCnt = 0
                                    Exit Sub
                                End If
                            End If
                        Else
                            If cctCnt = 0 Then
                                mama(sbCcnt)
                                sbCcnt = ccnt
                                Exit For
                            End If
                            avAve = circum / cctCnt * convInfo.mo
                            If transElement(koukan).bu > 0 Then
                                Call Gousei(koukan, ccnt, avAve)
                                sbCcnt = ccnt
                                cctCnt = 0
                                Exit For
                            Else
                                Call Gousei(koukan, ccnt, avAve)
                                sbCcnt = ccnt
                                cctCnt = 0
                                Exit For
                            End If
                        End If
                    Else
                        mama(sbCcnt)
                        sbCcnt = ccnt
                        Exit For
                    End If
                Next

            Loop
        End Sub

        ''' <summary>
        ''' Joins the last and first elements of a closed shape into one arc when they look alike.
        ''' The last radius must be within convInfo.ra of the first, and the centres closer than
        ''' convInfo.ra times the first radius. The joined arc goes into outElement(0) and runs from
        ''' the last element's start to the first element's end, and outCnt drops by one so the last
        ''' element is not written. Open shapes are left as they are.
        ''' </summary>
        Private Sub Kukei()
            Dim vCircum As Double

            Dim SM As New commonCalc.clsCommonCalc
            Dim threePnt As New threePoint.clsThreePoint
            Dim subcirc As Double
            Dim concenChk As Double
            Dim pointWk As Module1.pointData
            Dim avCircum As Double
            Dim halfCircum As Double
            Dim pointIndex() As pointInfo
            Dim oneVirtualArc As threePntData
            ' A single element has no other element to join with.
            If outCnt < 2 Then
                Exit Sub
            Else
                ' subcirc is the distance between the two centres.
                subcirc = SM.LengthL(outElement(0).cx, outElement(0).cy, outElement(outCnt - 1).cx, outElement(outCnt - 1).cy)
            End If
            If polyInfo.cl = False Then
                Exit Sub
            Else
                If outCnt = 0 Then
                    Exit Sub
                ElseIf outElement(outCnt - 1).ra < outElement(0).ra * (1 + convInfo.ra) And _
                outElement(outCnt - 1).ra > outElement(0).ra * (1 - convInfo.ra) And _
                subcirc < outElement(0).ra * convInfo.ra Then
                    ' Six candidate points in slots 0..5; slot 6 is not used. Slots 0 to 2 are the
                    ' last element's start, middle and end, placed by distance from its start.
                    ' Slots 5 to 3 are the first element's end, middle and start, placed by
                    ' distance from its end, which is where the joined arc ends.
                    ReDim pointIndex(6)
                    ' avCircum is the joined length, and each candidate's le is its distance from
                    ' half of it. Example: last ci 4 and first ci 6 give a half of 5, so slots 1
                    ' to 4 get le 3, 1, 1 and 2.
                    avCircum = outElement(0).ci + outElement(outCnt - 1).ci
                    concenChk = outElement(outCnt - 1).ci / 2
                    vCircum = vCircum + concenChk * 0
                    pointIndex(0).le = Math.Abs(vCircum - avCircum / 2)
                    pointIndex(0).x = outElement(outCnt - 1).sx
                    pointIndex(0).y = outElement(outCnt - 1).sy
                    vCircum = vCircum + concenChk * 1
                    pointIndex(1).le = Math.Abs(vCircum - avCircum / 2)
                    pointIndex(1).x = outElement(outCnt - 1).mx
                    pointIndex(1).y = outElement(outCnt - 1).my
                    vCircum = vCircum + concenChk
                    pointIndex(2).le = Math.Abs(vCircum - avCircum / 2)
                    pointIndex(2).x = outElement(outCnt - 1).ex
                    pointIndex(2).y = outElement(outCnt - 1).ey


                    concenChk = outElement(0).ci / 2
                    vCircum = 0
                    vCircum = vCircum + concenChk * 0
                    pointIndex(5).le = Math.Abs(vCircum - avCircum / 2)
                    pointIndex(5).x = outElement(0).ex
                    pointIndex(5).y = outElement(0).ey
                    vCircum = vCircum + concenChk * 1
                    pointIndex(4).le = Math.Abs(vCircum - avCircum / 2)
                    pointIndex(4).x = outElement(0).mx
                    pointIndex(4).y = outElement(0).my
                    vCircum = vCircum + concenChk * 1
                    pointIndex(3).le = Math.Abs(vCircum - avCircum / 2)
                    pointIndex(3).x = outElement(0).sx
                    pointIndex(3).y = outElement(0).sy

                    Dim ccnt As Integer
                    Dim pointCount As Integer = 6
                    Dim minLe As Double = pointIndex(1).le
                    Dim minIndex As Integer = 1
                    ' Only slots 1 to 4 are searched, so the two ends of the joined arc are never
                    ' chosen, and on a tie the lower slot wins. In the example, slot 2 (the last
                    ' element's end) is chosen.
                    For ccnt = 1 To pointCount - 2
                        If minLe > pointIndex(ccnt).le Then
                            minLe = pointIndex(ccnt).le
                            minIndex = ccnt
                        End If
                    Next
                    halfCircum = avCircum / 2
                    ' The joined arc's circle comes from cir_3Point through the joined start, the
                    ' chosen middle point and the joined end.
                    oneVirtualArc = threePnt.cir_3Point(pointIndex(0).x, pointIndex(0).y, pointIndex(minIndex).x, pointIndex(minIndex).y, pointIndex(5).x, pointIndex(5).y)
                    outElement(0).fi = 2
                    outElement(0).la = outElement(0).la
                    outElement(0).va = 0
                    outElement(0).co = outElement(0).co
                    ' The start moves to the last element's start; ex and ey keep the first
                    ' element's end.
                    outElement(0).sx = outElement(outCnt - 1).sx
                    outElement(0).sy = outElement(outCnt - 1).sy
                    outElement(0).ex = outElement(0).ex
                    outElement(0).ey = outElement(0).ey
                    outElement(0).cx = oneVirtualArc.cx
                    outElement(0).cy = oneVirtualArc.cy
                    outElement(0).sa = oneVirtualArc.sa
                    outElement(0).ea = oneVirtualArc.ea
                    outElement(0).ra = oneVirtualArc.ra
                    outElement(0).bu = oneVirtualArc.bu
                    outElement(0).ci = oneVirtualArc.ra * 2 * pi * (oneVirtualArc.ea - oneVirtualArc.sa) / (2 * pi)
                    ' mx and my are recomputed for the joined arc's angles.
                    pointWk = SM.getmidPoint(oneVirtualArc.cx, oneVirtualArc.cy, oneVirtualArc.ra, oneVirtualArc.sa, oneVirtualArc.ea)
                    outElement(0).mx = pointWk.X
                    outElement(0).my = pointWk.Y
                    ' The last element is dropped by count only: its record stays in outElement,
                    ' but addElm stops before it.
                    outCnt = outCnt - 1
                End If
            End If
        End Sub


        Private Sub Kukei2()
            Dim vCircum As Double

            Dim SM As New commonCalc.clsCommonCalc
            Dim threePnt As New threePoint.clsThreePoint
            Dim supportVal() As pointInfo
            Dim threeVirtual As threePntData
            Dim pointWk As Module1.pointData
            Dim ccnt As Integer
            Dim concenChk As Double
            Dim indefied As Single = 0.2
            Dim ref_length As Single = 0.2
            Dim MoreR As Single = 1.0
            Dim avCircum As Double
            Dim halfCircum As Double
            Dim subc As Double
            If outCnt = 0 Then
                Exit Sub
            Else
                subc = SM.LengthL(outElement(0).cx, outElement(0).cy, outElement(outCnt - 1).cx, outElement(outCnt - 1).cy)
            End If
            If polyInfo.cl = False Then
                Exit Sub
            Else
                If outCnt = 0 Then
                    Exit Sub
                ElseIf outElement(outCnt - 1).ra < outElement(0).ra * (1 + indefied) And _
                outElement(outCnt - 1).ra > outElement(0).ra * (1 - indefied) And _
                subc < outElement(0).ra * indefied Then
                    ReDim supportVal(6)
                    avCircum = outElement(0).ci + outElement(outCnt - 1).ci
                    concenChk = outElement(outCnt - 1).ci / 2
                    vCircum = vCircum + concenChk * 0
                    supportVal(0).le = Math.Abs(vCircum - avCircum / 2)
                    supportVal(0).x = outElement(outCnt - 1).sx
                    supportVal(0).y = outElement(outCnt - 1).sy
                    vCircum = vCircum + concenChk * 1
                    supportVal(1).le = Math.Abs(vCircum - avCircum / 2)
                    supportVal(1).x = outElement(outCnt - 1).mx
                    supportVal(1).y = outElement(outCnt - 1).my
                    vCircum = vCircum + concenChk
                    supportVal(2).le = Math.Abs(vCircum - avCircum / 2)
                    supportVal(2).x = outElement(outCnt - 1).ex
                    supportVal(2).y = outElement(outCnt - 1).ey


                    concenChk = outElement(0).ci / 2
                    vCircum = 0
                    vCircum = vCircum + concenChk * 0
                    supportVal(5).le = Math.Abs(vCircum - avCircum / 2)
                    supportVal(5).x = outElement(0).ex
                    supportVal(5).y = outElement(0).ey
                    vCircum = vCircum + concenChk * 1
                    supportVal(4).le = Math.Abs(vCircum - avCircum / 2)
                    supportVal(4).x = outElement(0).mx
                    supportVal(4).y = outElement(0).my
                    vCircum = vCircum + concenChk * 1
                    supportVal(3).le = Math.Abs(vCircum - avCircum / 2)
                    supportVal(3).x = outElement(0).sx
                    supportVal(3).y = outElement(0).sy

                    Dim pointCount As Integer = 6
                    Dim minLe As Double = supportVal(1).le
                    Dim minIndex As Integer = 1
                    For ccnt = 1 To pointCount - 2
                        If minLe > supportVal(ccnt).le Then
                            minLe = minLe = supportVal(ccnt).le
                            minIndex = ccnt
                        End If
                    Next
                    halfCircum = avCircum / 2
                    threePnt.cir_3Point(supportVal(0).x, supportVal(0).y, supportVal(minIndex).x, supportVal(minIndex).y, supportVal(5).x, supportVal(5).y)
                    outElement(0).fi = 1
                    outElement(0).la = outElement(0).la
                    outElement(0).va = 0
                    outElement(0).co = outElement(0).co
                    outElement(0).sx = outElement(outCnt - 1).sx
                    outElement(0).sy = outElement(outCnt - 1).sy
                    outElement(0).ex = outElement(0).ex
                    outElement(0).ey = outElement(0).ey
                    outElement(0).cx = threeVirtual.cx
                    outElement(0).cy = threeVirtual.cy
                    outElement(0).sa = threeVirtual.sa * 180 / pi
                    outElement(0).ea = threeVirtual.ea * 180 / pi
                    outElement(0).ra = threeVirtual.ra
                    outElement(0).bu = threeVirtual.bu
                    outElement(0).ci = threeVirtual.ra * 2 * pi * (threeVirtual.ea - threeVirtual.sa) / (2 * pi)
                    SM.getmidPoint(threeVirtual.cx, threeVirtual.cy, threeVirtual.ra, threeVirtual.sa * 180 / pi, threeVirtual.ea * 180 / pi)
                    outElement(0).mx = pointWk.X
                    outElement(0).my = pointWk.Y
                    outCnt = outCnt - 1
                End If
            End If
        End Sub

        Private Sub addElm3()
            Dim ccnt As Short
            Dim CC As New commonCalc.clsCommonCalc
            Dim midPointWk As Module1.pointData
            Dim wrPntW As Module1.rectPoint

            For ccnt = 0 To outCnt - 1
                If convInfo.li <= collElement(ccnt).ra Or outElement(ccnt).fi = 1 Then
                    dxfElem(ec).fi = outElement(ccnt).fi
                    dxfElem(ec).la = outElement(ccnt).la
                    dxfElem(ec).va = outElement(ccnt).la
                    dxfElem(ec).co = outElement(ccnt).co
                    dxfElem(ec).sx = outElement(ccnt).sx
                    dxfElem(ec).sy = outElement(ccnt).sy
                    dxfElem(ec).ex = outElement(ccnt).ex
                    dxfElem(ec).ey = outElement(ccnt).ey
                    dxfElem(ec).cx = 0
                    dxfElem(ec).cy = 0
                    dxfElem(ec).sa = 0
                    dxfElem(ec).ea = 0
                    dxfElem(ec).ra = 0
                    dxfElem(ec).bu = 0
                    dxfElem(ec).le = CC.LengthL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
                    dxfElem(ec).an = CC.Khantei(dxfElem(ec).ey - dxfElem(ec).sy, dxfElem(ec).ex - dxfElem(ec).ey)
                Else
                    dxfElem(ec).fi = outElement(ccnt).fi
                    dxfElem(ec).la = outElement(ccnt).la
                    dxfElem(ec).va = outElement(ccnt).la
                    dxfElem(ec).co = outElement(ccnt).co
                    dxfElem(ec).sx = outElement(ccnt).sx
                    dxfElem(ec).sy = outElement(ccnt).sy
                    dxfElem(ec).ex = outElement(ccnt).ex
                    dxfElem(ec).ey = outElement(ccnt).ey
                    dxfElem(ec).cx = outElement(ccnt).cx
                    dxfElem(ec).cy = outElement(ccnt).cy
                    dxfElem(ec).sa = outElement(ccnt).sa
                    dxfElem(ec).ea = outElement(ccnt).ea
                    dxfElem(ec).ra = outElement(ccnt).ra
                    dxfElem(ec).bu = outElement(ccnt).bu
                    dxfElem(outCnt).ci = outElement(ccnt).ra * 2 * pi * (outElement(ccnt).ea - outElement(ccnt).sa) / (2 * pi)

                    midPointWk = CC.getmidPoint(outElement(ccnt).cx, outElement(ccnt).cy, outElement(ccnt).ra, outElement(ccnt).sa, outElement(ccnt).ea)
                    dxfElem(ec).mx = midPointWk.X
                    dxfElem(ec).my = midPointWk.Y

                    dxfElem(ec).ci = dxfElem(ec).ra * pi * 2 * (dxfElem(ec).ea - dxfElem(ec).sa) / (2 * pi)

                End If
                Select Case dxfElem(ec).fi
                    Case 1
                        wrPntW = CC.rectangSearchL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty
                    Case 2
                        wrPntW = CC.rectangSearchA(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra, dxfElem(ec).sa, dxfElem(ec).ea)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty
                        wrPntW = CC.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
                        dxfElem(ec).rx = wrPntW.bx
                        dxfElem(ec).ry = wrPntW.ty
                        dxfElem(ec).rw = dxfElem(ec).ra * 2
                        dxfElem(ec).rh = dxfElem(ec).ra * 2
                    Case 3
                        wrPntW = CC.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty

                        dxfElem(ec).rx = wrPntW.bx
                        dxfElem(ec).ry = wrPntW.ty
                        dxfElem(ec).rw = dxfElem(ec).ra * 2
                        dxfElem(ec).rh = dxfElem(ec).ra * 2
                End Select
                ec = ec + 1
                If ec Mod 100 = 0 Then ReDim Preserve dxfElem(ec + 100)
            Next
        End Sub

        Private Sub addElm2()
            Dim ccnt As Short
            Dim CC As New commonCalc.clsCommonCalc
            Dim midPointWk As Module1.pointData
            Dim wrPntW As Module1.rectPoint

            For ccnt = 0 To cnt - 1
                If convInfo.li <= collElement(ccnt).ra Or outElement(ccnt).fi = 1 Then
                    dxfElem(ec).fi = transElement(ccnt).fi
                    dxfElem(ec).la = transElement(ccnt).la
                    dxfElem(ec).va = transElement(ccnt).la
                    dxfElem(ec).co = transElement(ccnt).co
                    dxfElem(ec).sx = transElement(ccnt).sx
                    dxfElem(ec).sy = transElement(ccnt).sy
                    dxfElem(ec).ex = transElement(ccnt).ex
                    dxfElem(ec).ey = transElement(ccnt).ey
                    dxfElem(ec).cx = 0
                    dxfElem(ec).cy = 0
                    dxfElem(ec).sa = 0
                    dxfElem(ec).ea = 0
                    dxfElem(ec).ra = 0
                    dxfElem(ec).bu = 0
                    dxfElem(ec).le = CC.LengthL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
                    dxfElem(ec).an = CC.Khantei(dxfElem(ec).ey - dxfElem(ec).sy, dxfElem(ec).ex - dxfElem(ec).ey)
                Else
                    dxfElem(ec).fi = transElement(ccnt).fi
                    dxfElem(ec).la = transElement(ccnt).la
                    dxfElem(ec).va = transElement(ccnt).la
                    dxfElem(ec).co = transElement(ccnt).co
                    dxfElem(ec).sx = transElement(ccnt).sx
                    dxfElem(ec).sy = transElement(ccnt).sy
                    dxfElem(ec).ex = transElement(ccnt).ex
                    dxfElem(ec).ey = transElement(ccnt).ey
                    dxfElem(ec).cx = transElement(ccnt).cx
                    dxfElem(ec).cy = transElement(ccnt).cy
                    dxfElem(ec).sa = transElement(ccnt).sa
                    dxfElem(ec).ea = transElement(ccnt).ea
                    dxfElem(ec).ra = transElement(ccnt).ra
                    dxfElem(ec).bu = transElement(ccnt).bu
                    dxfElem(outCnt).ci = transElement(ccnt).ra * 2 * pi * (transElement(ccnt).ea - transElement(ccnt).sa) / (2 * pi)

                    midPointWk = CC.getmidPoint(transElement(ccnt).cx, transElement(ccnt).cy, transElement(ccnt).ra, transElement(ccnt).sa, transElement(ccnt).ea)
                    dxfElem(ec).mx = midPointWk.X
                    dxfElem(ec).my = midPointWk.Y

                    dxfElem(ec).ci = dxfElem(ec).ra * pi * 2 * (dxfElem(ec).ea - dxfElem(ec).sa) / (2 * pi)

                End If
                Select Case dxfElem(ec).fi
                    Case 1
                        wrPntW = CC.rectangSearchL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty
                    Case 2
                        wrPntW = CC.rectangSearchA(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra, dxfElem(ec).sa, dxfElem(ec).ea)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty
                        wrPntW = CC.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
                        dxfElem(ec).rx = wrPntW.bx
                        dxfElem(ec).ry = wrPntW.ty
                        dxfElem(ec).rw = dxfElem(ec).ra * 2
                        dxfElem(ec).rh = dxfElem(ec).ra * 2
                    Case 3
                        wrPntW = CC.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty

                        dxfElem(ec).rx = wrPntW.bx
                        dxfElem(ec).ry = wrPntW.ty
                        dxfElem(ec).rw = dxfElem(ec).ra * 2
                        dxfElem(ec).rh = dxfElem(ec).ra * 2
                End Select
                ec = ec + 1
                If ec Mod 100 = 0 Then ReDim Preserve dxfElem(ec + 100)
            Next
        End Sub

        ''' <summary>
        ''' Appends outElement 0..outCnt-1 to dxfElem starting at index ec. Each record gets its
        ''' geometry, length and bounding boxes, and ec advances once per element.
        ''' </summary>
        Private Sub addElm()
            Dim ccnt As Short
            Dim CC As New commonCalc.clsCommonCalc
            Dim midPointWk As Module1.pointData
            Dim wrPntW As Module1.rectPoint

            For ccnt = 0 To outCnt - 1
                ' A record is written as a line when outElement's fi is 1, or when collElement at
                ' the same index has a radius of at least convInfo.li. The line branch keeps
                ' outElement's fi and zeroes the centre, angles, radius and bulge; otherwise the
                ' arc data are copied.
                If convInfo.li <= collElement(ccnt).ra Or outElement(ccnt).fi = 1 Then
                    dxfElem(ec).fi = outElement(ccnt).fi
                    dxfElem(ec).la = outElement(ccnt).la
                    dxfElem(ec).va = outElement(ccnt).la
                    dxfElem(ec).co = outElement(ccnt).co
                    dxfElem(ec).sx = outElement(ccnt).sx
                    dxfElem(ec).sy = outElement(ccnt).sy
                    dxfElem(ec).ex = outElement(ccnt).ex
                    dxfElem(ec).ey = outElement(ccnt).ey
                    dxfElem(ec).cx = 0
                    dxfElem(ec).cy = 0
                    dxfElem(ec).sa = 0
                    dxfElem(ec).ea = 0
                    dxfElem(ec).ra = 0
                    dxfElem(ec).bu = 0
                    ' le is LengthL of the ends, and an comes from Khantei given the difference in
                    ' y and the difference in x.
                    dxfElem(ec).le = CC.LengthL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
                    dxfElem(ec).an = CC.Khantei(dxfElem(ec).ey - dxfElem(ec).sy, dxfElem(ec).ex - dxfElem(ec).sx)
                Else
                    dxfElem(ec).fi = outElement(ccnt).fi
                    dxfElem(ec).la = outElement(ccnt).la
                    dxfElem(ec).va = outElement(ccnt).la
                    dxfElem(ec).co = outElement(ccnt).co
                    dxfElem(ec).sx = outElement(ccnt).sx
                    dxfElem(ec).sy = outElement(ccnt).sy
                    dxfElem(ec).ex = outElement(ccnt).ex
                    dxfElem(ec).ey = outElement(ccnt).ey
                    dxfElem(ec).cx = outElement(ccnt).cx
                    dxfElem(ec).cy = outElement(ccnt).cy
                    dxfElem(ec).sa = outElement(ccnt).sa
                    dxfElem(ec).ea = outElement(ccnt).ea
                    dxfElem(ec).ra = outElement(ccnt).ra
                    dxfElem(ec).bu = outElement(ccnt).bu
                    ' For an arc, le and ci both reduce to ra * (ea - sa), and the midpoint comes
                    ' from getmidPoint on the centre, radius and angles.
                    dxfElem(ec).le = outElement(ccnt).ra * 2 * pi * (outElement(ccnt).ea - outElement(ccnt).sa) / (2 * pi)

                    midPointWk = CC.getmidPoint(outElement(ccnt).cx, outElement(ccnt).cy, outElement(ccnt).ra, outElement(ccnt).sa, outElement(ccnt).ea)
                    dxfElem(ec).mx = midPointWk.X
                    dxfElem(ec).my = midPointWk.Y

                    dxfElem(ec).ci = dxfElem(ec).ra * pi * 2 * (dxfElem(ec).ea - dxfElem(ec).sa) / (2 * pi)

                End If
                ' Bounding data depends on fi. fi 1 uses rectangSearchL on the ends. fi 2 uses
                ' rectangSearchA on the arc for bx..ty and rectangSearchC on the full circle for
                ' rx and ry (its bx and ty), with rw and rh both set to the diameter. fi 3 uses
                ' rectangSearchC for both.
                Select Case dxfElem(ec).fi
                    Case 1
                        wrPntW = CC.rectangSearchL(dxfElem(ec).sx, dxfElem(ec).sy, dxfElem(ec).ex, dxfElem(ec).ey)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty
                    Case 2
                        wrPntW = CC.rectangSearchA(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra, dxfElem(ec).sa, dxfElem(ec).ea)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty
                        wrPntW = CC.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
                        dxfElem(ec).rx = wrPntW.bx
                        dxfElem(ec).ry = wrPntW.ty
                        dxfElem(ec).rw = dxfElem(ec).ra * 2
                        dxfElem(ec).rh = dxfElem(ec).ra * 2
                    Case 3
                        wrPntW = CC.rectangSearchC(dxfElem(ec).cx, dxfElem(ec).cy, dxfElem(ec).ra)
                        dxfElem(ec).bx = wrPntW.bx
                        dxfElem(ec).by = wrPntW.by
                        dxfElem(ec).tx = wrPntW.tx
                        dxfElem(ec).ty = wrPntW.ty

                        dxfElem(ec).rx = wrPntW.bx
                        dxfElem(ec).ry = wrPntW.ty
                        dxfElem(ec).rw = dxfElem(ec).ra * 2
                        dxfElem(ec).rh = dxfElem(ec).ra * 2
                End Select
                ec = ec + 1
                ' dxfElem grows by 100 each time ec reaches a multiple of 100; for example, at ec
                ' 100 it becomes 0..200, and at ec 200 it becomes 0..300. The slot at ec therefore
                ' exists as long as dxfElem reached at least the next multiple of 100 minus 1
                ' before the first write.
                If ec Mod 100 = 0 Then ReDim Preserve dxfElem(ec + 100)
            Next
        End Sub

        ''' <summary>
        ''' Both routes write through here. Only addElm is called, so outElement and outCnt must be
        ''' final before the call.
        ''' </summary>
        Private Sub writePolyline()
            Call addElm()
        End Sub

        ''' <summary>
        ''' Direct route: turns each segment of polyElement into one outElement record appended at
        ''' cnt. A segment is a line when its starting vertex has no bulge, and otherwise an arc
        ''' from getArc for its two ends and that bulge. The records carry only geometry, layer, va
        ''' 0 and co 1; addElm works out their lengths, midpoints and boxes.
        ''' </summary>
        Private Sub changeElement1()
            'polyline to line and arc
            Dim ccnt As Integer
            Dim dataCir As threePntData
            Dim DX As New DxfConv.clsDxfConv
            ' As in DXF, a vertex's bulge describes the segment that starts at that vertex and
            ' runs to the next one.
            For ccnt = 0 To vercnt - 2
                If polyElement(ccnt).bu = 0 Then
                    outElement(cnt).fi = 1
                    outElement(cnt).sx = polyElement(ccnt).X
                    outElement(cnt).sy = polyElement(ccnt).Y
                    outElement(cnt).ex = polyElement(ccnt + 1).X
                    outElement(cnt).ey = polyElement(ccnt + 1).Y
                    outElement(cnt).cx = 0
                    outElement(cnt).cy = 0
                    outElement(cnt).sa = 0
                    outElement(cnt).ea = 0
                    outElement(cnt).ra = 0
                Else
                    ' An arc record keeps no end points: sx to ey are zero, and only the centre,
                    ' angles and radius describe it.
                    outElement(cnt).fi = 2
                    outElement(cnt).sx = 0
                    outElement(cnt).sy = 0
                    outElement(cnt).ex = 0
                    outElement(cnt).ey = 0
                    dataCir = DX.getArc(polyElement(ccnt).X, polyElement(ccnt).Y, polyElement(ccnt + 1).X, polyElement(ccnt + 1).Y, polyElement(ccnt).bu)
                    outElement(cnt).cx = dataCir.cx
                    outElement(cnt).cy = dataCir.cy
                    outElement(cnt).sa = dataCir.sa
                    outElement(cnt).ea = dataCir.ea
                    outElement(cnt).ra = dataCir.ra
                End If
                ' The layer comes from the polyline header's code 8 text.
                outElement(cnt).la = polyInfo.la
                outElement(cnt).va = 0
                outElement(cnt).co = 1
                cnt = cnt + 1
                ' outElement ends at index 3000; past that, a message box is shown and End stops
                ' the program.
                If cnt > 3000 Then
                    MsgBox("出力要素の数が予定数を越えました。", , "フローエラー(コード003)　DXFレトリバー")
                    End
                End If
            Next
            ' And binds tighter than Or, so this reads as closed and (X differs or Y differs). A
            ' closed shape whose last vertex repeats vertex 0 gets no extra segment.
            If polyInfo.cl And polyElement(0).X <> polyElement(vercnt - 1).X Or _
            polyInfo.cl And polyElement(0).Y <> polyElement(vercnt - 1).Y Then
                ' The closing segment uses the last vertex's bulge. A straight closing segment is
                ' stored from vertex 0 to the last vertex, while a closing arc is built from the
                ' last vertex to vertex 0.
                If polyElement(vercnt - 1).bu = 0 Then
                    outElement(cnt).fi = 1
                    outElement(cnt).sx = polyElement(0).X
                    outElement(cnt).sy = polyElement(0).Y
                    outElement(cnt).ex = polyElement(vercnt - 1).X
                    outElement(cnt).ey = polyElement(vercnt - 1).Y
                    outElement(cnt).cx = 0
                    outElement(cnt).cy = 0
                    outElement(cnt).sa = 0
                    outElement(cnt).ea = 0
                    outElement(cnt).ra = 0
                Else
                    outElement(cnt).fi = 2
                    outElement(cnt).sx = 0
                    outElement(cnt).sy = 0
                    outElement(cnt).ex = 0
                    outElement(cnt).ey = 0
                    dataCir = DX.getArc(polyElement(vercnt - 1).X, polyElement(vercnt - 1).Y, polyElement(0).X, polyElement(0).Y, polyElement(vercnt - 1).bu)
                    outElement(cnt).cx = dataCir.cx
                    outElement(cnt).cy = dataCir.cy
                    outElement(cnt).sa = dataCir.sa
                    outElement(cnt).ea = dataCir.ea
                    outElement(cnt).ra = dataCir.ra
                End If
                outElement(cnt).la = polyInfo.la
                outElement(cnt).va = 0
                outElement(cnt).co = 1
                cnt = cnt + 1
            End If
        End Sub

        ''' <summary>
        ''' Copies transElement(no) into outElement(outCnt) and advances outCnt. va is set to 1,
        ''' where Gousei sets 0 for a merged arc. ci is recomputed as ra * (ea - sa), and the
        ''' midpoint is taken from getmidPoint on the centre, radius and angles.
        ''' </summary>
        Private Sub Mama(ByVal no As Integer)
            Dim midPointWk As Module1.pointData
            Dim supportObj As commonCalc.clsCommonCalc
            supportObj = New commonCalc.clsCommonCalc
            outElement(outCnt).fi = transElement(no).fi
            outElement(outCnt).la = transElement(no).la
            outElement(outCnt).va = 1
            outElement(outCnt).co = transElement(no).co
            outElement(outCnt).sx = transElement(no).sx
            outElement(outCnt).sy = transElement(no).sy
            outElement(outCnt).ex = transElement(no).ex
            outElement(outCnt).ey = transElement(no).ey
            outElement(outCnt).cx = transElement(no).cx
            outElement(outCnt).cy = transElement(no).cy
            outElement(outCnt).sa = transElement(no).sa
            outElement(outCnt).ea = transElement(no).ea
            outElement(outCnt).ra = transElement(no).ra
            outElement(outCnt).bu = transElement(no).bu
            outElement(outCnt).ci = transElement(no).ra * 2 * pi * (transElement(no).ea - transElement(no).sa) / (2 * pi)

            midPointWk = supportObj.getmidPoint(transElement(no).cx, transElement(no).cy, transElement(no).ra, transElement(no).sa, transElement(no).ea)
            outElement(outCnt).mx = midPointWk.X
            outElement(outCnt).my = midPointWk.Y
            outCnt = outCnt + 1
        End Sub

        ''' <summary>
        ''' Merges transElement f_Point..s_Point-1 into one arc appended at outElement(outCnt). The
        ''' arc passes through the run's start, the candidate point nearest half of the run's summed
        ''' ci, and the run's end.
        ''' </summary>
        Private Sub Gousei(ByVal f_Point As Integer, ByVal s_Point As Integer, ByVal r As Double)
            Dim o As Integer
            Dim sumCircum As Double
            Dim pointcnt As Integer
            Dim oState As Double
            Dim threeVirtualWk As threePntData
            Dim perXY() As pointInfo
            Dim avCircum As Double
            Dim midPointWk As Module1.pointData
            Dim subc As Double
            Dim threePnt As New threePoint.clsThreePoint
            Dim Cal As New commonCalc.clsCommonCalc
            ' Callers pass the first index outside the run. Three points are stored per element.
            ReDim perXY(3 * (s_Point - f_Point))
            ' sumCircum is the run's length, taken as the sum of each element's ci.
            For pointcnt = f_Point To s_Point - 1
                sumCircum = sumCircum + transElement(pointcnt).ci
            Next
            o = 0
            oState = 0
            ' Each element adds three candidates: its start, middle and end, at distances oState,
            ' oState + ci/2 and oState + ci from the run's start. le is each candidate's distance
            ' from half the sum.
            For pointcnt = f_Point To s_Point - 1
                ' Example: two elements with ci 4 and 6 give a sum of 10 and a half of 5, and the
                ' six candidates get le 5, 3, 1, 1, 2 and 5.
                subc = transElement(pointcnt).ci / 2
                oState = oState + subc * 0
                perXY(o).le = System.Math.Abs(oState - sumCircum / 2)
                perXY(o).x = transElement(pointcnt).sx
                perXY(o).y = transElement(pointcnt).sy
                o = o + 1
                oState = oState + subc * 1
                perXY(o).le = System.Math.Abs(oState - sumCircum / 2)
                perXY(o).x = transElement(pointcnt).mx
                perXY(o).y = transElement(pointcnt).my
                o = o + 1
                oState = oState + subc * 1
                perXY(o).le = System.Math.Abs(oState - sumCircum / 2)
                perXY(o).x = transElement(pointcnt).ex
                perXY(o).y = transElement(pointcnt).ey
                o = o + 1
            Next
            Dim minLe As Double = perXY(1).le
            Dim minIndex As Integer = 1
            ' The search covers indexes 1..o-2, skipping the run's own start and end, and a tie
            ' keeps the earlier point. In the example, index 2 (the first element's end) wins over
            ' index 3 (the second element's start), which lies at the same distance.
            For pointcnt = 2 To o - 2
                If minLe > perXY(pointcnt).le Then
                    minLe = perXY(pointcnt).le
                    minIndex = pointcnt
                End If
            Next
            avCircum = sumCircum / 2
            threeVirtualWk = threePnt.cir_3Point(transElement(f_Point).sx, transElement(f_Point).sy, perXY(minIndex).x, perXY(minIndex).y, transElement(s_Point - 1).ex, transElement(s_Point - 1).ey)
            ' A run that ends where it starts is the whole circle, through its start, its first
            ' element's end and its middle point, from the start all the way round.
            If transElement(f_Point).sx = transElement(s_Point - 1).ex And transElement(f_Point).sy = transElement(s_Point - 1).ey Then
                threeVirtualWk = threePnt.cir_3Point(transElement(f_Point).sx, transElement(f_Point).sy, perXY(2).x, perXY(2).y, perXY(minIndex).x, perXY(minIndex).y)
                threeVirtualWk.sa = Math.Atan2(transElement(f_Point).sy - threeVirtualWk.cy, transElement(f_Point).sx - threeVirtualWk.cx)
                threeVirtualWk.ea = threeVirtualWk.sa + 2 * pi
            End If
            ' The merged record takes la and co from the run's first element, its ends from the
            ' run's ends, and everything else from the fitted circle.
            outElement(outCnt).fi = 2
            outElement(outCnt).la = transElement(f_Point).la
            outElement(outCnt).va = 0
            outElement(outCnt).co = transElement(f_Point).co
            outElement(outCnt).sx = transElement(f_Point).sx
            outElement(outCnt).sy = transElement(f_Point).sy
            outElement(outCnt).ex = transElement(s_Point - 1).ex
            outElement(outCnt).ey = transElement(s_Point - 1).ey
            outElement(outCnt).cx = threeVirtualWk.cx
            outElement(outCnt).cy = threeVirtualWk.cy
            outElement(outCnt).sa = threeVirtualWk.sa
            outElement(outCnt).ea = threeVirtualWk.ea
            outElement(outCnt).ra = threeVirtualWk.ra
            outElement(outCnt).bu = threeVirtualWk.bu
            outElement(outCnt).ci = threeVirtualWk.ra * 2 * pi * (threeVirtualWk.ea - threeVirtualWk.sa) / (2 * pi)
            midPointWk = Cal.getmidPoint(threeVirtualWk.cx, threeVirtualWk.cy, threeVirtualWk.ra, threeVirtualWk.sa, threeVirtualWk.ea)
            outElement(outCnt).mx = midPointWk.X
            outElement(outCnt).my = midPointWk.Y
            outCnt = outCnt + 1
        End Sub

        Private Sub collectElement()
            Dim ccnt As Integer
            Dim colCnt As Integer
            Dim oneShoot As Double
            Dim lastData As Integer
            Dim n As Integer
            Dim avCircum As Integer
            Dim fCircum As Double
            Do While colCnt <= outCnt - 1
                If colCnt = cnt - 1 Then
                    mama2(colCnt)
                    Exit Sub
                Else
                    lastData = colCnt
                    ccnt = 0
                End If
                For n = lastData + 1 To outCnt
                    oneShoot += outElement(n - 1).ci
                    ccnt = ccnt + 1
                    If oneShoot > avCircum Then
                        If ccnt = 1 Then
                            mama2(colCnt)
                            colCnt = n
                            oneShoot = 0
                            ccnt = 0
                            Exit For
                        Else
                            Call Gousei2(lastData, n, fCircum)
                            colCnt = n
                            oneShoot = 0
                            ccnt = 0
                            Exit For
                        End If
                    End If
                Next
            Loop

        End Sub

        ''' <summary>
        ''' Writes collElement 0..collCnt-1 to lastElement. A line becomes a LINE, an arc with a
        ''' radius of at least convInfo.li becomes a LINE between its ends, and any other arc goes
        ''' through makeARC.
        ''' </summary>
        Private Sub stock1()
            Dim cal As Integer
            For cal = 0 To collCnt - 1
                If collElement(cal).fi = 1 Then
                    Call makeLine(collElement(cal).sx, collElement(cal).sy, collElement(cal).ex, collElement(cal).ey)
                Else
                    If convInfo.li <= collElement(cal).ra Then
                        Call makeLine(collElement(cal).sx, collElement(cal).sy, collElement(cal).ex, collElement(cal).ey)
                    Else
                        Call makeARC(collElement(cal).cx, collElement(cal).cy, collElement(cal).ra, collElement(cal).sa, collElement(cal).ea)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same copy as Mama one stage later: outElement(no) goes into collElement(collCnt), and
        ''' collCnt advances.
        ''' </summary>
        Private Sub Mama2(ByVal no As Integer)
            Dim midPointWk As Module1.pointData
            Dim supportObj As commonCalc.clsCommonCalc
            supportObj = New commonCalc.clsCommonCalc
            collElement(collCnt).fi = outElement(no).fi
            collElement(collCnt).la = outElement(no).la
            collElement(collCnt).va = 1
            collElement(collCnt).co = outElement(no).co
            collElement(collCnt).sx = outElement(no).sx
            collElement(collCnt).sy = outElement(no).sy
            collElement(collCnt).ex = outElement(no).ex
            collElement(collCnt).ey = outElement(no).ey
            collElement(collCnt).cx = outElement(no).cx
            collElement(collCnt).cy = outElement(no).cy
            collElement(collCnt).sa = outElement(no).sa
            collElement(collCnt).ea = outElement(no).ea
            collElement(collCnt).ra = outElement(no).ra
            collElement(collCnt).bu = outElement(no).bu
            collElement(collCnt).ci = outElement(no).ra * 2 * pi * (outElement(no).ea - outElement(no).sa) / (2 * pi)

            midPointWk = supportObj.getmidPoint(outElement(no).cx, outElement(no).cy, outElement(no).ra, outElement(no).sa, outElement(no).ea)
            collElement(collCnt).mx = midPointWk.X
            collElement(collCnt).my = midPointWk.Y
            collCnt = collCnt + 1
        End Sub

        ''' <summary>
        ''' Works like Gousei on outElement f_Point..s_Point-1, appending the merged arc to
        ''' collElement(collCnt) and advancing collCnt.
        ''' </summary>
        Private Sub Gousei2(ByVal f_Point As Integer, ByVal s_Point As Integer, ByVal r As Double)
            Dim o As Integer
            Dim sumCircum As Double
            Dim pointcnt As Integer
            Dim oState As Double
            Dim threeVirtualWk As threePntData
            Dim subc As Double
            Dim pointCounter As Integer
            Dim avCircum As Double
            ' perXY has slots 0..1000 and each element takes three, so a run of at most 333
            ' elements fits.
            Dim perXY(1000) As pointInfo
            For pointcnt = f_Point To s_Point - 1
                sumCircum = sumCircum + outElement(pointcnt).ci
            Next
            o = 0
            oState = 0
            For pointcnt = f_Point To s_Point - 1
                subc = outElement(pointcnt).ci / 2
                oState = oState + subc * 0
                perXY(o).le = System.Math.Abs(oState - sumCircum / 2)
                perXY(o).x = outElement(pointcnt).sx
                perXY(o).y = outElement(pointcnt).sy
                o = o + 1
                oState = oState + subc * 1
                perXY(o).le = System.Math.Abs(oState - sumCircum / 2)
                perXY(o).x = outElement(pointcnt).mx
                perXY(o).y = outElement(pointcnt).my
                o = o + 1
                oState = oState + subc * 1
                perXY(o).le = System.Math.Abs(oState - sumCircum / 2)
                perXY(o).x = outElement(pointcnt).ex
                perXY(o).y = outElement(pointcnt).ey
                o = o + 1
            Next
            Dim minLe As Double = perXY(1).le
            Dim minIndex As Integer = 1
            For pointcnt = 2 To o - 2
                If minLe > perXY(pointcnt).le Then
                    minLe = perXY(pointcnt).le
                    minIndex = pointcnt
                End If
            Next
            avCircum = sumCircum / 2
            Dim threePnt As New threePoint.clsThreePoint
            threeVirtualWk = threePnt.cir_3Point(outElement(f_Point).sx, outElement(f_Point).sy, perXY(minIndex).x, perXY(minIndex).y, outElement(s_Point - 1).ex, outElement(s_Point - 1).ey)
            If outElement(pointCounter).bu > 0 Then
                collElement(collCnt).fi = 2
                collElement(collCnt).la = outElement(f_Point).la
                collElement(collCnt).va = 0
                collElement(collCnt).co = outElement(f_Point).co
                collElement(collCnt).sx = outElement(f_Point).sx
                collElement(collCnt).sy = outElement(f_Point).sy
                collElement(collCnt).ex = outElement(s_Point - 1).ex
                collElement(collCnt).ey = outElement(s_Point - 1).ey
            Else
                collElement(collCnt).fi = 2
                collElement(collCnt).la = outElement(f_Point).la
                collElement(collCnt).va = 0
                collElement(collCnt).co = outElement(f_Point).co
                collElement(collCnt).sx = outElement(s_Point - 1).ex
                collElement(collCnt).sy = outElement(s_Point - 1).ey
                collElement(collCnt).ex = outElement(f_Point).sx
                collElement(collCnt).ey = outElement(f_Point).sy
            End If
            collElement(collCnt).cx = threeVirtualWk.cx
            collElement(collCnt).cy = threeVirtualWk.cy
            collElement(collCnt).sa = threeVirtualWk.sa
            collElement(collCnt).ea = threeVirtualWk.ea
            collElement(collCnt).ra = threeVirtualWk.ra
            collElement(collCnt).bu = threeVirtualWk.bu
            collElement(collCnt).ci = threeVirtualWk.ra * 2 * pi * (threeVirtualWk.ea - threeVirtualWk.sa) / (2 * pi)
            Dim convCal As New commonCalc.clsCommonCalc
            Dim pointwk As Module1.pointData
            pointwk = convCal.getmidPoint(threeVirtualWk.cx, threeVirtualWk.cy, threeVirtualWk.ra, threeVirtualWk.sa, threeVirtualWk.ea)
            collElement(collCnt).mx = pointwk.X
            collElement(collCnt).my = pointwk.Y
            collCnt = collCnt + 1
        End Sub

        ''' <summary>
        ''' Adds one LINE entity to lastElement column hndCnt: layer BASELAYER (code 8), linetype
        ''' CONTINUOUS (code 6), colour number 1 (code 62), start point (codes 10 and 20) and end
        ''' point (codes 11 and 21). Each number is formatted by makeUniform.
        ''' </summary>
        Private Sub makeLine(ByVal firstX As Double, ByVal firstY As Double, ByVal secondX As Double, ByVal secondY As Double)

            lastElement(0, hndCnt) = "LINE"
            lastElement(1, hndCnt) = "  8"
            lastElement(2, hndCnt) = "BASELAYER"
            lastElement(3, hndCnt) = "  6"
            lastElement(4, hndCnt) = "CONTINUOUS"
            lastElement(5, hndCnt) = " 62"
            lastElement(6, hndCnt) = "1"
            lastElement(7, hndCnt) = " 10"
            lastElement(8, hndCnt) = makeUniform(firstX)
            lastElement(9, hndCnt) = " 20"
            lastElement(10, hndCnt) = makeUniform(firstY)
            lastElement(11, hndCnt) = " 11"
            lastElement(12, hndCnt) = makeUniform(secondX)
            lastElement(13, hndCnt) = " 21"
            lastElement(14, hndCnt) = makeUniform(secondY)
            ' The "  0" code sits in row 15 for a LINE but in row 17 for ARC and CIRCLE, so a
            ' LINE's column ends in two empty rows.
            lastElement(15, hndCnt) = "  0"
            lastElement(16, hndCnt) = ""
            lastElement(17, hndCnt) = ""

            hndCnt = hndCnt + 1
            ' Columns end at 5000; past that, a message box is shown and End stops the program.
            If hndCnt > 5000 Then
                MsgBox("出力要素の数が予定数を越えました。", , "フローエラー(コード002)　DXFレトリバー")
                End
            End If
        End Sub

        ''' <summary>
        ''' Adds one ARC, or a CIRCLE for a full turn, to lastElement column hndCnt, with centre
        ''' (codes 10 and 20) and radius (code 40). An ARC also gets start and end angles (codes 50
        ''' and 51).
        ''' </summary>
        Private Sub makeARC(ByVal centerX As Double, ByVal centerY As Double, ByVal radius As Double, ByVal firstAngle As Double, ByVal secondAngle As Double)

            ' And binds tighter than Or, so only the pairs (0, 360) and (360, 0) count as a full
            ' circle, which takes the angles in degrees. Any other pair, even one spanning 360
            ' from a different start, is written as an ARC.
            If firstAngle = 0 And secondAngle = 360 Or firstAngle = 360 And secondAngle = 0 Then
                lastElement(0, hndCnt) = "CIRCLE"
                lastElement(1, hndCnt) = "  8"
                lastElement(2, hndCnt) = "BASELAYER"
                lastElement(3, hndCnt) = "  6"
                lastElement(4, hndCnt) = "CONTINUOUS"
                lastElement(5, hndCnt) = " 62"
                lastElement(6, hndCnt) = "1"
                lastElement(7, hndCnt) = " 10"
                lastElement(8, hndCnt) = makeUniform(centerX)
                lastElement(9, hndCnt) = " 20"
                lastElement(10, hndCnt) = makeUniform(centerY)
                lastElement(11, hndCnt) = " 40"
                lastElement(12, hndCnt) = makeUniform(radius)
                ' A CIRCLE has no angles, so rows 13 to 16 stay empty, and the "  0" code still
                ' sits in row 17, as it does for an ARC.
                lastElement(13, hndCnt) = ""
                lastElement(14, hndCnt) = ""
                lastElement(15, hndCnt) = ""
                lastElement(16, hndCnt) = ""

                lastElement(17, hndCnt) = "  0"
            Else
                lastElement(0, hndCnt) = "ARC"
                lastElement(1, hndCnt) = "  8"
                lastElement(2, hndCnt) = "BASELAYER"
                lastElement(3, hndCnt) = "  6"
                lastElement(4, hndCnt) = "CONTINUOUS"
                lastElement(5, hndCnt) = " 62"
                lastElement(6, hndCnt) = "1"
                lastElement(7, hndCnt) = " 10"
                lastElement(8, hndCnt) = makeUniform(centerX)
                lastElement(9, hndCnt) = " 20"
                lastElement(10, hndCnt) = makeUniform(centerY)
                lastElement(11, hndCnt) = " 40"
                lastElement(12, hndCnt) = makeUniform(radius)
                lastElement(13, hndCnt) = " 50"
                lastElement(14, hndCnt) = makeUniform(firstAngle)
                lastElement(15, hndCnt) = " 51"
                lastElement(16, hndCnt) = makeUniform(secondAngle)
                lastElement(17, hndCnt) = "  0"
            End If

            hndCnt = hndCnt + 1
            If hndCnt > 5000 Then
                MsgBox("出力要素の数が予定数を越えました。", , "フローエラー(コード001)　DXFレトリバー")
                End
            End If
        End Sub

        ''' <summary>
        ''' Formats a number for lastElement: it is rounded to 8 decimals, written without exponent
        ''' notation, and padded with zeros to 8 decimals where the steps below reach that. Example:
        ''' 12.5 gives 12.50000000.
        ''' </summary>
        Private Function makeUniform(ByVal indStr As Double) As String
            Dim uCase(2) As Integer
            Dim splitStr() As String

            ' Adding 0.5 before Int rounds half up at the 8th decimal; for example, 0.123456786
            ' gives 0.12345679. Str writes a leading space for a positive number, which Trim
            ' removes, and can use exponent notation, which is handled next.
            Dim supportStr As String = Trim(Str(Int(indStr * 100000000 + 0.5) / 100000000))
            'this is version of changeing character
            Dim stockStr As Boolean
            Dim sikStr As Integer
            Dim subStr As String
            Dim sArr As Integer
            Dim scpi As Integer
            ' Exponent form: the mantissa and exponent are split at E and rebuilt as plain digits.
            If InStr(supportStr, "E") > 0 Then
                splitStr = Split(supportStr, "E")
                uCase(0) = Len(splitStr(0))
                uCase(1) = Len(splitStr(1))
                ' A zero at the front of the exponent digits is dropped: 05 becomes 5, and -05
                ' becomes -5.
                If uCase(1) = 2 And Left(splitStr(1), 1) = "0" Then
                    splitStr(1) = Right(splitStr(1), 1)
                ElseIf uCase(1) = 3 And Mid(splitStr(1), 2, 1) = "0" Then
                    splitStr(1) = Left(splitStr(1), 1) & Right(splitStr(1), 1)
                End If
                ' A negative mantissa loses its sign here, and stockStr remembers it for the
                ' negative-exponent branches.
                If Val(splitStr(0)) < 0 Then
                    splitStr(0) = Mid(splitStr(0), 2)
                    stockStr = False
                Else
                    stockStr = True
                End If
                ' sikStr is the position of the point in the mantissa, or 0 if it has none; the
                ' point is then removed, leaving only digits.
                sikStr = InStr(splitStr(0), ".")
                If sikStr = 0 Then
                    splitStr(0) = splitStr(0)
                Else
                    splitStr(0) = Left(splitStr(0), sikStr - 1) & Mid(splitStr(0), sikStr + 1)
                End If
                ' Negative exponent: the digits are placed after "0." and a run of zeros. Example:
                ' 1E-05 gives zeros for 0 to 3, that is 4, so 0.00001. 1.5E-05 has its point at
                ' position 2 and gives zeros for 0 to |2 - 5|, so 0.000015.
                If Val(splitStr(1)) < 0 Then
                    If sikStr = 0 Then
                        subStr = "0."
                        For scpi = 0 To Math.Abs((sikStr + Val(splitStr(1)))) - 2
                            subStr = subStr & "0"
                        Next
                        If stockStr = False Then
                            supportStr = "-" & subStr & splitStr(0)
                        Else
                            supportStr = subStr & splitStr(0)
                        End If
                    Else
                        subStr = "0."
                        For scpi = 0 To Math.Abs((sikStr + Val(splitStr(1))))
                            subStr = subStr & "0"
                        Next
                        If stockStr = False Then
                            supportStr = "-" & subStr & splitStr(0)
                        Else
                            supportStr = subStr & splitStr(0)
                        End If
                    End If
                ElseIf Val(splitStr(1)) > 0 Then
                    ' Positive exponent: zeros are appended to the digits. The comparisons with
                    ' the exponent text rely on Option Strict Off converting it to a number.
                    ' Example: 1E+15 has one digit and gets 15 zeros. 1.5E+15 has a mantissa
                    ' length of 3 and gets zeros for 0 to 15 - 3 + 1, that is 14, after its digits
                    ' 15.
                    If sikStr = 0 Then
                        If uCase(0) - 1 = splitStr(1) Then
                            supportStr = splitStr(0)
                        ElseIf uCase(0) - 1 < splitStr(1) Then
                            subStr = ""
                            For scpi = 0 To Val(splitStr(1)) - uCase(0)
                                subStr = subStr & "0"
                            Next
                            supportStr = splitStr(0) & subStr
                        ElseIf uCase(0) - 1 > splitStr(1) Then
                            subStr = ""
                            For scpi = 0 To Val(splitStr(1)) - uCase(0)
                                subStr = subStr & "0"
                            Next
                            supportStr = splitStr(0) & subStr
                        End If
                    Else
                        subStr = ""
                        For scpi = 0 To Val(splitStr(1)) - uCase(0) + 1
                            subStr = subStr & "0"
                        Next
                        supportStr = splitStr(0) & subStr
                    End If
                End If
            End If
            ' Padding: sArr is the point's position, and sikStr is the number of digits after it.
            sArr = InStr(supportStr, ".")
            sikStr = Len(supportStr) - sArr
            Select Case sArr
                ' With no point, eight zero decimals are added, so 3 gives 3.00000000.
                Case 0
                    supportStr = supportStr & ".00000000"
                ' A leading point only gets a 0 in front, with no padding, so .5 becomes 0.5.
                Case 1
                    supportStr = "0" & supportStr
                Case Else
                    ' One to seven decimals are padded to eight; eight or more are left as they
                    ' are.
                    Select Case sikStr
                        Case 1
                            supportStr = supportStr & "0000000"
                        Case 2
                            supportStr = supportStr & "000000"
                        Case 3
                            supportStr = supportStr & "00000"
                        Case 4
                            supportStr = supportStr & "0000"
                        Case 5
                            supportStr = supportStr & "000"
                        Case 6
                            supportStr = supportStr & "00"
                        Case 7
                            supportStr = supportStr & "0"
                        Case Else

                    End Select
            End Select

            makeUniform = supportStr
        End Function

    End Class
End Module
