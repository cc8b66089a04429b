' Orders clsArrangement objects for an IComparer-based sort. The public Key field selects which
' field is compared, and the public Order field decides whether that result is negated, so both
' must be set before the sort starts.
Imports System.Collections
Imports System.Windows.Forms


' ソートの実装クラス
Public Class MyComparer
    Implements IComparer
    ' ソート対象列インデックス
    Public Enum SortKey

        elmKind
        elmLenght
        elmColor

    End Enum

    ' ソート順
    Public Order As SortOrder = SortOrder.Ascending

    ' ソート対象キー
    Public Key As SortKey = SortKey.elmLenght

    ' 比較処理
    Public Function Compare(ByVal x As Object, _
            ByVal y As Object) As Integer _
            Implements IComparer.Compare

        Dim c1 As clsArrangement
        Dim c2 As clsArrangement
        ' Any argument that is not a clsArrangement makes CType throw.
        c1 = CType(x, clsArrangement)
        c2 = CType(y, clsArrangement)

        Dim ret As Integer

        ' キーのタイプによって比較処理を切り分ける
        If Key = SortKey.elmKind Then   '型による比較
            ret = String.Compare(c1.elmKind, c2.elmKind)
         ElseIf Key = SortKey.elmLenght Then
            ret = c1.elmLenght.CompareTo(c2.elmLenght)
         ElseIf Key = SortKey.elmColor Then
            ret = c1.elmColor.CompareTo(c2.elmColor)
         End If
        ' ソート順で調整
        If Order = SortOrder.Descending Then
            ' Negating reverses the order: a length comparison of -1 becomes 1.
            ret = 0 - ret
        ElseIf Order = SortOrder.Ascending Then
            ret = ret
        End If

        Return ret

    End Function

End Class
