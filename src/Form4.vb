''' <summary>
''' Search form for the data folder in folderIndex: its drawings in a list, a preview with the
''' summary of the selected one, and the thumbnails and HTML pages of the checked ones.
''' </summary>
Public Class Form4

    Private Sub Form4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        readFolder()
    End Sub

    ''' <summary>
    ''' Mono centres the form over its owner without keeping it on the screen, so it is moved back
    ''' inside the working area.
    ''' </summary>
    Private Sub Form4_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim area As Rectangle = Screen.GetWorkingArea(Me)
        Me.Location = New Point(Math.Max(area.Left, Math.Min(Me.Left, area.Right - Me.Width)), Math.Max(area.Top, Math.Min(Me.Top, area.Bottom - Me.Height)))
    End Sub

    ''' <summary>
    ''' Makes one fileExpress entry for each .dxf file in folderIndex.
    ''' </summary>
    Private Sub readFolder()
        Dim cFiler As New modFile.clsFiler
        Dim cComp As New commonCalc.clsCommonCalc
        Dim rLimArea As limAreaElm
        Dim files() As String = System.IO.Directory.GetFiles(folderIndex, "*.dxf")
        Dim i As Integer

        fileCnt = files.Length
        ReDim fileExpress(fileCnt - 1)
        For i = 0 To fileCnt - 1
            With fileExpress(i)
                .fp = folderIndex
                .fn = System.IO.Path.GetFileName(files(i))
                .ct = cFiler.gettimeStamp(files(i), 0)
                .wt = cFiler.gettimeStamp(files(i), 1)
                .rs = cFiler.numberReplace(.fn)
                .al = (New mainRead.clsMainRead).readDxf_new(files(i)).ll
                rLimArea = cComp.ruberCalc(0, ec - 1)
                .xs = rLimArea.rw
                .ys = rLimArea.rh
                .fg = True
            End With
        Next
        showList()
    End Sub

    Private Sub showList()
        Dim i As Integer

        ListView1.Items.Clear()
        For i = 0 To fileCnt - 1
            With ListView1.Items.Add(fileExpress(i).fn)
                .SubItems.Add(fileExpress(i).wt)
                .SubItems.Add(CInt(fileExpress(i).xs) & " * " & CInt(fileExpress(i).ys))
                .SubItems.Add(fileExpress(i).al)
                .Checked = fileExpress(i).fg
            End With
        Next
    End Sub

    Private Sub ListView1_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles ListView1.ItemChecked
        fileExpress(e.Item.Index).fg = e.Item.Checked
    End Sub

    ''' <summary>
    ''' sortMethod False sorts by the number in the name and True by update time; updownMethod
    ''' True puts the larger first.
    ''' </summary>
    Public Sub sortFiles(ByVal sortMethod As Boolean, ByVal updownMethod As Boolean)
        Dim cFiler As New modFile.clsFiler
        cFiler.fileSorter(sortMethod, updownMethod)
        showList()
    End Sub

    ''' <summary>
    ''' Checks the files whose name holds keyword and unchecks the rest. An empty keyword checks
    ''' every file.
    ''' </summary>
    Public Sub searchFiles(ByVal keyword As String)
        Dim i As Integer
        For i = 0 To fileCnt - 1
            fileExpress(i).fg = InStr(fileExpress(i).fn, keyword) > 0 Or keyword = ""
        Next
        showList()
    End Sub

    ''' <summary>
    ''' Reads a drawing for an area of width by height and fills grElm for drawing it.
    ''' </summary>
    Private Function readDrawing(ByVal fileName As String, ByVal width As Integer, ByVal height As Integer) As readData
        Dim cRead As New mainRead.clsMainRead
        picData.wi = width
        picData.hi = height
        readDrawing = cRead.readDxf_new(fileName)
        ReDim grElm(ec)
        ReDim regrElm(ec)
        cRead.zeroModi()
    End Function

    ''' <summary>
    ''' Draws the elements read last on the background colour of the settings, each with the pen
    ''' that indicPen gives it.
    ''' </summary>
    Private Function drawElements(ByVal width As Integer, ByVal height As Integer) As Bitmap
        Dim cGraph As New Graphic.clsGraphic
        Dim bmp As New Bitmap(width, height)
        Dim hdc As Graphics = Graphics.FromImage(bmp)
        Dim pen As Graphic.penCont
        Dim objPen As Pen
        Dim k As Integer

        cGraph.readSetting()
        hdc.Clear(Form2.showBack(GetSetting("DXF_Retriever", "graph", "backcolor", 0)))
        For k = 0 To ec - 1
            pen = cGraph.indicPen(k)
            objPen = New Pen(pen.co, pen.wi)
            If pen.va = "DashDot" Then objPen.DashStyle = Drawing2D.DashStyle.DashDot
            If pen.va = "Dot" Then objPen.DashStyle = Drawing2D.DashStyle.Dot
            Select Case dxfElem(k).fi
                Case 0
                    cGraph.writePoint(k)
                    hdc.DrawEllipse(objPen, CSng(regrElm(k).rx), CSng(regrElm(k).ry), CSng(regrElm(k).rw), CSng(regrElm(k).rh))
                Case 1
                    cGraph.writeLine(k)
                    hdc.DrawLine(objPen, CSng(regrElm(k).sx), CSng(regrElm(k).sy), CSng(regrElm(k).ex), CSng(regrElm(k).ey))
                Case 2
                    cGraph.writeARC(k)
                    hdc.DrawArc(objPen, CSng(regrElm(k).rx), CSng(regrElm(k).ry), CSng(regrElm(k).rw), CSng(regrElm(k).rh), CSng(regrElm(k).sa), CSng(regrElm(k).sw))
                Case 3
                    cGraph.writeCircle(k)
                    hdc.DrawEllipse(objPen, CSng(regrElm(k).rx), CSng(regrElm(k).ry), CSng(regrElm(k).rw), CSng(regrElm(k).rh))
            End Select
            objPen.Dispose()
        Next
        hdc.Dispose()
        Return bmp
    End Function

    ''' <summary>
    ''' Draws the file of list row index in PictureBox1 and shows its summary beside it.
    ''' </summary>
    Public Sub showPreview(ByVal index As Integer)
        TextBox2.Text = readDrawing(System.IO.Path.Combine(folderIndex, fileExpress(index).fn), PictureBox1.Width, PictureBox1.Height).co
        PictureBox1.Image = drawElements(PictureBox1.Width, PictureBox1.Height)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedIndices.Count > 0 Then showPreview(ListView1.SelectedIndices(0))
    End Sub

    ''' <summary>
    ''' A click on an element toggles its selection, and the drawing is drawn again.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim cGraph As New Graphic.clsGraphic
        If cGraph.elmSearch(e.X, e.Y) Then PictureBox1.Image = drawElements(PictureBox1.Width, PictureBox1.Height)
    End Sub

    ''' <summary>
    ''' Draws every checked file into an image in the output folder, named as writeTD names it,
    ''' then writes the pages: makeFlg False the view pages, True the data pages. Returns the
    ''' number of cells written.
    ''' </summary>
    Public Function makePages(ByVal makeFlg As Boolean) As Integer
        Dim cFiler As New modFile.clsFiler
        Dim outFolder As String = System.IO.Path.Combine(folderIndex, GetSetting("DXF_Retriever", "output", "filename", "Output"))
        Dim width As Short = GetSetting("DXF_Retriever", "output", "x_size", 200)
        Dim height As Short = GetSetting("DXF_Retriever", "output", "y_size", 150)
        Dim graphKind As Short = GetSetting("DXF_Retriever", "graph", "kind", 0)
        Dim imgName As String
        Dim i As Integer

        cFiler.makeFolder(outFolder)
        For i = 0 To fileCnt - 1
            If fileExpress(i).fg Then
                readDrawing(System.IO.Path.Combine(folderIndex, fileExpress(i).fn), width, height)
                imgName = System.IO.Path.Combine(outFolder, cFiler.extentionRep(fileExpress(i).fn, ""))
                Using bmp As Bitmap = drawElements(width, height)
                    Select Case graphKind
                        Case 0
                            bmp.Save(imgName & ".png", Imaging.ImageFormat.Png)
                        Case 1
                            ' SaveImage writes the JPEG beside the image it is given.
                            bmp.Save(imgName & ".bmp", Imaging.ImageFormat.Bmp)
                            Graphic.clsGraphic.SaveImage(imgName & ".bmp", 90)
                            System.IO.File.Delete(imgName & ".bmp")
                        Case 2
                            bmp.Save(imgName & ".gif", Imaging.ImageFormat.Gif)
                    End Select
                End Using
            End If
        Next
        makePages = (New html.clsmakeHtml).htmlOut(folderIndex & System.IO.Path.DirectorySeparatorChar, makeFlg)
        If makePages = 0 Then MsgBox("チェックされたファイルがありません", , "DXFレトリバー")
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        searchFiles(TextBox1.Text)
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        sortFiles(ComboBox1.SelectedIndex >= 2, ComboBox1.SelectedIndex Mod 2 = 1)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        makePages(False)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        makePages(True)
    End Sub
End Class
