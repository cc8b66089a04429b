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
        Dim result As readData = (New mainRead.clsMainRead).readDxf_new(file)
        Dim total As Single = CSng(50 + 10 * Pi / 2 + 10 * Pi + 2 * Pi)
        Assert.Equal("0-4" & vbTab & "1" & vbCrLf & "50-1" & vbTab & "1" & vbCrLf & "10-2" & vbTab & "1" & vbCrLf &
                     "10-3" & vbTab & "1" & vbCrLf & total & vbCrLf, result.co)
        Assert.Equal(total, result.ll, 3)
    End Sub
End Class
