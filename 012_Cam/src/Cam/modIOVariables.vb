Namespace Cam
''' <summary>
''' Every calculation reads and writes this shared state, so only one profile can be computed at a
''' time.
''' </summary>
Module modIOVariables

    Public Const SEER_Help_CHM As String = "SEER_Help.chm"
    Public Const SEER_Password As String = "<DATABASE_PASSWORD>"
    Public Font_Name As String
    Public Font_Size As Single
    Public ButtonOK As String
    Public ButtonHelp As String
    Public ButtonCancel As String
    Public ButtonClose As String
    Public CaptionUpdate As String
    Public ToCaption As String
    Public SprocketCaption As String
    Public PassCaption As String
    Public FailedCaption As String
    Public AssemblyBeginErr As String
    Public PartFileErr1 As String
    Public errModelCreation As String
    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errCheckInput As String
    Public modOfElasticityP As Double 'These variables are for saving Modulus of Elasticity for pinion and Gear'
    Public modOfElasticityG As Double 'These variables are for saving Modulus of Elasticity for pinion and Gear'
    Public dbObj As New SEERCommon.SEERDataBaseClass("<DATABASE_PASSWORD>")
    Public regionalObj As New SEERCommon.SEERReginalSetttingsClass("<DATABASE_PASSWORD>")
    Public rado As New System.Data.SQLite.SQLiteConnection()
    Public LoadFirstTimeFromEdit As Boolean
    Public StdChoosen As Short = 2
    'EditFlag is being introduced because field object cannot be used in database because of password- New working directory'
    Public EditFlag As Boolean = False

    ''' <summary>
    ''' init_StrokeAngle finally sets this to the segment's starting angle, and the step size is
    ''' (end - this) / steps.
    ''' </summary>
    Public tempAngle1 As Double 'Stores 180/steps for using it in Calculation'
    Public tempAngle2 As Double 'Stores Angle till current point for use in calculation and other functions'
    ''' <summary>
    ''' A value of 0 marks the start of a profile, and several branches depend on that.
    ''' </summary>
    Public tempAngle3 As Double 'Stores Angle which appears on TextBox'
    Public Const PI As Double = 3.141592653589793
    Public segmentPoint As Double 'n1 or n2 as in the equation'
    Public formatedSegmentPoint1 As Double 'Formatted Value of segmentPoint'
    Public formatedSegmentPoint2 As Double 'Spare Variable'
    Public segmentLength As Double 'This equals to (Sigma n/2*pi)'
    Public displacementFactor As Double 'Displacement factor of the current point'
    Public actualDisplacement As Double 'Actual Displacement of current point'
    Public actualVelocity As Double 'Actual Velocity of current point'
    Public Actualacceleration As Double 'Actual Acceleration of current point '
    Public actualJerk As Double 'Actual Jerk of current point'
    ''' <summary>
    ''' The value is Math.Abs(cFinalLift - cInitialLift) / 2, never negative. Direction comes from
    ''' comparing the lifts.
    ''' </summary>
    Public segmentCamLift As Double 'SegmentCamLift = (cFinalLift - cInitialLift) \ 2'
    ''' <summary>
    ''' This value includes the eccentricity: sqrt((cBaseRadius / 2 - cFollowerRadius)^2 + e^2).
    ''' </summary>
    Public CamBaseRadius As Double 'CamBaseRadius = (cRollerBaseRadius \ 2) - cRollerRadius'
    Public segmentRadius As Double 'seg rad at current point'
    Public segmentStartRadius As Double 'seg start rad at every start'
    Public segmentAngle As Double 'segment angle is used to determine the end point of segment'
    Public angleCounter As Short 'used to show the no. of values stored'

    ''' <summary>
    ''' Indexes run from 0 to 5000. gArray takes two entries per point, and an index past 5000
    ''' throws and ends the calculation there.
    ''' </summary>
    Public gArray(5000) As Double
    Public ANArray(5000) As Double
    Public VLArray(5000) As Double
    Public ACarray(5000) As Double
    Public DSArray(5000) As Double
    Public JRArray(5000) As Double
    Public RcArray(5000) As Double
    Public xPoint1 As Double 'used to store displacement and Angle values for plotting'
    Public yPoint1 As Double '                                           Spare Variable'
    Public xPoint11 As Double 'Both of these are actual profile points before going to preparePlot Fn'
    Public yPoint11 As Double 'Both of these are actual profile points before going to preparePlot Fn'
    Public xPoint2 As Double 'Points which are showing latest cam point during Animation'
    Public yPoint2 As Double 'Points which are showing latest cam point during Animation'

    Public counter1 As Short 'for saving angle values in array'
    Public displacementCounter As Short 'for saving displacement values in array'
    Public counter2 As Short 'for saving velocity values in array'
    Public velocityCounter As Short 'for saving velocity values in array'
    Public counter3 As Short 'for saving acceleration values in array'
    Public accelerationCounter As Short 'for saving acceleration values in array'
    Public counter4 As Short 'for saving jerk values in array'
    Public jerkCounter As Short 'for saving jerk values in array'

    Public displacementCounter1 As Double 'to store Prev. point values'
    Public velocitycounter1 As Double 'to store Prev. point values'
    Public accelerationCounter1 As Double 'to store Prev. point values'
    Public jerkCounter1 As Double 'to store Prev. point values'
    Public cycleTime As Double 'Cycle Time of Cam'
    ''' <summary>
    ''' This is the next free slot in gArray and advances by 2 per point.
    ''' </summary>
    Public modelCounter As Short
    ''' <summary>
    ''' This is the profile point relative to the cam centre, before offsetting.
    ''' </summary>
    Public xPoint111, yPoint111 As Double

    'Array for calculation purpose'
    Public DArray(5000) As Double
    Public Aarray(5000) As Double
    Public VArray(5000) As Double
    Public JArray(5000) As Double
    Public CamShapeArray(5000) As Double
    ''' <summary>
    ''' These are indexed by J and overwritten by each segment.
    ''' </summary>
    Public AccCoefficient(5000) As Double
    Public DispCoefficient(5000) As Double
    Public VelocityCoefficient(5000) As Double
    Public TorqueCoefficient(5000) As Double
    Public LoadMixCoefficient(5000) As Double
    ''' <summary>
    ''' This is the total point count. Two 30-step segments give 31 + 30 = 61. Only a value of 0
    ''' starts a new count.
    ''' </summary>
    Public BufferSize As Double
    Public AngleDifference As Double
    ''' <summary>
    ''' J also counts steps, so cSteps must stay within Short and within the 5000-entry arrays.
    ''' </summary>
    Public J As Short 'J acts as a common counter in a lot of loop'

    'Scaling of the static diagram'
    Public Scaleheight As Double
    Public Scalewidth As Double

    'Camshape'
    Public origin1 As Double 'This defines the starting point of the displacement graph'
    Public origin2 As Double 'This defines the starting point of the displacement graph'
    Public xCamshapeorigin As Double
    Public yCamshapeorigin As Double
    Public xCamshapecoordinate As Double 'X coordinate for displacement, velocity, acceleration and jerk in second part of main page'
    Public yCamshapecoordinate As Double 'Y coordinate for displacement, velocity, acceleration and jerk in second part of main page'
    Public Camshapebaseradius As Double
    Public Camshapesegmentradius As Double
    Public Camshapetempbaseradius As Double
    Public Camshapesegmentstartradius As Double


    'this is for Edit option from Show file'
    Public EditCamProfileName As String

    Public Picsegdisplacementfactor As Double
    ''' <summary>
    ''' This is the step angle times 0.35, rounded to 2 decimals. A 3-degree step gives 1.05.
    ''' </summary>
    Public Picdisplacementfactor1 As Double

    'Shaftprocess'
    Public ShaftDiameter As Double
    Public ShaftWidth As Double

    Public SP_Flag1 As Short
    Public SP_Flag2 As Short
    Public SP_Flag3 As Short

    'Radius of curvature'
    Public RadiusOfCurvature As Double


    ''' <summary>
    ''' Prepares the shared stepping state for one segment and must run before the point loop.
    ''' </summary>
    Public Sub init_StrokeAngle(ByVal cBaseRadius As Double, ByVal cFollowerRadius As Double, ByVal cMaximumLift As Double, ByVal cInitialLift As Double, ByVal cFinalLift As Double, ByVal cStartingAngle As Double, ByVal cEndAngle As Double, ByVal cSteps As Double, ByVal cCycleTime As Double)
        Try

            ' Math.Abs keeps the lift positive for both rise and fall.
            segmentCamLift = (Math.Abs(cFinalLift - cInitialLift) / 2)
            tempAngle1 = 180 / cSteps
            tempAngle2 = (cEndAngle) / (cSteps)


            displacementCounter1 = origin2

            ' Only 0 starts a new count, and the first segment includes its start point.
            If BufferSize = 0 Then
                BufferSize = cSteps + 1
            Else
                BufferSize = BufferSize + cSteps
            End If

            Dim i As Short = 0
            ' This overrides the 180 / cSteps set above.
            tempAngle1 = cStartingAngle
            tempAngle3 = cStartingAngle
            J = 0
            segmentAngle = tempAngle1
            segmentLength = 0
            Picdisplacementfactor1 = (cEndAngle - tempAngle3) / (cSteps) * (0.7) / 2
            Picdisplacementfactor1 = regionalObj.FormatNumber(Picdisplacementfactor1, "0.00")

            ' A segment that follows another skips its first point because that point equals the
            ' previous end. J starts at 1 with the angle and segmentLength one step in.
            If tempAngle3 <> 0 Then

                i = i + 2

                displacementCounter1 = DArray(counter1 - 1)
                velocitycounter1 = VArray(counter2 - 1)
                accelerationCounter1 = Aarray(counter3 - 1)
                jerkCounter1 = JArray(counter4 - 1)

                tempAngle3 = tempAngle3 + ((cEndAngle - tempAngle1) / cSteps)
                segmentAngle = segmentAngle + ((cEndAngle - tempAngle1) / cSteps)


                J = J + 1
                segmentLength = regionalObj.FormatNumber(segmentLength + (1 / cSteps), "0.00000")
            End If

            ' The animation start ignores eccentricity. With lift 20, base 100 and follower 10 it
            ' is 60.
            xPoint2 = cMaximumLift + ((cBaseRadius / 2) - cFollowerRadius)
            yPoint2 = cMaximumLift + ((cBaseRadius / 2) - cFollowerRadius)

        Catch ex As Exception

        End Try
    End Sub

End Module
End Namespace
