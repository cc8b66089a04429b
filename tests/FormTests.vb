''' <summary>
''' Tests that drive the forms through their controls and the files and settings they share.
''' mainForm writes .\folder.dat before showing Form3, because Show raises Load and Load reads that
''' file. folderDat then reads the file back, so each assertion can compare the exact text that
''' Form3 or Form5 wrote. The file, the shared folderNameList array and the saved settings all
''' outlive a single form, so each test sets them up before it opens the forms it checks.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' Form3 reads and writes folder.dat in code page 932, so the tests use the same encoding to
    ''' write their rows and compare them.
    ''' </summary>
    Private ReadOnly sjis As Text.Encoding = Text.Encoding.GetEncoding(932)

    Private Function mainForm(ByVal folderDat As String) As Form3
        IO.File.WriteAllText(".\folder.dat", folderDat, sjis)
        Dim form As New Form3
        form.Show()
        Return form
    End Function

    Private Function folderDat() As String
        Return IO.File.ReadAllText(".\folder.dat", sjis)
    End Function

    <Fact>
    Sub MainWindowListsTheRowsOfFolderDat()
        Dim folder As String = newFolder()
        ' In the second row, Text is the path and SubItems(1) is the name, as readFolderList adds
        ' them.
        Using form As Form3 = mainForm("/data/a" & vbTab & "図面A" & vbCrLf & "/data/b" & vbTab & "図面B")
            Assert.Equal(2, form.ListView1.Items.Count)
            Assert.Equal("/data/b", form.ListView1.Items(1).Text)
            Assert.Equal("図面B", form.ListView1.Items(1).SubItems(1).Text)
            ' folderNameList is shared state that readFolderList fills, so the test can read it
            ' outside the form.
            Assert.Equal("図面A", folderNameList(0, 1))
        End Using
    End Sub

    <Fact>
    Sub RegisteredFolderIsWrittenAndListedByForm5UntilTheListIsFull()
        Dim folder As String = newFolder()
        Using form As Form3 = mainForm("/data/a" & vbTab & "A")
            Assert.True(form.registerFolder("/data/新", "新しい図面"))
            ' writeFolderList puts CrLf between rows but none after the last one, so the whole
            ' file can be matched exactly.
            Assert.Equal("/data/a" & vbTab & "A" & vbCrLf & "/data/新" & vbTab & "新しい図面", folderDat())
            Using list As New Form5
                list.Show()
                ' Form5 shows the path in its second column and the name in its third.
                Assert.Equal("/data/新", list.ListView1.Items(1).SubItems(1).Text)
                Assert.Equal("新しい図面", list.ListView1.Items(1).SubItems(2).Text)
            End Using
            ' With rows 0 and 1 already listed, adding rows 2 to 100 fills all 101 slots of
            ' folderNameList.
            For i As Integer = 2 To 100
                form.registerFolder("/data/" & i, CStr(i))
            Next
            Dim result As Boolean = True
            ' Count is now 101, which is more than 100, so registerFolder shows its one message
            ' and returns False.
            Assert.Single(closeMessages(Sub() result = form.registerFolder("/data/over", "over")))
            Assert.False(result)
            ' 101 rows have 100 CrLf separators between them, so splitting on vbLf gives 101
            ' pieces.
            Assert.Equal(101, folderDat().Split(vbLf).Length)
        End Using
    End Sub

    <Fact>
    Sub Form5RenamesAndDeletesRowsAndTheMainWindowFollows()
        Dim folder As String = newFolder()
        Using form As Form3 = mainForm("/data/a" & vbTab & "A" & vbCrLf & "/data/b" & vbTab & "B" & vbCrLf & "/data/c" & vbTab & "C")
            ' The menu shows Form5 without blocking, so the test finds it in OpenForms.
            form.データフォルダ選択ToolStripMenuItem.PerformClick()
            Dim list As Form5 = Application.OpenForms.OfType(Of Form5)().Single()
            Dim names As String = folderDat()
            ' Rows selected with the keys open no edit box, so the name button keeps their names.
            list.ListView1.Items(1).Selected = True
            list.ListView1.Items(2).Selected = True
            list.Button3.PerformClick()
            ' The file is still byte for byte the same as before the click.
            Assert.Equal(names, folderDat())
            ' A click opens the box over the first selected row, and only that row is renamed.
            list.ListView1.Items(1).Selected = True
            list.ListView1.Items(2).Selected = True
            clickOn(list.ListView1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            list.TextBox1.Text = "改名"
            list.Button3.PerformClick()
            Assert.Equal("/data/a" & vbTab & "A" & vbCrLf & "/data/b" & vbTab & "改名" & vbCrLf & "/data/c" & vbTab & "C", folderDat())
            ' Leaving the edit box for the delete button keeps the checks.
            list.ListView1.Items(2).Selected = True
            clickOn(list.ListView1, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            list.ListView1.Items(0).Checked = True
            list.ListView1.Items(2).Checked = True
            clickOn(list.TextBox1, "OnLostFocus", EventArgs.Empty)
            list.Button2.PerformClick()
            ' The checked rows 0 and 2 are deleted, which leaves only row b.
            Assert.Equal("/data/b" & vbTab & "改名", folderDat())
            list.Close()
            ' Closing Form5 raises FormClosed, and Form3 runs readFolderList again.
            Assert.Equal("改名", form.ListView1.Items.Cast(Of ListViewItem)().Single().SubItems(1).Text)
        End Using
    End Sub

    <Fact>
    Sub FolderOperationsWorkOnDiskAndKeepFolderDatInStep()
        Dim folder As String = newFolder()
        Dim data As String = IO.Path.Combine(folder, "data")
        IO.Directory.CreateDirectory(data)
        IO.File.WriteAllText(IO.Path.Combine(data, "a.dxf"), "0")
        Using form As Form3 = mainForm(data & vbTab & "D")
            form.newFolder(0, "sub")
            Assert.True(IO.Directory.Exists(IO.Path.Combine(data, "sub")))
            ' newFolder joins the row's path with the name, creates that folder and registers it
            ' as a new last row.
            Assert.Equal(data & vbTab & "D" & vbCrLf & IO.Path.Combine(data, "sub") & vbTab & "sub", folderDat())

            Dim copies As String = IO.Path.Combine(folder, "copies")
            ' The copy lands inside copies under the source folder's own name, and the source
            ' stays in place.
            form.copyFolder(0, copies)
            Assert.True(IO.File.Exists(IO.Path.Combine(copies, "data", "a.dxf")))
            Assert.True(IO.File.Exists(IO.Path.Combine(data, "a.dxf")))

            form.renameFolder(0, "renamed")
            Dim renamed As String = IO.Path.Combine(folder, "renamed")
            Assert.True(IO.File.Exists(IO.Path.Combine(renamed, "a.dxf")))
            Assert.False(IO.Directory.Exists(data))
            Assert.StartsWith(renamed & vbTab & "D" & vbCrLf, folderDat())

            ' moveFolder keeps the folder's last name, renamed, and puts it under copies.
            form.moveFolder(0, copies)
            Dim moved As String = IO.Path.Combine(copies, "renamed")
            Assert.True(IO.File.Exists(IO.Path.Combine(moved, "a.dxf")))
            Assert.False(IO.Directory.Exists(renamed))
            Assert.StartsWith(moved & vbTab & "D" & vbCrLf, folderDat())

            closeMessages(Sub() form.delFolder(0))
            Assert.False(IO.Directory.Exists(moved))
            ' delFolder blanks row 0's path, and writeFolderList skips blank rows, so only the sub
            ' row is left.
            Assert.Equal(IO.Path.Combine(data, "sub") & vbTab & "sub", folderDat())
            Assert.Equal(1, form.ListView1.Items.Count)
        End Using
    End Sub

    <Fact>
    Sub SettingsSaveTheFallbackColourAndReadItBack()
        Dim folder As String = newFolder()
        ' The setting is given a value before Form2 opens, so the test can see it replaced.
        SaveSetting("DXF_Retriever", "colerkind", "08", "10")
        Using settings As New Form2
            settings.Show()
            clickOn(settings.PictureBox15, "OnClick", EventArgs.Empty)
            Assert.True(settings.PictureBox17.Visible)
            ' The seventh band of the colour popup is black.
            clickOn(settings.PictureBox17, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 10, 80, 0))
        End Using
        ' The seventh band is saved as 6 because the bands are counted from 0.
        Assert.Equal("6", GetSetting("DXF_Retriever", "colerkind", "08"))
        Using settings As New Form2
            settings.Show()
            Assert.Equal(Color.FromArgb(0, 0, 0).ToArgb(), settings.PictureBox15.BackColor.ToArgb())
        End Using
    End Sub

    <Fact>
    Sub AboutBoxOpensFromTheMenuWithItsResources()
        Dim folder As String = newFolder()
        Using form As Form3 = mainForm("")
            Dim image As Image = Nothing
            ' The menu opens Form7 with ShowDialog, so its image is read while the dialog is still
            ' open.
            whileOpen(Of Form7)(Sub() form.ソフト情報ToolStripMenuItem.PerformClick(), Sub(about) image = about.Image1.Image)
            Assert.NotNull(image)
        End Using
    End Sub
End Class
