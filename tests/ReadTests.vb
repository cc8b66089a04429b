''' <summary>
''' Reads small DXF drawings written by writeDxf through clsMainRead.readDxf_new and checks what
''' each read leaves behind. That is the per-kind summary in result.co, the total length in
''' result.ll, element fields in the module array dxfElem, and the fit stored in picData. Assertions
''' on dxfElem and picData read module state from the latest read, so they must follow it. One test
''' checks clsDxfConv's number conversion on its own.
''' </summary>
Public Class ReadTests
    Private Const Pi As Double = 3.141592653589

    <Fact>
    Sub ReadsSummaryAndTotalLength()
        Dim folder As String = newFolder()
        Dim file As String = writeDxf(folder, "a.dxf",
            "LINE 8 0 62 1 10 0 20 0 11 30 21 40",
            "ARC 8 0 62 2 10 0 20 0 40 10 50 0 51 90",
            "CIRCLE 8 0 62 3 10 50 20 50 40 5",
            "POINT 8 0 62 4 10 5 20 7")
        Dim reader As New mainRead.clsMainRead
        Dim result As readData = reader.readDxf_new(file)
        ' Computed as a Single, the type the report's last line prints; its first term is the 30
        ' by 40 line, whose length is 50.
        Dim total As Single = CSng(50 + 10 * Pi / 2 + 10 * Pi + 2 * Pi)
        ' Each present kind gives a line of value, dash, color, tab and count, in the order point,
        ' line, arc, circle, and the total comes last.
        Assert.Equal("0-4" & vbTab & "1" & vbCrLf & "50-1" & vbTab & "1" & vbCrLf & "10-2" & vbTab & "1" & vbCrLf &
                     "10-3" & vbTab & "1" & vbCrLf & total & vbCrLf, result.co)
        Assert.Equal(total, result.ll, 3)
        ' The line's angle is its direction from (0,0) to (30,40).
        Assert.Equal(Math.Atan(40 / 30), dxfElem(0).an, 9)
        ' The same reader gives the next file a report of its own.
        result = reader.readDxf_new(writeDxf(folder, "b.dxf", "LINE 8 0 62 1 10 0 20 0 11 3 21 4"))
        ' With only a 3-4 line, each absent kind prints noelm and a letter, and the total is 5, so
        ' nothing carries over from a.dxf.
        Assert.Equal("noelmP" & vbCrLf & "5-1" & vbTab & "1" & vbCrLf & "noelmA" & vbCrLf & "noelmC" & vbCrLf & "5" & vbCrLf, result.co)
        IO.File.WriteAllLines(file, Enumerable.Repeat("0", 40000))
        Assert.Equal(40000, reader.getFileLines(file))
    End Sub

    <Fact>
    Sub NumbersTurnBetweenExponentAndPlainDigits()
        Dim conv As New DxfConv.clsDxfConv
        Assert.Equal("-1500", conv.indConv("-1.5E+03"))
        Assert.Equal("12.34", conv.indConv("1.234E+01"))
        Assert.Equal("0.15", conv.indConv("1.5E-01"))
        Assert.Equal("0.0015", conv.indConv("1.5E-03"))
        Assert.Equal("0", conv.addConv("0"))
    End Sub

    <Fact>
    Sub ArcAnglesAcrossZeroAndAMissingEndAngle()
        Dim folder As String = newFolder()
        ' 300 to 60 degrees crosses 0, and an arc with no code 51 ends at a full turn.
        Dim file As String = writeDxf(folder, "a.dxf",
            "ARC 8 0 10 0 20 0 40 10 50 300 51 60",
            "ARC 8 0 10 100 20 0 40 10 50 90")
        Dim result As readData = (New mainRead.clsMainRead).readDxf_new(file)
        ' 300 degrees is held as -60 so the start lies below the end, and the 120 degree span
        ' gives length 10 * 2 * Pi / 3.
        Assert.Equal(-Pi / 3, dxfElem(0).sa, 9)
        Assert.Equal(Pi / 3, dxfElem(0).ea, 9)
        Assert.Equal(10 * 2 * Pi / 3, dxfElem(0).le, 6)
        ' The span covers angle 0, so the box reaches the circle's right side.
        Assert.Equal(10, dxfElem(0).tx, 6)
        ' The least x is at both ends, 10 * cos 60 = 5.
        Assert.Equal(5, dxfElem(0).bx, 6)
        Assert.Equal(2 * Pi, dxfElem(1).ea, 9)
        Assert.Equal(10 * 3 * Pi / 2, dxfElem(1).le, 6)
        Assert.Equal(CSng(10 * 2 * Pi / 3 + 10 * 3 * Pi / 2), result.ll, 3)
    End Sub

    <Fact>
    Sub BoundingBoxAndFitToTheDrawingArea()
        Dim folder As String = newFolder()
        Dim cComp As New commonCalc.clsCommonCalc
        picData.wi = 410
        picData.hi = 210
        ' 100 by 100 is taller than the area's shape, so the height decides the scale.
        Call (New mainRead.clsMainRead).readDxf_new(writeDxf(folder, "tall.dxf",
            "LINE 8 0 10 20 20 30 11 120 21 30", "CIRCLE 8 0 10 70 20 80 40 50"))
        ' The line runs x 20 to 120 at y 30, and the circle, centered at (70, 80) with radius 50,
        ' spans x 20 to 120 and y 30 to 130, so the box is 100 by 100.
        Dim box As limAreaElm = cComp.ruberCalc(0, ec - 1)
        Assert.Equal({20.0, 30.0, 120.0, 130.0, 100.0, 100.0}, {box.ix, box.iy, box.ax, box.ay, box.rw, box.rh})
        ' Scale 2 fits 100 into 200 of the 210 height, which leaves 410 - 200 = 210 across, and
        ' half of that, 105, is the x offset.
        Assert.Equal({2.0F, 105.0F, -4.0F}, {picData.re, picData.mx, picData.my})
        ' 300 by 100 is wider, so the width decides it.
        Call (New mainRead.clsMainRead).readDxf_new(writeDxf(folder, "wide.dxf", "LINE 8 0 10 0 20 0 11 300 21 100"))
        Assert.Equal(400 / 300, picData.re, 5)
        Assert.Equal(4.0F, picData.mx)
        Assert.Equal(-(210 - 100 * 400 / 300) / 2, picData.my, 4)
    End Sub
End Class
