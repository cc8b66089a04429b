' Gives the program a shared file list and a helper class that works on it and on the file system.
' fileExpress holds the entries and fileCnt says how many of them count, so callers fill both
' before calling fileSorter, which reorders the first fileCnt entries in place. The other clsFiler
' methods create, test, delete, copy and move folders, split or rebuild path and extension
' strings, read file timestamps, and turn names into comparable codes or numbers. makeFolder and
' delFolder show message boxes; the copy and move methods have no handler, so their exceptions
' reach the caller.
Imports Scripting

Module modFile
    ''' <summary>
    ''' fileSorter swaps entries of this structure field by field, so every field here has to appear
    ''' in each of its swap blocks.
    ''' </summary>
    Public Structure fileElms
        Dim fp As String
        Dim fn As String
        Dim ct As Date
        ''' <summary>
        ''' fileSorter compares this field, in whole seconds, when sortMethod is True.
        ''' </summary>
        Dim wt As Date
        Dim xs As Single
        Dim ys As Single
        ''' <summary>
        ''' fileSorter compares this field numerically when sortMethod is False.
        ''' </summary>
        Dim rs As Long
        Dim fg As Boolean
        Dim al As Single

    End Structure

    ''' <summary>
    ''' Number of valid entries at the start of fileExpress; fileSorter reads only indexes 0 to
    ''' fileCnt - 1, so the array must be at least that long.
    ''' </summary>
    Public fileCnt As Integer
    ''' <summary>
    ''' Shared list that fileSorter reorders in place; every fileElms field moves together, so an
    ''' entry stays whole after a swap.
    ''' </summary>
    Public fileExpress() As fileElms

    Public Class clsFiler
        ''' <summary>
        ''' The returned folder always ends in a backslash, so callers can append a file name
        ''' directly.
        ''' </summary>
        Public Function GetAppPath() As String
            Return System.IO.Path.GetDirectoryName( _
               System.Reflection.Assembly.GetExecutingAssembly.Location) + "\"
        End Function

        ''' <summary>
        ''' Returns True when the folder exists afterwards, including when it was already there,
        ''' because CreateDirectory does not fail on an existing folder and also creates missing
        ''' parent folders.
        ''' </summary>
        Public Function makeFolder(ByVal folderName As String) As Boolean

            Dim bRet As Boolean = True

            Try
                '---フォルダ'
                System.IO.Directory.CreateDirectory(folderName)

            Catch ex As Exception
                bRet = False
                ' On failure the error is shown to the user and reported only through the False
                ' result; no exception leaves this method.
                MsgBox(vbCrLf & ex.Message, , "DXFレトリバー")
            End Try

            Return bRet

        End Function

        ''' <summary>
        ''' Returns False both for a missing path and for a path that names a file rather than a
        ''' folder.
        ''' </summary>
        Public Function folderExist(ByVal folderName As String) As Boolean

            If System.IO.Directory.Exists(folderName) Then
                folderExist = True
            Else
                folderExist = False
            End If

        End Function

        ''' <summary>
        ''' Tries the non-recursive Delete first, which succeeds only on an empty folder; a
        ''' non-empty folder makes it throw and falls through to the recursive delete in the
        ''' handler.
        ''' </summary>
        Public Sub delFolder(ByVal folderName As String)

            Try
                System.IO.Directory.Delete(folderName)
                System.Windows.Forms.MessageBox.Show("空フォルダを削除しました")

            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(ex.Message)
                ' This recursive delete is outside any Try, so if it also fails, for example when
                ' the folder does not exist, its exception reaches the caller after the first
                ' error message.
                System.IO.Directory.Delete(folderName, True)
                System.Windows.Forms.MessageBox.Show("フォルダ及びフォルダ内を全て削除しました")
            End Try

        End Sub

        ''' <summary>
        ''' Copies through the COM FileSystemObject rather than System.IO, with overwrite on, so
        ''' files already at the destination are replaced.
        ''' </summary>
        Public Sub copyFolder(ByVal fromFolderName As String, ByVal toFolderName As String)


            Dim fileSystem As New FileSystemObject

            ' The destination is created first because the trailing backslash passed to CopyFolder
            ' makes it treat the destination as an existing folder to copy into.
            System.IO.Directory.CreateDirectory(toFolderName + "\")

            fileSystem.CopyFolder(fromFolderName, toFolderName + "\", True)


        End Sub
        ''' <summary>
        ''' Directory.Move throws if the destination already exists; the source and destination
        ''' paths may differ in parent folder as well as name.
        ''' </summary>
        Public Sub moveFolder(ByVal sourceFolder As String, ByVal destinationFolder As String)

            System.IO.Directory.Move(sourceFolder, destinationFolder)

        End Sub

        ''' <summary>
        ''' Performs the same Directory.Move as moveFolder; a rename is a move whose destination
        ''' differs only in the last name.
        ''' </summary>
        Public Sub renameFolder(ByVal oldName As String, ByVal newName As String)

            System.IO.Directory.Move(oldName, newName)

        End Sub
        ''' <summary>
        ''' Returns the text after the last dot, for example "a.b.dxf" gives "dxf"; a name with no
        ''' dot gives "", and a name ending in a dot also gives "" because the last split piece is
        ''' empty.
        ''' </summary>
        Public Function extentioncrip(ByVal fileName As String) As String

            Dim extName() As String

            extName = Split(fileName, ".")

            ' The split runs before this test but its result is only used when a dot was found.
            If InStr(fileName, ".") = 0 Then
                Return ""
            End If

            Return extName(UBound(extName))

        End Function

        ''' <summary>
        ''' Replaces the text after the last dot with extName, or appends it when there is no dot;
        ''' an empty extName strips the extension. Examples: ("a.b.dxf", "txt") gives "a.b.txt",
        ''' ("plan", "dxf") gives "plan.dxf", ("a.dxf", "") gives "a".
        ''' </summary>
        Public Function extentionRep(ByVal fileName As String, ByVal extName As String) As String

            Dim delimExtName() As String
            Dim rtExtName As String
            Dim i As Short

            delimExtName = Split(fileName, ".")
            ' One piece means the name had no dot, so the whole name is the stem.
            If UBound(delimExtName) = 0 Then
                rtExtName = delimExtName(0)
                Select Case extName
                    Case ""
                        rtExtName = rtExtName
                    Case Else
                        rtExtName = rtExtName & "." & extName
                End Select
            ElseIf UBound(delimExtName) > 0 Then

                ' Rejoins every piece except the last with dots, so inner dots survive and only
                ' the final extension is dropped.
                rtExtName = delimExtName(0)
                For i = 1 To UBound(delimExtName) - 1
                    rtExtName = rtExtName & "." & delimExtName(i)
                Next
                Select Case extName
                    Case ""
                        rtExtName = rtExtName
                    Case Else
                        rtExtName = rtExtName & "." & extName
                End Select
            End If

            Return rtExtName

        End Function

        ''' <summary>
        ''' With cutFlg True returns the last path piece, for example "C:\dwg\a.dxf" gives "a.dxf";
        ''' with cutFlg False returns the containing folder, for example "C:\dwg\". GetAttr reads
        ''' the real file system, so the path must exist or the call throws.
        ''' </summary>
        Public Function fileCut(ByVal fileStr As String, ByVal cutFlg As Boolean) As String

            Dim rtFileStr As String
            Dim delimFileStr() As String
            Dim i As Integer

            Select Case cutFlg
                Case True
                    ' Masking with the Directory bit tests only whether the path is a folder; a
                    ' folder result gets a trailing backslash so it can be told apart from a file
                    ' name.
                    Select Case GetAttr(fileStr) And FileAttribute.Directory
                        Case FileAttribute.Directory
                            ' Paths with no backslash are split on the colon instead, so a
                            ' drive-relative "C:a.dxf" gives "a.dxf".
                            If InStr(fileStr, "\") = 0 Then
                                delimFileStr = Split(fileStr, ":")
                                rtFileStr = delimFileStr(UBound(delimFileStr)) + "\"
                            Else
                                delimFileStr = Split(fileStr, "\")
                                rtFileStr = delimFileStr(UBound(delimFileStr)) + "\"
                            End If
                        Case Else
                            If InStr(fileStr, "\") = 0 Then
                                delimFileStr = Split(fileStr, ":")
                                rtFileStr = delimFileStr(UBound(delimFileStr))
                            Else
                                delimFileStr = Split(fileStr, "\")
                                rtFileStr = delimFileStr(UBound(delimFileStr))
                            End If
                    End Select
                ' For a folder the folder path itself is returned with a backslash added, for
                ' example "C:\dwg" gives "C:\dwg\".
                Case False
                    Select Case GetAttr(fileStr) And FileAttribute.Directory
                        Case FileAttribute.Directory
                            rtFileStr = fileStr + "\"
                        Case Else
                            If InStr(fileStr, "\") = 0 Then
                                delimFileStr = Split(fileStr, ":")
                                rtFileStr = delimFileStr(0)
                                If UBound(delimFileStr) > 0 Then
                                    For i = 1 To UBound(delimFileStr) - 1
                                        rtFileStr = rtFileStr + ":" + delimFileStr(i)
                                    Next
                                End If
                                rtFileStr = fileStr + "\"
                            Else
                                ' Rejoins every piece except the file name, so "C:\dwg\sub\a.dxf"
                                ' becomes "C:\dwg\sub" before the backslash is added.
                                delimFileStr = Split(fileStr, "\")
                                rtFileStr = delimFileStr(0)
                                If UBound(delimFileStr) > 0 Then
                                    For i = 1 To UBound(delimFileStr) - 1
                                        rtFileStr = rtFileStr + "\" + delimFileStr(i)
                                    Next
                                End If
                                rtFileStr = rtFileStr + "\"
                            End If
                    End Select
            End Select
            Return rtFileStr

        End Function

        ''' <summary>
        ''' dealFlg picks which timestamp is read; any value other than 0, 1 or 2 leaves the result
        ''' at the default Date.
        ''' </summary>
        Public Function gettimeStamp(ByVal fileName As String, ByVal dealFlg As Short) As Date

            Select Case dealFlg
                Case 0
                    gettimeStamp = System.IO.File.GetCreationTime(fileName)
                Case 1

                    gettimeStamp = System.IO.File.GetLastWriteTime(fileName)
                Case 2
                    gettimeStamp = System.IO.File.GetLastAccessTime(fileName)
            End Select

        End Function

        ''' <summary>
        ''' Returns True when firstStr should come after secStr, that is when the first differing
        ''' character has the larger nameNumber code; for example "B10" against "a2" compares 66
        ''' with 65 and gives True.
        ''' </summary>
        Public Function compareString(ByVal firstStr As String, ByVal secStr As String) As Boolean

            Dim blSortFlg As Boolean
            Dim chrNum As Short
            Dim i As Short
            blSortFlg = False
            ' Only the length of the shorter string is compared, so when one string is a prefix of
            ' the other, as with "ab" and "abc", the result is False in either order.
            If Len(firstStr) < Len(secStr) Then
                chrNum = Len(firstStr)
            Else
                chrNum = Len(secStr)
            End If

            For i = 1 To chrNum
                If nameNumber(Mid(firstStr, i, 1)) > nameNumber(Mid(secStr, i, 1)) Then
                    blSortFlg = True
                    ' The first differing character decides, so later characters never override
                    ' it.
                    Exit For
                ElseIf nameNumber(Mid(firstStr, i, 1)) < nameNumber(Mid(secStr, i, 1)) Then
                    Exit For
                End If
            Next

            Return blSortFlg

        End Function

        ''' <summary>
        ''' Builds a case-insensitive, width-insensitive sort code for one character by narrowing
        ''' and uppercasing it before taking Asc; the character must not be empty or Asc throws,
        ''' which compareString guarantees by passing one character from within the string.
        ''' </summary>
        Private Function nameNumber(ByVal letterName As String) As Integer

            Dim jugeNumber As Integer
            Dim repName As String
            repName = StrConv(letterName, vbNarrow)
            repName = repName.ToUpper
            jugeNumber = Asc(repName)
            ' Negative codes are lifted by 100000, so for example -1 becomes 99999 and ranks above
            ' every single-byte code.
            If jugeNumber < 0 Then
                jugeNumber = 100000 + jugeNumber
            End If

            Return jugeNumber
        End Function

        ''' <summary>
        ''' Collects every digit in the name, wherever it appears, into one number; "v2_rev10" gives
        ''' 210 and a name with no digits gives 0 because Val of "" is 0.
        ''' </summary>
        Public Function numberReplace(ByVal nameStr As String) As Long
            Dim i As Short
            Dim tmpString As String
            Dim jugeNameString As String

            ' Narrowing first turns full-width digits into ASCII ones, so they pass the 48 to 57
            ' test below.
            jugeNameString = StrConv(nameStr, vbNarrow)
            jugeNameString = jugeNameString.ToUpper
            tmpString = ""
            For i = 1 To Len(jugeNameString)
                If Asc(Mid(jugeNameString, i, 1)) >= 48 And Asc(Mid(jugeNameString, i, 1)) <= 57 Then
                    tmpString = tmpString & Mid(jugeNameString, i, 1)
                End If
            Next

            ' Val returns a Double that is converted to Long here, so enough digits to exceed the
            ' Long range makes this conversion fail.
            Return Val(tmpString)

        End Function

        ''' <summary>
        ''' Bubble-sorts fileExpress(0 to fileCnt - 1) in place; sortMethod False sorts by rs and
        ''' True by wt, and updownMethod True gives descending order, False ascending. With fileCnt
        ''' of 0 or 1 nothing runs.
        ''' </summary>
        Public Sub fileSorter(ByVal sortMethod As Boolean, ByVal updownMethod As Boolean)

            Dim tmpfileexp As fileElms
            Dim ins_point As Short
            Dim i As Short
            ' Each outer pass carries the extreme remaining entry down to index ins_point - 1, so
            ' after pass k the first k entries are final. Ascending rs [3, 1, 2]: pass 1 gives [1,
            ' 3, 2], pass 2 gives [1, 2, 3].
            For ins_point = 1 To fileCnt - 1
                For i = fileCnt - 1 To ins_point Step -1
                    ' Only strict comparisons trigger a swap, so entries with equal keys keep
                    ' their relative order.
                    Select Case sortMethod
                        Case False
                            Select Case updownMethod
                                Case True
                                    ' Swaps when the earlier entry has the smaller rs, moving
                                    ' larger values toward the front for descending order.
                                    If fileExpress(i - 1).rs < fileExpress(i).rs Then
                                        tmpfileexp.fp = fileExpress(i - 1).fp
                                        tmpfileexp.fn = fileExpress(i - 1).fn
                                        tmpfileexp.ct = fileExpress(i - 1).ct
                                        tmpfileexp.wt = fileExpress(i - 1).wt
                                        tmpfileexp.xs = fileExpress(i - 1).xs
                                        tmpfileexp.ys = fileExpress(i - 1).ys
                                        tmpfileexp.rs = fileExpress(i - 1).rs
                                        tmpfileexp.fg = fileExpress(i - 1).fg
                                        tmpfileexp.al = fileExpress(i - 1).al
                                        fileExpress(i - 1).fp = fileExpress(i).fp
                                        fileExpress(i - 1).fn = fileExpress(i).fn
                                        fileExpress(i - 1).ct = fileExpress(i).ct
                                        fileExpress(i - 1).wt = fileExpress(i).wt
                                        fileExpress(i - 1).xs = fileExpress(i).xs
                                        fileExpress(i - 1).ys = fileExpress(i).ys
                                        fileExpress(i - 1).rs = fileExpress(i).rs
                                        fileExpress(i - 1).fg = fileExpress(i).fg
                                        fileExpress(i - 1).al = fileExpress(i).al
                                        fileExpress(i).fp = tmpfileexp.fp
                                        fileExpress(i).fn = tmpfileexp.fn
                                        fileExpress(i).ct = tmpfileexp.ct
                                        fileExpress(i).wt = tmpfileexp.wt
                                        fileExpress(i).xs = tmpfileexp.xs
                                        fileExpress(i).ys = tmpfileexp.ys
                                        fileExpress(i).rs = tmpfileexp.rs
                                        fileExpress(i).fg = tmpfileexp.fg
                                        fileExpress(i).al = tmpfileexp.al
                                    End If
                                Case False
                                    ' Swaps when the earlier entry has the larger rs, giving
                                    ' ascending order.
                                    If fileExpress(i - 1).rs > fileExpress(i).rs Then
                                        tmpfileexp.fp = fileExpress(i - 1).fp
                                        tmpfileexp.fn = fileExpress(i - 1).fn
                                        tmpfileexp.ct = fileExpress(i - 1).ct
                                        tmpfileexp.wt = fileExpress(i - 1).wt
                                        tmpfileexp.xs = fileExpress(i - 1).xs
                                        tmpfileexp.ys = fileExpress(i - 1).ys
                                        tmpfileexp.rs = fileExpress(i - 1).rs
                                        tmpfileexp.fg = fileExpress(i - 1).fg
                                        tmpfileexp.al = fileExpress(i - 1).al
                                        fileExpress(i - 1).fp = fileExpress(i).fp
                                        fileExpress(i - 1).fn = fileExpress(i).fn
                                        fileExpress(i - 1).ct = fileExpress(i).ct
                                        fileExpress(i - 1).wt = fileExpress(i).wt
                                        fileExpress(i - 1).xs = fileExpress(i).xs
                                        fileExpress(i - 1).ys = fileExpress(i).ys
                                        fileExpress(i - 1).rs = fileExpress(i).rs
                                        fileExpress(i - 1).fg = fileExpress(i).fg
                                        fileExpress(i - 1).al = fileExpress(i).al
                                        fileExpress(i).fp = tmpfileexp.fp
                                        fileExpress(i).fn = tmpfileexp.fn
                                        fileExpress(i).ct = tmpfileexp.ct
                                        fileExpress(i).wt = tmpfileexp.wt
                                        fileExpress(i).xs = tmpfileexp.xs
                                        fileExpress(i).ys = tmpfileexp.ys
                                        fileExpress(i).rs = tmpfileexp.rs
                                        fileExpress(i).fg = tmpfileexp.fg
                                        fileExpress(i).al = tmpfileexp.al
                                    End If
                            End Select
                        Case True
                            Select Case updownMethod
                                Case False
                                    ' DateDiff returns wt(i-1) minus wt(i) in seconds, so a
                                    ' positive value means the earlier entry is newer and is moved
                                    ' back, giving oldest first; times within the same second
                                    ' count as equal and are not swapped.
                                    If DateDiff("s", fileExpress(i).wt, fileExpress(i - 1).wt) > 0 Then
                                        tmpfileexp.fp = fileExpress(i - 1).fp
                                        tmpfileexp.fn = fileExpress(i - 1).fn
                                        tmpfileexp.ct = fileExpress(i - 1).ct
                                        tmpfileexp.wt = fileExpress(i - 1).wt
                                        tmpfileexp.xs = fileExpress(i - 1).xs
                                        tmpfileexp.ys = fileExpress(i - 1).ys
                                        tmpfileexp.rs = fileExpress(i - 1).rs
                                        tmpfileexp.fg = fileExpress(i - 1).fg
                                        tmpfileexp.al = fileExpress(i - 1).al
                                        fileExpress(i - 1).fp = fileExpress(i).fp
                                        fileExpress(i - 1).fn = fileExpress(i).fn
                                        fileExpress(i - 1).ct = fileExpress(i).ct
                                        fileExpress(i - 1).wt = fileExpress(i).wt
                                        fileExpress(i - 1).xs = fileExpress(i).xs
                                        fileExpress(i - 1).ys = fileExpress(i).ys
                                        fileExpress(i - 1).rs = fileExpress(i).rs
                                        fileExpress(i - 1).fg = fileExpress(i).fg
                                        fileExpress(i - 1).al = fileExpress(i).al
                                        fileExpress(i).fp = tmpfileexp.fp
                                        fileExpress(i).fn = tmpfileexp.fn
                                        fileExpress(i).ct = tmpfileexp.ct
                                        fileExpress(i).wt = tmpfileexp.wt
                                        fileExpress(i).xs = tmpfileexp.xs
                                        fileExpress(i).ys = tmpfileexp.ys
                                        fileExpress(i).rs = tmpfileexp.rs
                                        fileExpress(i).fg = tmpfileexp.fg
                                        fileExpress(i).al = tmpfileexp.al
                                    End If
                                Case True
                                    ' A negative difference means the earlier entry is older, so
                                    ' it is moved back and the newest files end up first.
                                    If DateDiff("s", fileExpress(i).wt, fileExpress(i - 1).wt) < 0 Then
                                        tmpfileexp.fp = fileExpress(i - 1).fp
                                        tmpfileexp.fn = fileExpress(i - 1).fn
                                        tmpfileexp.ct = fileExpress(i - 1).ct
                                        tmpfileexp.wt = fileExpress(i - 1).wt
                                        tmpfileexp.xs = fileExpress(i - 1).xs
                                        tmpfileexp.ys = fileExpress(i - 1).ys
                                        tmpfileexp.rs = fileExpress(i - 1).rs
                                        tmpfileexp.fg = fileExpress(i - 1).fg
                                        tmpfileexp.al = fileExpress(i - 1).al
                                        fileExpress(i - 1).fp = fileExpress(i).fp
                                        fileExpress(i - 1).fn = fileExpress(i).fn
                                        fileExpress(i - 1).ct = fileExpress(i).ct
                                        fileExpress(i - 1).wt = fileExpress(i).wt
                                        fileExpress(i - 1).xs = fileExpress(i).xs
                                        fileExpress(i - 1).ys = fileExpress(i).ys
                                        fileExpress(i - 1).rs = fileExpress(i).rs
                                        fileExpress(i - 1).fg = fileExpress(i).fg
                                        fileExpress(i - 1).al = fileExpress(i).al
                                        fileExpress(i).fp = tmpfileexp.fp
                                        fileExpress(i).fn = tmpfileexp.fn
                                        fileExpress(i).ct = tmpfileexp.ct
                                        fileExpress(i).wt = tmpfileexp.wt
                                        fileExpress(i).xs = tmpfileexp.xs
                                        fileExpress(i).ys = tmpfileexp.ys
                                        fileExpress(i).rs = tmpfileexp.rs
                                        fileExpress(i).fg = tmpfileexp.fg
                                        fileExpress(i).al = tmpfileexp.al
                                    End If
                            End Select
                    End Select
                Next
            Next

        End Sub
    End Class
End Module
