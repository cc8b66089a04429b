' Lets the user pick drawing options and stores each one with VB's GetSetting/SaveSetting under
' "DXF_Retriever". The options are a background colour, an image format and smoothing on or off,
' plus a line-kind number for seven rows and a colour index and pen width for eight rows. Load
' reads every value back into combo boxes, colour swatches and width previews, using a default for
' each key. Clicking a swatch or preview opens a shared popup strip (PictureBox17 for colours,
' PictureBox18 for widths), records the row in picFlg and starts Timer1. MouseUp on the strip
' turns the click height into a choice, updates that row and saves it, while Timer1's tick closes
' a popup left unanswered. Combo boxes and radio buttons save on every change, so nothing waits
' for a confirm step.
Option Strict Off
Option Explicit On
Public Class Form2
    Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Row, 1 to 8, whose swatch or preview opened the current popup. The click handlers set it,
	''' and the PictureBox17 and PictureBox18 MouseUp handlers read it to choose which control to
	''' redraw and which "01" to "08" key to save. Both popups share it, so opening one overwrites
	''' the row recorded by the other.
	''' </summary>
	Dim picFlg As Short

#Region "メソッド"
	''' <summary>
	''' Paints the width popup once: seven black lines, 86 px long, at y = 6 + 12*i for i = 0 to 6
	''' with pen width i, giving bands centred at 6, 18, ..., 78. Band 0 uses width 0, which GDI+
	''' draws as a one-pixel line. PictureBox18_MouseUp tests these same bands and saves band i as
	''' width i + 1.
	''' </summary>
	Private Sub selectWidth()
		Dim hdc As System.Drawing.Graphics
		Dim i As Short
		Dim objPen As System.Drawing.Pen
		
		PictureBox18.Image = New System.Drawing.Bitmap(PictureBox18.Width, PictureBox18.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox18.Image)

        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
		For i = 0 To 6
			objPen.Width = i
			hdc.DrawLine(objPen, 0, 6 + 12 * i, 86, 6 + 12 * i)
		Next 
		objPen.Dispose()
	End Sub
	
	''' <summary>
	''' Paints the colour popup in the same 12 px bands with 10 px thick lines coloured by
	''' clsGraphic.showColor(0) to showColor(6). Band i is the colour index that
	''' PictureBox17_MouseUp saves for a click there.
	''' </summary>
	Private Sub selectColor()
		Dim hdc As System.Drawing.Graphics
		Dim i As Short
		Dim objPen As System.Drawing.Pen
		
		PictureBox17.Image = New System.Drawing.Bitmap(PictureBox17.Width, PictureBox17.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox17.Image)
		Dim myColr As New Graphic.clsGraphic

        objPen = New System.Drawing.Pen(System.Drawing.Color.White, 10)
		For i = 0 To 6
			objPen.Color = myColr.showColor(i)
			Call hdc.DrawLine(objPen, 0, 6 + 12 * i, 86, 6 + 12 * i)
		Next 
		objPen.Dispose()
	End Sub
#End Region
	
	
	''' <summary>
	''' Restores every stored option into the controls. Each GetSetting call supplies the default
	''' used when its key is absent, and CShort throws if a stored value is not numeric. The Handles
	''' clauses are already attached, so assigning SelectedIndex or Checked here fires the matching
	''' change handlers, which write the values just read straight back.
	''' </summary>
	Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The background popup starts hidden; clicking PictureBox20 shows it.
		PictureBox19.Visible = False
		
		Dim myColor As Short
		Dim hdc As System.Drawing.Graphics
		' Background index 0 to 4 for showBack, defaulting to 0 when never saved.
		myColor = CShort(GetSetting("DXF_Retriever", "graph", "backcolor", CStr(0)))
		'背景色を設定
        PictureBox20.BackColor = showBack(myColor)
		
		PictureBox3.Visible = True
		
		
		
		'===ここからコンボボックス===
		Dim graphicData As Short
		Dim dxfData As Short
		Dim objPen As System.Drawing.Pen
		Dim i As Short
		Dim smorthing As Boolean
		
		' Draws the five background choices into the popup in the 12 px bands that
		' PictureBox19_MouseUp tests; for example, index 2 is drawn at y = 30.
		PictureBox19.Image = New System.Drawing.Bitmap(PictureBox19.Width, PictureBox19.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox19.Image)
		objPen = New System.Drawing.Pen(System.Drawing.Color.White, 10)
		For i = 0 To 4
			objPen.Color = showBack(i)
			Call hdc.DrawLine(objPen, 0, 6 + 12 * i, 86, 6 + 12 * i)
		Next 
		objPen.Dispose()
		
		'イメージフォーマット
		graphicData = CShort(GetSetting("DXF_Retriever", "graph", "kind", CStr(0))) '読込値
		' Items must be added before SelectedIndex is set, because an index at or above
		' Items.Count throws. Stored 0, 1 and 2 select Png, Jpeg and Gif.
		With ComboBox8
			.Items.Add("Png")
			.Items.Add("Jpeg")
			.Items.Add("Gif")
			.SelectedIndex = graphicData
		End With
		Dim myColr As New Graphic.clsGraphic
		
		'===ライン種類===
		dxfData = CShort(GetSetting("DXF_Retriever", "linekind", "01", CStr(0))) '読込値
		With ComboBox1
			For i = 1 To 255
				.Items.Add(Trim(Str(i)))
			Next 
			.SelectedIndex = dxfData
		End With
		'色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "01", CStr(0))) '読込値
		PictureBox1.BackColor = myColr.showColor(dxfData)
		'太さ選択
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "01", CStr(1))) '読込値
		PictureBox2.Image = New System.Drawing.Bitmap(PictureBox2.Width, PictureBox2.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox2.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		'===ライン種類===
		dxfData = CShort(GetSetting("DXF_Retriever", "linekind", "02", CStr(1))) '読込値
		With ComboBox2
			For i = 1 To 255
				.Items.Add(Trim(Str(i)))
			Next 
			.SelectedIndex = dxfData
		End With
		'色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "02", CStr(1))) '読込値
		PictureBox3.BackColor = myColr.showColor(dxfData)
		'太さ選択
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "02", CStr(1))) '読込値
		PictureBox4.Image = New System.Drawing.Bitmap(PictureBox4.Width, PictureBox4.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox4.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		'===ライン種類===
		dxfData = CShort(GetSetting("DXF_Retriever", "linekind", "03", CStr(2))) '読込値
		With ComboBox3
			For i = 1 To 255
				.Items.Add(Trim(Str(i)))
			Next 
			.SelectedIndex = dxfData
		End With
		'色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "03", CStr(2))) '読込値
		PictureBox5.BackColor = myColr.showColor(dxfData)
		'太さ選択
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "03", CStr(1))) '読込値
		PictureBox6.Image = New System.Drawing.Bitmap(PictureBox6.Width, PictureBox6.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox6.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		'===ライン種類===
		dxfData = CShort(GetSetting("DXF_Retriever", "linekind", "04", CStr(3))) '読込値
		With ComboBox4
			For i = 1 To 255
				.Items.Add(Trim(Str(i)))
			Next 
			.SelectedIndex = dxfData
		End With
		'色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "04", CStr(3))) '読込値
		PictureBox7.BackColor = myColr.showColor(dxfData)
		'太さ選択
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "04", CStr(1))) '読込値
		PictureBox8.Image = New System.Drawing.Bitmap(PictureBox8.Width, PictureBox8.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox8.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		'===ライン種類===
		dxfData = CShort(GetSetting("DXF_Retriever", "linekind", "05", CStr(4))) '読込値
		With ComboBox5
			For i = 1 To 255
				.Items.Add(Trim(Str(i)))
			Next 
			.SelectedIndex = dxfData
		End With
		'色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "05", CStr(4))) '読込値
		PictureBox9.BackColor = myColr.showColor(dxfData)
		'太さ選択
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "05", CStr(1))) '読込値
		PictureBox10.Image = New System.Drawing.Bitmap(PictureBox10.Width, PictureBox10.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox10.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		'===ライン種類===
		dxfData = CShort(GetSetting("DXF_Retriever", "linekind", "06", CStr(5))) '読込値
		With ComboBox6
			For i = 1 To 255
				.Items.Add(Trim(Str(i)))
			Next 
			.SelectedIndex = dxfData
		End With
		'色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "06", CStr(5))) '読込値
		PictureBox11.BackColor = myColr.showColor(dxfData)
		'太さ選択
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "06", CStr(1))) '読込値
		PictureBox12.Image = New System.Drawing.Bitmap(PictureBox12.Width, PictureBox12.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox12.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		'===ライン種類===
		dxfData = CShort(GetSetting("DXF_Retriever", "linekind", "07", CStr(6))) '読込値
		With ComboBox7
			For i = 1 To 255
				.Items.Add(Trim(Str(i)))
			Next 
			.SelectedIndex = dxfData
		End With
		'色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "07", CStr(6))) '読込値
		PictureBox13.BackColor = myColr.showColor(dxfData)
		'太さ選択
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "07", CStr(1))) '読込値
		PictureBox14.Image = New System.Drawing.Bitmap(PictureBox14.Width, PictureBox14.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox14.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		
		'範囲外色選択
		dxfData = CShort(GetSetting("DXF_Retriever", "colerkind", "08", CStr(10))) '読込値
		PictureBox15.BackColor = myColr.showColor(dxfData)
		dxfData = CShort(GetSetting("DXF_Retriever", "widthkind", "08", CStr(3))) '読込値
		PictureBox16.Image = New System.Drawing.Bitmap(PictureBox16.Width, PictureBox16.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox16.Image)
        objPen = New System.Drawing.Pen(System.Drawing.Color.Black, dxfData)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		
		' Both popup images are drawn once here; afterwards the popups only change position and
		' visibility.
		selectColor()
		selectWidth()


		'ポリラインの設定
		smorthing = GetSetting("DXF_Retriever", "output", "smorthing", CStr(False)) '読込値
		' Exactly one button ends up checked; a stored False selects RadioButton2.
		If smorthing = False Then
			RadioButton1.Checked = False
			RadioButton2.Checked = True
		Else
			RadioButton1.Checked = True
			RadioButton2.Checked = False
		End If
	End Sub

	Private Sub ComboBox8_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
		SaveSetting("DXF_Retriever", "graph", "kind", ComboBox8.SelectedIndex)
	End Sub


	Private Sub PictureBox20_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim i As Short
		Dim hdc As System.Drawing.Graphics
		
		
		PictureBox19.Visible = True
		
		PictureBox19.Image = New System.Drawing.Bitmap(PictureBox19.Width, PictureBox19.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox19.Image)
		
        Dim objPen As System.Drawing.Pen
        objPen = New System.Drawing.Pen(System.Drawing.Color.White, 10)
		For i = 0 To 4
            objPen.Color = showBack(i)
			Call hdc.DrawLine(objPen, 0, 6 + 12 * i, 86, 6 + 12 * i)
		Next 
		objPen.Dispose()
	End Sub
	
	Private Sub PictureBox19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		PictureBox20.Visible = False
	End Sub
	
	''' <summary>
	''' Maps a background index to a colour built with RGB and converted by ColorTranslator.FromOle.
	''' Any index outside 0 to 4 matches no Case, so the function returns the default, empty Color.
	''' It is Shared, so callers need no instance of the form.
	''' </summary>
	Friend Shared Function showBack(ByVal colorNum As Short) As System.Drawing.Color
		Select Case colorNum
			Case 0
                showBack = System.Drawing.ColorTranslator.FromOle(RGB(255, 255, 255)) '白
			Case 1
                showBack = System.Drawing.ColorTranslator.FromOle(RGB(255, 255, 200)) '薄黄
			Case 2
                showBack = System.Drawing.ColorTranslator.FromOle(RGB(255, 200, 200)) '薄赤
			Case 3
                showBack = System.Drawing.ColorTranslator.FromOle(RGB(200, 255, 255)) '薄シアン
			Case 4
                showBack = System.Drawing.ColorTranslator.FromOle(RGB(200, 200, 200)) '灰
		End Select
	End Function
	
	Private Sub PictureBox3_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		Dim selectNum As Short
		Dim hdc As System.Drawing.Graphics
		Dim objPen As System.Drawing.Pen
		Dim posY As Short = CShort(e.Y)
		If posY < 13 Then
			selectNum = 0
		ElseIf posY > 15 And posY < 25 Then
			selectNum = 1
		ElseIf posY > 27 And posY < 37 Then
			selectNum = 2
		ElseIf posY > 39 And posY < 49 Then
			selectNum = 3
		ElseIf posY > 51 Then
			selectNum = 4
		End If
		PictureBox2.Image = New System.Drawing.Bitmap(PictureBox2.Width, PictureBox2.Height)
		hdc = System.Drawing.Graphics.FromImage(PictureBox2.Image)

        objPen = New System.Drawing.Pen(showBack(selectNum), 12)
		hdc.DrawLine(objPen, 0, 6, 86, 6)
		objPen.Dispose()
		
		
		SaveSetting("DXF_Retriever", "graph", "backcolor", CStr(selectNum))
		PictureBox3.Visible = False
	End Sub
	
	''' <summary>
	''' Opens the colour popup for row 01. It sets picFlg = 1, moves PictureBox17 beside the row and
	''' shows it, and starts Timer1 so the popup closes itself if nothing is picked. The swatch
	''' hidden here, PictureBox9, is shown again by PictureBox17_MouseUp or Timer1_Tick. The other
	''' swatch handlers differ only in row number, popup position and the swatch they hide.
	''' </summary>
	Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
		picFlg = 1
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 48)
		PictureBox9.Visible = False
		Timer1.Enabled = True
		
	End Sub
	
	Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
		picFlg = 2
		
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 72)
		PictureBox11.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox5.Click
		picFlg = 3
		
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 96)
		PictureBox13.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox7.Click
		picFlg = 4
		
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 120)
		PictureBox15.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox9.Click
		picFlg = 5
		
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 40)
		PictureBox1.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox11.Click
		picFlg = 6
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 64)
		PictureBox3.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox13.Click
		picFlg = 7
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 88)
		PictureBox5.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox15.Click
		picFlg = 8
		
		PictureBox17.Visible = True
		PictureBox17.Location = New System.Drawing.Point(56, 112)
		PictureBox7.Visible = False
		Timer1.Enabled = True
	End Sub
	
	''' <summary>
	''' Applies the same scheme to pen width: picFlg = 1 selects row 01 and PictureBox18 is placed
	''' in the width column at x = 144. Rows 02 to 08 follow with PictureBox4 to PictureBox16, each
	''' hiding one preview until the popup closes.
	''' </summary>
	Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
		picFlg = 1
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 48)
		PictureBox10.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
		picFlg = 2
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 72)
		PictureBox12.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox6.Click
		picFlg = 3
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 96)
		PictureBox14.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox8.Click
		picFlg = 4
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 120)
		PictureBox16.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox10.Click
		picFlg = 5
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 40)
		PictureBox2.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox12.Click
		picFlg = 6
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 64)
		PictureBox4.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox14.Click
		picFlg = 7
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 88)
		PictureBox6.Visible = False
		Timer1.Enabled = True
	End Sub
	
	Private Sub PictureBox16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox16.Click
		picFlg = 8
		
		PictureBox18.Visible = True
		PictureBox18.Location = New System.Drawing.Point(144, 112)
		PictureBox8.Visible = False
		Timer1.Enabled = True
	End Sub
	
	''' <summary>
	''' Saves the list index, which is the shown number minus one. This also runs when Load assigns
	''' SelectedIndex.
	''' </summary>
	Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "linekind", "01", ComboBox1.SelectedIndex)
	End Sub
	
	''' <summary>
	''' Handles typed text, which may match no item and so may not change SelectedIndex. Val reads
	''' the leading number, values over 255 are cut to "255", and the number minus one is saved to
	''' match the index form; typing 12 saves 11. Empty or non-numeric text gives Val 0 and saves
	''' -1, which Load later assigns as SelectedIndex, leaving no item selected.
	''' </summary>
	Private Sub ComboBox1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox1.KeyUp
		If Val(ComboBox1.Text) > 255 Then
			ComboBox1.Text = "255"
		End If
		SaveSetting("DXF_Retriever", "linekind", "01", Val(ComboBox1.Text) - 1)
	End Sub
	
	''' <summary>
	''' Rows 02 to 07 repeat row 01's pair of handlers with their own combo box and key.
	''' </summary>
	Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "linekind", "02", ComboBox2.SelectedIndex)
	End Sub
	Private Sub ComboBox2_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox2.KeyUp
		If Val(ComboBox2.Text) > 255 Then
			ComboBox2.Text = "255"
		End If
		SaveSetting("DXF_Retriever", "linekind", "02", Val(ComboBox2.Text) - 1)
	End Sub
	Private Sub ComboBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox3.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "linekind", "03", ComboBox3.SelectedIndex)
	End Sub
	Private Sub ComboBox3_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox3.KeyUp
		If Val(ComboBox3.Text) > 255 Then
			ComboBox3.Text = "255"
		End If
		SaveSetting("DXF_Retriever", "linekind", "03", Val(ComboBox3.Text) - 1)
	End Sub
	Private Sub ComboBox4_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox4.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "linekind", "04", ComboBox4.SelectedIndex)
	End Sub
	Private Sub ComboBox4_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox4.KeyUp
		If Val(ComboBox4.Text) > 255 Then
			ComboBox4.Text = "255"
		End If
		SaveSetting("DXF_Retriever", "linekind", "04", Val(ComboBox4.Text) - 1)
	End Sub
	Private Sub ComboBox5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox5.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "linekind", "05", ComboBox5.SelectedIndex)
	End Sub
	Private Sub ComboBox5_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox5.KeyUp
		If Val(ComboBox5.Text) > 255 Then
			ComboBox5.Text = "255"
		End If
		SaveSetting("DXF_Retriever", "linekind", "05", Val(ComboBox5.Text) - 1)
	End Sub
	Private Sub ComboBox6_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox6.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "linekind", "06", ComboBox6.SelectedIndex)
	End Sub
	Private Sub ComboBox6_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox6.KeyUp
		If Val(ComboBox6.Text) > 255 Then
			ComboBox6.Text = "255"
		End If
		SaveSetting("DXF_Retriever", "linekind", "06", Val(ComboBox6.Text) - 1)
	End Sub
	Private Sub ComboBox7_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox7.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "linekind", "07", ComboBox7.SelectedIndex)
	End Sub
	Private Sub ComboBox7_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ComboBox7.KeyUp
		If Val(ComboBox7.Text) > 255 Then
			ComboBox7.Text = "255"
		End If
		SaveSetting("DXF_Retriever", "linekind", "07", Val(ComboBox7.Text) - 1)
	End Sub
	
	''' <summary>
	''' Turns the click height inside the colour popup into an index 0 to 6 using selectColor's
	''' bands: y below 13 gives 0, 16 to 24 gives 1, and so on, with y above 75 giving 6. A y in a
	''' gap between bands, such as 14, matches no branch and keeps the initial 0. For example, y =
	''' 42 gives 3, which with picFlg = 2 recolours PictureBox3 and saves "3" under colerkind/02.
	''' </summary>
	Private Sub PictureBox17_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox17.MouseUp
		
		Dim selectNum As Short
		Dim myColr As New Graphic.clsGraphic
		
		Dim posY As Short = CShort(e.Y)
		If posY < 13 Then
			selectNum = 0
		ElseIf posY > 15 And posY < 25 Then
			selectNum = 1
		ElseIf posY > 27 And posY < 37 Then
			selectNum = 2
		ElseIf posY > 39 And posY < 49 Then
			selectNum = 3
		ElseIf posY > 51 And posY < 61 Then
			selectNum = 4
		ElseIf posY > 63 And posY < 73 Then
			selectNum = 5
		ElseIf posY > 75 Then
			selectNum = 6
		End If
		
		' picFlg names the row to update; a value outside 1 to 8 updates nothing, but the popup
		' still closes below.
		Select Case picFlg
			Case 1
                PictureBox1.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "01", CStr(selectNum))
			Case 2
                PictureBox3.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "02", CStr(selectNum))
			Case 3
                PictureBox5.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "03", CStr(selectNum))
			Case 4
                PictureBox7.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "04", CStr(selectNum))
			Case 5
                PictureBox9.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "05", CStr(selectNum))
			Case 6
                PictureBox11.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "06", CStr(selectNum))
			Case 7
                PictureBox13.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "07", CStr(selectNum))
			Case 8
                PictureBox15.BackColor = myColr.showColor(selectNum)
				Call SaveSetting("DXF_Retriever", "colerkind", "08", CStr(selectNum))
		End Select
		
		' Re-shows every colour box, including whichever one the click handler hid. Timer1 is
		' stopped, so the next popup gets its whole interval.
		Timer1.Enabled = False
		PictureBox17.Visible = False
		
		PictureBox1.Visible = True
		PictureBox3.Visible = True
		PictureBox5.Visible = True
		PictureBox7.Visible = True
		PictureBox9.Visible = True
		PictureBox11.Visible = True
		PictureBox13.Visible = True
		PictureBox15.Visible = True
    End Sub
	
	''' <summary>
	''' Uses the same hit test for the width popup, but the result is band + 1, so the stored widths
	''' run from 1 to 7; y = 42 (band 3) gives width 4. A y in a gap keeps the initial 0, so width 0
	''' is drawn and saved.
	''' </summary>
	Private Sub PictureBox18_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox18.MouseUp
		Dim selectNum As Short
		Dim hdc As System.Drawing.Graphics
		Dim objPen As System.Drawing.Pen
		Dim posY As Short = CShort(e.Y)
		If posY < 13 Then
			selectNum = 1
		ElseIf posY > 15 And posY < 25 Then
			selectNum = 2
		ElseIf posY > 27 And posY < 37 Then
			selectNum = 3
		ElseIf posY > 39 And posY < 49 Then
			selectNum = 4
		ElseIf posY > 51 And posY < 61 Then
			selectNum = 5
		ElseIf posY > 63 And posY < 73 Then
			selectNum = 6
		ElseIf posY > 75 Then
			selectNum = 7
		End If
		
		' For the row in picFlg, the preview gets a fresh bitmap with one black line of the chosen
		' width at y = 6, and the width is saved under that row's widthkind key for Load to
		' redraw.
		Select Case picFlg
			Case 1
                PictureBox2.Image = New System.Drawing.Bitmap(PictureBox2.Width, PictureBox2.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox2.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "01", CStr(selectNum))
			Case 2
                PictureBox4.Image = New System.Drawing.Bitmap(PictureBox4.Width, PictureBox4.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox4.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "02", CStr(selectNum))
			Case 3
                PictureBox6.Image = New System.Drawing.Bitmap(PictureBox6.Width, PictureBox6.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox6.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "03", CStr(selectNum))
			Case 4
                PictureBox8.Image = New System.Drawing.Bitmap(PictureBox8.Width, PictureBox8.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox8.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "04", CStr(selectNum))
			Case 5
                PictureBox10.Image = New System.Drawing.Bitmap(PictureBox10.Width, PictureBox10.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox10.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "05", CStr(selectNum))
			Case 6
                PictureBox12.Image = New System.Drawing.Bitmap(PictureBox12.Width, PictureBox12.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox12.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "06", CStr(selectNum))
			Case 7
                PictureBox14.Image = New System.Drawing.Bitmap(PictureBox14.Width, PictureBox14.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox14.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "07", CStr(selectNum))
			Case 8
                PictureBox16.Image = New System.Drawing.Bitmap(PictureBox16.Width, PictureBox16.Height)
				hdc = System.Drawing.Graphics.FromImage(PictureBox16.Image)
                objPen = New System.Drawing.Pen(System.Drawing.Color.Black, selectNum)
				hdc.DrawLine(objPen, 0, 6, 86, 6)
				objPen.Dispose()
				Call SaveSetting("DXF_Retriever", "widthkind", "08", CStr(selectNum))
		End Select
		
		' Closes the popup the same way as the colour popup: the timer is stopped, the strip
		' hidden and every width preview shown again, including the one the click handler hid.
		Timer1.Enabled = False
		PictureBox18.Visible = False
		
		PictureBox2.Visible = True
		PictureBox4.Visible = True
		PictureBox6.Visible = True
		PictureBox8.Visible = True
		PictureBox10.Visible = True
		PictureBox12.Visible = True
		PictureBox14.Visible = True
		PictureBox16.Visible = True
	End Sub
	
	Private Sub PictureBox19_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
		
	End Sub
	
	''' <summary>
	''' Shows the background popup, whose image Load has already drawn.
	''' </summary>
	Private Sub PictureBox20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox20.Click
		PictureBox19.Visible = True
	End Sub
	
	''' <summary>
	''' Picks a background index 0 to 4 from the click height with the same 12 px bands; y above 51
	''' gives 4, and a gap keeps 0. PictureBox20 shows the chosen colour, and the index is saved
	''' under graph/backcolor for Load to read back.
	''' </summary>
	Private Sub PictureBox19_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox19.MouseUp
		Dim selectNum As Short
		Dim posY As Short = CShort(e.Y)
		If posY < 13 Then
			selectNum = 0
		ElseIf posY > 15 And posY < 25 Then
			selectNum = 1
		ElseIf posY > 27 And posY < 37 Then
			selectNum = 2
		ElseIf posY > 39 And posY < 49 Then
			selectNum = 3
		ElseIf posY > 51 Then
			selectNum = 4
		End If
		PictureBox20.BackColor = showBack(selectNum)
		SaveSetting("DXF_Retriever", "graph", "backcolor", CStr(selectNum))
		PictureBox19.Visible = False
	End Sub
	
	Private Sub PictureBox18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox18.Click
		
	End Sub
	
	''' <summary>
	''' This is the handler wired to the image-format list. It saves index 0 to 2, including when
	''' Load assigns SelectedIndex.
	''' </summary>
	Private Sub ComboBox8_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox8.SelectedIndexChanged
		SaveSetting("DXF_Retriever", "graph", "kind", ComboBox8.SelectedIndex)
	End Sub
	
	Private Sub PictureBox17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox17.Click
		
	End Sub
	
	''' <summary>
	''' Runs whenever RadioButton1's Checked changes in either direction and writes True without
	''' reading the new state; RadioButton2's handler likewise always writes False.
	''' </summary>
	Private Sub RadioButton1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RadioButton1.CheckedChanged
		SaveSetting("DXF_Retriever", "output", "smorthing", CStr(True))
	End Sub
	
	Private Sub RadioButton2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RadioButton2.CheckedChanged
		SaveSetting("DXF_Retriever", "output", "smorthing", CStr(False))
	End Sub
	
	Private Sub PictureBox19_Click_2(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PictureBox19.Click
		
	End Sub
	
	''' <summary>
	''' Closes a popup left unanswered: it hides both popup strips, shows again every swatch and
	''' preview a click handler may have hidden, and stops the timer so it fires once per opening.
	''' Nothing is saved here, and picFlg keeps its last row.
	''' </summary>
	Private Sub Timer1_Tick_1(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		PictureBox17.Visible = False
		PictureBox18.Visible = False
		PictureBox1.Visible = True
		PictureBox2.Visible = True
		PictureBox3.Visible = True
		PictureBox7.Visible = True
		PictureBox4.Visible = True
		PictureBox5.Visible = True
		PictureBox6.Visible = True
		PictureBox7.Visible = True
		PictureBox8.Visible = True
		PictureBox9.Visible = True
		PictureBox10.Visible = True
		PictureBox11.Visible = True
		PictureBox12.Visible = True
		PictureBox13.Visible = True
        PictureBox14.Visible = True
        PictureBox15.Visible = True
		PictureBox16.Visible = True
		Timer1.Enabled = False
	End Sub

End Class
