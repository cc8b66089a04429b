Module Module1

    ''' <summary>
    ''' Set to the folder path of the single checked item just before the search form opens.
    ''' </summary>
    Public folderIndex As String


    ''' <summary>
    ''' Dimensions are upper bounds, so this holds 101 rows of two strings.
    ''' </summary>
    Public folderNameList(100, 1) As String

    ''' <summary>
    ''' One drawing element as the readers fill it: fi is the kind (0 point, 1 line, 2 arc, 3
    ''' circle), sa and ea are in radians, bx to ty its box, rx to rh the box it is drawn in, and sc
    ''' the selection flag. sw is the sweep in degrees that writeARC sets.
    ''' </summary>
    Public Structure drawData
        Dim fl As Short
        Dim fi As Short
        Dim la As String
        Dim va As String
        Dim co As Short
        Dim sx, sy, ex, ey, mx, my, cx, cy As Double
        Dim ra, sa, ea, sw, le, an, bu, ci As Double
        Dim bx, by, tx, ty, rx, ry, rw, rh As Double
        Dim gr As Short
        Dim sc As Boolean
    End Structure

    Public Structure pointData
        Dim X, Y As Double
    End Structure

    Public Structure rectPoint
        Dim bx, by, tx, ty As Double
    End Structure

    ''' <summary>
    ''' The overall box: ax and ay the largest, ix and iy the smallest, rw and rh its size.
    ''' </summary>
    Public Structure limAreaElm
        Dim ax, ay, ix, iy, rw, rh As Double
    End Structure

    ''' <summary>
    ''' co is the summary text, a line each for points, lines, arcs, circles and the total; ll is the
    ''' total length.
    ''' </summary>
    Public Structure readData
        Dim co As String
        Dim ll As Single
    End Structure

    ''' <summary>
    ''' The drawing area: wi and hi its size, re the scale and mx, my the offsets calcRatio sets.
    ''' </summary>
    Public Structure picArea
        Dim wi, hi, re, mx, my As Single
    End Structure

    Public dxfElem() As drawData
    Public dxfLines() As String
    Public ec As Integer
    Public grElm() As drawData
    Public regrElm() As drawData
    Public picData As picArea
    Public ratio As Single = 1
    ' Click tolerance in pixels for elmSearch.
    Public cursorHani As Short = 4

End Module
