Namespace Cam
Module modProfileDrawing
    ''' <summary>
    ''' Number of filled entries in pointArray; the loops read only indices 0 to pointArrayCounter -
    ''' 1, so a zero count leaves all four extremes at 0.
    ''' </summary>
    Public pointArrayCounter As Short
    Public pointArray(3000) As pointStructure
    Public maxPX, maxPY, maxNX, maxNY As Single
    Public Structure pointStructure
        Dim X_Coordinate As Single
        Dim Y_Coordinate As Single
    End Structure
    ''' <summary>
    ''' The Y signs are flipped before the extremes are found, so the Y extremes describe the
    ''' negated points; each call negates again, so a second call restores the original signs.
    ''' </summary>
    Public Sub InitCamProfile()
        fillPointArray()
        findMaxP()
        findMaxN()
    End Sub
    Private Sub fillPointArray()
        Dim i As Short
        For i = 0 To pointArrayCounter - 1
            pointArray(i).Y_Coordinate = -(pointArray(i).Y_Coordinate)
        Next
    End Sub
    Private Sub findMaxP()
        Dim i As Short
        ' Starting at 0 keeps both maxima at least 0.
        maxPX = 0
        maxPY = 0
        For i = 0 To pointArrayCounter - 1
            If maxPX < pointArray(i).X_Coordinate Then maxPX = pointArray(i).X_Coordinate
            If maxPY < pointArray(i).Y_Coordinate Then maxPY = pointArray(i).Y_Coordinate
        Next
    End Sub
    Private Sub findMaxN()
        Dim i As Short
        ' The minima start from the maxima, so findMaxP must run first.
        maxNX = maxPX
        maxNY = maxPY
        For i = 0 To pointArrayCounter - 1
            ' For X values 2, -3 and 5, maxPX is 5 and maxNX goes 5, 2, -3.
            If maxNX > pointArray(i).X_Coordinate Then maxNX = pointArray(i).X_Coordinate
            If maxNY > pointArray(i).Y_Coordinate Then maxNY = pointArray(i).Y_Coordinate
        Next
    End Sub
End Module
End Namespace
