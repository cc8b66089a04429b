Public Class FileTests
    <Fact>
    Sub NamesCompareAtTheirFirstDifferenceAndFoldersKeepTheirMark()
        Dim cFiler As New modFile.clsFiler
        Assert.False(cFiler.compareString("AZ", "BA"))
        Assert.True(cFiler.compareString("BA", "AZ"))
        ' A name starting with a dot gives the folder the hidden flag beside the folder flag.
        Dim folder As String = IO.Path.Combine(newFolder(), ".d")
        IO.Directory.CreateDirectory(folder)
        Assert.Equal(folder & "\", cFiler.fileCut(folder, True))
    End Sub
End Class
