' Writes the fileExpress entries whose fg flag is set as thumbnail cells of HTML tables, split
' into numbered pages sized by the row and column registry settings. htmlOut walks the entries
' once, starting pages with writeHeader, adding cells with writeTD, breaking rows with
' writecellEnd, padding the last row with writeBlankcell and saving each page with writeEnd. In
' data mode each page's path is also appended to datum.dat in the output folder.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Module html
	''' <summary>
	''' The page being built is held in this one buffer: writeHeader replaces its content, the cell
	''' writers append to it, and writeEnd writes it to the file. Only one page can be built at a
	''' time.
	''' </summary>
	Dim writeStr As String
	Class clsmakeHtml
		''' <summary>
		''' Returns the count of cells written, or 0 if fileCnt is below 1 or if data mode meets a
		''' False viewmode setting. folderPath is joined with no separator added, so it must end
		''' with one.
		''' </summary>
		Function htmlOut(ByVal folderPath As String, ByVal makeFlg As Boolean) As Integer
			Dim pageNo As Integer
			Dim rowCount, colCount, nameDigits As Short
			Dim outFolderName As String
			Dim intCnt As Integer
			Dim ctrlSwitch As Boolean
			Dim viewFlg As Boolean
            Dim cellCnt As Short
			Dim TDclip As Short
			Dim fileSpec As String
            Dim rowEnd As Boolean
            Dim intHtmlName As String
            ' HTML Row Start -Set-
            rowCount = GetSetting("DXF_Retriever", "output", "rowval", 10)
            ' HTML Col Start -Set-
            colCount = GetSetting("DXF_Retriever", "output", "colval", 10)
            ' フォルダ名の設定
            outFolderName = GetSetting("DXF_Retriever", "output", "filename", "Output")
            ' ファイル名の設定
            nameDigits = GetSetting("DXF_Retriever", "output", "fileval", 5)
            ' cellCnt counts the cells written across all pages and is never reset, so page and row
            ' breaks are tested against its running total.
            cellCnt = 0
            ' 対象ファイル数が０なら帰る
            If fileCnt < 1 Then Exit Function

            '----  create mode ----
            ctrlSwitch = False
            rowEnd = False
            fileSpec = ""
            If makeFlg = True Then
                fileSpec = "DXF_Data"
            Else
                fileSpec = "DXF_View"
            End If
            ' pageNo is still 0 here, so the first name ends in page 1, e.g. DXF_View00001.html
            ' with 5 digits, matching the increment made when its header is written.
            intHtmlName = folderPath & fileSpec & numberTrim(CShort(pageNo + 1), nameDigits) & ".html"
            viewFlg = GetSetting("DXF_Retriever", "output", "viewmode", True)
            If makeFlg = False Then
                viewFlg = True
            ElseIf viewFlg = False Then
                Exit Function
            End If
            ' Each entry takes at most one branch below; ctrlSwitch marks that a branch already
            ' wrote its cell, so the shared write after them skips it once.
            For intCnt = 0 To fileCnt - 1

                ' The first shown entry opens page 1; its cell comes from the shared write below.
                If cellCnt = 0 And fileExpress(intCnt).fg = True Then
                    pageNo = pageNo + 1
                    If makeFlg = True Then
                        addHtmlFile(folderPath & outFolderName & "\datum.dat", intHtmlName)
                    End If
                    writeHeader(intHtmlName, fileSpec & numberTrim(CShort(pageNo), nameDigits))
                    rowEnd = False
                ElseIf ((cellCnt + 1) Mod (rowCount * colCount)) = 0 And fileExpress(intCnt).fg = True Then
                    ' With one column every cell after a page's first starts its own row.
                    If colCount = 1 Then
                        writecellEnd(intHtmlName)
                        rowEnd = True
                    End If
                    ' No page is begun after the last shown file.
                    If Array.FindIndex(fileExpress, intCnt + 1, fileCnt - 1 - intCnt, Function(f As fileElms) f.fg) < 0 Then
                        htmlOut = htmlOut + 1
                        writeTD(intHtmlName, intCnt, rowEnd)
                        writeEnd(intHtmlName)
                        Exit For
                    End If
                    ' This cell fills the page, e.g. with 10 rows and 10 columns when cellCnt is
                    ' 99 or 199, so the page is saved and the next one begun.
                    htmlOut = htmlOut + 1
                    writeTD(intHtmlName, intCnt, rowEnd)
                    cellCnt = cellCnt + 1
                    ctrlSwitch = True
                    writeEnd(intHtmlName)
                    pageNo = pageNo + 1
                    ' The name uses the already advanced pageNo, so page 2 ends in 00002 with 5
                    ' digits.
                    intHtmlName = folderPath & fileSpec & numberTrim(CShort(pageNo), nameDigits) & ".html"
                    If makeFlg = True Then
                        addHtmlFile(folderPath & outFolderName & "\datum.dat", intHtmlName)
                    End If
                    writeHeader(intHtmlName, fileSpec & numberTrim(CShort(pageNo), nameDigits))
                    rowEnd = False
                ElseIf (cellCnt + 1) Mod colCount = 0 And fileExpress(intCnt).fg = True Then
                    ' This cell ends a row, e.g. with 4 columns when cellCnt is 3, 7 or 11; with
                    ' one column every cell does, so the row breaks before it and the shared write
                    ' adds it.
                    If colCount = 1 Then
                        writecellEnd(intHtmlName)
                        rowEnd = True
                    Else
                        ' On the last shown entry the row and page are finished together and the
                        ' loop ends.
                        If Array.FindIndex(fileExpress, intCnt + 1, fileCnt - 1 - intCnt, Function(f As fileElms) f.fg) < 0 Then
                            htmlOut = htmlOut + 1
                            writeTD(intHtmlName, intCnt, rowEnd)
                            cellCnt = cellCnt + 1
                            ctrlSwitch = True
                            writecellEnd(intHtmlName)
                            rowEnd = True
                            writeEnd(intHtmlName)
                            Exit For
                        End If
                        htmlOut = htmlOut + 1
                        writeTD(intHtmlName, intCnt, rowEnd)
                        cellCnt = cellCnt + 1
                        ctrlSwitch = True
                        writecellEnd(intHtmlName)
                        ' From here on this page's cells are written without a width attribute.
                        rowEnd = True
                    End If
                ElseIf intCnt = fileCnt - 1 Then
                    ' Reached for the last entry only when it neither starts nor fills a page or
                    ' row, including when it is hidden, which still finishes a page left open.
                    If fileExpress(intCnt).fg = True Then
                        htmlOut = htmlOut + 1
                        writeTD(intHtmlName, intCnt, rowEnd)
                        cellCnt = cellCnt + 1
                    End If
                    ' Padding fills the last row: with 4 columns and cellCnt 10, TDclip is 4 - 2 =
                    ' 2; a full row gives 4, which is reset to 0.
                    TDclip = colCount - (cellCnt Mod colCount)
                    If TDclip = colCount Then
                        TDclip = 0
                    End If
                    If TDclip <> 0 Then
                        writeBlankcell(intHtmlName, TDclip, rowEnd)
                    End If
                    ' With no shown entry no header was written, so nothing is saved.
                    If cellCnt > 0 Then
                        writeEnd(intHtmlName)
                    End If
                    Exit For
                End If

                If ctrlSwitch = False And fileExpress(intCnt).fg = True Then
                    htmlOut = htmlOut + 1
                    writeTD(intHtmlName, intCnt, rowEnd)
                    cellCnt = cellCnt + 1
                    ' The last entry reaches here only after opening a page or after a one-column
                    ' row break, since the last-entry branch was skipped, so the page is padded
                    ' and saved here.
                    If intCnt = fileCnt - 1 Then
                        TDclip = colCount - (cellCnt Mod colCount)
                        If TDclip = colCount Then
                            TDclip = 0
                        End If
                        If TDclip <> 0 Then
                            writeBlankcell(intHtmlName, TDclip, rowEnd)
                        End If
                        writeEnd(intHtmlName)
                    End If
                Else
                    ' Clears the flag left by a branch that wrote this cell; hidden entries also
                    ' pass here and write nothing.
                    ctrlSwitch = False
                End If
            Next intCnt
            Exit Function
		End Function
		
		''' <summary>
		''' Appends the page path to the list file, creating it if missing; the leading line break
		''' puts each path on its own line.
		''' </summary>
		Private Sub addHtmlFile(ByVal dbfileName As String, ByVal fileName As String)
			'目次用のhtmlファイルへの書き込み
			'''''File操作（ADD）
            IO.File.AppendAllText(dbfileName, vbCrLf & fileName, System.Text.Encoding.GetEncoding(932))
		End Sub
		
		''' <summary>
		''' Leaves the table open inside its first row for writeTD and writecellEnd to continue and
		''' writeEnd to close.
		''' </summary>
		Private Sub writeHeader(ByVal fileName As String, ByVal titleStr As String)
			Dim al As String ' "
			al = """"
			writeStr = "<!DOCTYPE HTML PUBLIC " & al & "-//W3C//DTD HTML 4.01 Transitional//EN" & al & ">" & vbCrLf
			writeStr = writeStr & "<HTML>" & vbCrLf
			writeStr = writeStr & "<HEAD>" & vbCrLf
			
			'メタ情報の記述エリア
			writeStr = writeStr & "<META http-equiv=" & al & "Content-Type" & al & " content=" & al & "text/html; charset=Shift_JIS" & al & ">" & vbCrLf
			
			'MetaNameの設定
			writeStr = writeStr & "<META name=" & al & "GENERATOR" & al & " content=" & al & "IBM WebSphere Studio Homepage Builder Version 8.0.0.0 for Windows" & al & ">" & vbCrLf
			writeStr = writeStr & "<META http-equiv=" & al & "Content-Style-Type" & al & " content=" & al & "text/css" & al & ">" & vbCrLf
			writeStr = writeStr & "<TITLE>" & titleStr & "</TITLE>" & vbCrLf
			writeStr = writeStr & "</HEAD>" & vbCrLf
			
			
			writeStr = writeStr & "<BODY>" & vbCrLf
			writeStr = writeStr & "<TABLE border=" & al & "1" & al & " width=" & al & "100%" & al & "><TBODY><TR>"
		End Sub
		
		''' <summary>
		''' Appends one cell: an optional name line, the image linked to the entry's file, then
		''' optional update time, drawing size and length lines, each switched by an output setting
		''' read on every call.
		''' </summary>
		Private Sub writeTD(ByVal fileName As String, ByVal fileIndex As Short, ByVal rowEnd As Boolean)
			Dim al As String ' "
			Dim cellWidth As String
			Dim imgFileName As String
			Dim kancolNo As Short
			Dim viewIdName As String
			Dim sizeVar As String
			Dim graphKind As Short
			Dim imgPath As String
			Dim updateTime As String
			Dim graphLength As String
			Dim getID As String
			Dim enthum As String
			Dim strwrite As Boolean
			Dim intwrite As Boolean
			Dim sizewrite As Boolean
			Dim lengthwrite As Boolean
			Dim cls1 As modFile.clsFiler
			getID = GetSetting("DXF_Retriever", "editReg", "ID")
			strwrite = GetSetting("DXF_Retriever", "output", "namemark", True)
			intwrite = GetSetting("DXF_Retriever", "output", "writemark", True)
			sizewrite = GetSetting("DXF_Retriever", "output", "sizemark", True)
			lengthwrite = GetSetting("DXF_Retriever", "output", "sizelenght", True)
			cls1 = New modFile.clsFiler
			graphKind = GetSetting("DXF_Retriever", "graph", "kind", 0)
			' The graph kind setting picks the thumbnail extension: 0 png, 1 jpg, 2 gif.
			Select Case graphKind
				Case 0
					imgFileName = cls1.extentionRep(fileExpress(fileIndex).fn, "png")
				Case 1
					imgFileName = cls1.extentionRep(fileExpress(fileIndex).fn, "jpg")
				Case 2
					imgFileName = cls1.extentionRep(fileExpress(fileIndex).fn, "gif")
			End Select

            Dim xsz As Integer = CInt(fileExpress(fileIndex).xs)
            Dim ysz As Integer = CInt(fileExpress(fileIndex).ys)

            ' Str puts a space before positive numbers, so sizes 210.4 and 297 give " 210mm *
            ' 297mm" after CInt rounds them.
            sizeVar = Str(xsz) & "mm *" & Str(ysz) & "mm"

			graphLength = fileExpress(fileIndex).al & "mm"
			updateTime = fileExpress(fileIndex).wt
			al = """"
			kancolNo = GetSetting("DXF_Retriever", "output", "colval", 10)
			' Whole-percent width per column: 3 columns give (100 - 1) / 3 = 33, 7 give (100 - 2)
			' / 7 = 14; Trim drops the space Str adds.
			cellWidth = Trim(Str((100 - 100 Mod kancolNo) / kancolNo)) & "%"
			viewIdName = GetSetting("DXF_Retriever", "output", "filename", "Output")
			imgPath = "./" & viewIdName & "/" & imgFileName
			'See#5970 表示は画像元ファイル名ではなくサムネイル名に変更
			enthum = cls1.extentionRep(fileExpress(fileIndex).fn, "")
            Dim widthSize As Short = GetSetting("DXF_Retriever", "output", "x_size", 200)
            Dim heightSize As Short = GetSetting("DXF_Retriever", "output", "y_size", 150)

			' Only cells before the page's first row break carry the width.
			If rowEnd = False Then
                writeStr = writeStr & "<TD align=" & al & "center" & al & " width=" & al & cellWidth & al & ">"
			Else
				writeStr = writeStr & "<TD align=" & al & "center" & al & ">" & vbCrLf
			End If

			If strwrite = True Then
				writeStr = writeStr & "<FONT color=" & al & "#009933" & al & ">" & enthum & "</FONT>" & "<BR>"
			End If
            writeStr = writeStr & "<A href=" & al & fileExpress(fileIndex).fn & al & "><IMG src=" & al & imgPath & al & " width=" & al & Trim(Str(widthSize)) & al & " height=" & al & Trim(Str(heightSize)) & al & " border=" & al & "0" & al & "></A>" & "<BR>" & vbCrLf
			writeStr = writeStr & ""
			
			If intwrite = True Then
				writeStr = writeStr & "<NOBR>更新時間 : " & updateTime & "</NOBR>" & "<BR>"
			End If
			
			If sizewrite = True Then
				writeStr = writeStr & "<NOBR>図面サイズ : " & sizeVar & "</NOBR>" & "<BR>"
			End If


            If lengthwrite = True And graphLength <> "" Then
                writeStr = writeStr & "<NOBR>要素全長 : " & graphLength & "</NOBR>" & "<BR>"
            End If

            writeStr = writeStr & ""
		End Sub
		
		Private Sub writeBlankcell(ByVal fileName As String, ByVal loopCnt As Short, ByVal rowEnd As Boolean)
			Dim kancolNo As Short
			Dim cellWidth As String
			Dim i As Short
			Dim al As String ' "
			kancolNo = GetSetting("DXF_Retriever", "output", "colval", 10)
			cellWidth = Trim(Str((100 - 100 Mod kancolNo) / kancolNo)) & "%"

			al = """"
			' Each padding cell is closed, and carries the same width as writeTD's cells while the
			' first row is open.
			For i = 1 To loopCnt
				If rowEnd = False Then
					' The &nbsp; keeps the padding cells from being empty.
					writeStr = writeStr & "<TD align=" & al & "center" & al & " width=" & al & cellWidth & al & ">" & "&nbsp;" & "</TD>"
                Else
					writeStr = writeStr & "<TD>" & "&nbsp;" & "</TD>"
				End If
			Next i
		End Sub
		
		''' <summary>
		''' Closes the current row and opens the next one.
		''' </summary>
		Private Sub writecellEnd(ByVal fileName As String)
			writeStr = writeStr & "</TR><TR>"
		End Sub
		
		''' <summary>
		''' Saves the whole buffer to fileName in the system default encoding, replacing any file
		''' there, then opens it through late-bound COM in a new Internet Explorer window, one per
		''' saved page.
		''' </summary>
		Private Sub writeEnd(ByVal fileName As String)
			writeStr = writeStr & "</TR></TBODY></TABLE>"
			writeStr = writeStr & "</BODY></HTML>"
			
			Dim browser As Object
            'ファイルを出力します。
            Dim sw As New System.IO.StreamWriter(fileName, False, System.Text.Encoding.Default)
            sw.Write(writeStr)
            sw.Close()


            browser = CreateObject("InternetExplorer.Application")
			browser.Visible = True
			browser.Navigate2(fileName)
			
		End Sub
		
		''' <summary>
		''' Left-pads with zeros to intLines characters: 7 with 5 gives 00007; a longer number is
		''' returned as is.
		''' </summary>
		Public Function numberTrim(ByVal originNbr As Short, ByVal intLines As Short) As String
			Dim numCount, i As Short
			Dim calcVar As String
			numCount = Len(Trim(Str(originNbr)))
			calcVar = Trim(Str(originNbr))
			If intLines > numCount Then
				For i = numCount To intLines - 1
					calcVar = "0" & calcVar
				Next i
			End If
			numberTrim = calcVar
		End Function
	End Class
End Module
