Module Module1

    ''' <summary>
    ''' Set to the folder path of the single checked item just before the search form opens.
    ''' </summary>
    Public folderIndex As String


    ''' <summary>
    ''' Dimensions are upper bounds, so this holds 101 rows of two strings.
    ''' </summary>
    Public folderNameList(100, 1) As String


End Module
