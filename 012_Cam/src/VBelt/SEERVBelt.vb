' Holds the inputs, the chosen design options and the computed results of a V-belt drive with up
' to three pulleys, for use by whatever code performs the design. The constructor gives every
' input a workable default, including the options in a SEERVBeltGuide object and three SEERPulley
' instances. Setters for lengths, loads and factors silently ignore values outside their allowed
' range, so the previous value stays in place. Result setters store anything they are given. No
' calculation happens in this class, so every result reads 0 until a caller writes it.
Namespace VBelt
Friend Class SEERVBelt

	' // Declare Private Variables.

	Private mUOM As New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
	Private mGuide As New SEERVBeltGuide
	''' <summary>
	''' Upper bound 2 gives three slots, indexes 0, 1 and 2. The constructor fills every slot with a
	''' new SEERPulley, so none is Nothing after construction, even though NumberOfPullys starts at
	''' 2.
	''' </summary>
	Private mPulley(2) As SEERPulley

	''' <summary>
	''' These Short codes are stored without any range check in their setters, so their allowed
	''' values are decided only by the code that reads them.
	''' </summary>
	Private mGrooveProfile As Short
	Private mSection As Short
	Private mNumberOfPullys As Short
	Private mNumberOfBelts As Short

	''' <summary>
	''' Design inputs. Their setters keep each one above zero, and Efficiency, BeltSlip and
	''' ServiceFactor also have upper limits.
	''' </summary>
	Private mBeltPitchLength As Double
	Private mPower As Double
	Private mTorque As Double
	Private mSpeed As Double
	Private mEfficiency As Double
	Private mBeltSlip As Double
	Private mServiceFactor As Double
	''' <summary>
	''' Defaults to 1 and, unlike most inputs, its setter stores any value.
	''' </summary>
	Private mAdjustCenterDistance As Short

	''' <summary>
	''' These input values are kept above zero by their setters. The ...Result fields below are
	''' separate storage, so writing a result never changes the matching input.
	''' </summary>
	Private mCenterDistance_1_2 As Double
	Private mCenterDistance_1_3 As Double
	Private mCenterDistance_2_3 As Double
	Private mTransmissionRatio_1_2 As Double
	Private mTransmissionRatio_1_3 As Double

	''' <summary>
	''' Strength-analysis values. The constructor leaves them at 0 and their setters store any
	''' value.
	''' </summary>
	Private mTheoreticalLoad As Double
	Private mBeltLengthCorrectionFactor As Double
	Private mBeltNumberFactor As Double
	Private mAllowableLoad As Double
	Private mCalculatedLoad As Double

	''' <summary>
	''' No code in this class computes these result fields, so each reads 0 until a caller assigns
	''' it.
	''' </summary>
	Private mPowerResult As Double
	Private mTotalPowerRatingResult As Double
	Private mPowerToBeTransmitedResult As Double

	Private mBeltPitchLengthResult As Double
	Private mStandardBeltPitchLengthResult As Double

	Private mTangentialForce As Double
	Private mCentrifugalForce As Double
	Private mForceInTightSideOfBelt As Double
	Private mForceInStackSideOfBelt As Double
	Private mMinOperationalTension As Double
	Private mLoadOnBearing As Double


	Private mCircumferentialVelocity As Double

	Private mCenterDistanceResult_1_2 As Double
	Private mCenterDistanceResult_1_3 As Double
	Private mCenterDistanceResult_2_3 As Double
	''' <summary>
	''' Corrected results are stored apart from the plain results above, and nothing in this class
	''' links the two.
	''' </summary>
	Private mCorrectedCenterDistanceResult_1_2 As Double
	Private mCorrectedCenterDistanceResult_1_3 As Double
	Private mCorrectedCenterDistanceResult_2_3 As Double
	Private mTransmissionRatioResult_1_2 As Double
	Private mTransmissionRatioResult_1_3 As Double

	Private mSheaveWidth As Double
	Private mEdgeOfPulley As Double
	Private mCenterToCDGrooves As Double
	Private mPitchWidthOfGroove As Double
	Private mMinDepthOfGroove As Double
	Private mMinHeightOfGroove As Double

	Private mNominalIncludedAngle As Double
	Private mNominalWidthOfBelt As Double
	Private mPitchWidthOfBelt As Double
	Private mNominalHeightOfBelt As Double


	' // Initialization.

	Public Sub New()

		' Declared as Short to match the index type taken by the Pulley property.
		Dim cindex As Short

		' // Initialize Unit Of Measure.

		mUOM.GetActiveDocumentUOM()

		' // Initialize Design Criteria, Design Method, Assembly Relation.

		With mGuide
			' These four values are the starting design options. The Guide setter can replace
			' mGuide entirely, and a replacement object does not inherit them.
			.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnCenterDistance
			.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculatePower
			.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnTransmissionRatio
			.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.No
		End With

		' // Initialize Pulleys.

		For cindex = 0 To UBound(mPulley)
			' Creates each pulley so that the diameter and mounting-hole assignments below have
			' objects to write into. Without this loop, the first PitchDiameter assignment would
			' raise a NullReferenceException.
			mPulley(cindex) = New SEERPulley
		Next

		' // Initialize Design Data.

		mNumberOfPullys = 2
		' StdChoosen is shared state, so the default section depends on its value at construction
		' time: 3 gives section 2, and any other value gives 1. Changing StdChoosen later does not
		' update an object that already exists.
		If StdChoosen = 3 Then
			mSection = 2
		Else
			mSection = 1
		End If
		' Pitch diameters are set for all three slots, including the third one, which the default
		' NumberOfPullys of 2 leaves out.
		mPulley(0).PitchDiameter = 0.125
		mPulley(1).PitchDiameter = 0.224
		mPulley(2).PitchDiameter = 0.18
		' These defaults are written straight to the fields, bypassing the setters, and each one
		' still satisfies the range its setter enforces.
		mCenterDistance_1_2 = 0.2
		mCenterDistance_1_3 = 0.3
		mCenterDistance_2_3 = 0.25
		mGrooveProfile = 0
		mNumberOfBelts = 1
		mBeltPitchLength = 0.2

		' All three load inputs start positive whatever LoadCalculation is chosen. The efficiency
		' of 0.92, slip of 5 and service factor of 1 also fall inside their setters' ranges.
		mPower = 1000
		mTorque = 0.6
		mSpeed = 104.71975511965977
		mEfficiency = 0.92
		mBeltSlip = 5
		mServiceFactor = 1

		mAdjustCenterDistance = 1

		mPulley(0).MountingHoleDia = 0.01
		mPulley(1).MountingHoleDia = 0.02
		mPulley(2).MountingHoleDia = 0.03

		' These defaults set only the input ratios, so TransmissionRatioResult_1_2 and
		' TransmissionRatioResult_1_3 stay at 0.
		mTransmissionRatio_1_2 = 1
		mTransmissionRatio_1_3 = 2

	End Sub

	''' <summary>
	''' As the default property, this lets an instance be indexed directly. Any index outside 0 to
	''' 2, including a negative Short, throws IndexOutOfRangeException from the array.
	''' </summary>
	Default Public Property Pulley(ByVal cindex As Short) As SEERPulley
		Get
			Pulley = mPulley(cindex)
		End Get
		Set(ByVal Value As SEERPulley)
			' Stores whatever object is given and overwrites the slot, so this class no longer
			' holds the previous SEERPulley.
			mPulley(cindex) = Value
		End Set
	End Property
	''' <summary>The callers' name of the default property Pulley.</summary>
	Public Property Item(ByVal cindex As Short) As SEERPulley
	    Get
	        ' Delegates to Pulley, so both names share one array and the same index limits.
	        Return Pulley(cindex)
	    End Get
	    Set(ByVal Value As SEERPulley)
	        Pulley(cindex) = Value
	    End Set
	End Property

	''' <summary>
	''' Read-only, so callers receive the object built in the field declaration and set up by the
	''' constructor. They can change that object's state but cannot replace it.
	''' </summary>
	Public ReadOnly Property UOM() As SEERCommon.SEERUnitOfMeasureClass
		Get
			UOM = mUOM
		End Get
	End Property

	Public Property Guide() As SEERVBeltGuide
		Get
			Guide = mGuide
		End Get
		Set(ByVal Value As SEERVBeltGuide)
			' Accepts any value, including Nothing. Once replaced, the guide defaults set in the
			' constructor are gone.
			mGuide = Value
		End Set
	End Property

	Public Property GrooveProfile() As Short

		Get
			GrooveProfile = mGrooveProfile
		End Get
		Set(ByVal Value As Short)
			mGrooveProfile = Value
		End Set
	End Property

	Public Property Section() As Short
		Get
			Section = mSection
		End Get
		Set(ByVal Value As Short)
			mSection = Value
		End Set
	End Property

	Public Property NumberOfPullys() As Short
		Get
			NumberOfPullys = mNumberOfPullys
		End Get
		Set(ByVal Value As Short)
			mNumberOfPullys = Value
		End Set
	End Property

	Public Property NumberOfBelts() As Short
		Get
			NumberOfBelts = mNumberOfBelts
		End Get
		Set(ByVal Value As Short)
			mNumberOfBelts = Value
		End Set
	End Property

	Public Property BeltPitchLength() As Double
		Get
			BeltPitchLength = mBeltPitchLength
		End Get
		Set(ByVal Value As Double)
			' A zero, negative or NaN value fails the comparison and is dropped without error. For
			' example, setting -0.5 right after construction leaves 0.2.
			If Value > 0 Then
				mBeltPitchLength = Value
			End If
		End Set
	End Property

	Public Property Power() As Double
		Get
			Power = mPower
		End Get
		Set(ByVal Value As Double)
			' Uses the same silent rejection as BeltPitchLength, so setting 0 leaves the previous
			' power, which is 1000 by default.
			If Value > 0 Then
				mPower = Value
			End If
		End Set
	End Property

	Public Property Torque() As Double
		Get
			Torque = mTorque
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				mTorque = Value
			End If
		End Set
	End Property

	Public Property Speed() As Double
		Get
			Speed = mSpeed
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				mSpeed = Value
			End If
		End Set
	End Property

	Public Property Efficiency() As Double
		Get
			Efficiency = mEfficiency
		End Get
		Set(ByVal Value As Double)
			' Keeps efficiency in the range (0, 1]. A value of 1 is stored, while 1.2 or 0 leaves
			' the prior value of 0.92. And evaluates both comparisons, which does no harm here.
			If Value > 0 And Value <= 1 Then
				mEfficiency = Value
			End If
		End Set
	End Property

	Public Property BeltSlip() As Double
		Get
			BeltSlip = mBeltSlip
		End Get
		Set(ByVal Value As Double)
			' Accepts values in (0, 10], so 10 is kept and 10.5 is ignored.
			If Value > 0 And Value <= 10 Then
				mBeltSlip = Value
			End If
		End Set
	End Property

	Public Property ServiceFactor() As Double
		Get
			ServiceFactor = mServiceFactor
		End Get
		Set(ByVal Value As Double)
			' Accepts values in (0, 4]. A rejected value raises no error, so a caller that needs
			' feedback must read the property back.
			If Value > 0 And Value <= 4 Then
				mServiceFactor = Value
			End If
		End Set
	End Property

	Public Property AdjustCenterDistance() As Short
		Get
			AdjustCenterDistance = mAdjustCenterDistance
		End Get
		Set(ByVal Value As Short)
			' Stores any Short without checks, unlike most of the numeric inputs above.
			mAdjustCenterDistance = Value
		End Set
	End Property


	'######################################### Only for strength Analysis Calculation begin ###########################
	Public Property TheoreticalLoad() As Double
		Get
			TheoreticalLoad = mTheoreticalLoad
		End Get
		Set(ByVal Value As Double)
			' Stores the value exactly as given, including zero or a negative number.
			mTheoreticalLoad = Value
		End Set
	End Property

	Public Property BeltLengthCorrectionFactor() As Double
		Get
			BeltLengthCorrectionFactor = mBeltLengthCorrectionFactor
		End Get
		Set(ByVal Value As Double)
			mBeltLengthCorrectionFactor = Value
		End Set
	End Property

	Public Property BeltNumberFactor() As Double
		Get
			BeltNumberFactor = mBeltNumberFactor
		End Get
		Set(ByVal Value As Double)
			mBeltNumberFactor = Value
		End Set
	End Property

	Public Property AllowableLoad() As Double
		Get
			AllowableLoad = mAllowableLoad
		End Get
		Set(ByVal Value As Double)
			mAllowableLoad = Value
		End Set
	End Property

	Public Property CalculatedLoad() As Double
		Get
			CalculatedLoad = mCalculatedLoad
		End Get
		Set(ByVal Value As Double)
			mCalculatedLoad = Value
		End Set
	End Property

	'######################################### Only for strength Analysis Calculation end ###########################


	Public Property PowerResult() As Double
		Get
			' Stores the value without checks so that it can be read back later.
			PowerResult = mPowerResult
		End Get
		Set(ByVal Value As Double)
			mPowerResult = Value
		End Set
	End Property

	Public Property TotalPowerRatingResult() As Double
		Get
			TotalPowerRatingResult = mTotalPowerRatingResult
		End Get
		Set(ByVal Value As Double)
			mTotalPowerRatingResult = Value
		End Set
	End Property

	Public Property PowerToBeTransmitedResult() As Double
		Get
			PowerToBeTransmitedResult = mPowerToBeTransmitedResult
		End Get
		Set(ByVal Value As Double)
			mPowerToBeTransmitedResult = Value
		End Set
	End Property


	Public Property BeltPitchLengthResult() As Double
		Get
			BeltPitchLengthResult = mBeltPitchLengthResult
		End Get
		Set(ByVal Value As Double)
			mBeltPitchLengthResult = Value
		End Set
	End Property

	Public Property StandardBeltPitchLengthResult() As Double
		Get
			StandardBeltPitchLengthResult = mStandardBeltPitchLengthResult
		End Get
		Set(ByVal Value As Double)
			mStandardBeltPitchLengthResult = Value
		End Set
	End Property

	Public Property TangentialForce() As Double
		Get
			TangentialForce = mTangentialForce
		End Get
		Set(ByVal Value As Double)
			mTangentialForce = Value
		End Set
	End Property

	Public Property CentrifugalForce() As Double
		Get
			CentrifugalForce = mCentrifugalForce
		End Get
		Set(ByVal Value As Double)
			mCentrifugalForce = Value
		End Set
	End Property

	Public Property ForceInTightSideOfBelt() As Double
		Get
			ForceInTightSideOfBelt = mForceInTightSideOfBelt
		End Get
		Set(ByVal Value As Double)
			mForceInTightSideOfBelt = Value
		End Set
	End Property

	Public Property ForceInStackSideOfBelt() As Double
		Get
			ForceInStackSideOfBelt = mForceInStackSideOfBelt
		End Get
		Set(ByVal Value As Double)
			mForceInStackSideOfBelt = Value
		End Set
	End Property

	Public Property MinOperationalTension() As Double
		Get
			MinOperationalTension = mMinOperationalTension
		End Get
		Set(ByVal Value As Double)
			mMinOperationalTension = Value
		End Set
	End Property

	Public Property LoadOnBearing() As Double
		Get
			LoadOnBearing = mLoadOnBearing
		End Get
		Set(ByVal Value As Double)
			mLoadOnBearing = Value
		End Set
	End Property

	Public Property CircumferentialVelocity() As Double
		Get
			CircumferentialVelocity = mCircumferentialVelocity
		End Get
		Set(ByVal Value As Double)
			mCircumferentialVelocity = Value
		End Set
	End Property
	Public Property SheaveWidth() As Double
		Get
			SheaveWidth = mSheaveWidth
		End Get
		Set(ByVal Value As Double)
			mSheaveWidth = Value
		End Set
	End Property


	Public Property EdgeOfPulley() As Double
		Get
			EdgeOfPulley = mEdgeOfPulley
		End Get
		Set(ByVal Value As Double)
			mEdgeOfPulley = Value
		End Set
	End Property


	Public Property CenterToCDGrooves() As Double
		Get
			CenterToCDGrooves = mCenterToCDGrooves
		End Get
		Set(ByVal Value As Double)
			mCenterToCDGrooves = Value
		End Set
	End Property

	Public Property PitchWidthOfGroove() As Double
		Get
			PitchWidthOfGroove = mPitchWidthOfGroove
		End Get
		Set(ByVal Value As Double)
			mPitchWidthOfGroove = Value
		End Set
	End Property

	Public Property MinDepthOfGroove() As Double
		Get
			MinDepthOfGroove = mMinDepthOfGroove
		End Get
		Set(ByVal Value As Double)
			mMinDepthOfGroove = Value
		End Set
	End Property

	Public Property MinHeightOfGroove() As Double
		Get
			MinHeightOfGroove = mMinHeightOfGroove
		End Get
		Set(ByVal Value As Double)
			mMinHeightOfGroove = Value
		End Set
	End Property

	Public Property NominalIncludedAngle() As Double
		Get
			NominalIncludedAngle = mNominalIncludedAngle
		End Get
		Set(ByVal Value As Double)
			mNominalIncludedAngle = Value
		End Set
	End Property


	Public Property NominalWidthOfBelt() As Double
		Get
			NominalWidthOfBelt = mNominalWidthOfBelt
		End Get
		Set(ByVal Value As Double)
			mNominalWidthOfBelt = Value
		End Set
	End Property


	Public Property PitchWidthOfBelt() As Double
		Get
			PitchWidthOfBelt = mPitchWidthOfBelt
		End Get
		Set(ByVal Value As Double)
			mPitchWidthOfBelt = Value
		End Set
	End Property


	Public Property NominalHeightOfBelt() As Double
		Get
			NominalHeightOfBelt = mNominalHeightOfBelt
		End Get
		Set(ByVal Value As Double)
			mNominalHeightOfBelt = Value
		End Set
	End Property


	'// Some Similar Properties, But Defined in Another Way.

	Public Property CenterDistance_1_2() As Double
		Get
			CenterDistance_1_2 = mCenterDistance_1_2
		End Get
		Set(ByVal Value As Double)
			' Rejects zero or below and keeps the previous distance, which is 0.2 by default for
			' this property.
			If Value > 0 Then
				mCenterDistance_1_2 = Value
			End If
		End Set
	End Property

	Public Property CenterDistance_1_3() As Double
		Get
			CenterDistance_1_3 = mCenterDistance_1_3
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				mCenterDistance_1_3 = Value
			End If
		End Set
	End Property

	Public Property CenterDistance_2_3() As Double
		Get
			CenterDistance_2_3 = mCenterDistance_2_3
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				mCenterDistance_2_3 = Value
			End If
		End Set
	End Property

	Public Property TransmissionRatio_1_2() As Double
		Get
			TransmissionRatio_1_2 = mTransmissionRatio_1_2
		End Get
		Set(ByVal Value As Double)
			' The ratio must be positive. A rejected value keeps the previous ratio, which is 1 by
			' default for this property.
			If Value > 0 Then
				mTransmissionRatio_1_2 = Value
			End If
		End Set
	End Property

	Public Property TransmissionRatio_1_3() As Double
		Get
			TransmissionRatio_1_3 = mTransmissionRatio_1_3
		End Get
		Set(ByVal Value As Double)
			If Value > 0 Then
				mTransmissionRatio_1_3 = Value
			End If
		End Set
	End Property


	''' <summary>
	''' Unlike the input distances above, this result accepts any value.
	''' </summary>
	Public Property CenterDistanceResult_1_2() As Double
		Get
			CenterDistanceResult_1_2 = mCenterDistanceResult_1_2
		End Get
		Set(ByVal Value As Double)
			mCenterDistanceResult_1_2 = Value
		End Set
	End Property

	Public Property CenterDistanceResult_1_3() As Double
		Get
			CenterDistanceResult_1_3 = mCenterDistanceResult_1_3
		End Get
		Set(ByVal Value As Double)
			mCenterDistanceResult_1_3 = Value
		End Set
	End Property

	Public Property CenterDistanceResult_2_3() As Double
		Get
			CenterDistanceResult_2_3 = mCenterDistanceResult_2_3
		End Get
		Set(ByVal Value As Double)
			mCenterDistanceResult_2_3 = Value
		End Set
	End Property


	Public Property CorrectedCenterDistanceResult_1_2() As Double
		Get
			CorrectedCenterDistanceResult_1_2 = mCorrectedCenterDistanceResult_1_2
		End Get
		Set(ByVal Value As Double)
			mCorrectedCenterDistanceResult_1_2 = Value
		End Set
	End Property

	Public Property CorrectedCenterDistanceResult_1_3() As Double
		Get
			CorrectedCenterDistanceResult_1_3 = mCorrectedCenterDistanceResult_1_3
		End Get
		Set(ByVal Value As Double)
			mCorrectedCenterDistanceResult_1_3 = Value
		End Set
	End Property

	Public Property CorrectedCenterDistanceResult_2_3() As Double
		Get
			CorrectedCenterDistanceResult_2_3 = mCorrectedCenterDistanceResult_2_3
		End Get
		Set(ByVal Value As Double)
			mCorrectedCenterDistanceResult_2_3 = Value
		End Set
	End Property


	''' <summary>
	''' Stores the value as given. It is separate from TransmissionRatio_1_2 and starts at 0, not 1.
	''' </summary>
	Public Property TransmissionRatioResult_1_2() As Double
		Get
			TransmissionRatioResult_1_2 = mTransmissionRatioResult_1_2
		End Get
		Set(ByVal Value As Double)
			mTransmissionRatioResult_1_2 = Value
		End Set
	End Property

	Public Property TransmissionRatioResult_1_3() As Double
		Get
			TransmissionRatioResult_1_3 = mTransmissionRatioResult_1_3
		End Get
		Set(ByVal Value As Double)
			mTransmissionRatioResult_1_3 = Value
		End Set
	End Property


End Class
End Namespace
