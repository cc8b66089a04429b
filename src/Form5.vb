''' <summary>
''' Keeps a list of folder and name pairs, one per line with a tab between them, in .\folder.dat
''' using code page 932, and shows them in a check-box ListView. Load and Resize lay out the
''' controls, which empties the list and rebuilds its columns, and then reread the file. Clicking a
''' row opens TextBox1 over its name cell. Pressing Enter, clicking Button3 or leaving the box
''' writes the whole list back and reloads it. Button2 drops the checked rows from both the file and
''' the list. Button1 passes the one checked row's folder to Form4 through the shared folderIndex.
''' </summary>
Public Class Form5


    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        partsLocation()


        Dim lines() As String
        ' When the file is missing, readFile returns Nothing and list1Show adds no rows, so only
        ' the column headers appear.
        lines = readFile(".\folder.dat")
        list1Show(lines)
        TextBox1.Text = ""
        TextBox1.Visible = False

    End Sub

    ''' <summary>
    ''' Returns one string per line of the file, or Nothing if fileExist finds no file.
    ''' </summary>
    Private Function readFile(ByVal fileName As String) As String()

        If fileExist(fileName) = True Then
            'ファイルが存在する場合
            Dim enc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding(932)
            Return System.IO.File.ReadAllLines(fileName, enc)
        Else
            'ファイルが存在しない場合
            Return Nothing
        End If

    End Function

    Private Function fileExist(ByVal fileName As String) As Boolean
        ' Dir gives back the matching name, or an empty string when nothing matches, so the file
        ' counts as present only if that name is longer than one character.
        Dim f As String = Dir(fileName)
        If Len(f) > 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub list1Clear()
        With ListView1
            ' Clear removes the columns as well as the rows, so all three columns must be added
            ' again each time. Column 0 holds only the check box, and columns 1 and 2 become
            ' SubItems(1) and SubItems(2).
            .Clear()                                     '行クリア
            .View = View.Details                         'リストビュー エリア初期化 
            .CheckBoxes = True
            .FullRowSelect = True
            .GridLines = True
            .Columns.Add("ｖ", 25, HorizontalAlignment.Left)             'リストビュー項目タイトル
            .Columns.Add("フォルダ", 300, HorizontalAlignment.Left)             'リストビュー項目タイトル
            ' The name column takes the remaining width, so a list 600 wide gives 600 - 300 - 25 -
            ' 10 = 265.
            .Columns.Add("名称", ListView1.Width - 300 - 25 - 10, HorizontalAlignment.Left)     'リストビュー項目タイトル
        End With

    End Sub
    ''' <summary>
    ''' Appends rows and never clears, so callers run partsLocation first to start from an empty
    ''' list.
    ''' </summary>
    Private Sub list1Show(ByVal linesData As String())

        Dim index As Short
        Dim index_ As Short = 0
        Dim dataSplit() As String

        If linesData Is Nothing Then Exit Sub

        With ListView1
            For index = 0 To linesData.Length - 1


                dataSplit = Nothing
                dataSplit = linesData(index).Split(vbTab)

                ' The second argument is an image index, not a position. The row is appended, so
                ' index_ equals its position only because the list starts empty.
                .Items.Add("", index_)
                .Items(index_).SubItems.Add(dataSplit(0))
                .Items(index_).SubItems.Add(dataSplit(1))

                index_ += 1
            Next

        End With


    End Sub

    Private Sub Form5_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        partsLocation()

        Dim lines() As String
        lines = readFile(".\folder.dat")
        ' Rows are rebuilt unchecked on every resize, so checks set before resizing are lost.
        list1Show(lines)

    End Sub

    ''' <summary>
    ''' Fills the form with the list except for a 70 pixel strip at the bottom, where the buttons
    ''' and the box sit in a row. It ends by clearing the list, so every caller must reload the rows
    ''' afterward.
    ''' </summary>
    Private Sub partsLocation()

        With ListView1
            .Location = New Point(0, 0)
            .Size = New Size(Me.Width, Me.Height - 70)
        End With
        With Button1
            .Location = New Point(20, Me.Height - 65)
        End With
        With Button2
            .Location = New Point(110, Me.Height - 65)
        End With
        With Button3
            .Location = New Point(190, Me.Height - 65)
        End With
        With TextBox1
            .Location = New Point(270, Me.Height - 65)
        End With

        list1Clear()

    End Sub

    ''' <summary>
    ''' Rebuilds the whole file from the list, swapping in the edit box text for the row it is
    ''' open over, and keeps the rows' checks.
    ''' </summary>
    Private Sub databaseNameing()
        Dim lines As String = ""
        ' index starts at 0, so the first-row checks compare the box's Tag with row 0. Rows are
        ' joined with CrLf and no line break at the end, and an empty list writes an empty file.
        Dim index As Short

        With ListView1
            If .Items.Count = 1 Then
                lines += .Items(0).SubItems(1).Text
                If TextBox1.Visible And TextBox1.Tag = index Then
                    lines += vbTab & TextBox1.Text
                Else
                    lines += vbTab & .Items(0).SubItems(2).Text
                End If
            ElseIf .Items.Count > 1 Then
                lines += .Items(0).SubItems(1).Text
                If TextBox1.Visible And TextBox1.Tag = index Then
                    lines += vbTab & TextBox1.Text
                Else
                    lines += vbTab & .Items(0).SubItems(2).Text
                End If
                For index = 1 To ListView1.Items.Count - 1
                    lines += vbCrLf & .Items(index).SubItems(1).Text
                    If TextBox1.Visible And TextBox1.Tag = index Then
                        lines += vbTab & TextBox1.Text
                    Else
                        lines += vbTab & .Items(index).SubItems(2).Text
                    End If
                Next
            End If

            ' Holds Count + 1 elements, because VB takes the upper bound and not the length. The
            ' checks are saved here because partsLocation empties the list, and they are put back
            ' by position since the reload keeps the same order.
            Dim checks(.Items.Count) As Boolean
            For index = 0 To .Items.Count - 1
                checks(index) = .Items(index).Checked
            Next

            ' The box is reset before saving so the reloaded list shows plain rows.
            TextBox1.Text = ""
            TextBox1.Visible = False


            Dim enc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding(932)
            System.IO.File.WriteAllText(".\folder.dat", lines, enc)


            partsLocation()

            Dim lins() As String
            lins = readFile(".\folder.dat")
            list1Show(lins)
            For index = 0 To .Items.Count - 1
                .Items(index).Checked = checks(index)
            Next

        End With
    End Sub


    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp
        Dim index As Short

        With ListView1
            ' Every unselected row met before the selected one hides and empties the box, so when
            ' no row is selected the box ends up hidden.
            For index = 0 To .Items.Count - 1
                If .Items(index).Selected = True Then

                    Dim parts As New Point(.Items(index).Position)
                    ' The box moves 308 pixels right of the row's position, past the 25 and 300
                    ' wide columns, so it lies over the name cell.
                    parts.X += 308
                    With TextBox1
                        .Width = ListView1.Width - 300 - 25 - 20
                        .Location = parts
                        .Text = ListView1.Items(index).SubItems(2).Text
                        ' databaseNameing compares this Tag with each row's index to decide which
                        ' name the box text replaces.
                        .Tag = index
                        .Visible = True
                        .Select()
                    End With

                    Exit Sub
                Else
                    With TextBox1
                        .Visible = False
                        .Text = ""
                    End With

                End If
            Next
        End With

    End Sub


    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode
            ' Only Enter commits the edit, and other keys are passed through to the box.
            Case Keys.Enter
                databaseNameing()
        End Select
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        databaseNameing()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim index As Short
        Dim lines As String = ""

        With ListView1
            For index = 0 To .Items.Count - 1

                ' Only unchecked rows are written. An empty lines means no row has been written
                ' yet, so no line break goes before the first one. If every row is checked, the
                ' file ends up empty.
                If .Items(index).Checked = False Then
                    If lines = "" Then
                        lines += .Items(index).SubItems(1).Text
                        lines += vbTab & .Items(index).SubItems(2).Text
                    Else
                        lines += vbCrLf & .Items(index).SubItems(1).Text
                        lines += vbTab & .Items(index).SubItems(2).Text
                    End If

                End If

            Next

            Dim enc As System.Text.Encoding = _
            System.Text.Encoding.GetEncoding(932)
            System.IO.File.WriteAllText(".\folder.dat", lines, enc)

            ' Removes the same rows from the view, so the list matches the file without a reload.
            checDel()
        End With
    End Sub

    Private Sub checDel()
        Dim index As Short

        With ListView1
            ' Goes from the end so each removal leaves the rows still to be visited in place. With
            ' rows 1 and 2 checked out of 0 to 3, row 2 goes first, then row 1.
            For index = .Items.Count - 1 To 0 Step -1

                If ListView1.Items(index).Checked = True Then
                    ListView1.Items(index).Remove()
                End If

            Next
        End With
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim index As Short
        Dim index_ As Short = 0

        With ListView1
            For index = 0 To .Items.Count - 1
                If .Items(index).Checked = True Then
                    index_ += 1
                    End If
            Next

            ' Exactly one checked row is required. More than one, or none, only shows a message,
            ' and the OK or Cancel choice is ignored.
            If index_ > 1 Then
                MsgBox("複数の項目の検索できません" & vbCrLf & "　項目の確認ください", MsgBoxStyle.OkCancel, "DXFレトリバー")
            ElseIf index_ < 1 Then
                MsgBox("最低１つの項目をチェックください" & vbCrLf & "　項目の確認ください", MsgBoxStyle.OkCancel, "DXFレトリバー")
            Else
                For index = 0 To .Items.Count - 1

                    If .Items(index).Checked = True Then
                        ' Stores the folder in Module1's shared folderIndex for Form4, and clears
                        ' the check.
                        folderIndex = .Items(index).SubItems(1).Text
                        .Items(index).Checked = False
                    End If

                Next

                Me.Visible = False

                Dim newObj As New Form4
                newObj.StartPosition = FormStartPosition.CenterParent
                ' ShowDialog blocks until Form4 closes, and this form stays hidden until then.
                newObj.ShowDialog(Me)

                Me.Visible = True
            End If
        End With

    End Sub

    Private Sub TextBox1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.LostFocus
        ' Leaving the box also saves the edit, so clicking elsewhere commits it just as Enter
        ' does.
        databaseNameing()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
    End Sub
End Class
