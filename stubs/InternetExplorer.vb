' Stand-in for the browser that html.vb opens each finished page in through CreateObject: a
' browser is not rebuilt here, so Navigate2 writes the page's path to standard output.
<System.Runtime.InteropServices.ProgId("InternetExplorer.Application")>
Public Class InternetExplorer
    Public Visible As Boolean

    Public Sub Navigate2(ByVal url As Object)
        Console.WriteLine(url)
    End Sub
End Class
