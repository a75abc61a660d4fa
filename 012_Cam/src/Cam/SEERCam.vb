' Holds the input data for a cam design: geometry, timing, loads, two sets of material properties
' and an array of motion segments, all filled with working defaults when the object is built. The
' geometry setters keep the pitch radius at least half the shaft diameter plus the follower
' radius. Each setter checks that inequality from the side of the value being changed, so the
' order in which a caller changes these three values decides which assignments are kept. Most
' setters silently drop out-of-range values instead of raising an error. The geometry, timing and
' load setters store the raw value anyway when LoadFirstTimeFromEdit is True.
Option Strict Off
Option Explicit On
Namespace Cam
Friend Class SEERCam

	Private mUOM As SEERCommon.SEERUnitOfMeasureClass
	
	'Cam variables
	Private mPitchRadius As Double
	Private mCamWidth As Double
	Private mFollowerRadius As Double
	Private mRollerWidth As Double
	Private mShaftDiameter As Double
	Private mShaftWidth As Double
	Private mEccentricity As Double
	Private mCycleTime As Double
	Private mCycleSpeed As Double
	Private mForceOnRoller As Double
	Private mWeightOfAccElement As Double
	Private mSpringRating As Double
	
	
	'Mat Properties 1
	Private mAllSpecficPressure As Double
	Private mMatID1 As Short
	Private mModOfElasticity1 As Double
	Private mPoissonsRatio1 As Double
	
	Private mMatID2 As Short
	Private mModOfElasticity2 As Double
	Private mPoissonsRatio2 As Double
	Private mMaterial As String

	
	''' <summary>
	''' Holds indexes 0 to 3 after the constructor's ReDim; Initiazation configures 1 to 3 as the
	''' working segments and only creates index 0 without assigning it any values.
	''' </summary>
	Private mSegment() As CamSegments
	
	''' <summary>
	''' Needs mSegment already dimensioned to four elements, or the first assignment fails on a
	''' Nothing array. Segments 1 to 3 split 0 to 2π into thirds of 2.094395102 rad (2π/3). Each
	''' FinalLift matches the next InitialLift (0 to 0.01, 0.01 to 0.025, then back to 0), so the
	''' lift curve closes over one revolution.
	''' </summary>
	Private Sub Initiazation()
		mSegment(0) = New CamSegments
		mSegment(1) = New CamSegments
		mSegment(2) = New CamSegments
		mSegment(3) = New CamSegments
		mPitchRadius = 0.075
		mCamWidth = 0.012
		mFollowerRadius = 0.01
		mRollerWidth = 0.012
		mEccentricity = 0
		mCycleTime = 0.04
		' Agrees with the cycleTime setter's formula for the default time: 2π / 0.04 = 157.0796,
		' rounded to 157.08.
		mCycleSpeed = 157.08
		mShaftDiameter = 0.025
		mShaftWidth = 0.04
		mForceOnRoller = 10
		mWeightOfAccElement = 0
		mSpringRating = 0

		mSegment(1).Profiles = CamSegments.CamProfileTypes.camtSimpleHormonic
		mSegment(1).StartingAngle = 0
		mSegment(1).EndingAngle = 2.094395102
		mSegment(1).InitialLift = 0
		mSegment(1).MaxRequiredLiftInput = 0.025
		mSegment(1).FinalLift = 0.01
		mSegment(1).Step_Renamed = 120
		mSegment(1).MaxLift = 0
		mSegment(1).MaxVelocity = 10
		mSegment(1).MaxAcceleration = 0
		mSegment(1).MaxPulse = 0
		mSegment(1).MaxPressureAngle = 0
		mSegment(1).MaxFollowerForce = 0
		mSegment(1).MaxNormalForce = 0
		mSegment(1).MaxTorque = 0

		mSegment(2).Profiles = CamSegments.CamProfileTypes.camtSimpleHormonic
		mSegment(2).StartingAngle = 2.094395102
		mSegment(2).EndingAngle = 4.188790205
		mSegment(2).InitialLift = 0.01
		mSegment(2).FinalLift = 0.025
		mSegment(2).MaxRequiredLiftInput = 0.025
		mSegment(2).Step_Renamed = 120
		mSegment(2).MaxLift = 0
		mSegment(2).MaxVelocity = 20
		mSegment(2).MaxAcceleration = 0
		mSegment(2).MaxPulse = 0
		mSegment(2).MaxPressureAngle = 0
		mSegment(2).MaxFollowerForce = 0
		mSegment(2).MaxNormalForce = 0
		mSegment(2).MaxTorque = 0

		mSegment(3).Profiles = CamSegments.CamProfileTypes.camtSimpleHormonic
		mSegment(3).StartingAngle = 4.188790205
		mSegment(3).EndingAngle = 6.283185307
		mSegment(3).InitialLift = 0.025
		mSegment(3).FinalLift = 0
		mSegment(3).MaxRequiredLiftInput = 0.025
		mSegment(3).Step_Renamed = 120
		mSegment(3).MaxLift = 0
		mSegment(3).MaxVelocity = 30
		mSegment(3).MaxAcceleration = 0
		mSegment(3).MaxPulse = 0
		mSegment(3).MaxPressureAngle = 0
		mSegment(3).MaxFollowerForce = 0
		mSegment(3).MaxNormalForce = 0
		mSegment(3).MaxTorque = 0
		
		' Both material sets start with the same modulus and Poisson's ratio; MatID1 and MatID2
		' are left at 0.
		mAllSpecficPressure = 650000000#

        mModOfElasticity1 = 205000.0#
        mModOfElasticity2 = 205000.0#
        mPoissonsRatio1 = 0.3
        mPoissonsRatio2 = 0.3

    End Sub

    Public Sub New()
        MyBase.New()
        mUOM = New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
        ' ReDim must come before Initiazation, which writes elements 0 to 3; an upper bound of 3
        ' gives four slots.
        ReDim mSegment(3)
        Initiazation()
    End Sub

    Public Property PitchRadius() As Double
        Get
            PitchRadius = mPitchRadius
        End Get
        Set(ByVal Value As Double)
            Dim minPitchRadius As Double

            ' A pitch radius is kept only if it leaves room for half the shaft plus the follower.
            ' With the defaults that is 0.025 / 2 + 0.01 = 0.0225, so 0.02 is dropped and 0.075 is
            ' accepted.
            minPitchRadius = mShaftDiameter / 2 + mFollowerRadius
            If Value >= minPitchRadius Then
                mPitchRadius = Value
            End If

            ' When LoadFirstTimeFromEdit is True the value is stored even if the check above
            ' rejected it; the same closing step ends the other geometry, timing and load setters.
            If LoadFirstTimeFromEdit = True Then
                mPitchRadius = Value

            End If
        End Set
    End Property

    Public Property CamWidth() As Double
        Get
            CamWidth = mCamWidth
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then

                mCamWidth = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mCamWidth = Value

            End If
        End Set
    End Property

    Public Property FollowerRadius() As Double
        Get
            FollowerRadius = mFollowerRadius
        End Get
        Set(ByVal Value As Double)
            Dim minPitchRadius As Double

            ' This is the same inequality as PitchRadius, solved for the follower: with pitch
            ' 0.075 and shaft 0.025, the largest follower accepted is 0.075 − 0.0125 = 0.0625.
            ' Because it compares against the current mPitchRadius, a larger follower may first
            ' need a larger pitch radius.
            minPitchRadius = mShaftDiameter / 2 + Value

            If mPitchRadius >= minPitchRadius Then
                If Value > 0 Then

                    mFollowerRadius = Value
                End If
            End If

            If LoadFirstTimeFromEdit = True Then
                mFollowerRadius = Value

            End If
        End Set
    End Property

    Public Property RollerWidth() As Double
        Get
            RollerWidth = mRollerWidth
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then

                mRollerWidth = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mRollerWidth = Value

            End If
        End Set
    End Property

    Public Property Eccentricity() As Double
        Get
            Eccentricity = mEccentricity
        End Get
        Set(ByVal Value As Double)
            ' Zero is accepted here, unlike the width setters; only negative values are dropped.
            If Value >= 0 Then

                mEccentricity = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mEccentricity = Value

            End If
        End Set
    End Property

    Public Property cycleTime() As Double
        Get
            cycleTime = mCycleTime
        End Get
        Set(ByVal Value As Double)
            ' Setting the time also recomputes the speed as 2π / time, for example 0.04 gives
            ' 157.08. The Value > 0 guard keeps the division away from zero.
            If Value > 0 Then
                mCycleTime = Value
                mCycleSpeed = 1 / mCycleTime * 2 * Math.PI
            End If

            If LoadFirstTimeFromEdit = True Then
                mCycleTime = Value


            End If
        End Set
    End Property

    Public Property CycleSpeed() As Double
        Get
            CycleSpeed = mCycleSpeed
        End Get
        Set(ByVal Value As Double)
            ' Setting the speed directly leaves mCycleTime unchanged, so after this setter the two
            ' are no longer tied by the 2π / time formula.
            If Value > 0 Then

                mCycleSpeed = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mCycleSpeed = Value


            End If
        End Set
    End Property

    Public Property ForceOnRoller() As Double
        Get
            ForceOnRoller = mForceOnRoller
        End Get
        Set(ByVal Value As Double)
            ' Zero is accepted for force, weight and spring rating alike; only negative values are
            ' rejected.
            If Value >= 0 Then

                mForceOnRoller = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mForceOnRoller = Value

            End If
        End Set
    End Property

    Public Property WeightOfAccElement() As Double
        Get
            WeightOfAccElement = mWeightOfAccElement
        End Get
        Set(ByVal Value As Double)
            If Value >= 0 Then

                mWeightOfAccElement = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mWeightOfAccElement = Value

            End If
        End Set
    End Property

    Public Property SpringRating() As Double
        Get
            SpringRating = mSpringRating
        End Get
        Set(ByVal Value As Double)
            If Value >= 0 Then

                mSpringRating = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mSpringRating = Value

            End If
        End Set
    End Property

    Public Property ShaftDiameter() As Double
        Get
            ShaftDiameter = mShaftDiameter
        End Get
        Set(ByVal Value As Double)
            ' This is the third form of the pitch-radius inequality: with pitch 0.075 and follower
            ' 0.01, any diameter above 0 and up to (0.075 − 0.01) × 2 = 0.13 is kept.
            If (Value > 0) And (Value <= (mPitchRadius - mFollowerRadius) * 2) Then
                mShaftDiameter = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mShaftDiameter = Value

            End If
        End Set
    End Property

    Public Property ShaftWidth() As Double
        Get
            ShaftWidth = mShaftWidth
        End Get
        Set(ByVal Value As Double)
            If Value > 0 Then

                mShaftWidth = Value
            End If

            If LoadFirstTimeFromEdit = True Then
                mShaftWidth = Value

            End If
        End Set
    End Property

    Public Property AllSpecficPressure() As Double
        Get
            AllSpecficPressure = mAllSpecficPressure
        End Get
        Set(ByVal Value As Double)
            ' Rejects zero, negatives and Double.MaxValue itself. NaN and positive infinity also
            ' fail, because these comparisons with them are False. The material setters have no
            ' LoadFirstTimeFromEdit path, so a rejected value is discarded.
            If Value > 0 And Value < Double.MaxValue Then
                mAllSpecficPressure = Value
            End If
        End Set
    End Property

    Public Property MatID1() As Short
        Get
            MatID1 = mMatID1
        End Get
        Set(ByVal Value As Short)
            ' Material IDs are stored without any range check.
            mMatID1 = Value
        End Set
    End Property

    Public Property ModOfElasticity1() As Double
        Get
            ModOfElasticity1 = mModOfElasticity1
        End Get
        Set(ByVal Value As Double)
            If Value > 0 And Value < Double.MaxValue Then
                mModOfElasticity1 = Value
            End If
        End Set
    End Property

    Public Property PoissonsRatio1() As Double
        Get
            PoissonsRatio1 = mPoissonsRatio1
        End Get
        Set(ByVal Value As Double)
            ' Uses the same positive, below-Double.MaxValue test as the moduli.
            If Value > 0 And Value < Double.MaxValue Then
                mPoissonsRatio1 = Value
            End If
        End Set
    End Property

    Public Property MatID2() As Short
        Get
            MatID2 = mMatID2
        End Get
        Set(ByVal Value As Short)
            mMatID2 = Value
        End Set
    End Property

    Public Property ModOfElasticity2() As Double
        Get
            ModOfElasticity2 = mModOfElasticity2
        End Get
        Set(ByVal Value As Double)
            If Value > 0 And Value < Double.MaxValue Then
                mModOfElasticity2 = Value
            End If
        End Set
    End Property

    Public Property PoissonsRatio2() As Double
        Get
            PoissonsRatio2 = mPoissonsRatio2
        End Get
        Set(ByVal Value As Double)
            If Value > 0 And Value < Double.MaxValue Then
                mPoissonsRatio2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' As the default property, it lets cam(i) read a segment directly. The Short index must be 0
    ''' to 3, or the array access raises IndexOutOfRangeException. The setter replaces the stored
    ''' reference and also accepts Nothing.
    ''' </summary>
    Default Public Property Segment(ByVal cindex As Short) As CamSegments
        Get
            Segment = mSegment(cindex)
        End Get
        Set(ByVal Value As CamSegments)
            mSegment(cindex) = Value
        End Set
    End Property

    ' The callers name the segment also as Section, Item and Segments.
    Public Property Section(ByVal cindex As Short) As CamSegments
        Get
            Return Segment(cindex)
        End Get
        Set(ByVal Value As CamSegments)
            Segment(cindex) = Value
        End Set
    End Property

    Public Property Item(ByVal cindex As Short) As CamSegments
        Get
            Return Segment(cindex)
        End Get
        Set(ByVal Value As CamSegments)
            Segment(cindex) = Value
        End Set
    End Property

    Public Property Segments(ByVal cindex As Short) As CamSegments
        Get
            Return Segment(cindex)
        End Get
        Set(ByVal Value As CamSegments)
            Segment(cindex) = Value
        End Set
    End Property
	
	
	''' <summary>
	''' The unit object is created once in the constructor, and this property returns that same
	''' instance on every read.
	''' </summary>
	Public ReadOnly Property UOM() As SEERCommon.SEERUnitOfMeasureClass
		Get
			UOM = mUOM
		End Get
	End Property
End Class
End Namespace
