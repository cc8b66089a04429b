''' <summary>
''' Runs InitializeComponent in its constructor so the designer-built controls get created.
''' </summary>
Public Class Form7

    Public Sub New()
        MyBase.New()

        '//フォームが初期化された後 InitializeComponent() 呼び出しを追加します
        InitializeComponent()


    End Sub

End Class
