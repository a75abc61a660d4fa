' Holds one sprocket's two inputs, teeth count and mounting hole diameter, and a set of result
' values, many as Min/Max pairs. Nothing here computes anything. Whatever code does the
' calculation writes the results through the setters, and readers get exactly the last value
' written. The two input setters drop non-positive values, while every result setter stores
' whatever it is given. A fresh instance therefore reports 0 for all inputs and results.
Option Strict Off
Option Explicit On

Namespace Chain
Friend Class SEERSprocket
    ''' <summary>
    ''' The teeth count input is an Integer, while SprocketTeethResult is a Double. A computed teeth
    ''' value can therefore carry a fraction that this class never rounds.
    ''' </summary>
    Private mNumberOfTeethInput As Integer
    Private mMountingHoleDiaInput As Double
    Private mTorqueResult As Double
    Private mSpeedResult As Double
    Private mSprocketTeethResult As Double
    Private mSprocketPCDResult As Double
    Private mAngleOfCotactResult As Double
    Private mTipDiameter_MinResult As Double
    Private mTipDiameter_MaxResult As Double
    Private mRollerSeatingAngle_MinResult As Double
    Private mRollerSeatingAngle_MaxResult As Double
    Private mToothFlankRadius_MinResult As Double
    Private mToothFlankRadius_MaxResult As Double
    Private mRootDiameterResult As Double
    Private mAbsMaxShroudDiaResult As Double
    Private mRollerSeatingRadius_MinResult As Double
    Private mRollerSeatingRadius_MaxResult As Double
    ''' <summary>
    ''' Values of zero or below are ignored without an error, so the property keeps its earlier
    ''' value. For example, setting 18 and then -5 leaves 18. Setting 0 on a fresh instance leaves
    ''' the default 0.
    ''' </summary>
    Public Property NumberOfTeethInput() As Integer
        Get
            NumberOfTeethInput = mNumberOfTeethInput
        End Get
        Set(ByVal Value As Integer)
            If Value > 0 Then
                mNumberOfTeethInput = Value
            End If
        End Set
    End Property
    Public Property MountingHoleDiaInput() As Double
        Get
            MountingHoleDiaInput = mMountingHoleDiaInput
        End Get
        Set(ByVal Value As Double)
            ' Works like the teeth guard: a non-positive diameter such as 0 or -12.5 is dropped
            ' and the previous diameter stays.
            If Value > 0 Then
                mMountingHoleDiaInput = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Result setters have no guard, so zero, negative or NaN values are stored as given.
    ''' </summary>
    Public Property TorqueResult() As Double
        Get
            TorqueResult = mTorqueResult
        End Get
        Set(ByVal Value As Double)
            mTorqueResult = Value
        End Set
    End Property
    Public Property SpeedResult() As Double
        Get
            SpeedResult = mSpeedResult
        End Get
        Set(ByVal Value As Double)
            mSpeedResult = Value
        End Set
    End Property
    Public Property SprocketTeethResult() As Double
        Get
            SprocketTeethResult = mSprocketTeethResult
        End Get
        Set(ByVal Value As Double)
            mSprocketTeethResult = Value
        End Set
    End Property
    Public Property SprocketPCDResult() As Double
        Get
            SprocketPCDResult = mSprocketPCDResult
        End Get
        Set(ByVal Value As Double)
            mSprocketPCDResult = Value
        End Set
    End Property
    Public Property AngleOfCotactResult() As Double
        Get
            AngleOfCotactResult = mAngleOfCotactResult
        End Get
        Set(ByVal Value As Double)
            mAngleOfCotactResult = Value
        End Set
    End Property
    ''' <summary>
    ''' This class does not check that a Min value is no greater than its Max partner; each of the
    ''' pairs is stored independently.
    ''' </summary>
    Public Property TipDiameter_MinResult() As Double
        Get
            TipDiameter_MinResult = mTipDiameter_MinResult
        End Get
        Set(ByVal Value As Double)
            mTipDiameter_MinResult = Value
        End Set
    End Property
    Public Property TipDiameter_MaxResult() As Double
        Get
            TipDiameter_MaxResult = mTipDiameter_MaxResult
        End Get
        Set(ByVal Value As Double)
            mTipDiameter_MaxResult = Value
        End Set
    End Property
    Public Property RollerSeatingAngle_MinResult() As Double
        Get
            RollerSeatingAngle_MinResult = mRollerSeatingAngle_MinResult
        End Get
        Set(ByVal Value As Double)
            mRollerSeatingAngle_MinResult = Value
        End Set
    End Property
    Public Property RollerSeatingAngle_MaxResult() As Double
        Get
            RollerSeatingAngle_MaxResult = mRollerSeatingAngle_MaxResult
        End Get
        Set(ByVal Value As Double)
            mRollerSeatingAngle_MaxResult = Value
        End Set
    End Property
    Public Property ToothFlankRadius_MinResult() As Double
        Get
            ToothFlankRadius_MinResult = mToothFlankRadius_MinResult
        End Get
        Set(ByVal Value As Double)
            mToothFlankRadius_MinResult = Value
        End Set
    End Property
    Public Property ToothFlankRadius_MaxResult() As Double
        Get
            ToothFlankRadius_MaxResult = mToothFlankRadius_MaxResult
        End Get
        Set(ByVal Value As Double)
            mToothFlankRadius_MaxResult = Value
        End Set
    End Property
    Public Property RootDiameterResult() As Double
        Get
            RootDiameterResult = mRootDiameterResult
        End Get
        Set(ByVal Value As Double)
            mRootDiameterResult = Value
        End Set
    End Property
    Public Property AbsMaxShroudDiaResult() As Double
        Get
            AbsMaxShroudDiaResult = mAbsMaxShroudDiaResult
        End Get
        Set(ByVal Value As Double)
            mAbsMaxShroudDiaResult = Value
        End Set
    End Property
    Public Property RollerSeatingRadius_MinResult() As Double
        Get
            RollerSeatingRadius_MinResult = mRollerSeatingRadius_MinResult
        End Get
        Set(ByVal Value As Double)
            mRollerSeatingRadius_MinResult = Value
        End Set
    End Property
    Public Property RollerSeatingRadius_MaxResult() As Double
        Get
            RollerSeatingRadius_MaxResult = mRollerSeatingRadius_MaxResult
        End Get
        Set(ByVal Value As Double)
            mRollerSeatingRadius_MaxResult = Value
        End Set
    End Property
End Class
End Namespace
