' Holds the per-pulley inputs and outputs of a synchronous belt drive. SEERSyncBelt keeps three of
' these objects in a zero-based array and hands them out through its indexer. The two inputs,
' tooth count and mounting hole diameter, keep only positive values. The result properties store
' whatever they are given.
Namespace SyncBelt
Friend Class SEERPulley
    ''' <summary>
    ''' Stays 0 until a positive value is assigned. SEERSyncBelt's constructor sets 10, 20 and 30 on
    ''' its three pulleys.
    ''' </summary>
    Private mNumberOfTeeth As Integer
    Property NumberOfTeeth() As Integer
        Get
            NumberOfTeeth = mNumberOfTeeth
        End Get
        Set(ByVal Value As Integer)
            ' Zero or negative input is dropped without error and the previous count stays, so
            ' setting 20 and then -5 leaves 20.
            If Value > 0 Then
                mNumberOfTeeth = Value
            End If
        End Set
    End Property

    Private mMountingHoleDia As Double
    Property MountingHoleDia() As Double
        Get
            MountingHoleDia = mMountingHoleDia
        End Get
        Set(ByVal Value As Double)
            ' Uses the same positive-only rule as the tooth count, so a diameter of 0 is ignored
            ' and the field stays 0 until a positive value arrives.
            If Value > 0 Then
                mMountingHoleDia = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Result fields have no guard, so zero or negative values are stored exactly as given.
    ''' </summary>
    Private mSpeedResult As Double
    Property SpeedResult() As Double
        Get
            SpeedResult = mSpeedResult
        End Get
        Set(ByVal value As Double)
            mSpeedResult = value
        End Set
    End Property

    Private mTorqueResult As Double
    Property TorqueResult() As Double
        Get
            TorqueResult = mTorqueResult
        End Get
        Set(ByVal value As Double)
            mTorqueResult = value
        End Set
    End Property

    Private mNumberOfTeethResult As Integer
    Property NumberOfTeethResult() As Integer
        Get
            NumberOfTeethResult = mNumberOfTeethResult
        End Get
        Set(ByVal value As Integer)
            mNumberOfTeethResult = value
        End Set
    End Property

    Private mAngleOfContactResult As Double
    Property AngleOfContactResult() As Double
        Get
            AngleOfContactResult = mAngleOfContactResult
        End Get
        Set(ByVal value As Double)
            mAngleOfContactResult = value
        End Set
    End Property

    Private mPitchDiameterResult As Double
    Property PitchDiameterResult() As Double
        Get
            PitchDiameterResult = mPitchDiameterResult
        End Get
        Set(ByVal value As Double)
            mPitchDiameterResult = value
        End Set
    End Property

    Private mOutsideDiameterResult As Double
    Property OutsideDiameterResult() As Double
        Get
            OutsideDiameterResult = mOutsideDiameterResult
        End Get
        Set(ByVal value As Double)
            mOutsideDiameterResult = value
        End Set
    End Property
    
End Class
End Namespace
