Namespace VBelt
''' <summary>
''' Data for a single pulley of the drive. All values start at 0. Only PitchDiameter and
''' MountingHoleDia check their input.
''' </summary>
Class SEERPulley

    'local variable(s) to hold property value(s)
    Private mPitchDiameter As Double
    Public Property PitchDiameter() As Double
        Get
            PitchDiameter = mPitchDiameter
        End Get
        Set(ByVal Value As Double)
            ' A zero or negative value is ignored without notice, and the previous value is kept.
            ' A new pulley therefore keeps 0 until a positive value is set.
            If Value > 0 Then
                mPitchDiameter = Value
            End If
        End Set
    End Property


    'local variable(s) to hold property value(s)
    Private mMountingHoleDia As Double
    Public Property MountingHoleDia() As Double
        Get
            MountingHoleDia = mMountingHoleDia
        End Get
        Set(ByVal Value As Double)
            ' Same rule as PitchDiameter: only positive values are stored.
            If Value > 0 Then
                mMountingHoleDia = Value
            End If
        End Set
    End Property


    'local variable(s) to hold property value(s)
    Private mSpeed As Double
    Public Property Speed() As Double
        Get
            Speed = mSpeed
        End Get
        Set(ByVal Value As Double)
            ' No range check here, so zero and negative speeds are stored as given. The same holds
            ' for all properties below.
            mSpeed = Value
        End Set
    End Property


    'local variable(s) to hold property value(s)
    Private mTorque As Double
    Public Property Torque() As Double
        Get
            Torque = mTorque
        End Get
        Set(ByVal Value As Double)
            mTorque = Value
        End Set
    End Property


    'local variable(s) to hold property value(s)
    Private mArcOfContact As Double
    Public Property ArcOfContact() As Double
        Get
            ArcOfContact = mArcOfContact
        End Get
        Set(ByVal Value As Double)
            mArcOfContact = Value
        End Set
    End Property


    'local variable(s) to hold property value(s)
    Private mArcOfContactCorrectionFactor As Double
    Public Property ArcOfContactCorrectionFactor() As Double
        Get
            ArcOfContactCorrectionFactor = mArcOfContactCorrectionFactor
        End Get
        Set(ByVal Value As Double)
            mArcOfContactCorrectionFactor = Value
        End Set
    End Property


    'local variable(s) to hold property value(s)
    Private mPitchDiameterResult As Double
    ''' <summary>
    ''' Kept separately from PitchDiameter and accepts any value, including 0.
    ''' </summary>
    Public Property PitchDiameterResult() As Double
        Get
            PitchDiameterResult = mPitchDiameterResult
        End Get
        Set(ByVal Value As Double)
            mPitchDiameterResult = Value
        End Set
    End Property


    'local variable(s) to hold property value(s)
    Private mGrooveAngle As Double
    Public Property GrooveAngle() As Double
        Get
            GrooveAngle = mGrooveAngle
        End Get
        Set(ByVal Value As Double)
            mGrooveAngle = Value
        End Set
    End Property
    'local variable(s) to hold property value(s)
    Private mOutsideDiameter As Double
    Public Property OutsideDiameter() As Double
        Get
            OutsideDiameter = mOutsideDiameter
        End Get
        Set(ByVal Value As Double)
            mOutsideDiameter = Value
        End Set
    End Property


End Class
End Namespace
