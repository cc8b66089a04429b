' Stand-in for the Scripting.FileSystemObject COM class, which is not to be had here. CopyFolder
' hands on to Microsoft.VisualBasic.FileIO.FileSystem.CopyDirectory.
Namespace Global.Scripting
    Public Class FileSystemObject
        ''' <summary>
        ''' A destination that ends in "\" receives the source folder inside it.
        ''' </summary>
        Public Sub CopyFolder(ByVal source As String, ByVal destination As String, ByVal overWriteFiles As Boolean)
            If destination.EndsWith("\") Then
                destination = IO.Path.Combine(destination.TrimEnd("\"c), IO.Path.GetFileName(source.TrimEnd("\"c, "/"c)))
            End If
            FileIO.FileSystem.CopyDirectory(source, destination, overWriteFiles)
        End Sub
    End Class
End Namespace
