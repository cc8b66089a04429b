<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
	Inherits System.Windows.Forms.Form

	'Form は dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form2))
            Me.PictureBox1 = New System.Windows.Forms.PictureBox
            Me.PictureBox3 = New System.Windows.Forms.PictureBox
            Me.PictureBox2 = New System.Windows.Forms.PictureBox
            Me.PictureBox4 = New System.Windows.Forms.PictureBox
            Me.PictureBox5 = New System.Windows.Forms.PictureBox
            Me.PictureBox6 = New System.Windows.Forms.PictureBox
            Me.PictureBox7 = New System.Windows.Forms.PictureBox
            Me.PictureBox8 = New System.Windows.Forms.PictureBox
            Me.PictureBox9 = New System.Windows.Forms.PictureBox
            Me.PictureBox10 = New System.Windows.Forms.PictureBox
            Me.PictureBox11 = New System.Windows.Forms.PictureBox
            Me.PictureBox12 = New System.Windows.Forms.PictureBox
            Me.PictureBox13 = New System.Windows.Forms.PictureBox
            Me.PictureBox14 = New System.Windows.Forms.PictureBox
            Me.PictureBox15 = New System.Windows.Forms.PictureBox
            Me.PictureBox16 = New System.Windows.Forms.PictureBox
            Me.ComboBox1 = New System.Windows.Forms.ComboBox
            Me.ComboBox2 = New System.Windows.Forms.ComboBox
            Me.ComboBox3 = New System.Windows.Forms.ComboBox
            Me.ComboBox4 = New System.Windows.Forms.ComboBox
            Me.ComboBox5 = New System.Windows.Forms.ComboBox
            Me.ComboBox6 = New System.Windows.Forms.ComboBox
            Me.ComboBox7 = New System.Windows.Forms.ComboBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.PictureBox17 = New System.Windows.Forms.PictureBox
            Me.PictureBox18 = New System.Windows.Forms.PictureBox
            Me.Label2 = New System.Windows.Forms.Label
            Me.Label3 = New System.Windows.Forms.Label
            Me.Label4 = New System.Windows.Forms.Label
            Me.GroupBox5 = New System.Windows.Forms.GroupBox
            Me.PictureBox20 = New System.Windows.Forms.PictureBox
            Me.GroupBox6 = New System.Windows.Forms.GroupBox
            Me.ComboBox8 = New System.Windows.Forms.ComboBox
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.RadioButton2 = New System.Windows.Forms.RadioButton
            Me.RadioButton1 = New System.Windows.Forms.RadioButton
            Me.PictureBox19 = New System.Windows.Forms.PictureBox
            Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.GroupBox5.SuspendLayout()
            CType(Me.PictureBox20, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.GroupBox6.SuspendLayout()
            Me.GroupBox1.SuspendLayout()
            CType(Me.PictureBox19, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'PictureBox1
            '
            Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox1.Location = New System.Drawing.Point(56, 32)
            Me.PictureBox1.Name = "PictureBox1"
            Me.PictureBox1.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox1.TabIndex = 36
            Me.PictureBox1.TabStop = False
            '
            'PictureBox3
            '
            Me.PictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox3.Location = New System.Drawing.Point(56, 56)
            Me.PictureBox3.Name = "PictureBox3"
            Me.PictureBox3.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox3.TabIndex = 38
            Me.PictureBox3.TabStop = False
            '
            'PictureBox2
            '
            Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox2.Location = New System.Drawing.Point(144, 32)
            Me.PictureBox2.Name = "PictureBox2"
            Me.PictureBox2.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox2.TabIndex = 39
            Me.PictureBox2.TabStop = False
            '
            'PictureBox4
            '
            Me.PictureBox4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox4.Location = New System.Drawing.Point(144, 56)
            Me.PictureBox4.Name = "PictureBox4"
            Me.PictureBox4.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox4.TabIndex = 40
            Me.PictureBox4.TabStop = False
            '
            'PictureBox5
            '
            Me.PictureBox5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox5.Location = New System.Drawing.Point(56, 80)
            Me.PictureBox5.Name = "PictureBox5"
            Me.PictureBox5.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox5.TabIndex = 41
            Me.PictureBox5.TabStop = False
            '
            'PictureBox6
            '
            Me.PictureBox6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox6.Location = New System.Drawing.Point(144, 80)
            Me.PictureBox6.Name = "PictureBox6"
            Me.PictureBox6.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox6.TabIndex = 42
            Me.PictureBox6.TabStop = False
            '
            'PictureBox7
            '
            Me.PictureBox7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox7.Location = New System.Drawing.Point(56, 104)
            Me.PictureBox7.Name = "PictureBox7"
            Me.PictureBox7.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox7.TabIndex = 43
            Me.PictureBox7.TabStop = False
            '
            'PictureBox8
            '
            Me.PictureBox8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox8.Location = New System.Drawing.Point(144, 104)
            Me.PictureBox8.Name = "PictureBox8"
            Me.PictureBox8.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox8.TabIndex = 44
            Me.PictureBox8.TabStop = False
            '
            'PictureBox9
            '
            Me.PictureBox9.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox9.Location = New System.Drawing.Point(56, 128)
            Me.PictureBox9.Name = "PictureBox9"
            Me.PictureBox9.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox9.TabIndex = 45
            Me.PictureBox9.TabStop = False
            '
            'PictureBox10
            '
            Me.PictureBox10.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox10.Location = New System.Drawing.Point(144, 128)
            Me.PictureBox10.Name = "PictureBox10"
            Me.PictureBox10.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox10.TabIndex = 46
            Me.PictureBox10.TabStop = False
            '
            'PictureBox11
            '
            Me.PictureBox11.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox11.Location = New System.Drawing.Point(56, 152)
            Me.PictureBox11.Name = "PictureBox11"
            Me.PictureBox11.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox11.TabIndex = 47
            Me.PictureBox11.TabStop = False
            '
            'PictureBox12
            '
            Me.PictureBox12.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox12.Location = New System.Drawing.Point(144, 152)
            Me.PictureBox12.Name = "PictureBox12"
            Me.PictureBox12.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox12.TabIndex = 48
            Me.PictureBox12.TabStop = False
            '
            'PictureBox13
            '
            Me.PictureBox13.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox13.Location = New System.Drawing.Point(56, 176)
            Me.PictureBox13.Name = "PictureBox13"
            Me.PictureBox13.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox13.TabIndex = 49
            Me.PictureBox13.TabStop = False
            '
            'PictureBox14
            '
            Me.PictureBox14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox14.Location = New System.Drawing.Point(144, 176)
            Me.PictureBox14.Name = "PictureBox14"
            Me.PictureBox14.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox14.TabIndex = 50
            Me.PictureBox14.TabStop = False
            '
            'PictureBox15
            '
            Me.PictureBox15.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox15.Location = New System.Drawing.Point(56, 200)
            Me.PictureBox15.Name = "PictureBox15"
            Me.PictureBox15.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox15.TabIndex = 51
            Me.PictureBox15.TabStop = False
            '
            'PictureBox16
            '
            Me.PictureBox16.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox16.Location = New System.Drawing.Point(144, 200)
            Me.PictureBox16.Name = "PictureBox16"
            Me.PictureBox16.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox16.TabIndex = 52
            Me.PictureBox16.TabStop = False
            '
            'ComboBox1
            '
            Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBox1.Location = New System.Drawing.Point(8, 32)
            Me.ComboBox1.Name = "ComboBox1"
            Me.ComboBox1.Size = New System.Drawing.Size(40, 20)
            Me.ComboBox1.TabIndex = 53
            '
            'ComboBox2
            '
            Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBox2.Location = New System.Drawing.Point(8, 56)
            Me.ComboBox2.Name = "ComboBox2"
            Me.ComboBox2.Size = New System.Drawing.Size(40, 20)
            Me.ComboBox2.TabIndex = 54
            '
            'ComboBox3
            '
            Me.ComboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBox3.Location = New System.Drawing.Point(8, 80)
            Me.ComboBox3.Name = "ComboBox3"
            Me.ComboBox3.Size = New System.Drawing.Size(40, 20)
            Me.ComboBox3.TabIndex = 55
            '
            'ComboBox4
            '
            Me.ComboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBox4.Location = New System.Drawing.Point(8, 104)
            Me.ComboBox4.Name = "ComboBox4"
            Me.ComboBox4.Size = New System.Drawing.Size(40, 20)
            Me.ComboBox4.TabIndex = 56
            '
            'ComboBox5
            '
            Me.ComboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBox5.Location = New System.Drawing.Point(8, 128)
            Me.ComboBox5.Name = "ComboBox5"
            Me.ComboBox5.Size = New System.Drawing.Size(40, 20)
            Me.ComboBox5.TabIndex = 57
            '
            'ComboBox6
            '
            Me.ComboBox6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBox6.Location = New System.Drawing.Point(8, 152)
            Me.ComboBox6.Name = "ComboBox6"
            Me.ComboBox6.Size = New System.Drawing.Size(40, 20)
            Me.ComboBox6.TabIndex = 58
            '
            'ComboBox7
            '
            Me.ComboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.ComboBox7.Location = New System.Drawing.Point(8, 176)
            Me.ComboBox7.Name = "ComboBox7"
            Me.ComboBox7.Size = New System.Drawing.Size(40, 20)
            Me.ComboBox7.TabIndex = 59
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 200)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(48, 24)
            Me.Label1.TabIndex = 60
            Me.Label1.Text = "指定外"
            '
            'PictureBox17
            '
            Me.PictureBox17.BackColor = System.Drawing.Color.White
            Me.PictureBox17.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox17.Cursor = System.Windows.Forms.Cursors.Hand
            Me.PictureBox17.Location = New System.Drawing.Point(272, 96)
            Me.PictureBox17.Name = "PictureBox17"
            Me.PictureBox17.Size = New System.Drawing.Size(80, 88)
            Me.PictureBox17.TabIndex = 61
            Me.PictureBox17.TabStop = False
            Me.PictureBox17.Visible = False
            '
            'PictureBox18
            '
            Me.PictureBox18.BackColor = System.Drawing.Color.White
            Me.PictureBox18.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox18.Cursor = System.Windows.Forms.Cursors.Hand
            Me.PictureBox18.Location = New System.Drawing.Point(240, 96)
            Me.PictureBox18.Name = "PictureBox18"
            Me.PictureBox18.Size = New System.Drawing.Size(80, 88)
            Me.PictureBox18.TabIndex = 62
            Me.PictureBox18.TabStop = False
            Me.PictureBox18.Visible = False
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 8)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(48, 16)
            Me.Label2.TabIndex = 63
            Me.Label2.Text = "番号"
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(72, 8)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(48, 24)
            Me.Label3.TabIndex = 64
            Me.Label3.Text = "線色"
            '
            'Label4
            '
            Me.Label4.Location = New System.Drawing.Point(160, 8)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(48, 24)
            Me.Label4.TabIndex = 65
            Me.Label4.Text = "太さ"
            '
            'GroupBox5
            '
            Me.GroupBox5.Controls.Add(Me.PictureBox20)
            Me.GroupBox5.Location = New System.Drawing.Point(232, 32)
            Me.GroupBox5.Name = "GroupBox5"
            Me.GroupBox5.Size = New System.Drawing.Size(112, 40)
            Me.GroupBox5.TabIndex = 66
            Me.GroupBox5.TabStop = False
            Me.GroupBox5.Text = "背景色"
            '
            'PictureBox20
            '
            Me.PictureBox20.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox20.Location = New System.Drawing.Point(16, 16)
            Me.PictureBox20.Name = "PictureBox20"
            Me.PictureBox20.Size = New System.Drawing.Size(80, 16)
            Me.PictureBox20.TabIndex = 35
            Me.PictureBox20.TabStop = False
            '
            'GroupBox6
            '
            Me.GroupBox6.Controls.Add(Me.ComboBox8)
            Me.GroupBox6.Location = New System.Drawing.Point(232, 80)
            Me.GroupBox6.Name = "GroupBox6"
            Me.GroupBox6.Size = New System.Drawing.Size(112, 40)
            Me.GroupBox6.TabIndex = 69
            Me.GroupBox6.TabStop = False
            Me.GroupBox6.Text = "イメージフォーマット"
            '
            'ComboBox8
            '
            Me.ComboBox8.Location = New System.Drawing.Point(32, 16)
            Me.ComboBox8.Name = "ComboBox8"
            Me.ComboBox8.Size = New System.Drawing.Size(56, 20)
            Me.ComboBox8.TabIndex = 0
            Me.ComboBox8.Text = "ComboBox1"
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.RadioButton2)
            Me.GroupBox1.Controls.Add(Me.RadioButton1)
            Me.GroupBox1.Location = New System.Drawing.Point(232, 136)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(112, 80)
            Me.GroupBox1.TabIndex = 70
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = "ポリライン"
            '
            'RadioButton2
            '
            Me.RadioButton2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.RadioButton2.Location = New System.Drawing.Point(8, 48)
            Me.RadioButton2.Name = "RadioButton2"
            Me.RadioButton2.Size = New System.Drawing.Size(96, 16)
            Me.RadioButton2.TabIndex = 1
            Me.RadioButton2.Text = "線分と円弧"
            '
            'RadioButton1
            '
            Me.RadioButton1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
            Me.RadioButton1.Location = New System.Drawing.Point(8, 24)
            Me.RadioButton1.Name = "RadioButton1"
            Me.RadioButton1.Size = New System.Drawing.Size(96, 16)
            Me.RadioButton1.TabIndex = 0
            Me.RadioButton1.Text = "スムージング"
            '
            'PictureBox19
            '
            Me.PictureBox19.BackColor = System.Drawing.Color.White
            Me.PictureBox19.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.PictureBox19.Cursor = System.Windows.Forms.Cursors.Hand
            Me.PictureBox19.Location = New System.Drawing.Point(248, 64)
            Me.PictureBox19.Name = "PictureBox19"
            Me.PictureBox19.Size = New System.Drawing.Size(80, 64)
            Me.PictureBox19.TabIndex = 71
            Me.PictureBox19.TabStop = False
            '
            'Timer1
            '
            Me.Timer1.Interval = 3000
            '
            'Form2
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
            Me.ClientSize = New System.Drawing.Size(352, 222)
            Me.Controls.Add(Me.PictureBox19)
            Me.Controls.Add(Me.GroupBox1)
            Me.Controls.Add(Me.GroupBox6)
            Me.Controls.Add(Me.GroupBox5)
            Me.Controls.Add(Me.Label4)
            Me.Controls.Add(Me.Label3)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.PictureBox18)
            Me.Controls.Add(Me.PictureBox17)
            Me.Controls.Add(Me.Label1)
            Me.Controls.Add(Me.ComboBox7)
            Me.Controls.Add(Me.ComboBox6)
            Me.Controls.Add(Me.ComboBox5)
            Me.Controls.Add(Me.ComboBox4)
            Me.Controls.Add(Me.ComboBox3)
            Me.Controls.Add(Me.ComboBox2)
            Me.Controls.Add(Me.ComboBox1)
            Me.Controls.Add(Me.PictureBox16)
            Me.Controls.Add(Me.PictureBox15)
            Me.Controls.Add(Me.PictureBox14)
            Me.Controls.Add(Me.PictureBox13)
            Me.Controls.Add(Me.PictureBox12)
            Me.Controls.Add(Me.PictureBox11)
            Me.Controls.Add(Me.PictureBox10)
            Me.Controls.Add(Me.PictureBox9)
            Me.Controls.Add(Me.PictureBox8)
            Me.Controls.Add(Me.PictureBox7)
            Me.Controls.Add(Me.PictureBox6)
            Me.Controls.Add(Me.PictureBox5)
            Me.Controls.Add(Me.PictureBox4)
            Me.Controls.Add(Me.PictureBox2)
            Me.Controls.Add(Me.PictureBox3)
            Me.Controls.Add(Me.PictureBox1)
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "Form2"
            Me.Text = "イメージの設定"
            CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox9, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox10, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox11, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox12, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox13, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox14, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox15, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox16, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox17, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.PictureBox18, System.ComponentModel.ISupportInitialize).EndInit()
            Me.GroupBox5.ResumeLayout(False)
            CType(Me.PictureBox20, System.ComponentModel.ISupportInitialize).EndInit()
            Me.GroupBox6.ResumeLayout(False)
            Me.GroupBox1.ResumeLayout(False)
            CType(Me.PictureBox19, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox9 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox10 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox11 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox12 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox13 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox14 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox15 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox16 As System.Windows.Forms.PictureBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox5 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox6 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox7 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox17 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox18 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox20 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox8 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PictureBox19 As System.Windows.Forms.PictureBox
End Class
