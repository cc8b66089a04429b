''' <summary>
''' Main window: the list of data folders in .\folder.dat, their registration and folder
''' operations, and the way to the other forms. Each menu handler asks its dialog and hands the
''' answer to the method that does the work.
''' </summary>
Public Class Form3

    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        readFolderList()
    End Sub

    ''' <summary>
    ''' Reads .\folder.dat (Shift-JIS, a row each: path, a tab, the name) into folderNameList and
    ''' lists the rows. A missing file leaves the list empty.
    ''' </summary>
    Public Sub readFolderList()
        Dim lines() As String = {}
        Dim dataSplit() As String
        Dim index As Short

        ReDim folderNameList(100, 1)
        ListView1.Items.Clear()
        If System.IO.File.Exists(".\folder.dat") Then
            lines = System.IO.File.ReadAllLines(".\folder.dat", System.Text.Encoding.GetEncoding(932))
        End If
        For index = 0 To Math.Min(lines.Length, 101) - 1
            dataSplit = lines(index).Split(vbTab)
            folderNameList(index, 0) = dataSplit(0)
            folderNameList(index, 1) = dataSplit(1)
            ListView1.Items.Add(dataSplit(0)).SubItems.Add(dataSplit(1))
        Next
    End Sub

    ''' <summary>
    ''' Writes the filled rows of folderNameList to .\folder.dat, joined by CrLf with none after the
    ''' last, as Form5 writes it, and lists them again.
    ''' </summary>
    Private Sub writeFolderList()
        Dim lines As String = ""
        Dim index As Short

        For index = 0 To 100
            If folderNameList(index, 0) <> "" Then
                If lines <> "" Then lines += vbCrLf
                lines += folderNameList(index, 0) & vbTab & folderNameList(index, 1)
            End If
        Next
        System.IO.File.WriteAllText(".\folder.dat", lines, System.Text.Encoding.GetEncoding(932))
        readFolderList()
    End Sub

    ''' <summary>
    ''' Adds a row to folderNameList and folder.dat. With 101 rows the list is full, and False is
    ''' returned.
    ''' </summary>
    Public Function registerFolder(ByVal folderPath As String, ByVal folderName As String) As Boolean
        Dim index As Short = ListView1.Items.Count

        If index > 100 Then
            MsgBox("登録できるフォルダは101件までです。", , "DXFレトリバー")
            Return False
        End If
        folderNameList(index, 0) = folderPath
        folderNameList(index, 1) = folderName
        writeFolderList()
        Return True
    End Function

    ''' <summary>
    ''' Makes folderName inside the folder of row index and registers it.
    ''' </summary>
    Public Sub newFolder(ByVal index As Short, ByVal folderName As String)
        Dim cFiler As New modFile.clsFiler
        Dim folderPath As String = System.IO.Path.Combine(folderNameList(index, 0), folderName)

        If cFiler.makeFolder(folderPath) Then registerFolder(folderPath, folderName)
    End Sub

    ''' <summary>
    ''' Copies the folder of row index into toFolder. folder.dat is unchanged.
    ''' </summary>
    Public Sub copyFolder(ByVal index As Short, ByVal toFolder As String)
        Dim cFiler As New modFile.clsFiler
        cFiler.copyFolder(folderNameList(index, 0), toFolder)
    End Sub

    ''' <summary>
    ''' Moves the folder of row index into toFolder, and the row's path follows it.
    ''' </summary>
    Public Sub moveFolder(ByVal index As Short, ByVal toFolder As String)
        Dim cFiler As New modFile.clsFiler
        Dim newPath As String = System.IO.Path.Combine(toFolder, System.IO.Path.GetFileName(folderNameList(index, 0)))

        cFiler.moveFolder(folderNameList(index, 0), newPath)
        folderNameList(index, 0) = newPath
        writeFolderList()
    End Sub

    ''' <summary>
    ''' Renames the folder of row index to newName, and the row's path follows it.
    ''' </summary>
    Public Sub renameFolder(ByVal index As Short, ByVal newName As String)
        Dim cFiler As New modFile.clsFiler
        Dim newPath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(folderNameList(index, 0)), newName)

        cFiler.renameFolder(folderNameList(index, 0), newPath)
        folderNameList(index, 0) = newPath
        writeFolderList()
    End Sub

    ''' <summary>
    ''' Deletes the folder of row index, and its row goes.
    ''' </summary>
    Public Sub delFolder(ByVal index As Short)
        Dim cFiler As New modFile.clsFiler
        cFiler.delFolder(folderNameList(index, 0))
        folderNameList(index, 0) = ""
        writeFolderList()
    End Sub

    ''' <summary>
    ''' The picked folder, or "" when the dialog is cancelled.
    ''' </summary>
    Private Function pickFolder() As String
        Using dialog As New FolderBrowserDialog
            If dialog.ShowDialog(Me) = DialogResult.OK Then Return dialog.SelectedPath
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' The selected row, or -1 after a message when no row is selected.
    ''' </summary>
    Private Function selectedRow() As Short
        If ListView1.SelectedIndices.Count = 0 Then
            MsgBox("フォルダを選択してください", , "DXFレトリバー")
            Return -1
        End If
        Return ListView1.SelectedIndices(0)
    End Function

    Private Sub フォルダ登録ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles フォルダ登録ToolStripMenuItem.Click
        Dim folderPath As String = pickFolder()
        If folderPath = "" Then Exit Sub
        Dim folderName As String = InputBox("名称", "フォルダ登録", System.IO.Path.GetFileName(folderPath))
        If folderName <> "" Then registerFolder(folderPath, folderName)
    End Sub

    Private Sub データフォルダ選択ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles データフォルダ選択ToolStripMenuItem.Click
        Dim newObj As New Form5
        ' Form5 renames and deletes rows, so the list is read again when it closes.
        AddHandler newObj.FormClosed, Sub() readFolderList()
        newObj.Show(Me)
    End Sub

    Private Sub 新規フォルダToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 新規フォルダToolStripMenuItem.Click
        Dim index As Short = selectedRow()
        If index < 0 Then Exit Sub
        Dim folderName As String = InputBox("新しいフォルダの名前", "新規フォルダ")
        If folderName <> "" Then newFolder(index, folderName)
    End Sub

    Private Sub コピーToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles コピーToolStripMenuItem.Click
        Dim index As Short = selectedRow()
        If index < 0 Then Exit Sub
        Dim toFolder As String = pickFolder()
        If toFolder <> "" Then copyFolder(index, toFolder)
    End Sub

    Private Sub 移動ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 移動ToolStripMenuItem.Click
        Dim index As Short = selectedRow()
        If index < 0 Then Exit Sub
        Dim toFolder As String = pickFolder()
        If toFolder <> "" Then moveFolder(index, toFolder)
    End Sub

    Private Sub 名前変更ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 名前変更ToolStripMenuItem.Click
        Dim index As Short = selectedRow()
        If index < 0 Then Exit Sub
        Dim newName As String = InputBox("新しい名前", "名前変更", System.IO.Path.GetFileName(folderNameList(index, 0)))
        If newName <> "" Then renameFolder(index, newName)
    End Sub

    Private Sub 削除ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles 削除ToolStripMenuItem.Click
        Dim index As Short = selectedRow()
        If index < 0 Then Exit Sub
        If MsgBox(folderNameList(index, 0) & " を削除しますか？", MsgBoxStyle.OkCancel, "DXFレトリバー") = MsgBoxResult.Ok Then delFolder(index)
    End Sub

    Private Sub イメージの設定ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles イメージの設定ToolStripMenuItem.Click
        Dim newObj As New Form2
        newObj.ShowDialog(Me)
    End Sub

    Private Sub ソフト情報ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ソフト情報ToolStripMenuItem.Click
        Dim newObj As New Form7
        newObj.ShowDialog(Me)
    End Sub
End Class
