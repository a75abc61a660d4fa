' Holds one cam motion segment: its profile type, its input angle and lift range, and the peak
' results computed for it. The input setters validate their values and silently ignore rejected
' ones, keeping the previous value, so a bad value raises no error. Two of those checks read other
' fields, so StartingAngle must be set before EndingAngle and FinalLift before
' MaxRequiredLiftInput. The result maxima come in an unsuffixed set and a separate N-suffixed set,
' and both are stored as given without checks.
Namespace Cam
Friend Class CamSegments
	
	Enum CamProfileTypes
		camtSimpleHormonic
		camtDoubleHormonic
		camtCycloidal
		camtCycloidal50
		camtParabolic
		camtModTrap
		camtModSine
		camtModSine50
		camtPolynomial345
		camtPolynomial3456R
		camtPolynomial34567R
		camtDwell
	End Enum
	
	''' <summary>
	''' Defaults to camtSimpleHormonic, the zero member, until Profiles is set.
	''' </summary>
	Dim mProfiles As CamProfileTypes
	Dim mStartingAngle As Double
	Dim mEndingAngle As Double
	Dim mInitialLift As Double
	Dim mFinalLift As Double
	Dim mMaxRequiredLiftInput As Double
	Dim mStep As Short
	
	Property Profiles() As CamProfileTypes
		Get
			Profiles = mProfiles
		End Get
		Set(ByVal Value As CamProfileTypes)
			mProfiles = Value
		End Set
	End Property
	
	Property StartingAngle() As Double
		Get
			StartingAngle = mStartingAngle
		End Get
		Set(ByVal Value As Double)
			' Negative angles are ignored and zero is accepted.
			If Value >= 0 Then mStartingAngle = Value
		End Set
	End Property
	
	Property EndingAngle() As Double
		Get
			EndingAngle = mEndingAngle
		End Get
		Set(ByVal Value As Double)
			' Compares only against the current StartingAngle. With the default start of 0, a
			' value of 0 is rejected. A later change to StartingAngle does not re-check this
			' value.
			If Value > StartingAngle Then mEndingAngle = Value
		End Set
	End Property
	
	Property InitialLift() As Double
		Get
			InitialLift = mInitialLift
		End Get
		Set(ByVal Value As Double)
			' Zero is accepted and a negative lift keeps the old value. FinalLift follows the same
			' rule.
			If Value >= 0 Then mInitialLift = Value
		End Set
	End Property
	
	Property FinalLift() As Double
		Get
			FinalLift = mFinalLift
		End Get
		Set(ByVal Value As Double)
			If Value >= 0 Then mFinalLift = Value
		End Set
	End Property
	
	Property MaxRequiredLiftInput() As Double
		Get
			MaxRequiredLiftInput = mMaxRequiredLiftInput
		End Get
		Set(ByVal Value As Double)
			' Checked against the stored FinalLift at the moment of setting: with FinalLift 5, an
			' input of 4 is ignored and 8 is kept. Raising FinalLift afterwards does not re-check
			' this value.
			If Value >= mFinalLift Then mMaxRequiredLiftInput = Value
		End Set
	End Property
	
	Property Step_Renamed() As Short
		Get
			Step_Renamed = mStep
		End Get
		Set(ByVal Value As Short)
			' Accepts only even values from 72 to 720: 100 is stored, 99 fails the even test and
			' 722 fails the upper bound. Until a valid value arrives, the step stays 0.
			If Value > 0 AndAlso Value Mod 2 = 0 AndAlso (72 <= Value And Value <= 720) Then mStep = Value
		End Set
	End Property
	''' <summary>
	''' These peak results have unchecked setters, so whatever computes them must supply valid
	''' numbers. A fresh instance reports 0 for each one.
	''' </summary>
	Dim mMaxLift As Double
	Dim mMaxVelocity As Double
	Dim mMaxAcceleration As Double
	Dim mMaxPulse As Double
	Dim mMaxPressureAngle As Double
	Dim mMaxFollowerForce As Double
	Dim mMaxNormalForce As Double
	Dim mMaxTorque As Double
	Public Property MaxLift() As Double
		Get
			MaxLift = mMaxLift
		End Get
		Set(ByVal Value As Double)
			mMaxLift = Value
		End Set
	End Property
	Public Property MaxVelocity() As Double
		Get
			MaxVelocity = mMaxVelocity
		End Get
		Set(ByVal Value As Double)
			mMaxVelocity = Value
		End Set
	End Property
	Public Property MaxAcceleration() As Double
		Get
			MaxAcceleration = mMaxAcceleration
		End Get
		Set(ByVal Value As Double)
			mMaxAcceleration = Value
		End Set
	End Property
	Public Property MaxPulse() As Double
		Get
			MaxPulse = mMaxPulse
		End Get
		Set(ByVal Value As Double)
			mMaxPulse = Value
		End Set
	End Property
	Public Property MaxPressureAngle() As Double
		Get
			MaxPressureAngle = mMaxPressureAngle
		End Get
		Set(ByVal Value As Double)
			mMaxPressureAngle = Value
		End Set
	End Property
	Public Property MaxFollowerForce() As Double
		Get
			MaxFollowerForce = mMaxFollowerForce
		End Get
		Set(ByVal Value As Double)
			mMaxFollowerForce = Value
		End Set
	End Property
	Public Property MaxNormalForce() As Double
		Get
			MaxNormalForce = mMaxNormalForce
		End Get
		Set(ByVal Value As Double)
			mMaxNormalForce = Value
		End Set
	End Property
	Public Property MaxTorque() As Double
		Get
			MaxTorque = mMaxTorque
		End Get
		Set(ByVal Value As Double)
			mMaxTorque = Value
		End Set
	End Property
	''' <summary>
	''' A second, independent group of peak values. Nothing here derives them from the unsuffixed
	''' ones above or ties them together.
	''' </summary>
	Dim mMaxVelocityN As Double
	Dim mMaxAccelerationN As Double
	Dim mMaxPulseN As Double
	Dim mMaxPressureAngleN As Double
	Dim mMaxFollowerForceN As Double
	Dim mMaxNormalForceN As Double
	Dim mMaxTorqueN As Double
	Public Property MaxVelocityN() As Double
		Get
			MaxVelocityN = mMaxVelocityN
		End Get
		Set(ByVal Value As Double)
			mMaxVelocityN = Value
		End Set
	End Property
	Public Property MaxAccelerationN() As Double
		Get
			MaxAccelerationN = mMaxAccelerationN
		End Get
		Set(ByVal Value As Double)
			mMaxAccelerationN = Value
		End Set
	End Property
	Public Property MaxPulseN() As Double
		Get
			MaxPulseN = mMaxPulseN
		End Get
		Set(ByVal Value As Double)
			mMaxPulseN = Value
		End Set
	End Property
	Public Property MaxPressureAngleN() As Double
		Get
			MaxPressureAngleN = mMaxPressureAngleN
		End Get
		Set(ByVal Value As Double)
			mMaxPressureAngleN = Value
		End Set
	End Property
	Public Property MaxFollowerForceN() As Double
		Get
			MaxFollowerForceN = mMaxFollowerForceN
		End Get
		Set(ByVal Value As Double)
			mMaxFollowerForceN = Value
		End Set
	End Property
	Public Property MaxNormalForceN() As Double
		Get
			MaxNormalForceN = mMaxNormalForceN
		End Get
		Set(ByVal Value As Double)
			mMaxNormalForceN = Value
		End Set
	End Property
	Public Property MaxTorqueN() As Double
		Get
			MaxTorqueN = mMaxTorqueN
		End Get
		Set(ByVal Value As Double)
			mMaxTorqueN = Value
		End Set
	End Property
	Dim mMaxSpecificPressure As Double
	Public Property MaxSpecificPressure() As Double
		Get
			MaxSpecificPressure = mMaxSpecificPressure
		End Get
		Set(ByVal Value As Double)
			mMaxSpecificPressure = Value
		End Set
	End Property
End Class
End Namespace
