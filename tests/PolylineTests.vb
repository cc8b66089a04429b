Public Class PolylineTests
    ''' <summary>
    ''' A POLYLINE entity and its vertices, given as x, y pairs.
    ''' </summary>
    Private Function polyline(ByVal vertices As Double(), Optional ByVal firstBulge As String = "", Optional ByVal flags As Integer = 0) As String()
        Dim entities As New List(Of String) From {"POLYLINE 8 0 66 1 70 " & flags}
        For i As Integer = 0 To vertices.Length - 1 Step 2
            entities.Add("VERTEX 8 0 10 " & Str(vertices(i)).Trim() & " 20 " & Str(vertices(i + 1)).Trim() & If(i = 0, firstBulge, ""))
        Next
        entities.Add("SEQEND 8 0")
        Return entities.ToArray()
    End Function

    ''' <summary>
    ''' Vertices on the circle of centre (10, 20) and radius 50, every 30 degrees from first to last.
    ''' </summary>
    Private Function onCircle(ByVal first As Integer, ByVal last As Integer) As Double()
        Dim vertices As New List(Of Double)
        For angle As Integer = first To last Step If(last > first, 30, -30)
            vertices.Add(10 + 50 * Math.Cos(angle * Math.PI / 180))
            vertices.Add(20 + 50 * Math.Sin(angle * Math.PI / 180))
        Next
        Return vertices.ToArray()
    End Function

    Private Function read(ByVal smoothing As Boolean, ByVal entities As String()) As readData
        SaveSetting("DXF_Retriever", "output", "smorthing", CStr(smoothing))
        Return (New mainRead.clsMainRead).readDxf_new(writeDxf(newFolder(), "p.dxf", entities))
    End Function

    <Fact>
    Sub SmoothingFitsArcsToVerticesOnACircle()
        read(True, polyline(onCircle(0, 180)))
        Assert.Equal(1, ec)
        Assert.Equal(2, dxfElem(0).fi)
        Assert.Equal(10, dxfElem(0).cx, 6)
        Assert.Equal(20, dxfElem(0).cy, 6)
        Assert.Equal(50, dxfElem(0).ra, 6)
        Assert.Equal(0, dxfElem(0).sa, 6)
        Assert.Equal(Math.PI, dxfElem(0).ea, 6)
        Assert.Equal(50 * Math.PI, dxfElem(0).le, 4)
        ' Over an odd number of segments the arc passes through the middle segment's midpoint.
        read(True, polyline(onCircle(0, 210)))
        Assert.Equal(1, ec)
        Assert.Equal(10, dxfElem(0).cx, 1)
        Assert.Equal(20, dxfElem(0).cy, 1)
        Assert.Equal(50, dxfElem(0).ra, 1)
    End Sub

    <Fact>
    Sub SmoothingEndsARunBeforeAnElementOffItsCircle()
        ' The last segment leaves the circle, so it stays an element of its own.
        read(True, polyline(onCircle(0, 180).Concat({0, -50}).ToArray()))
        Assert.Equal(2, ec)
        Assert.Equal({-40.0, 20.0, 50.0}, {Math.Round(dxfElem(0).ex, 6), Math.Round(dxfElem(0).ey, 6), Math.Round(dxfElem(0).ra, 6)})
        Assert.Equal({-40.0, 20.0, 0.0, -50.0}, {Math.Round(dxfElem(1).sx, 6), Math.Round(dxfElem(1).sy, 6), dxfElem(1).ex, dxfElem(1).ey})
        ' A run of more than 333 arcs, vertices every half degree.
        Dim vertices As New List(Of Double)
        For angle As Double = 0 To 200 Step 0.5
            vertices.AddRange({10 + 50 * Math.Cos(angle * Math.PI / 180), 20 + 50 * Math.Sin(angle * Math.PI / 180)})
        Next
        read(True, polyline(vertices.ToArray()))
        Assert.Equal(1, ec)
        Assert.Equal(50, dxfElem(0).ra, 4)
    End Sub

    <Fact>
    Sub ClosedOutlinesGetTheirClosingSegment()
        ' The first and last vertices share x, as an upright rectangle's do.
        Dim result As readData = read(True, polyline({0, 0, 30, 0, 30, 10, 0, 10}, , 1))
        Assert.Equal(4, ec)
    End Sub

    <Fact>
    Sub SmoothingFitsAWholeCircleToAClosedRun()
        ' Twelve vertices every 30 degrees, closed by code 70 = 1.
        read(True, polyline(onCircle(0, 330), , 1))
        Assert.Equal(1, ec)
        Assert.Equal(10, dxfElem(0).cx, 6)
        Assert.Equal(20, dxfElem(0).cy, 6)
        Assert.Equal(50, dxfElem(0).ra, 6)
        Assert.Equal(100 * Math.PI, dxfElem(0).le, 4)
        Dim box As limAreaElm = (New commonCalc.clsCommonCalc).ruberCalc(0, ec - 1)
        Assert.Equal({100.0, 100.0}, {box.rw, box.rh})
    End Sub

    <Fact>
    Sub TheFirstVertexOfAPolylineIsNeverARepeat()
        ' From the origin, bulge 1 to (20, 0) is the half circle of centre (10, 0) below the axis.
        Dim result As readData = read(False, polyline({0, 0, 20, 0, 20, 30, 0, 30}, " 42 1").Concat({"LINE 8 0 10 0 20 0 11 0 21 30"}).ToArray())
        Assert.Equal(4, ec)
        Assert.Equal({10.0, 0.0, 10.0}, {dxfElem(0).cx, dxfElem(0).cy, dxfElem(0).ra})
        Dim box As limAreaElm = (New commonCalc.clsCommonCalc).ruberCalc(0, ec - 1)
        Assert.Equal({20.0, 40.0}, {box.rw, box.rh})
        Assert.Equal(CSng(10 * Math.PI + 80), result.ll, 3)
        ' The second polyline starts where the first one ended.
        result = read(False, polyline({10, 10, 20, 10, 20, 20}).Concat(polyline({20, 20, 30, 20, 30, 30})).ToArray())
        Assert.Equal(4, ec)
        Assert.Equal(40, result.ll, 3)
    End Sub

    <Fact>
    Sub SmoothingFitsAClockwiseRunToTheSameArc()
        read(True, polyline(onCircle(180, 0)))
        Assert.Equal(1, ec)
        Assert.Equal(10, dxfElem(0).cx, 6)
        Assert.Equal(20, dxfElem(0).cy, 6)
        Assert.Equal(50, dxfElem(0).ra, 6)
        Assert.Equal(0, dxfElem(0).sa, 6)
        Assert.Equal(Math.PI, dxfElem(0).ea, 6)
    End Sub

    <Fact>
    Sub WithoutSmoothingVerticesAreJoinedByLines()
        read(False, polyline(onCircle(0, 180)))
        Assert.Equal(6, ec)
        For k As Integer = 0 To ec - 1
            Assert.Equal(1, dxfElem(k).fi)
        Next
        Assert.Equal(60, dxfElem(0).sx, 6)
        Assert.Equal(-40, dxfElem(5).ex, 6)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Sub ABulgeGivesThatArc(ByVal smoothing As Boolean)
        ' Bulge 1 from (5, 0) to (25, 0) is the lower half of the circle of centre (15, 0).
        read(smoothing, polyline({5, 0, 25, 0}, " 42 1"))
        Assert.Equal(1, ec)
        Assert.Equal(2, dxfElem(0).fi)
        Assert.Equal(15, dxfElem(0).cx, 6)
        Assert.Equal(0, dxfElem(0).cy, 6)
        Assert.Equal(10, dxfElem(0).ra, 6)
        Assert.Equal(-Math.PI, dxfElem(0).sa, 6)
        Assert.Equal(0, dxfElem(0).ea, 6)
        ' Bulge 1 + √2 is three quarters of a circle, so the centre lies below the chord.
        read(smoothing, polyline({5, 0, 25, 0}, " 42 2.414213562373095"))
        Assert.Equal({15.0, -10.0}, {Math.Round(dxfElem(0).cx, 6), Math.Round(dxfElem(0).cy, 6)})
        Assert.Equal(-5 * Math.PI / 4, dxfElem(0).sa, 6)
        Assert.Equal(Math.PI / 4, dxfElem(0).ea, 6)
        Assert.Equal(10 * Math.Sqrt(2) * 3 * Math.PI / 2, dxfElem(0).le, 4)
        Assert.Equal(20 * Math.PI / 2, (New DxfConv.clsDxfConv).getArc(5, 0, 25, 0, 1).ci, 6)
    End Sub

    <Fact>
    Sub CollinearVerticesStayLines()
        read(True, polyline({5, 5, 15, 15, 25, 25, 35, 35}))
        Assert.Equal(3, ec)
        For k As Integer = 0 To ec - 1
            Assert.Equal(1, dxfElem(k).fi)
        Next
        Assert.Equal(30 * Math.Sqrt(2), dxfElem(0).le + dxfElem(1).le + dxfElem(2).le, 6)
    End Sub
End Class
