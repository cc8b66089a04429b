Option Strict Off
Option Explicit On
''' <summary>
''' One drawing element with its kind, length and colour, ordered by MyComparer.
''' </summary>
Public Class clsArrangement
    Public elmKind As String
    Public elmLenght As Single
    Public elmColor As Short


    ' コンストラクタ
    Public Sub New(ByVal text1 As String, ByVal num1 As Single, ByVal num2 As Short)
        elmKind = text1
        elmLenght = num1
        elmColor = num2

    End Sub

End Class
