''' <summary>
''' Drives the search form Form4 over a fresh folder. searchForm writes three drawings and points
''' folderIndex at the folder, then shows the form, which fills fileExpress, fileCnt and its
''' ListView. The tests sort, search, preview, pick elements and write images and HTML pages, and
''' they read the results from check marks, module arrays and files. Output settings live under
''' DXF_Retriever, and any test that changes one sets it back.
''' </summary>
Public Class SearchFormTests
    Private folder As String

    ''' <summary>
    ''' Opens the search form on a folder of three drawings, each written an hour after the one
    ''' before: plan10 (a circle), memo3 (an arc) and plan2 (two lines, 100 by 50).
    ''' </summary>
    Private Function searchForm() As Form4
        ' Kept in the field so tests can find the Output folder and the pages written beside the
        ' drawings.
        folder = newFolder()
        Dim files() As String = {
            writeDxf(folder, "plan10.dxf", "CIRCLE 8 0 62 3 10 50 20 50 40 20"),
            writeDxf(folder, "memo3.dxf", "ARC 8 0 62 2 10 0 20 0 40 10 50 0 51 90"),
            writeDxf(folder, "plan2.dxf", "LINE 8 0 62 1 10 10 20 10 11 110 21 10", "LINE 8 0 62 1 10 110 20 10 11 110 21 60")}
        ' Hours 0, 1 and 2 make plan10 oldest and plan2 newest, the opposite of the name numbers,
        ' so time and number sorts can be told apart.
        For i As Integer = 0 To 2
            IO.File.SetLastWriteTime(files(i), New Date(2020, 1, 1).AddHours(i))
        Next
        ' Set before the form is created, since the form lists the folder that folderIndex names.
        folderIndex = folder
        Dim form As New Form4
        form.Show()
        Return form
    End Function

    <Fact>
    Sub OpensOnTheScreenOverTheFolderList()
        ' With the folder list at the screen's top-left corner, the test checks that the search
        ' form it opens still lies within the working area.
        Using list As New Form5 With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
            folder = newFolder()
            IO.File.WriteAllText(".\folder.dat", folder & vbTab & "A" & vbCrLf & "/data/other" & vbTab & "B", Text.Encoding.GetEncoding(932))
            list.Show()
            list.ListView1.Items(0).Checked = True
            ' The checked row is searched, not the selected one.
            list.ListView1.Items(1).Selected = True
            Dim bounds As Rectangle
            ' whileOpen takes the form's bounds from a timer tick while it is shown, then closes
            ' it so the click can return.
            whileOpen(Of Form4)(Sub() list.Button1.PerformClick(), Sub(form) bounds = form.Bounds)
            Assert.True(Screen.GetWorkingArea(bounds).Contains(bounds), bounds.ToString())
            Assert.Equal(folder, folderIndex)
        End Using
    End Sub

    ''' <summary>
    ''' Writes the rows in list order as + or - for the check mark followed by the name, so order
    ''' and checks compare in one string.
    ''' </summary>
    Private Function listed(ByVal form As Form4) As String
        Return String.Join(" ", form.ListView1.Items.Cast(Of ListViewItem)().Select(Function(item) If(item.Checked, "+", "-") & item.Text))
    End Function

    ''' <summary>
    ''' Only the first fileCnt slots of fileExpress are entries, and Single fails if the name is
    ''' absent or repeated.
    ''' </summary>
    Private Function entry(ByVal name As String) As fileElms
        Return fileExpress.Take(fileCnt).Single(Function(e) e.fn = name)
    End Function

    <Fact>
    Sub ListsEachDrawingWithItsFigures()
        Using form As Form4 = searchForm()
            Assert.Equal(3, fileCnt)
            Assert.Equal(3, form.ListView1.CheckedItems.Count)
            Dim plan As fileElms = entry("plan2.dxf")
            ' plan2's two lines span x 10 to 110 and y 10 to 60, which gives 2 elements, 100 by
            ' 50, and a total length of 100 + 50 = 150.
            Assert.Equal({2L, 100L, 50L}, {plan.rs, CLng(plan.xs), CLng(plan.ys)})
            Assert.Equal(150, plan.al, 3)
            Assert.Equal(New Date(2020, 1, 1, 2, 0, 0), plan.wt)
            Assert.True(plan.fg)
            Assert.Equal(40, entry("plan10.dxf").xs, 3)
            Assert.Equal(CSng(10 * Math.PI / 2), entry("memo3.dxf").al, 3)
        End Using
    End Sub

    <Fact>
    Sub SortsByNumberOrUpdateTimeBothWays()
        Using form As Form4 = searchForm()
            form.searchFiles("plan")
            ' False, False orders rows by the name's number ascending, 2, 3, 10, and check marks
            ' move with their rows.
            form.sortFiles(False, False)
            Assert.Equal("+plan2.dxf -memo3.dxf +plan10.dxf", listed(form))
            Assert.Equal(150, fileExpress(0).al, 3)
            form.sortFiles(False, True)
            Assert.Equal("+plan10.dxf -memo3.dxf +plan2.dxf", listed(form))
            ' True sorts by write time instead, oldest first, and a True second argument reverses
            ' either order.
            form.sortFiles(True, False)
            Assert.Equal("+plan10.dxf -memo3.dxf +plan2.dxf", listed(form))
            form.sortFiles(True, True)
            Assert.Equal("+plan2.dxf -memo3.dxf +plan10.dxf", listed(form))
            ' fileExpress is reordered along with the list, so plan2 is back at index 0.
            Assert.Equal(150, fileExpress(0).al, 3)
        End Using
    End Sub

    <Fact>
    Sub SearchChecksTheNamesThatHoldTheKeyword()
        Using form As Form4 = searchForm()
            form.sortFiles(False, False)
            form.TextBox1.Text = "memo"
            ' Button1 searches with TextBox1's text, checking names that contain it and clearing
            ' the rest.
            form.Button1.PerformClick()
            Assert.Equal("-plan2.dxf +memo3.dxf -plan10.dxf", listed(form))
            form.searchFiles("none")
            Assert.Equal("-plan2.dxf -memo3.dxf -plan10.dxf", listed(form))
            Assert.False(fileExpress(1).fg)
            form.searchFiles("")
            Assert.Equal("+plan2.dxf +memo3.dxf +plan10.dxf", listed(form))
        End Using
    End Sub

    <Fact>
    Sub PreviewShowsTheSummaryAndAClickSelectsAnElement()
        Using form As Form4 = searchForm()
            form.sortFiles(False, False)
            form.PictureBox1.Size = New Size(300, 225)
            form.ListView1.Items(0).Selected = True
            ' The line kind lists both lines, 100 and 50, separated by a comma, and the total is
            ' 150.
            Assert.Equal("noelmP" & vbCrLf & "100-1" & vbTab & "1,50-1" & vbTab & "1" & vbCrLf & "noelmA" & vbCrLf & "noelmC" & vbCrLf & "150" & vbCrLf,
                         form.TextBox2.Text)
            ' The 300 by 225 box fits the drawing at 2.9 times from x 4, so the first line runs
            ' along y 185 from x 4 to 294.
            Dim shown As Image = form.PictureBox1.Image
            clickOn(form.PictureBox1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 150, 100, 0))
            ' A click far from both lines selects nothing and keeps the same image object.
            Assert.False(dxfElem(0).sc Or dxfElem(1).sc)
            Assert.Same(shown, form.PictureBox1.Image)
            clickOn(form.PictureBox1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 150, 186, 0))
            ' One pixel below the first line selects element 0, and the preview is redrawn into a
            ' new image.
            Assert.True(dxfElem(0).sc)
            Assert.False(dxfElem(1).sc)
            Assert.NotSame(shown, form.PictureBox1.Image)
            ' Near the corner both lines are within reach, and one click selects one of them.
            clickOn(form.PictureBox1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 293, 184, 0))
            ' Element 0 was marked by the click before, and this corner click leaves neither
            ' element marked.
            Assert.False(dxfElem(0).sc Or dxfElem(1).sc)
        End Using
    End Sub

    <Fact>
    Sub ButtonsWriteImagesAndPagesOfTheCheckedFiles()
        Using form As Form4 = searchForm()
            ' Kind 0 writes PNG images and kind 1 writes JPEG, as the file names below show.
            SaveSetting("DXF_Retriever", "graph", "kind", "0")
            form.sortFiles(False, False)
            form.ListView1.Items(1).Checked = False
            ' Button2 writes images of the checked files into Output and a DXF_View page linking
            ' each image to its drawing, without writing datum.dat.
            form.Button2.PerformClick()
            Dim output As String = IO.Path.Combine(folder, "Output")
            Using image As New Bitmap(IO.Path.Combine(output, "plan2.png"))
                Assert.Equal(New Size(200, 150), image.Size)
            End Using
            Assert.True(IO.File.Exists(IO.Path.Combine(output, "plan10.png")))
            Assert.False(IO.File.Exists(IO.Path.Combine(output, "memo3.png")))
            Dim page As String = IO.File.ReadAllText(IO.Path.Combine(folder, "DXF_View00001.html"))
            Assert.Contains("<A href=""plan2.dxf""><IMG src=""./Output/plan2.png""", page)
            Assert.Contains("plan10.dxf", page)
            Assert.DoesNotContain("memo3", page)
            Assert.False(IO.File.Exists(IO.Path.Combine(output, "datum.dat")))

            SaveSetting("DXF_Retriever", "graph", "kind", "1")
            ' Button3 writes DXF_Data pages instead and records their paths in Output\datum.dat.
            form.Button3.PerformClick()
            Assert.True(IO.File.Exists(IO.Path.Combine(output, "plan2.jpg")))
            Assert.False(IO.File.Exists(IO.Path.Combine(output, "plan2.bmp")))
            Assert.Contains("./Output/plan2.jpg", IO.File.ReadAllText(IO.Path.Combine(folder, "DXF_Data00001.html")))
            Assert.EndsWith("DXF_Data00001.html", IO.File.ReadAllText(IO.Path.Combine(output, "datum.dat")))

            form.searchFiles("none")
            Dim cells As Integer = -1
            ' With nothing checked, makePages shows one message and returns 0 cells.
            Assert.Single(closeMessages(Sub() cells = form.makePages(False)))
            Assert.Equal(0, cells)
            SaveSetting("DXF_Retriever", "graph", "kind", "0")
        End Using
    End Sub

    <Fact>
    Sub EveryCheckedFileHasItsCellWhenTheLastEndsAPage()
        ' One row of two columns puts two cells on a page, so four files fill exactly two pages.
        SaveSetting("DXF_Retriever", "output", "rowval", "1")
        SaveSetting("DXF_Retriever", "output", "colval", "2")
        Try
            ' Built only to create the folder; plan5 is added afterwards, and a new Form4 lists
            ' all four files.
            searchForm().Dispose()
            writeDxf(folder, "plan5.dxf", "LINE 8 0 10 0 20 0 11 10 21 10")
            Using form As New Form4
                form.Show()
                form.sortFiles(False, False)
                ' The number sort gives plan2, memo3, plan5, plan10, placed two to a page.
                Assert.Equal(4, form.makePages(True))
                Dim page As String = IO.File.ReadAllText(IO.Path.Combine(folder, "DXF_Data00001.html"))
                Assert.Contains("""plan2.dxf""", page)
                Assert.Contains("""memo3.dxf""", page)
                page = IO.File.ReadAllText(IO.Path.Combine(folder, "DXF_Data00002.html"))
                Assert.Contains("""plan5.dxf""", page)
                Assert.Contains("""plan10.dxf""", page)
                Assert.False(IO.File.Exists(IO.Path.Combine(folder, "DXF_Data00003.html")))
                ' datum.dat begins with an empty line, then holds one path per page.
                Assert.Equal({"", IO.Path.Combine(folder, "DXF_Data00001.html"), IO.Path.Combine(folder, "DXF_Data00002.html")},
                             IO.File.ReadAllText(IO.Path.Combine(folder, "Output", "datum.dat")).Split({vbCrLf}, StringSplitOptions.None))
            End Using
        Finally
            ' Set back to 10 by 10 even when an assertion fails.
            SaveSetting("DXF_Retriever", "output", "rowval", "10")
            SaveSetting("DXF_Retriever", "output", "colval", "10")
        End Try
    End Sub
End Class
