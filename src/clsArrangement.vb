' Holds one element's kind, length and color, the three fields MyComparer can sort by.
Option Strict Off
Option Explicit On
Public Class clsArrangement
    Public elmKind As String
    Public elmLenght As Single
    Public elmColor As Short


    ' コンストラクタ
    Public Sub New(ByVal kind As String, ByVal length As Single, ByVal color As Short)
        elmKind = kind
        elmLenght = length
        elmColor = color

    End Sub

End Class
