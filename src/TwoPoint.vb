Module TwoPoint
    ''' <summary>
    ''' PolyTask creates this helper in its merging passes and calls nothing on it.
    ''' </summary>
    Public Class clsTwoPoint
    End Class
End Module
