Option Strict Off
Option Explicit On
Namespace Cam
Module modProfileGraphDrawing
	'MP Graph drawing module
	'************************************************************************
	'Initialisation procedure for MP Graph
	'************************************************************************
	
	'Arrays of graph points and their counters
	Public ArrayDisplacement(5000) As modProfileDrawing.pointStructure
	''' <summary>
	''' Each counter gives the number of valid points. Loops read entries 0 to Counter - 1 of arrays
	''' sized 0 to 5000, so a counter above 5001 makes the search throw and be swallowed.
	''' </summary>
	Public ArrayDisplacementCounter As Short
	Public ArrayAcceleration(5000) As modProfileDrawing.pointStructure
	Public ArrayAccelerationCounter As Short
	Public ArrayVelocity(5000) As modProfileDrawing.pointStructure
	Public ArrayVelocityCounter As Short
	Public ArrayJerk(5000) As modProfileDrawing.pointStructure
	Public ArrayJerkCounter As Short
	
	'Variables to find the max range of all the 4 main graphs
	Public maxPX_Graph As Double
	''' <summary>
	''' After InitCamProfileGraph, each negative bound is at most its positive bound, so every axis
	''' range spans from maxN to maxP.
	''' </summary>
	Public maxPY_Graph As Double
	Public maxNX_Graph As Double
	Public maxNY_Graph As Double

    Public LastX As Double

    Public Sub InitCamProfileGraph(ByVal DrawDisplacement As Boolean, ByVal DrawAcceleration As Boolean, ByVal DrawVelocity As Boolean, ByVal DrawJerk As Boolean)


        ' findMaxP must run first. findMaxN seeds its minimums from maxPX_Graph and maxPY_Graph,
        ' so swapping these calls would compare against the previous run's values.
        findMaxP(DrawDisplacement, DrawAcceleration, DrawVelocity, DrawJerk)
        findMaxN(DrawDisplacement, DrawAcceleration, DrawVelocity, DrawJerk)
    End Sub

    '*****************************************************************
    'Sub to find all the maximum +ve range for the 4 main graphs
    '*****************************************************************

    Private Sub findMaxP(ByVal DrawDisplacement As Boolean, ByVal DrawAcceleration As Boolean, ByVal DrawVelocity As Boolean, ByVal DrawJerk As Boolean)

        ' Any exception is swallowed. The globals are only written at the end, so a failed run
        ' leaves the previous maxPX_Graph and maxPY_Graph in place.
        Try
            Dim i As Short 'Counter used for various loops in this procedure
            Dim tmpPointD As Single 'Temp variable to find the max X range
            Dim tmpPointA As Double 'Temp variable to find the max X range
            Dim tmpPointV As Single 'Temp variable to find the max X range
            Dim tmpPointJ As Single 'Temp variable to find the max X range

            Dim tmpMaxYD As Single 'Temp variable to find the max Y range
            Dim tmpMaxYA As Single 'Temp variable to find the max Y range
            Dim tmpMaxYV As Single 'Temp variable to find the max Y range
            Dim tmpMaxYJ As Single 'Temp variable to find the max Y range

            Dim tmpMaxXP As Single 'Temp variable to find the max X range
            Dim tmpMaxYP As Single 'Temp variable to find the max Y range

            ' Seeding with zero means neither positive bound is ever negative. The bound stays 0
            ' if no curve is drawn, if the counters are zero, or if every drawn value is below
            ' zero. Example: velocity Y from -0.5 to 0.5 gives 0.5, and Y from -3 to -1 gives 0.
            tmpPointD = CSng(0)
            tmpPointA = CSng(0)
            tmpPointV = CSng(0)
            tmpPointJ = CSng(0)
            tmpMaxYD = 0
            tmpMaxYA = 0
            tmpMaxYV = 0
            tmpMaxYJ = 0

            'Find max +ve range for displacement
            If DrawDisplacement Then
                For i = 0 To ArrayDisplacementCounter - 1 Step 1
                    'find maximum on X and store in variable
                    If tmpPointD < ArrayDisplacement(i).X_Coordinate Then
                        tmpPointD = ArrayDisplacement(i).X_Coordinate
                    End If
                    'find maximum on Y and store in variable
                    If tmpMaxYD < ArrayDisplacement(i).Y_Coordinate Then tmpMaxYD = ArrayDisplacement(i).Y_Coordinate
                Next i
            End If

            'Find max +ve range for acceleration
            If DrawAcceleration Then
                For i = 0 To ArrayAccelerationCounter - 1 Step 1
                    'find maximum on X and store in variable
                    If tmpPointA < ArrayAcceleration(i).X_Coordinate Then
                        tmpPointA = ArrayAcceleration(i).X_Coordinate
                    End If
                    'find maximum on Y and store in variable
                    If tmpMaxYA < ArrayAcceleration(i).Y_Coordinate Then tmpMaxYA = ArrayAcceleration(i).Y_Coordinate
                Next i
            End If

            'Find max +ve range for velocity
            If DrawVelocity Then
                For i = 0 To ArrayVelocityCounter - 1 Step 1
                    'find maximum on X and store in variable
                    If tmpPointV < ArrayVelocity(i).X_Coordinate Then
                        tmpPointV = ArrayVelocity(i).X_Coordinate
                    End If
                    'find maximum on Y and store in variable
                    If tmpMaxYV < ArrayVelocity(i).Y_Coordinate Then tmpMaxYV = ArrayVelocity(i).Y_Coordinate
                Next i
            End If

            'Find max +ve range for jerk
            If DrawJerk Then
                For i = 0 To ArrayJerkCounter - 1 Step 1
                    'find maximum on X and store in variable
                    If tmpPointJ < ArrayJerk(i).X_Coordinate Then
                        tmpPointJ = ArrayJerk(i).X_Coordinate
                    End If
                    'find maximum on Y and store in variable
                    If tmpMaxYJ < ArrayJerk(i).Y_Coordinate Then tmpMaxYJ = ArrayJerk(i).Y_Coordinate
                Next i
            End If

            'Find max +ve range on X
            tmpMaxXP = CSng(0)
            ' Only selected curves take part. An unselected curve's maximum stays 0 and could not
            ' raise the bound anyway.
            If DrawDisplacement Then
                If tmpPointD > tmpMaxXP Then
                    tmpMaxXP = tmpPointD
                End If
            End If
            If DrawAcceleration Then
                If tmpPointA > tmpMaxXP Then
                    tmpMaxXP = CSng(tmpPointA)
                End If
            End If
            If DrawVelocity Then
                If tmpPointV > tmpMaxXP Then
                    tmpMaxXP = tmpPointV
                End If
            End If
            If DrawJerk Then
                If tmpPointJ > tmpMaxXP Then
                    tmpMaxXP = tmpPointJ
                End If
            End If

            'Find max +ve range on Y
            tmpMaxYP = CSng(0)
            If DrawDisplacement Then
                If tmpMaxYD > tmpMaxYP Then
                    tmpMaxYP = tmpMaxYD
                End If
            End If
            If DrawAcceleration Then
                If tmpMaxYA > tmpMaxYP Then
                    tmpMaxYP = tmpMaxYA
                End If
            End If
            If DrawVelocity Then
                If tmpMaxYV > tmpMaxYP Then
                    tmpMaxYP = tmpMaxYV
                End If
            End If
            If DrawJerk Then
                If tmpMaxYJ > tmpMaxYP Then
                    tmpMaxYP = tmpMaxYJ
                End If
            End If

            ' The loops narrowed every value to Single, so these Doubles carry Single precision.
            maxPX_Graph = tmpMaxXP
            maxPY_Graph = tmpMaxYP
        Catch ex As Exception
        End Try
    End Sub

    '*****************************************************************
    'Sub to find all the maximum -ve range for the 4 main graphs
    '*****************************************************************

    Private Sub findMaxN(ByVal DrawDisplacement As Boolean, ByVal DrawAcceleration As Boolean, ByVal DrawVelocity As Boolean, ByVal DrawJerk As Boolean)

        ' As in findMaxP, a failure is swallowed and leaves maxNX_Graph and maxNY_Graph at their
        ' previous values.
        Try

            Dim i As Short
            Dim tmpPointD As Single 'Temp variable to find the min X range
            Dim tmpPointA As Single 'Temp variable to find the min X range
            Dim tmpPointV As Single 'Temp variable to find the min X range
            Dim tmpPointJ As Single 'Temp variable to find the min X range

            Dim tmpMaxYD As Single 'Temp variable to find the min Y range
            Dim tmpMaxYA As Single 'Temp variable to find the min Y range
            Dim tmpMaxYV As Single 'Temp variable to find the min Y range
            Dim tmpMaxYJ As Single 'Temp variable to find the min Y range

            Dim tmpMaxXN As Single 'Temp variable to find the min X range
            Dim tmpMaxYN As Single 'Temp variable to find the min Y range


            ' Each minimum is seeded with the positive bound, so it can never end above the
            ' matching maximum. A curve with no point below the seed, or one not drawn, keeps the
            ' seed. The negative bound is not clamped to zero: Y values from 0.2 to 0.8 give
            ' maxPY_Graph 0.8 and maxNY_Graph 0.2.
            tmpPointD = CSng(maxPX_Graph)
            tmpPointA = CSng(maxPX_Graph)
            tmpPointV = CSng(maxPX_Graph)
            tmpPointJ = CSng(maxPX_Graph)
            tmpMaxYD = CSng(maxPY_Graph)
            tmpMaxYA = CSng(maxPY_Graph)
            tmpMaxYV = CSng(maxPY_Graph)
            tmpMaxYJ = CSng(maxPY_Graph)


            'Find max -ve range for displacement
            If DrawDisplacement Then
                For i = 0 To ArrayDisplacementCounter - 1 Step 1
                    'find minimum on X and store in variable
                    If tmpPointD > ArrayDisplacement(i).X_Coordinate Then
                        tmpPointD = ArrayDisplacement(i).X_Coordinate
                    End If
                    'find minimum on Y and store in variable
                    If tmpMaxYD > ArrayDisplacement(i).Y_Coordinate Then tmpMaxYD = ArrayDisplacement(i).Y_Coordinate
                Next i
            End If

            'Find max -ve range for acceleration
            If DrawAcceleration Then
                For i = 0 To ArrayAccelerationCounter - 1 Step 1
                    'find minimum on X and store in variable
                    If tmpPointA > ArrayAcceleration(i).X_Coordinate Then
                        tmpPointA = ArrayAcceleration(i).X_Coordinate
                    End If
                    'find minimum on Y and store in variable
                    If tmpMaxYA > ArrayAcceleration(i).Y_Coordinate Then tmpMaxYA = ArrayAcceleration(i).Y_Coordinate
                Next i
            End If

            'Find max -ve range for velocity
            If DrawVelocity Then
                For i = 0 To ArrayVelocityCounter - 1 Step 1
                    'find minimum on X and store in variable
                    If tmpPointV > ArrayVelocity(i).X_Coordinate Then
                        tmpPointV = ArrayVelocity(i).X_Coordinate
                    End If
                    'find minimum on Y and store in variable
                    If tmpMaxYV > ArrayVelocity(i).Y_Coordinate Then tmpMaxYV = ArrayVelocity(i).Y_Coordinate
                Next i
            End If

            'Find max -ve range for jerk
            If DrawJerk Then
                For i = 0 To ArrayJerkCounter - 1 Step 1
                    'find minimum on X and store in variable
                    If tmpPointJ > ArrayJerk(i).X_Coordinate Then
                        tmpPointJ = ArrayJerk(i).X_Coordinate
                    End If
                    'find minimum on Y and store in variable
                    If tmpMaxYJ > ArrayJerk(i).Y_Coordinate Then tmpMaxYJ = ArrayJerk(i).Y_Coordinate
                Next i
            End If

            'Find max -ve range on X
            tmpMaxXN = tmpPointD
            ' Starting from tmpPointD is harmless when displacement is not drawn. It then still
            ' holds maxPX_Graph, which no drawn curve's minimum exceeds.
            If DrawDisplacement Then
                If tmpPointD < tmpMaxXN Then
                    tmpMaxXN = tmpPointD
                End If
            End If
            If DrawAcceleration Then
                If tmpPointA < tmpMaxXN Then
                    tmpMaxXN = tmpPointA
                End If
            End If
            If DrawVelocity Then
                If tmpPointV < tmpMaxXN Then
                    tmpMaxXN = tmpPointV
                End If
            End If
            If DrawJerk Then
                If tmpPointJ < tmpMaxXN Then
                    tmpMaxXN = tmpPointJ
                End If
            End If

            'Find max -ve range on Y
            tmpMaxYN = tmpMaxYD
            ' As for X, tmpMaxYD still holds maxPY_Graph when displacement is not drawn, so it
            ' cannot undercut a drawn curve's minimum.
            If DrawDisplacement Then
                If tmpMaxYD < tmpMaxYN Then
                    tmpMaxYN = tmpMaxYD
                End If
            End If
            If DrawAcceleration Then
                If tmpMaxYA < tmpMaxYN Then
                    tmpMaxYN = tmpMaxYA
                End If
            End If
            If DrawVelocity Then
                If tmpMaxYV < tmpMaxYN Then
                    tmpMaxYN = tmpMaxYV
                End If
            End If
            If DrawJerk Then
                If tmpMaxYJ < tmpMaxYN Then
                    tmpMaxYN = tmpMaxYJ
                End If
            End If

            maxNX_Graph = tmpMaxXN
            maxNY_Graph = tmpMaxYN
        Catch ex As Exception
        End Try

    End Sub

End Module
End Namespace
