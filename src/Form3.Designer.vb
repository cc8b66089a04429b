<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.フォルダ登録ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.データフォルダ選択ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.フォルダ操作ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.新規フォルダToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.コピーToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.移動ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.名前変更ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.削除ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.イメージの設定ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ソフト情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.フォルダ登録ToolStripMenuItem, Me.データフォルダ選択ToolStripMenuItem, Me.フォルダ操作ToolStripMenuItem, Me.イメージの設定ToolStripMenuItem, Me.ソフト情報ToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.TabIndex = 0
        '
        Me.フォルダ登録ToolStripMenuItem.Text = "フォルダ登録"
        Me.データフォルダ選択ToolStripMenuItem.Text = "データフォルダ選択"
        Me.フォルダ操作ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.新規フォルダToolStripMenuItem, Me.コピーToolStripMenuItem, Me.移動ToolStripMenuItem, Me.名前変更ToolStripMenuItem, Me.削除ToolStripMenuItem})
        Me.フォルダ操作ToolStripMenuItem.Text = "フォルダ操作"
        Me.新規フォルダToolStripMenuItem.Text = "新規フォルダ"
        Me.コピーToolStripMenuItem.Text = "コピー"
        Me.移動ToolStripMenuItem.Text = "移動"
        Me.名前変更ToolStripMenuItem.Text = "名前変更"
        Me.削除ToolStripMenuItem.Text = "削除"
        Me.イメージの設定ToolStripMenuItem.Text = "イメージの設定"
        Me.ソフト情報ToolStripMenuItem.Text = "ソフト情報"
        '
        'ListView1
        '
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListView1.FullRowSelect = True
        Me.ListView1.GridLines = True
        Me.ListView1.HideSelection = False
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.TabIndex = 1
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ColumnHeader1.Text = "フォルダ"
        Me.ColumnHeader1.Width = 300
        Me.ColumnHeader2.Text = "名称"
        Me.ColumnHeader2.Width = 220
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(560, 300)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form3"
        Me.Text = "DXFレトリバー"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents フォルダ登録ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents データフォルダ選択ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents フォルダ操作ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 新規フォルダToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents コピーToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 移動ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 名前変更ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 削除ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents イメージの設定ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ソフト情報ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
End Class
